Imports GTA
Imports GTA.Math
Imports Xunit

''' <summary>
''' Checks the main menu's plane items: spawn, respawn with cargo, nose and ramp doors, repair, the
''' seat items and autopilot. It also covers a plane entered by hand, a wrecked plane and an aborted
''' script. The ModTest helpers tick the script after every key, press, drive and move.
''' SpawnOnAutopilot chains a spawn with FlyToWaypoint, so autopilot tests start with the player
''' aboard at height 60 and a waypoint at (500, 600, 70).
''' </summary>
Public Class PlaneTests
    Inherits ModTest

    <Fact>
    Public Sub SpawnPutsThePlayerInANewPlaneAndASecondSpawnDeletesTheFirst()
        Player.Position = New Vector3(10, 20, 0)
        Player.Heading = 90
        Choose(Item.Spawn)
        Dim first As Vehicle = Cargo.CargoPlane
        ' The plane takes the player's position and heading at the moment of the spawn.
        Assert.Equal(New Model("cargoplane"), first.Model)
        Assert.Equal(New Vector3(10, 20, 0), first.Position)
        Assert.Equal(90.0F, first.Heading)
        Assert.True(first.Driver = Player)
        ' A second spawn must delete the first plane rather than leave it in the world.
        Choose(Item.Spawn)
        Assert.False(first.Exists)
        Assert.True(Cargo.CargoPlane.Exists)
        Assert.True(Cargo.CargoPlane.Driver = Player)
    End Sub

    <Fact>
    Public Sub ReSpawnBringsANewPlaneWithFreshCopiesOfItsCargo()
        Choose(Item.Spawn)
        Dim car As Vehicle = Drive("adder")
        ' A mod kit, spoiler, colour, plate and extra are set so the respawned copy can be
        ' compared field by field.
        car.InstallModKit()
        car.SetMod(VehicleMod.Spoilers, 2, False)
        car.PrimaryColor = 7
        car.NumberPlate = "CARGO"
        car.ToggleExtra(3, True)
        ChooseSlot(1)
        Dim oldPlane As Vehicle = Cargo.CargoPlane
        ' ReSpawn deletes the old plane and the attached car and puts a copy, not the car itself,
        ' into slot 1 of the new plane.
        Choose(Item.ReSpawn)
        Dim copy As Vehicle = Cargo.slot1V
        Assert.False(oldPlane.Exists)
        Assert.False(car.Exists)
        Assert.True(copy.Exists)
        Assert.Equal(car.Model, copy.Model)
        Assert.Equal(2, copy.GetMod(VehicleMod.Spoilers))
        Assert.Equal(7, copy.PrimaryColor)
        Assert.Equal("CARGO", copy.NumberPlate)
        Assert.True(copy.IsExtraOn(3))
        ' The copy is loaded as cargo: engine off, persistent, locked against entry, at slot 1's
        ' offset.
        Assert.False(copy.EngineRunning)
        Assert.True(copy.IsPersistent)
        Assert.Equal(VehicleLockStatus.CannotBeTriedToEnter, copy.LockStatus)
        Assert.Equal({"adder", "adder"}, Labels(1))
        Assert.True(copy.AttachedTo = Cargo.CargoPlane)
        Assert.Equal(New Vector3(1.6F, 24.5F, -4.0F), copy.AttachOffset)
        Assert.True(Cargo.CargoPlane.Driver = Player)
    End Sub

    <Fact>
    Public Sub NoseAndRampToggleAndRepairMendsThePlane()
        Choose(Item.Spawn)
        Dim plane As Vehicle = Cargo.CargoPlane
        ' Nose works the Hood door and Ramp the BackLeftDoor; choosing each a second time shuts it
        ' again.
        Choose(Item.Nose)
        Choose(Item.Ramp)
        Assert.True(plane.IsDoorOpen(VehicleDoor.Hood))
        Assert.True(plane.IsDoorOpen(VehicleDoor.BackLeftDoor))
        Choose(Item.Nose)
        Choose(Item.Ramp)
        Assert.False(plane.IsDoorOpen(VehicleDoor.Hood))
        Assert.False(plane.IsDoorOpen(VehicleDoor.BackLeftDoor))
        ' Host.Wreck leaves the plane dead so Repair has something to mend.
        Host.Wreck(plane)
        Choose(Item.Repair)
        Assert.False(plane.IsDead)
    End Sub

    <Fact>
    Public Sub WithoutAPlaneItsItemsSayItIsNotFound()
        ' No plane has been spawned, so each item must show the subtitle and leave the player on
        ' foot.
        For Each menuItem As Item In {Item.Nose, Item.Ramp, Item.Repair, Item.Pilot, Item.CoPilot, Item.Cockpit}
            AssertSubtitle("Cargo Plane Not Found!", Sub() Choose(menuItem))
        Next
        Assert.False(Player.IsInVehicle())
    End Sub

    <Fact>
    Public Sub CockpitItemsSeatThePlayerOrPutThemAtTheLadder()
        Dim plane As Vehicle = SpawnOnAutopilot()
        Dim autopilot As Ped = Cargo.Pilot
        ' Pilot must remove the autopilot ped and seat the player as driver.
        Choose(Item.Pilot)
        Assert.False(autopilot.Exists)
        Assert.True(plane.Driver = Player)
        ' CoPilot keeps the player in the plane but leaves the driver seat empty.
        Choose(Item.CoPilot)
        Assert.True(Player.CurrentVehicle = plane)
        Assert.Null(plane.Driver)
        ' Cockpit puts the player on foot at the plane's ladder bone.
        Choose(Item.Cockpit)
        Assert.False(Player.IsInVehicle())
        Assert.Equal(plane.GetBoneCoord("ladder"), Player.Position)
    End Sub

    <Fact>
    Public Sub CockpitItemsNeedThePlayerWithin100()
        Choose(Item.Spawn)
        ' At x 100.5 all three seat items are refused, and at x 100 below CoPilot goes through.
        Player.Position = New Vector3(100.5F, 0, 0)
        Tick()
        For Each menuItem As Item In {Item.Pilot, Item.CoPilot, Item.Cockpit}
            AssertSubtitle("Too far away from Cargo Plane", Sub() Choose(menuItem))
        Next
        Assert.False(Player.IsInVehicle())
        Player.Position = New Vector3(100, 0, 0)
        Tick()
        Choose(Item.CoPilot)
        Assert.True(Player.CurrentVehicle = Cargo.CargoPlane)
    End Sub

    <Fact>
    Public Sub AutopilotSeatsAnUnseenPilotThatFliesToTheWaypoint()
        Dim plane As Vehicle = SpawnOnAutopilot()
        Dim first As Ped = Cargo.Pilot
        Assert.True(plane.Driver = first)
        Assert.True(Player.CurrentVehicle = plane)
        ' The pilot is invisible with alpha 0, invincible and keeps its task, flying this plane to
        ' the waypoint at speed 40.
        Assert.Equal(0, first.Alpha)
        Assert.True(first.IsInvincible)
        Assert.True(first.AlwaysKeepTask)
        Assert.True(first.FlightPlane = plane)
        Assert.Equal(New Vector3(500, 600, 70), first.FlightTarget)
        Assert.Equal(40.0F, first.FlightSpeed)
        ' AutoPilotSlow replaces the pilot with a new one at speed 5, and AutoPilot then brings
        ' the speed back to 40.
        Choose(Item.AutoPilotSlow)
        Assert.False(first.Exists)
        Assert.True(plane.Driver = Cargo.Pilot)
        Assert.Equal(5.0F, Cargo.Pilot.FlightSpeed)
        Choose(Item.AutoPilot)
        Assert.Equal(40.0F, Cargo.Pilot.FlightSpeed)
        ' While on autopilot, a tick must restart an engine that was switched off.
        plane.EngineRunning = False
        Tick()
        Assert.True(plane.EngineRunning)
    End Sub

    <Fact>
    Public Sub AutopilotNeedsAPlaneAWaypointAndFiftyAboveGround()
        ' One subtitle covers all three refusals: no plane, no waypoint, or too low.
        Const Refused As String = "Cargo Plane Not Found or No Waypoint Set or Too Close to Ground!"
        AssertSubtitle(Refused, Sub() Choose(Item.AutoPilot))
        Choose(Item.Spawn)
        MoveTo(0, 0, 60)
        AssertSubtitle(Refused, Sub() Choose(Item.AutoPilotSlow))
        Host.SetWaypoint(New Vector3(500, 600, 70))
        ' At 49.5 the request is refused and no pilot is made; at 50 it goes through, so 50 is the
        ' least height accepted.
        MoveTo(0, 0, 49.5F)
        AssertSubtitle(Refused, Sub() Choose(Item.AutoPilot))
        Assert.Null(Cargo.Pilot)
        MoveTo(0, 0, 50)
        Choose(Item.AutoPilotSlow)
        Assert.True(Cargo.CargoPlane.Driver = Cargo.Pilot)
        Assert.Equal(5.0F, Cargo.Pilot.FlightSpeed)
    End Sub

    <Fact>
    Public Sub TheExitControlPutsThePlayerAtTheLadderAndShutsTheCockpit()
        Choose(Item.Spawn)
        Dim plane As Vehicle = Cargo.CargoPlane
        ' Both cockpit doors are opened so the test can check that the exit control shuts them.
        plane.OpenDoor(VehicleDoor.FrontLeftDoor, False, True)
        plane.OpenDoor(VehicleDoor.FrontRightDoor, False, True)
        Press(Control.VehicleExit)
        Assert.False(Player.IsInVehicle())
        Assert.Equal(plane.GetBoneCoord("ladder"), Player.Position)
        Assert.False(plane.IsDoorOpen(VehicleDoor.FrontLeftDoor))
        Assert.False(plane.IsDoorOpen(VehicleDoor.FrontRightDoor))
    End Sub

    <Fact>
    Public Sub APlaneEnteredByHandBecomesTheModsPlane()
        ' A cargoplane entered without the menu becomes the mod's plane, with its hood and back
        ' left door made unbreakable.
        Dim plane As Vehicle = Drive("cargoplane", VehicleClass.Planes)
        Assert.True(Cargo.CargoPlane = plane)
        Assert.False(plane.IsDoorBreakable(VehicleDoor.Hood))
        Assert.False(plane.IsDoorBreakable(VehicleDoor.BackLeftDoor))
    End Sub

    <Fact>
    Public Sub AWreckedPlaneLetsGoOfItsCargo()
        Choose(Item.Spawn)
        Dim car As Vehicle = Drive("adder")
        ChooseSlot(1)
        ' The tick after the wreck is when the car must be released: unlocked, not persistent, and
        ' both slot labels back to Empty.
        Host.Wreck(Cargo.CargoPlane)
        Tick()
        Assert.Null(car.AttachedTo)
        Assert.Equal(VehicleLockStatus.Unlocked, car.LockStatus)
        Assert.False(car.IsPersistent)
        Assert.Equal({"Empty", "Empty"}, Labels(1))
    End Sub

    <Fact>
    Public Sub StoppingTheScriptDeletesThePlaneItsCargoAndThePilot()
        Choose(Item.Spawn)
        Dim plane As Vehicle = Cargo.CargoPlane
        Dim car As Vehicle = Drive("adder")
        ChooseSlot(1)
        ' The attach left the player on foot, so Pilot seats them in the plane, letting
        ' FlyToWaypoint lift it and start autopilot.
        Choose(Item.Pilot)
        FlyToWaypoint()
        Dim autopilot As Ped = Cargo.Pilot
        Host.Log.Clear()
        ' After Host.Abort, the plane, its cargo and the pilot must all be gone, and "fade in"
        ' must be the last log entry.
        Host.Abort(Script)
        Assert.False(plane.Exists)
        Assert.False(car.Exists)
        Assert.False(autopilot.Exists)
        Assert.Equal("fade in", Host.Log.Last())
    End Sub

    ''' <summary>With the player in the plane, lifts it to 60 and chooses full speed autopilot to (500, 600, 70).</summary>
    Private Sub FlyToWaypoint()
        MoveTo(0, 0, 60)
        Host.SetWaypoint(New Vector3(500, 600, 70))
        Choose(Item.AutoPilot)
    End Sub

    ''' <summary>
    ''' Returns the plane so autopilot tests can compare its driver and engine with the pilot that
    ''' the menu created.
    ''' </summary>
    Private Function SpawnOnAutopilot() As Vehicle
        Choose(Item.Spawn)
        FlyToWaypoint()
        Return Cargo.CargoPlane
    End Function
End Class

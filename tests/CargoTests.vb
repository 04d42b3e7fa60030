Imports GTA
Imports GTA.Math
Imports Xunit

''' <summary>
''' Checks how cars are loaded into and taken out of the cargo plane's fifteen slots through the
''' attach and detach menus. Each test spawns the plane from the main menu and drives a car with the
''' ModTest helpers, which tick the script after every step. It then picks slots and reads back the
''' car's attachment, lock and persistence, the slot labels, and the per-model height kept under
''' VEHCOORDS in the settings file.
''' </summary>
Public Class CargoTests
    Inherits ModTest

    <Fact>
    Public Sub AttachCarriesTheCarAndDetachGivesItBack()
        Choose(Item.Spawn)
        Dim plane As Vehicle = Cargo.CargoPlane
        ' Drive puts the player in a new car and ticks, so the script has seen the player in it
        ' before the slot is chosen.
        Dim car As Vehicle = Drive("adder")
        ChooseSlot(1)
        Assert.True(car.AttachedTo = plane)
        Assert.Equal(plane.GetBoneIndex("bodyshell"), car.AttachBone)
        ' Slot 1 lies at x 1.6 and y SlotY(0) = 24.5, on the -4 base height.
        Assert.Equal(New Vector3(1.6F, 24.5F, -4.0F), car.AttachOffset)
        Assert.Equal(New Vector3(0, 0, 180), car.AttachRotation)
        Assert.False(car.EngineRunning)
        Assert.True(car.IsPersistent)
        Assert.Equal(VehicleLockStatus.CannotBeTriedToEnter, car.LockStatus)
        ' Labels reads the slot's right label in the attach menu and then in the detach menu; both
        ' show the model name while the slot is filled.
        Assert.Equal({"adder", "adder"}, Labels(1))
        Assert.False(Player.IsInVehicle())
        ' Choosing a filled slot in the attach menu again detaches the car and seats the player in
        ' it as driver, unlike the detach menu in the next test.
        ChooseSlot(1)
        Assert.Null(car.AttachedTo)
        Assert.Equal({"Empty", "Empty"}, Labels(1))
        Assert.True(car.Driver = Player)
        Assert.Equal(VehicleLockStatus.Unlocked, car.LockStatus)
        Assert.False(car.IsPersistent)
    End Sub

    <Fact>
    Public Sub EverySlotTakesACarAtItsOwnPlaceAndDetachOnlyFreesIt()
        Choose(Item.Spawn)
        Dim cars As New List(Of Vehicle)
        For slot As Integer = 1 To 15
            cars.Add(Drive("car" & slot))
            ChooseSlot(slot)
            Assert.True(SlotVehicle(slot) = cars.Last())
            Assert.True(cars.Last().AttachedTo = Cargo.CargoPlane)
            ' Slots 1 to 8 sit at x 1.6 and slots 9 to 15 at x -1.6, each with y taken from SlotY;
            ' slot 9, for example, gives (-1.6, 18.4, -4).
            Assert.Equal(New Vector3(If(slot <= 8, 1.6F, -1.6F), SlotY(slot - 1), -4.0F), cars.Last().AttachOffset)
            Assert.Equal({"car" & slot, "car" & slot}, Labels(slot))
        Next
        ' Kept to show that detaching through the detach menu leaves the player standing where
        ' they are and out of any car.
        Dim standing As Vector3 = Player.Position
        For slot As Integer = 1 To 15
            ChooseDetach(slot)
            Assert.Null(cars(slot - 1).AttachedTo)
            Assert.Equal(VehicleLockStatus.Unlocked, cars(slot - 1).LockStatus)
            Assert.False(cars(slot - 1).IsPersistent)
            Assert.Equal({"Empty", "Empty"}, Labels(slot))
        Next
        Assert.False(Player.IsInVehicle())
        Assert.Equal(standing, Player.Position)
    End Sub

    <Fact>
    Public Sub DetachAllFreesTheFilledSlotsAndPassesTheEmptyOnes()
        Choose(Item.Spawn)
        Dim first As Vehicle = Drive("adder")
        ChooseSlot(2)
        Dim second As Vehicle = Drive("zentorno")
        ChooseSlot(11)
        ' DetachAll is 16, so ChooseDetach moves to index 15, the entry after the slots; the
        ' thirteen empty slots must stay labelled Empty.
        ChooseDetach(DetachAll)
        For Each car As Vehicle In {first, second}
            Assert.Null(car.AttachedTo)
            Assert.Equal(VehicleLockStatus.Unlocked, car.LockStatus)
            Assert.False(car.IsPersistent)
        Next
        For slot As Integer = 1 To 15
            Assert.Equal({"Empty", "Empty"}, Labels(slot))
        Next
    End Sub

    <Fact>
    Public Sub AttachTakesNoCarOfAnotherClassNorFromAfarNorIntoAFilledSlot()
        Choose(Item.Spawn)
        ' Drive defaults to the Super class, so this Planes class car is refused and the player
        ' stays in it.
        Dim smallPlane As Vehicle = Drive("cuban800", VehicleClass.Planes)
        ChooseSlot(1)
        Assert.Null(smallPlane.AttachedTo)
        Assert.True(Player.CurrentVehicle = smallPlane)
        Dim farCar As Vehicle = Drive("adder")
        ' At x 30.5 the car is refused, and at x 30 below it is taken.
        MoveTo(30.5F, 0, 0)
        ChooseSlot(1)
        Assert.Null(farCar.AttachedTo)
        Assert.Equal({"Empty", "Empty"}, Labels(1))
        MoveTo(30, 0, 0)
        ChooseSlot(1)
        Assert.True(farCar.AttachedTo = Cargo.CargoPlane)
        ' Slot 1 already holds the adder, so the zentorno is refused and the label stays adder.
        Dim secondCar As Vehicle = Drive("zentorno")
        ChooseSlot(1)
        Assert.Null(secondCar.AttachedTo)
        Assert.True(Player.CurrentVehicle = secondCar)
        Assert.Equal({"adder", "adder"}, Labels(1))
    End Sub

    <Fact>
    Public Sub AHeightIsRecordedOncePerModelAndLiftsTheSlotAlike()
        Choose(Item.Spawn)
        ' The first tick with a new model stores the player's height above ground, here 1.5; the
        ' later move to 3 must not overwrite it.
        Player.Position = New Vector3(0, 0, 1.5F)
        Dim car As Vehicle = Drive("adder")
        Assert.Equal("1.5", StoredHeight("adder"))
        MoveTo(0, 0, 3)
        Assert.Equal("1.5", StoredHeight("adder"))
        ChooseSlot(1)
        ' The -4 base plus the stored 1.5 gives -2.5.
        Assert.Equal(-2.5F, car.AttachOffset.Z)
        ' Detaching and attaching again reads the same stored value, so the offset does not drift.
        ChooseSlot(1)
        ChooseSlot(1)
        Assert.Equal(-2.5F, car.AttachOffset.Z)
    End Sub

    <Fact>
    Public Sub AStoredNegativeHeightLowersTheSlot()
        ' A height written under the model's hash before start; -4 plus -0.5 gives -4.5, and the
        ' stored text is left as it was.
        WriteSettings("[VEHCOORDS]", New Model("adder").Hash & "=-0.5")
        Choose(Item.Spawn)
        Dim car As Vehicle = Drive("adder")
        ChooseSlot(1)
        Assert.Equal(-4.5F, car.AttachOffset.Z)
        Assert.Equal("-0.5", StoredHeight("adder"))
    End Sub

    <Fact>
    Public Sub AModelWithNoHeightGetsZeroAndTheSlotsBaseHeight()
        Choose(Item.Spawn)
        Choose(Item.AttachDetach)
        ' Host.Drive is called without Tick, so the script never sees the car before the accept
        ' attaches it to slot 1; with no height recorded, it stores 0 and uses the -4 base.
        Dim car As Vehicle = Host.Drive("adder", VehicleClass.Super)
        Press(GTA.Control.FrontendAccept)
        Assert.Equal(-4.0F, car.AttachOffset.Z)
        Assert.Equal("0", StoredHeight("adder"))
        ' With VEHCOORDS cleared, ReSpawn's copy in slot 1 must again fall back to 0 and write
        ' that value back.
        WriteSettings("[VEHCOORDS]")
        Choose(Item.ReSpawn)
        Assert.Equal(-4.0F, Cargo.slot1V.AttachOffset.Z)
        Assert.Equal("0", StoredHeight("adder"))
    End Sub
End Class

' Keeps a cargo plane's hold stocked with up to fifteen parked vehicles and wraps the game natives
' this needs: attaching and detaching, proximity checks, help text and plane tasks. All state
' lives in shared fields on Cargo: the loaded Config, the plane, each slot's vehicle, offset,
' rotation and two menu items. Vertical offsets are stored per vehicle model in the VEHCOORDS
' section of scripts\CargoPlaneMod.ini. SpawnAll ties the pieces together: it clones each slot
' vehicle with CopyVehicle, reads that model's offset, moves the slot's Z through the matching
' Update routine, and only then attaches with AttachTo. Cargo.CargoPlane must already be set
' before SpawnAll runs.
Imports GTA
Imports GTA.Native
Imports GTA.Math
Public Class Helper

    ''' <summary>
    ''' Records a height offset for the player's last vehicle model, but only if none is stored yet.
    ''' Values already in the file are never overwritten here. LastVehicle is used without a check,
    ''' so the player must have a last vehicle when this is called.
    ''' </summary>
    Public Shared Sub SaveVehicleCoords()
        ' Reloads the INI into the shared Cargo.Config, so this write starts from what is on disk
        ' now rather than from an older in-memory copy that other code also uses.
        Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

        ' The key is the model hash written as decimal text, the same key SpawnAll reads. Passing
        ' Nothing as the default makes a missing key come back as Nothing.
        Dim height As String = Cargo.Config.GetValue(Of String)("VEHCOORDS", Cargo.PlayerChar.LastVehicle.Model.Hash.ToString, Nothing)
        ' In Visual Basic, comparing a String with = Nothing also matches the empty string, so an
        ' entry that exists but is blank counts as missing and gets filled in.
        If height = Nothing Then
            ' Stores the current Cargo.GroundHeight as text, then saves at once so the file
            ' matches the shared Config.
            Cargo.Config.SetValue(Of String)("VEHCOORDS", Cargo.PlayerChar.LastVehicle.Model.Hash.ToString, Cargo.GroundHeight)
            Cargo.Config.Save()
        End If

    End Sub

    ''' <summary>
    ''' A thin wrapper over the engine's height-above-ground for the given vehicle.
    ''' </summary>
    Public Shared Function GetGroundDistance(veh As Vehicle) As Single
        Return veh.HeightAboveGround
    End Function

    ''' <summary>
    ''' Tests for any ped, not only the player, within Radius of the plane's "bodyshell" bone. The
    ''' bone position is looked up three times, once for each coordinate. The same bone is the
    ''' anchor that SpawnAll attaches cargo to.
    ''' </summary>
    Public Shared Function IsPlayerPedNearSlot1(CargoPlane As Vehicle, Radius As Single) As Boolean
        Return [Function].Call(Of Boolean)(Hash.IS_ANY_PED_NEAR_POINT, CargoPlane.GetBoneCoord("bodyshell").X, CargoPlane.GetBoneCoord("bodyshell").Y, CargoPlane.GetBoneCoord("bodyshell").Z, Radius)
    End Function

    ''' <summary>
    ''' Same as the ped check, but for any vehicle within Radius of the "bodyshell" bone. It counts
    ''' every vehicle, so cargo already attached near that point can make it true.
    ''' </summary>
    Public Shared Function IsPlayerVehicleNearSlot1(CargoPlane As Vehicle, Radius As Single) As Boolean
        Return [Function].Call(Of Boolean)(Hash.IS_ANY_VEHICLE_NEAR_POINT, CargoPlane.GetBoneCoord("bodyshell").X, CargoPlane.GetBoneCoord("bodyshell").Y, CargoPlane.GetBoneCoord("bodyshell").Z, Radius)
    End Function

    ''' <summary>
    ''' True when the player's last vehicle model is one of the models in Cargo.CPModels. Like
    ''' SaveVehicleCoords, it needs the player to have a last vehicle.
    ''' </summary>
    Public Shared Function IsThisCargoPlane() As Boolean
        Return Cargo.CPModels.Contains(Game.Player.Character.LastVehicle.Model)
    End Function

    ''' <summary>
    ''' Reports whether the shared Cargo.CargoPlane field is set, using the Vehicle type's
    ''' inequality operator against Nothing.
    ''' </summary>
    Public Shared Function IsCargoPlaneExist() As Boolean
        Return Cargo.CargoPlane <> Nothing
    End Function

    ''' <summary>
    ''' Passes the plane to GET_ENTITY_ATTACHED_TO and returns whatever entity the native gives
    ''' back, typed as a Vehicle.
    ''' </summary>
    Public Shared Function GetVehicleAttachedToCargoPlane(CargoPlane As Vehicle) As Vehicle
        Return [Function].Call(Of Vehicle)(Hash.GET_ENTITY_ATTACHED_TO, CargoPlane)
    End Function

    ''' <summary>
    ''' Rebuilds slot 1's attachment offset from a fixed X and Y, with Z as the base -4.0 shifted by
    ''' Value. Only "+" adds; any other string subtracts. For example, "+" with 0.5 gives Z -3.5,
    ''' and "-" with 0.5 gives Z -4.5. A negative Value with "+" has the same effect as a positive
    ''' Value with "-".
    ''' </summary>
    Public Shared Sub UpdateSlot1ZCoords(PlusMinus As String, Value As Single)
        If PlusMinus = "+" Then Cargo.slot1P = New Vector3(1.6, 24.5, -4.0 + Value) Else Cargo.slot1P = New Vector3(1.6, 24.5, -4.0 - Value)
    End Sub

    ''' <summary>
    ''' Slot 2 uses Y 18.4, about six units behind slot 1's 24.5. Its Z rule is the same, so "+"
    ''' with 1.0 gives (1.6, 18.4, -3.0).
    ''' </summary>
    Public Shared Sub UpdateSlot2ZCoords(PlusMinus As String, Value As Single)
        If PlusMinus = "+" Then Cargo.slot2P = New Vector3(1.6, 18.4, -4.0 + Value) Else Cargo.slot2P = New Vector3(1.6, 18.4, -4.0 - Value)
    End Sub

    ''' <summary>
    ''' Slot 3 sits at Y 12.4, continuing the roughly six-unit spacing along the X 1.6 row.
    ''' </summary>
    Public Shared Sub UpdateSlot3ZCoords(PlusMinus As String, Value As Single)
        If PlusMinus = "+" Then Cargo.slot3P = New Vector3(1.6, 12.4, -4.0 + Value) Else Cargo.slot3P = New Vector3(1.6, 12.4, -4.0 - Value)
    End Sub

    ''' <summary>
    ''' Slot 4 is at Y 6.4. Like every slot, it starts from base Z -4.0, so Value is the whole
    ''' vertical shift.
    ''' </summary>
    Public Shared Sub UpdateSlot4ZCoords(PlusMinus As String, Value As Single)
        If PlusMinus = "+" Then Cargo.slot4P = New Vector3(1.6, 6.4, -4.0 + Value) Else Cargo.slot4P = New Vector3(1.6, 6.4, -4.0 - Value)
    End Sub

    ''' <summary>
    ''' Slot 5 is at Y 0.4, near the bone's origin along Y. For example, "-" with 0.25 gives Z
    ''' -4.25.
    ''' </summary>
    Public Shared Sub UpdateSlot5ZCoords(PlusMinus As String, Value As Single)
        If PlusMinus = "+" Then Cargo.slot5P = New Vector3(1.6, 0.4, -4.0 + Value) Else Cargo.slot5P = New Vector3(1.6, 0.4, -4.0 - Value)
    End Sub

    ''' <summary>
    ''' Slot 6 is the first slot with a negative Y (-5.6) on the X 1.6 row.
    ''' </summary>
    Public Shared Sub UpdateSlot6ZCoords(PlusMinus As String, Value As Single)
        If PlusMinus = "+" Then Cargo.slot6P = New Vector3(1.6, -5.6, -4.0 + Value) Else Cargo.slot6P = New Vector3(1.6, -5.6, -4.0 - Value)
    End Sub

    ''' <summary>
    ''' Slot 7 is at Y -11.6. This routine and the ones after it are spelled with uppercase SLOT,
    ''' and SpawnAll calls them by those exact names.
    ''' </summary>
    Public Shared Sub UpdateSLOT7ZCoords(PlusMinus As String, Value As Single)
        If PlusMinus = "+" Then Cargo.slot7P = New Vector3(1.6, -11.6, -4.0 + Value) Else Cargo.slot7P = New Vector3(1.6, -11.6, -4.0 - Value)
    End Sub

    ''' <summary>
    ''' Slot 8 is the last on the X 1.6 row, at Y -17.5. That row runs from Y 24.5 down to -17.5
    ''' across eight slots.
    ''' </summary>
    Public Shared Sub UpdateSLOT8ZCoords(PlusMinus As String, Value As Single)
        If PlusMinus = "+" Then Cargo.slot8P = New Vector3(1.6, -17.5, -4.0 + Value) Else Cargo.slot8P = New Vector3(1.6, -17.5, -4.0 - Value)
    End Sub

    ''' <summary>
    ''' Slot 9 starts the second row at X -1.6. This row begins at Y 18.4, not 24.5, so it holds
    ''' seven slots (9 to 15) against the first row's eight.
    ''' </summary>
    Public Shared Sub UpdateSLOT9ZCoords(PlusMinus As String, Value As Single)
        If PlusMinus = "+" Then Cargo.slot9P = New Vector3(-1.6, 18.4, -4.0 + Value) Else Cargo.slot9P = New Vector3(-1.6, 18.4, -4.0 - Value)
    End Sub

    ''' <summary>
    ''' Slot 10 mirrors slot 3 across X: (-1.6, 12.4), with the same Z rule.
    ''' </summary>
    Public Shared Sub UpdateSLOT10ZCoords(PlusMinus As String, Value As Single)
        If PlusMinus = "+" Then Cargo.slot10P = New Vector3(-1.6, 12.4, -4.0 + Value) Else Cargo.slot10P = New Vector3(-1.6, 12.4, -4.0 - Value)
    End Sub

    ''' <summary>
    ''' Slot 11 mirrors slot 4 at Y 6.4.
    ''' </summary>
    Public Shared Sub UpdateSLOT11ZCoords(PlusMinus As String, Value As Single)
        If PlusMinus = "+" Then Cargo.slot11P = New Vector3(-1.6, 6.4, -4.0 + Value) Else Cargo.slot11P = New Vector3(-1.6, 6.4, -4.0 - Value)
    End Sub

    ''' <summary>
    ''' Slot 12 mirrors slot 5 at Y 0.4.
    ''' </summary>
    Public Shared Sub UpdateSLOT12ZCoords(PlusMinus As String, Value As Single)
        If PlusMinus = "+" Then Cargo.slot12P = New Vector3(-1.6, 0.4, -4.0 + Value) Else Cargo.slot12P = New Vector3(-1.6, 0.4, -4.0 - Value)
    End Sub

    ''' <summary>
    ''' Slot 13 mirrors slot 6 at Y -5.6.
    ''' </summary>
    Public Shared Sub UpdateSLOT13ZCoords(PlusMinus As String, Value As Single)
        If PlusMinus = "+" Then Cargo.slot13P = New Vector3(-1.6, -5.6, -4.0 + Value) Else Cargo.slot13P = New Vector3(-1.6, -5.6, -4.0 - Value)
    End Sub

    ''' <summary>
    ''' Slot 14 mirrors slot 7 at Y -11.6.
    ''' </summary>
    Public Shared Sub UpdateSLOT14ZCoords(PlusMinus As String, Value As Single)
        If PlusMinus = "+" Then Cargo.slot14P = New Vector3(-1.6, -11.6, -4.0 + Value) Else Cargo.slot14P = New Vector3(-1.6, -11.6, -4.0 - Value)
    End Sub

    ''' <summary>
    ''' Slot 15 mirrors slot 8 at Y -17.5, the rearmost position in the second row.
    ''' </summary>
    Public Shared Sub UpdateSLOT15ZCoords(PlusMinus As String, Value As Single)
        If PlusMinus = "+" Then Cargo.slot15P = New Vector3(-1.6, -17.5, -4.0 + Value) Else Cargo.slot15P = New Vector3(-1.6, -17.5, -4.0 - Value)
    End Sub

    ''' <summary>
    ''' Attaches entity1 to entity2 at the given bone. Position and rotation are offsets relative to
    ''' that bone, so the cargo moves with the plane. The trailing flag arguments are the same for
    ''' every attachment made through this routine. Only the handles are passed, so both entities
    ''' must already exist in the world.
    ''' </summary>
    Public Shared Sub AttachTo(entity1 As GTA.Entity, entity2 As GTA.Entity, boneindex As Integer, position As Vector3, rotation As Vector3)
        GTA.Native.Function.Call(GTA.Native.Hash.ATTACH_ENTITY_TO_ENTITY, entity1.Handle, entity2.Handle, boneindex, position.X, position.Y, position.Z, rotation.X, rotation.Y, rotation.Z, False, False, True, False, 2, True)
    End Sub

    ''' <summary>
    ''' Returns the native's answer to whether the given vehicle is attached to any vehicle at all,
    ''' not to one particular vehicle.
    ''' </summary>
    Public Shared Function IsVehicleAttachedTo(vehicle As Vehicle) As Boolean
        Return [Function].Call(Of Boolean)(Hash.IS_ENTITY_ATTACHED_TO_ANY_VEHICLE, vehicle)
    End Function

    ''' <summary>
    ''' Shows help text in one frame. It starts a text command with the "CELL_EMAIL_BCON" label,
    ''' adds the message as substring components, then displays it. A null helpText fails at
    ''' .Length.
    ''' </summary>
    Public Shared Sub DisplayHelpTextThisFrame(helpText As String, Optional Shape As Integer = -1)
        [Function].Call(Hash._SET_TEXT_COMPONENT_FORMAT, "CELL_EMAIL_BCON")
        ' Splits the text into pieces of at most 99 characters. For example, 250 characters give
        ' pieces starting at 0, 99 and 198, with lengths 99, 99 and 52. For an empty string the
        ' loop runs zero times, yet the display call below still runs.
        For I As Integer = 0 To helpText.Length - 1 Step 99
            [Function].Call(Hash._ADD_TEXT_COMPONENT_SUBSTRING_PLAYER_NAME, helpText.Substring(I, System.Math.Min(99, helpText.Length - I)))
        Next
        ' Shape defaults to -1 and is passed through as the last display argument. The other three
        ' arguments are fixed.
        [Function].Call(Hash._DISPLAY_HELP_TEXT_FROM_STRING_LABEL, 0, 0, 1, Shape)
    End Sub

    ''' <summary>
    ''' Gives Pilot a plane task toward Target. The two zero arguments leave the native's
    ''' target-vehicle and target-ped parameters empty, so only the coordinates steer the flight.
    ''' Speed defaults to 40, and the mission type and trailing numbers are fixed.
    ''' </summary>
    Public Shared Sub TaskFlyPlane(Pilot As Ped, Plane As Vehicle, Target As Vector3, Optional speed As Single = 40)
        GTA.Native.Function.Call(GTA.Native.Hash.TASK_PLANE_MISSION, Pilot, Plane, 0, 0, Target.X, Target.Y, Target.Z, 4, speed, 0, 90.0, 500.0, 1000.0)
    End Sub

    ''' <summary>
    ''' Releases the vehicle from whatever it is attached to, the reverse of AttachTo. It passes the
    ''' handle with fixed False and True flags.
    ''' </summary>
    Public Shared Sub Detach(vehicle As Vehicle)
        Native.Function.Call(Hash.DETACH_ENTITY, vehicle.Handle, False, True)
    End Sub

    ''' <summary>
    ''' Copies the look and tuning of VehicleToCopy onto Vehicle, property by property. The source
    ''' is only read, never changed, so both vehicles must be valid while this runs. SpawnAll relies
    ''' on this being complete before it deletes the source.
    ''' </summary>
    Public Shared Sub CopyVehicle(Vehicle As Vehicle, VehicleToCopy As Vehicle)

        ' Mod slots can only be set once a mod kit is installed, so this must come before every
        ' SetMod call below.
        Vehicle.InstallModKit()
        Vehicle.ColorCombination = VehicleToCopy.ColorCombination
        Vehicle.PrimaryColor = VehicleToCopy.PrimaryColor
        Vehicle.SecondaryColor = VehicleToCopy.SecondaryColor
        Vehicle.DashboardColor = VehicleToCopy.DashboardColor
        Vehicle.NeonLightsColor = VehicleToCopy.NeonLightsColor
        Vehicle.PearlescentColor = VehicleToCopy.PearlescentColor
        Vehicle.RimColor = VehicleToCopy.RimColor
        Vehicle.TireSmokeColor = VehicleToCopy.TireSmokeColor
        Vehicle.TrimColor = VehicleToCopy.TrimColor
        ' Each body and performance mod copies the source's index. False is passed as the
        ' variation for every mod except the two wheel slots.
        Vehicle.SetMod(VehicleMod.Aerials, VehicleToCopy.GetMod(VehicleMod.Aerials), False)
        Vehicle.SetMod(VehicleMod.AirFilter, VehicleToCopy.GetMod(VehicleMod.AirFilter), False)
        Vehicle.SetMod(VehicleMod.ArchCover, VehicleToCopy.GetMod(VehicleMod.ArchCover), False)
        Vehicle.SetMod(VehicleMod.Armor, VehicleToCopy.GetMod(VehicleMod.Armor), False)
        ' For rear wheels, the variation flag is read from the source with
        ' GET_VEHICLE_MOD_VARIATION instead of being fixed at False, so the source's wheel variant
        ' carries over.
        Vehicle.SetMod(VehicleMod.BackWheels, VehicleToCopy.GetMod(VehicleMod.BackWheels), [Function].Call(Of Boolean)(Hash.GET_VEHICLE_MOD_VARIATION, VehicleToCopy, CInt(VehicleMod.BackWheels)))
        Vehicle.SetMod(VehicleMod.Brakes, VehicleToCopy.GetMod(VehicleMod.Brakes), False)
        Vehicle.SetMod(VehicleMod.ColumnShifterLevers, VehicleToCopy.GetMod(VehicleMod.ColumnShifterLevers), False)
        Vehicle.SetMod(VehicleMod.Dashboard, VehicleToCopy.GetMod(VehicleMod.Dashboard), False)
        Vehicle.SetMod(VehicleMod.DialDesign, VehicleToCopy.GetMod(VehicleMod.DialDesign), False)
        Vehicle.SetMod(VehicleMod.DoorSpeakers, VehicleToCopy.GetMod(VehicleMod.DoorSpeakers), False)
        Vehicle.SetMod(VehicleMod.Engine, VehicleToCopy.GetMod(VehicleMod.Engine), False)
        Vehicle.SetMod(VehicleMod.EngineBlock, VehicleToCopy.GetMod(VehicleMod.EngineBlock), False)
        Vehicle.SetMod(VehicleMod.Exhaust, VehicleToCopy.GetMod(VehicleMod.Exhaust), False)
        Vehicle.SetMod(VehicleMod.Fender, VehicleToCopy.GetMod(VehicleMod.Fender), False)
        Vehicle.SetMod(VehicleMod.Frame, VehicleToCopy.GetMod(VehicleMod.Frame), False)
        Vehicle.SetMod(VehicleMod.FrontBumper, VehicleToCopy.GetMod(VehicleMod.FrontBumper), False)
        ' Front wheels use the same per-source variation lookup as rear wheels.
        Vehicle.SetMod(VehicleMod.FrontWheels, VehicleToCopy.GetMod(VehicleMod.FrontWheels), [Function].Call(Of Boolean)(Hash.GET_VEHICLE_MOD_VARIATION, VehicleToCopy, CInt(VehicleMod.FrontWheels)))
        Vehicle.SetMod(VehicleMod.Grille, VehicleToCopy.GetMod(VehicleMod.Grille), False)
        Vehicle.SetMod(VehicleMod.Hood, VehicleToCopy.GetMod(VehicleMod.Hood), False)
        Vehicle.SetMod(VehicleMod.Horns, VehicleToCopy.GetMod(VehicleMod.Horns), False)
        Vehicle.SetMod(VehicleMod.Hydraulics, VehicleToCopy.GetMod(VehicleMod.Hydraulics), False)
        Vehicle.SetMod(VehicleMod.Livery, VehicleToCopy.GetMod(VehicleMod.Livery), False)
        Vehicle.SetMod(VehicleMod.Ornaments, VehicleToCopy.GetMod(VehicleMod.Ornaments), False)
        Vehicle.SetMod(VehicleMod.Plaques, VehicleToCopy.GetMod(VehicleMod.Plaques), False)
        Vehicle.SetMod(VehicleMod.PlateHolder, VehicleToCopy.GetMod(VehicleMod.PlateHolder), False)
        Vehicle.SetMod(VehicleMod.RearBumper, VehicleToCopy.GetMod(VehicleMod.RearBumper), False)
        Vehicle.SetMod(VehicleMod.RightFender, VehicleToCopy.GetMod(VehicleMod.RightFender), False)
        Vehicle.SetMod(VehicleMod.Roof, VehicleToCopy.GetMod(VehicleMod.Roof), False)
        Vehicle.SetMod(VehicleMod.Seats, VehicleToCopy.GetMod(VehicleMod.Seats), False)
        Vehicle.SetMod(VehicleMod.SideSkirt, VehicleToCopy.GetMod(VehicleMod.SideSkirt), False)
        Vehicle.SetMod(VehicleMod.Speakers, VehicleToCopy.GetMod(VehicleMod.Speakers), False)
        Vehicle.SetMod(VehicleMod.Spoilers, VehicleToCopy.GetMod(VehicleMod.Spoilers), False)
        Vehicle.SetMod(VehicleMod.SteeringWheels, VehicleToCopy.GetMod(VehicleMod.SteeringWheels), False)
        Vehicle.SetMod(VehicleMod.Struts, VehicleToCopy.GetMod(VehicleMod.Struts), False)
        Vehicle.SetMod(VehicleMod.Suspension, VehicleToCopy.GetMod(VehicleMod.Suspension), False)
        Vehicle.SetMod(VehicleMod.Tank, VehicleToCopy.GetMod(VehicleMod.Tank), False)
        Vehicle.SetMod(VehicleMod.Transmission, VehicleToCopy.GetMod(VehicleMod.Transmission), False)
        Vehicle.SetMod(VehicleMod.Trim, VehicleToCopy.GetMod(VehicleMod.Trim), False)
        Vehicle.SetMod(VehicleMod.TrimDesign, VehicleToCopy.GetMod(VehicleMod.TrimDesign), False)
        Vehicle.SetMod(VehicleMod.Trunk, VehicleToCopy.GetMod(VehicleMod.Trunk), False)
        Vehicle.SetMod(VehicleMod.VanityPlates, VehicleToCopy.GetMod(VehicleMod.VanityPlates), False)
        Vehicle.SetMod(VehicleMod.Windows, VehicleToCopy.GetMod(VehicleMod.Windows), False)
        Vehicle.WheelType = VehicleToCopy.WheelType
        ' Toggle mods (tire smoke, turbo, xenon) are on/off states, so they are copied as booleans
        ' rather than indices.
        Vehicle.ToggleMod(VehicleToggleMod.TireSmoke, VehicleToCopy.IsToggleModOn(VehicleToggleMod.TireSmoke))
        Vehicle.ToggleMod(VehicleToggleMod.Turbo, VehicleToCopy.IsToggleModOn(VehicleToggleMod.Turbo))
        Vehicle.ToggleMod(VehicleToggleMod.XenonHeadlights, VehicleToCopy.IsToggleModOn(VehicleToggleMod.XenonHeadlights))
        ' Each of the four neon sides is copied on its own, separately from the neon colour set
        ' above.
        Vehicle.SetNeonLightsOn(VehicleNeonLight.Back, VehicleToCopy.IsNeonLightsOn(VehicleNeonLight.Back))
        Vehicle.SetNeonLightsOn(VehicleNeonLight.Front, VehicleToCopy.IsNeonLightsOn(VehicleNeonLight.Front))
        Vehicle.SetNeonLightsOn(VehicleNeonLight.Left, VehicleToCopy.IsNeonLightsOn(VehicleNeonLight.Left))
        Vehicle.SetNeonLightsOn(VehicleNeonLight.Right, VehicleToCopy.IsNeonLightsOn(VehicleNeonLight.Right))
        Vehicle.WindowTint = VehicleToCopy.WindowTint
        Vehicle.Livery = VehicleToCopy.Livery
        Vehicle.RoofState = VehicleToCopy.RoofState
        ' Copies the on/off state of extras 0 through 12. Extras outside that range are left as
        ' they are.
        Vehicle.ToggleExtra(0, VehicleToCopy.IsExtraOn(0))
        Vehicle.ToggleExtra(1, VehicleToCopy.IsExtraOn(1))
        Vehicle.ToggleExtra(2, VehicleToCopy.IsExtraOn(2))
        Vehicle.ToggleExtra(3, VehicleToCopy.IsExtraOn(3))
        Vehicle.ToggleExtra(4, VehicleToCopy.IsExtraOn(4))
        Vehicle.ToggleExtra(5, VehicleToCopy.IsExtraOn(5))
        Vehicle.ToggleExtra(6, VehicleToCopy.IsExtraOn(6))
        Vehicle.ToggleExtra(7, VehicleToCopy.IsExtraOn(7))
        Vehicle.ToggleExtra(8, VehicleToCopy.IsExtraOn(8))
        Vehicle.ToggleExtra(9, VehicleToCopy.IsExtraOn(9))
        Vehicle.ToggleExtra(10, VehicleToCopy.IsExtraOn(10))
        Vehicle.ToggleExtra(11, VehicleToCopy.IsExtraOn(11))
        Vehicle.ToggleExtra(12, VehicleToCopy.IsExtraOn(12))
        ' Plate text and plate style are copied separately.
        Vehicle.NumberPlate = VehicleToCopy.NumberPlate
        Vehicle.NumberPlateType = VehicleToCopy.NumberPlateType
        Vehicle.DirtLevel = VehicleToCopy.DirtLevel
        Vehicle.CanTiresBurst = VehicleToCopy.CanTiresBurst
        ' Repair runs last, after dirt level and all other properties have been copied.
        Vehicle.Repair()

    End Sub

    ''' <summary>
    ''' Replaces every filled slot's vehicle with a fresh copy and attaches it to the plane. Empty
    ''' slots (those whose field is Nothing) are skipped. The fifteen blocks are identical apart
    ''' from the slot number. Each one reads the vehicle's stored Z offset from the INI, so
    ''' different models sit at their own heights in the hold.
    ''' </summary>
    Public Shared Sub SpawnAll()
        ' A single local is reused across all blocks. Each block overwrites it before use, so
        ' nothing carries over from one slot to the next.
        Dim customVehicle As Vehicle = Nothing
        If Cargo.slot1V <> Nothing Then
            ' The copy is created at the world origin. Its position there only matters until
            ' AttachTo moves it to the slot offset.
            customVehicle = World.CreateVehicle(Cargo.slot1V.Model, Vector3.Zero)
            ' Copying must happen before the Delete on the next line, because CopyVehicle reads
            ' every property from the old vehicle.
            CopyVehicle(customVehicle, Cargo.slot1V)
            Cargo.slot1V.Delete()
            ' From here on the slot field points at the new vehicle, so later code works with the
            ' copy and not the deleted original.
            Cargo.slot1V = customVehicle
            Cargo.slot1V.EngineRunning = False
            Cargo.slot1V.IsPersistent = True
            ' The copy is persistent, has its engine off and is locked against entry, so it stays
            ' in place as cargo.
            Cargo.slot1V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
            ' Both menu items for the slot show the new vehicle's friendly name as their
            ' right-hand label.
            Cargo.slot1I.SetRightLabel(Cargo.slot1V.FriendlyName)
            Cargo.slot1I2.SetRightLabel(Cargo.slot1V.FriendlyName)

            ' The INI is reloaded for each slot, so a value just written by SaveVehicleCoords or
            ' by an earlier block is seen.
            Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

            Dim height As String = Cargo.Config.GetValue(Of String)("VEHCOORDS", Cargo.slot1V.Model.Hash.ToString, Nothing)
            ' A missing or blank entry is saved as 0.0 and then treated as "0.0", so that model
            ' attaches at the base Z of -4.0. Assigning the Double 0.0 through SetValue(Of String)
            ' stores its string form.
            If height = Nothing Then
                Cargo.Config.SetValue(Of String)("VEHCOORDS", Cargo.slot1V.Model.Hash.ToString, 0.0)
                Cargo.Config.Save()

                height = "0.0"
            End If

            ' Any "-" in the text selects subtraction, but Remove strips only the first character,
            ' so the minus must lead. For example, "-1.25" becomes "1.25", and
            ' UpdateSlot1ZCoords("-", 1.25) sets Z to -5.25. "0.75" takes the "+" path and gives Z
            ' -3.25. Convert.ToSingle follows the current culture's number format and throws on
            ' text that is not a number.
            If height.Contains("-") Then
                UpdateSlot1ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
            Else
                UpdateSlot1ZCoords("+", Convert.ToSingle(height))
            End If

            ' Must run after the Update call, because AttachTo reads the freshly built
            ' Cargo.slot1P. slot1R comes from elsewhere on Cargo. The anchor is the plane's
            ' "bodyshell" bone, the same point used by the proximity checks.
            AttachTo(Cargo.slot1V, Cargo.CargoPlane, Cargo.CargoPlane.GetBoneIndex("bodyshell"), Cargo.slot1P, Cargo.slot1R)
        End If

        ' Slot 2 repeats slot 1's steps with the slot2 fields. A stored "0.5" gives offset (1.6,
        ' 18.4, -3.5).
        If Cargo.slot2V <> Nothing Then
            customVehicle = World.CreateVehicle(Cargo.slot2V.Model, Vector3.Zero)
            CopyVehicle(customVehicle, Cargo.slot2V)
            Cargo.slot2V.Delete()
            Cargo.slot2V = customVehicle
            Cargo.slot2V.EngineRunning = False
            Cargo.slot2V.IsPersistent = True
            Cargo.slot2V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
            Cargo.slot2I.SetRightLabel(Cargo.slot2V.FriendlyName)
            Cargo.slot2I2.SetRightLabel(Cargo.slot2V.FriendlyName)

            ' Each block reloads the shared Config itself rather than reusing the previous block's
            ' copy.
            Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

            Dim height As String = Cargo.Config.GetValue(Of String)("VEHCOORDS", Cargo.slot2V.Model.Hash.ToString, Nothing)
            If height = Nothing Then
                Cargo.Config.SetValue(Of String)("VEHCOORDS", Cargo.slot2V.Model.Hash.ToString, 0.0)
                Cargo.Config.Save()

                height = "0.0"
            End If

            If height.Contains("-") Then
                UpdateSlot2ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
            Else
                UpdateSlot2ZCoords("+", Convert.ToSingle(height))
            End If

            AttachTo(Cargo.slot2V, Cargo.CargoPlane, Cargo.CargoPlane.GetBoneIndex("bodyshell"), Cargo.slot2P, Cargo.slot2R)
        End If

        ' Slot 3 follows the same sequence. A stored "-0.5" gives Z -4.5 at (1.6, 12.4).
        If Cargo.slot3V <> Nothing Then
            customVehicle = World.CreateVehicle(Cargo.slot3V.Model, Vector3.Zero)
            CopyVehicle(customVehicle, Cargo.slot3V)
            Cargo.slot3V.Delete()
            Cargo.slot3V = customVehicle
            Cargo.slot3V.EngineRunning = False
            Cargo.slot3V.IsPersistent = True
            Cargo.slot3V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
            Cargo.slot3I.SetRightLabel(Cargo.slot3V.FriendlyName)
            Cargo.slot3I2.SetRightLabel(Cargo.slot3V.FriendlyName)

            Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

            Dim height As String = Cargo.Config.GetValue(Of String)("VEHCOORDS", Cargo.slot3V.Model.Hash.ToString, Nothing)
            If height = Nothing Then
                Cargo.Config.SetValue(Of String)("VEHCOORDS", Cargo.slot3V.Model.Hash.ToString, 0.0)
                Cargo.Config.Save()

                height = "0.0"
            End If

            If height.Contains("-") Then
                UpdateSlot3ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
            Else
                UpdateSlot3ZCoords("+", Convert.ToSingle(height))
            End If

            AttachTo(Cargo.slot3V, Cargo.CargoPlane, Cargo.CargoPlane.GetBoneIndex("bodyshell"), Cargo.slot3P, Cargo.slot3R)
        End If

        ' Slot 4 keys its height on slot4V's model hash. Two slots holding the same model share
        ' one entry and so get the same Z.
        If Cargo.slot4V <> Nothing Then
            customVehicle = World.CreateVehicle(Cargo.slot4V.Model, Vector3.Zero)
            CopyVehicle(customVehicle, Cargo.slot4V)
            Cargo.slot4V.Delete()
            Cargo.slot4V = customVehicle
            Cargo.slot4V.EngineRunning = False
            Cargo.slot4V.IsPersistent = True
            Cargo.slot4V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
            Cargo.slot4I.SetRightLabel(Cargo.slot4V.FriendlyName)
            Cargo.slot4I2.SetRightLabel(Cargo.slot4V.FriendlyName)
            Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

            Dim height As String = Cargo.Config.GetValue(Of String)("VEHCOORDS", Cargo.slot4V.Model.Hash.ToString, Nothing)
            If height = Nothing Then
                Cargo.Config.SetValue(Of String)("VEHCOORDS", Cargo.slot4V.Model.Hash.ToString, 0.0)
                Cargo.Config.Save()

                height = "0.0"
            End If

            If height.Contains("-") Then
                UpdateSlot4ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
            Else
                UpdateSlot4ZCoords("+", Convert.ToSingle(height))
            End If

            AttachTo(Cargo.slot4V, Cargo.CargoPlane, Cargo.CargoPlane.GetBoneIndex("bodyshell"), Cargo.slot4P, Cargo.slot4R)
        End If

        ' Slot 5 uses the same steps. A missing entry writes 0.0, giving (1.6, 0.4, -4.0).
        If Cargo.slot5V <> Nothing Then
            customVehicle = World.CreateVehicle(Cargo.slot5V.Model, Vector3.Zero)
            CopyVehicle(customVehicle, Cargo.slot5V)
            Cargo.slot5V.Delete()
            Cargo.slot5V = customVehicle
            Cargo.slot5V.EngineRunning = False
            Cargo.slot5V.IsPersistent = True
            Cargo.slot5V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
            Cargo.slot5I.SetRightLabel(Cargo.slot5V.FriendlyName)
            Cargo.slot5I2.SetRightLabel(Cargo.slot5V.FriendlyName)
            Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

            Dim height As String = Cargo.Config.GetValue(Of String)("VEHCOORDS", Cargo.slot5V.Model.Hash.ToString, Nothing)
            If height = Nothing Then
                Cargo.Config.SetValue(Of String)("VEHCOORDS", Cargo.slot5V.Model.Hash.ToString, 0.0)
                Cargo.Config.Save()

                height = "0.0"
            End If

            If height.Contains("-") Then
                UpdateSlot5ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
            Else
                UpdateSlot5ZCoords("+", Convert.ToSingle(height))
            End If

            AttachTo(Cargo.slot5V, Cargo.CargoPlane, Cargo.CargoPlane.GetBoneIndex("bodyshell"), Cargo.slot5P, Cargo.slot5R)
        End If

        ' Slot 6 is the first slot in the X 1.6 row whose offset lies behind the bone along Y.
        If Cargo.slot6V <> Nothing Then
            customVehicle = World.CreateVehicle(Cargo.slot6V.Model, Vector3.Zero)
            CopyVehicle(customVehicle, Cargo.slot6V)
            Cargo.slot6V.Delete()
            Cargo.slot6V = customVehicle
            Cargo.slot6V.EngineRunning = False
            Cargo.slot6V.IsPersistent = True
            Cargo.slot6V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
            Cargo.slot6I.SetRightLabel(Cargo.slot6V.FriendlyName)
            Cargo.slot6I2.SetRightLabel(Cargo.slot6V.FriendlyName)

            Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

            Dim height As String = Cargo.Config.GetValue(Of String)("VEHCOORDS", Cargo.slot6V.Model.Hash.ToString, Nothing)
            If height = Nothing Then
                Cargo.Config.SetValue(Of String)("VEHCOORDS", Cargo.slot6V.Model.Hash.ToString, 0.0)
                Cargo.Config.Save()

                height = "0.0"
            End If

            If height.Contains("-") Then
                UpdateSlot6ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
            Else
                UpdateSlot6ZCoords("+", Convert.ToSingle(height))
            End If

            AttachTo(Cargo.slot6V, Cargo.CargoPlane, Cargo.CargoPlane.GetBoneIndex("bodyshell"), Cargo.slot6P, Cargo.slot6R)
        End If

        ' Slot 7 calls UpdateSLOT7ZCoords, which sets slot7P before the attach below reads it.
        If Cargo.slot7V <> Nothing Then
            customVehicle = World.CreateVehicle(Cargo.slot7V.Model, Vector3.Zero)
            CopyVehicle(customVehicle, Cargo.slot7V)
            Cargo.slot7V.Delete()
            Cargo.slot7V = customVehicle
            Cargo.slot7V.EngineRunning = False
            Cargo.slot7V.IsPersistent = True
            Cargo.slot7V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
            Cargo.slot7I.SetRightLabel(Cargo.slot7V.FriendlyName)
            Cargo.slot7I2.SetRightLabel(Cargo.slot7V.FriendlyName)

            Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

            Dim height As String = Cargo.Config.GetValue(Of String)("VEHCOORDS", Cargo.slot7V.Model.Hash.ToString, Nothing)
            If height = Nothing Then
                Cargo.Config.SetValue(Of String)("VEHCOORDS", Cargo.slot7V.Model.Hash.ToString, 0.0)
                Cargo.Config.Save()

                height = "0.0"
            End If

            If height.Contains("-") Then
                UpdateSLOT7ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
            Else
                UpdateSLOT7ZCoords("+", Convert.ToSingle(height))
            End If

            AttachTo(Cargo.slot7V, Cargo.CargoPlane, Cargo.CargoPlane.GetBoneIndex("bodyshell"), Cargo.slot7P, Cargo.slot7R)
        End If

        ' Slot 8 finishes the X 1.6 row at Y -17.5.
        If Cargo.slot8V <> Nothing Then
            customVehicle = World.CreateVehicle(Cargo.slot8V.Model, Vector3.Zero)
            CopyVehicle(customVehicle, Cargo.slot8V)
            Cargo.slot8V.Delete()
            Cargo.slot8V = customVehicle
            Cargo.slot8V.EngineRunning = False
            Cargo.slot8V.IsPersistent = True
            Cargo.slot8V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
            Cargo.slot8I.SetRightLabel(Cargo.slot8V.FriendlyName)
            Cargo.slot8I2.SetRightLabel(Cargo.slot8V.FriendlyName)

            Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

            Dim height As String = Cargo.Config.GetValue(Of String)("VEHCOORDS", Cargo.slot8V.Model.Hash.ToString, Nothing)
            If height = Nothing Then
                Cargo.Config.SetValue(Of String)("VEHCOORDS", Cargo.slot8V.Model.Hash.ToString, 0.0)
                Cargo.Config.Save()

                height = "0.0"
            End If

            If height.Contains("-") Then
                UpdateSLOT8ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
            Else
                UpdateSLOT8ZCoords("+", Convert.ToSingle(height))
            End If

            AttachTo(Cargo.slot8V, Cargo.CargoPlane, Cargo.CargoPlane.GetBoneIndex("bodyshell"), Cargo.slot8P, Cargo.slot8R)
        End If

        ' Slot 9 starts the X -1.6 row. From here to slot 15 only the fields and Update routine
        ' change.
        If Cargo.slot9V <> Nothing Then
            customVehicle = World.CreateVehicle(Cargo.slot9V.Model, Vector3.Zero)
            CopyVehicle(customVehicle, Cargo.slot9V)
            Cargo.slot9V.Delete()
            Cargo.slot9V = customVehicle
            Cargo.slot9V.EngineRunning = False
            Cargo.slot9V.IsPersistent = True
            Cargo.slot9V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
            Cargo.slot9I.SetRightLabel(Cargo.slot9V.FriendlyName)
            Cargo.slot9I2.SetRightLabel(Cargo.slot9V.FriendlyName)

            Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

            Dim height As String = Cargo.Config.GetValue(Of String)("VEHCOORDS", Cargo.slot9V.Model.Hash.ToString, Nothing)
            If height = Nothing Then
                Cargo.Config.SetValue(Of String)("VEHCOORDS", Cargo.slot9V.Model.Hash.ToString, 0.0)
                Cargo.Config.Save()

                height = "0.0"
            End If

            If height.Contains("-") Then
                UpdateSLOT9ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
            Else
                UpdateSLOT9ZCoords("+", Convert.ToSingle(height))
            End If

            AttachTo(Cargo.slot9V, Cargo.CargoPlane, Cargo.CargoPlane.GetBoneIndex("bodyshell"), Cargo.slot9P, Cargo.slot9R)
        End If

        ' Slot 10 mirrors slot 3's position across X.
        If Cargo.slot10V <> Nothing Then
            customVehicle = World.CreateVehicle(Cargo.slot10V.Model, Vector3.Zero)
            CopyVehicle(customVehicle, Cargo.slot10V)
            Cargo.slot10V.Delete()
            Cargo.slot10V = customVehicle
            Cargo.slot10V.EngineRunning = False
            Cargo.slot10V.IsPersistent = True
            Cargo.slot10V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
            Cargo.slot10I.SetRightLabel(Cargo.slot10V.FriendlyName)
            Cargo.slot10I2.SetRightLabel(Cargo.slot10V.FriendlyName)

            Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

            Dim height As String = Cargo.Config.GetValue(Of String)("VEHCOORDS", Cargo.slot10V.Model.Hash.ToString, Nothing)
            If height = Nothing Then
                Cargo.Config.SetValue(Of String)("VEHCOORDS", Cargo.slot10V.Model.Hash.ToString, 0.0)
                Cargo.Config.Save()

                height = "0.0"
            End If

            If height.Contains("-") Then
                UpdateSLOT10ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
            Else
                UpdateSLOT10ZCoords("+", Convert.ToSingle(height))
            End If

            AttachTo(Cargo.slot10V, Cargo.CargoPlane, Cargo.CargoPlane.GetBoneIndex("bodyshell"), Cargo.slot10P, Cargo.slot10R)
        End If

        ' Slot 11 mirrors slot 4. A stored "2" gives (-1.6, 6.4, -2.0).
        If Cargo.slot11V <> Nothing Then
            customVehicle = World.CreateVehicle(Cargo.slot11V.Model, Vector3.Zero)
            CopyVehicle(customVehicle, Cargo.slot11V)
            Cargo.slot11V.Delete()
            Cargo.slot11V = customVehicle
            Cargo.slot11V.EngineRunning = False
            Cargo.slot11V.IsPersistent = True
            Cargo.slot11V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
            Cargo.slot11I.SetRightLabel(Cargo.slot11V.FriendlyName)
            Cargo.slot11I2.SetRightLabel(Cargo.slot11V.FriendlyName)

            Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

            Dim height As String = Cargo.Config.GetValue(Of String)("VEHCOORDS", Cargo.slot11V.Model.Hash.ToString, Nothing)
            If height = Nothing Then
                Cargo.Config.SetValue(Of String)("VEHCOORDS", Cargo.slot11V.Model.Hash.ToString, 0.0)
                Cargo.Config.Save()

                height = "0.0"
            End If

            If height.Contains("-") Then
                UpdateSLOT11ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
            Else
                UpdateSLOT11ZCoords("+", Convert.ToSingle(height))
            End If

            AttachTo(Cargo.slot11V, Cargo.CargoPlane, Cargo.CargoPlane.GetBoneIndex("bodyshell"), Cargo.slot11P, Cargo.slot11R)
        End If

        ' Slot 12 mirrors slot 5 at Y 0.4.
        If Cargo.slot12V <> Nothing Then
            customVehicle = World.CreateVehicle(Cargo.slot12V.Model, Vector3.Zero)
            CopyVehicle(customVehicle, Cargo.slot12V)
            Cargo.slot12V.Delete()
            Cargo.slot12V = customVehicle
            Cargo.slot12V.EngineRunning = False
            Cargo.slot12V.IsPersistent = True
            Cargo.slot12V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
            Cargo.slot12I.SetRightLabel(Cargo.slot12V.FriendlyName)
            Cargo.slot12I2.SetRightLabel(Cargo.slot12V.FriendlyName)

            Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

            Dim height As String = Cargo.Config.GetValue(Of String)("VEHCOORDS", Cargo.slot12V.Model.Hash.ToString, Nothing)
            If height = Nothing Then
                Cargo.Config.SetValue(Of String)("VEHCOORDS", Cargo.slot12V.Model.Hash.ToString, 0.0)
                Cargo.Config.Save()

                height = "0.0"
            End If

            If height.Contains("-") Then
                UpdateSLOT12ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
            Else
                UpdateSLOT12ZCoords("+", Convert.ToSingle(height))
            End If

            AttachTo(Cargo.slot12V, Cargo.CargoPlane, Cargo.CargoPlane.GetBoneIndex("bodyshell"), Cargo.slot12P, Cargo.slot12R)
        End If

        ' Slot 13 mirrors slot 6 at Y -5.6.
        If Cargo.slot13V <> Nothing Then
            customVehicle = World.CreateVehicle(Cargo.slot13V.Model, Vector3.Zero)
            CopyVehicle(customVehicle, Cargo.slot13V)
            Cargo.slot13V.Delete()
            Cargo.slot13V = customVehicle
            Cargo.slot13V.EngineRunning = False
            Cargo.slot13V.IsPersistent = True
            Cargo.slot13V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
            Cargo.slot13I.SetRightLabel(Cargo.slot13V.FriendlyName)
            Cargo.slot13I2.SetRightLabel(Cargo.slot13V.FriendlyName)

            Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

            Dim height As String = Cargo.Config.GetValue(Of String)("VEHCOORDS", Cargo.slot13V.Model.Hash.ToString, Nothing)
            If height = Nothing Then
                Cargo.Config.SetValue(Of String)("VEHCOORDS", Cargo.slot13V.Model.Hash.ToString, 0.0)
                Cargo.Config.Save()

                height = "0.0"
            End If

            If height.Contains("-") Then
                UpdateSLOT13ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
            Else
                UpdateSLOT13ZCoords("+", Convert.ToSingle(height))
            End If

            AttachTo(Cargo.slot13V, Cargo.CargoPlane, Cargo.CargoPlane.GetBoneIndex("bodyshell"), Cargo.slot13P, Cargo.slot13R)
        End If

        ' Slot 14 mirrors slot 7 at Y -11.6.
        If Cargo.slot14V <> Nothing Then
            customVehicle = World.CreateVehicle(Cargo.slot14V.Model, Vector3.Zero)
            CopyVehicle(customVehicle, Cargo.slot14V)
            Cargo.slot14V.Delete()
            Cargo.slot14V = customVehicle
            Cargo.slot14V.EngineRunning = False
            Cargo.slot14V.IsPersistent = True
            Cargo.slot14V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
            Cargo.slot14I.SetRightLabel(Cargo.slot14V.FriendlyName)
            Cargo.slot14I2.SetRightLabel(Cargo.slot14V.FriendlyName)

            Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

            Dim height As String = Cargo.Config.GetValue(Of String)("VEHCOORDS", Cargo.slot14V.Model.Hash.ToString, Nothing)
            If height = Nothing Then
                Cargo.Config.SetValue(Of String)("VEHCOORDS", Cargo.slot14V.Model.Hash.ToString, 0.0)
                Cargo.Config.Save()

                height = "0.0"
            End If

            If height.Contains("-") Then
                UpdateSLOT14ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
            Else
                UpdateSLOT14ZCoords("+", Convert.ToSingle(height))
            End If

            AttachTo(Cargo.slot14V, Cargo.CargoPlane, Cargo.CargoPlane.GetBoneIndex("bodyshell"), Cargo.slot14P, Cargo.slot14R)
        End If

        ' Slot 15 is the last block. It attaches at (-1.6, -17.5, -4.0 ± stored value), the
        ' rearmost position in the second row.
        If Cargo.slot15V <> Nothing Then
            customVehicle = World.CreateVehicle(Cargo.slot15V.Model, Vector3.Zero)
            CopyVehicle(customVehicle, Cargo.slot15V)
            Cargo.slot15V.Delete()
            Cargo.slot15V = customVehicle
            Cargo.slot15V.EngineRunning = False
            Cargo.slot15V.IsPersistent = True
            Cargo.slot15V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
            Cargo.slot15I.SetRightLabel(Cargo.slot15V.FriendlyName)
            Cargo.slot15I2.SetRightLabel(Cargo.slot15V.FriendlyName)

            Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

            Dim height As String = Cargo.Config.GetValue(Of String)("VEHCOORDS", Cargo.slot15V.Model.Hash.ToString, Nothing)
            If height = Nothing Then
                Cargo.Config.SetValue(Of String)("VEHCOORDS", Cargo.slot15V.Model.Hash.ToString, 0.0)
                Cargo.Config.Save()

                height = "0.0"
            End If

            If height.Contains("-") Then
                UpdateSLOT15ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
            Else
                UpdateSLOT15ZCoords("+", Convert.ToSingle(height))
            End If

            ' Once this final attach is done, every filled slot holds a fresh, locked vehicle
            ' fixed to the plane's "bodyshell" bone.
            AttachTo(Cargo.slot15V, Cargo.CargoPlane, Cargo.CargoPlane.GetBoneIndex("bodyshell"), Cargo.slot15P, Cargo.slot15R)
        End If


    End Sub
End Class

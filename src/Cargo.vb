' Runs a script that spawns and manages one cargo plane and lets the player park up to fifteen
' vehicles inside it by attaching them to the plane's "bodyshell" bone. All state sits in Shared
' fields: the plane and autopilot ped handles, plus four fields per slot (an attach-menu item, a
' position offset, a rotation offset and the vehicle handle) and a twin item in the detach menu.
' The constructor builds three NativeUI menus in one pool. OnTick processes those menus, adopts
' and tracks the plane, replaces the normal exit from the plane and frees the slots when the plane
' dies. ItemSelectHandler carries out every menu action, and OnAbort deletes the plane, the slot
' vehicles and the pilot when the script stops. A slot counts as occupied whenever its right label
' is anything other than "Empty", and the code always sets a slot's two labels together.
Imports GTA
Imports GTA.Native
Imports GTA.Math
Imports INMNativeUI

''' <summary>
''' Inherits Script so the runtime drives OnTick, OnKeyDown and OnAbort through the Handles clauses
''' on MyBase events. Every field is Shared, so all instances of the class would see a single copy
''' of the plane, slots and menus.
''' </summary>
Public Class Cargo : Inherits Script
    ''' <summary>
    ''' Loaded once when the type initialises. The CONTROL section supplies the menu toggle keys,
    ''' read on every tick and key press. Each attach branch reassigns this field by reloading the
    ''' file, so later reads see the file as it was at the last attach.
    ''' </summary>
    Public Shared Config As ScriptSettings = ScriptSettings.Load("scripts\CargoPlaneMod.ini")

    ''' <summary>
    ''' Written every tick from Helper.GetGroundDistance, but only while the player is in a vehicle
    ''' and CargoPlane is set; between those ticks it keeps its last value.
    ''' </summary>
    Public Shared GroundHeight As Single
    ''' <summary>
    ''' Reassigned at the top of every tick and read by every handler, so it always holds the
    ''' player's ped as of the latest tick.
    ''' </summary>
    Public Shared PlayerChar As Ped
    ''' <summary>
    ''' Stays Nothing until a spawn item creates a plane or OnTick adopts the player's last vehicle
    ''' after Helper.IsThisCargoPlane returns True. Most actions check Helper.IsCargoPlaneExist
    ''' before they touch it.
    ''' </summary>
    Public Shared CargoPlane As Vehicle
    Public Shared MainMenu As UIMenu
    Public Shared AttachMenu As UIMenu
    Public Shared DetachMenu As UIMenu
    Public Shared _MenuPool As MenuPool
    ''' <summary>
    ''' Holds the invisible, invincible ped that the autopilot items put in the driver seat. Each
    ''' autopilot selection deletes any previous ped before creating a new one, so at most one is
    ''' created at a time.
    ''' </summary>
    Public Shared Pilot As Ped
    ''' <summary>
    ''' Player-to-plane distance as measured on the most recent tick while the plane existed. The
    ''' warp and cockpit items allow the action only when this is 100 or less, so a value of 120
    ''' shows "Too far away from Cargo Plane".
    ''' </summary>
    Public Shared Distance As Single
    ''' <summary>
    ''' Filled with one model, built from the string "cargoplane" through Model's implicit
    ''' conversion, in the constructor.
    ''' </summary>
    Public Shared CPModels As New List(Of Model)
    ''' <summary>
    ''' Whitelist checked against the player's vehicle class before an attach; it lists 19 classes.
    ''' A vehicle of any other class, for example Planes, Boats or Trains, never enters the attach
    ''' branch, and selecting a slot then only fades the screen out and back in.
    ''' </summary>
    Public Shared AllowClass As List(Of VehicleClass) = New List(Of VehicleClass) From {VehicleClass.Compacts, VehicleClass.Coupes, VehicleClass.Muscle, VehicleClass.OffRoad, VehicleClass.Sedans, VehicleClass.Sports, VehicleClass.SportsClassics, VehicleClass.Super, VehicleClass.SUVs, VehicleClass.Vans, VehicleClass.Commercial, VehicleClass.Cycles, VehicleClass.Emergency, VehicleClass.Helicopters, VehicleClass.Industrial, VehicleClass.Military, VehicleClass.Motorcycles, VehicleClass.Service, VehicleClass.Utility}
    'VEHICLES SLOTS
    Public Shared slot1I As UIMenuItem = New UIMenuItem("Slot 1")
    ''' <summary>
    ''' Offset from the "bodyshell" bone passed to Helper.AttachTo for slot 1. Every slot starts at
    ''' the origin. Right before each attach, Helper.UpdateSLOT1ZCoords is called with a sign and
    ''' magnitude taken from the INI height for the vehicle's model.
    ''' </summary>
    Public Shared slot1P As Vector3 = New Vector3(0.0F, 0.0F, 0.0F) 'Position
    ''' <summary>
    ''' Rotation passed to Helper.AttachTo, so an attached vehicle is turned 180 degrees about Z
    ''' relative to the bone.
    ''' </summary>
    Public Shared slot1R As Vector3 = New Vector3(0.0F, 0.0F, 180.0F) 'Roate
    ''' <summary>
    ''' Set when a vehicle is attached to slot 1 and read by the detach paths, the death handling in
    ''' OnTick and OnAbort. The detach paths never reset it to Nothing, so occupancy is judged from
    ''' the menu labels and not from this field.
    ''' </summary>
    Public Shared slot1V As Vehicle = Nothing 'Vehicle Handle
    ''' <summary>
    ''' Slots 2 to 15 repeat slot 1's four fields with the same starting values; only the number in
    ''' each name differs.
    ''' </summary>
    Public Shared slot2I As UIMenuItem = New UIMenuItem("Slot 2")
    Public Shared slot2P As Vector3 = New Vector3(0.0F, 0.0F, 0.0F) 'Position
    Public Shared slot2R As Vector3 = New Vector3(0.0F, 0.0F, 180.0F) 'Roate
    Public Shared slot2V As Vehicle = Nothing 'Vehicle Handle
    Public Shared slot3I As UIMenuItem = New UIMenuItem("Slot 3")
    Public Shared slot3P As Vector3 = New Vector3(0.0F, 0.0F, 0.0F) 'Position
    Public Shared slot3R As Vector3 = New Vector3(0.0F, 0.0F, 180.0F) 'Roate
    Public Shared slot3V As Vehicle = Nothing 'Vehicle Handle
    Public Shared slot4I As UIMenuItem = New UIMenuItem("Slot 4")
    Public Shared slot4P As Vector3 = New Vector3(0.0F, 0.0F, 0.0F) 'Position
    Public Shared slot4R As Vector3 = New Vector3(0.0F, 0.0F, 180.0F) 'Roate
    Public Shared slot4V As Vehicle = Nothing 'Vehicle Handle
    Public Shared slot5I As UIMenuItem = New UIMenuItem("Slot 5")
    Public Shared slot5P As Vector3 = New Vector3(0.0F, 0.0F, 0.0F) 'Position
    Public Shared slot5R As Vector3 = New Vector3(0.0F, 0.0F, 180.0F) 'Roate
    Public Shared slot5V As Vehicle = Nothing 'Vehicle Handle
    Public Shared slot6I As UIMenuItem = New UIMenuItem("Slot 6")
    Public Shared slot6P As Vector3 = New Vector3(0.0F, 0.0F, 0.0F) 'Position
    Public Shared slot6R As Vector3 = New Vector3(0.0F, 0.0F, 180.0F) 'Roate
    Public Shared slot6V As Vehicle = Nothing 'Vehicle Handle
    Public Shared slot7I As UIMenuItem = New UIMenuItem("Slot 7")
    Public Shared slot7P As Vector3 = New Vector3(0.0F, 0.0F, 0.0F) 'Position
    Public Shared slot7R As Vector3 = New Vector3(0.0F, 0.0F, 180.0F) 'Roate
    Public Shared slot7V As Vehicle = Nothing 'Vehicle Handle
    Public Shared slot8I As UIMenuItem = New UIMenuItem("Slot 8")
    Public Shared slot8P As Vector3 = New Vector3(0.0F, 0.0F, 0.0F) 'Position
    Public Shared slot8R As Vector3 = New Vector3(0.0F, 0.0F, 180.0F) 'Roate
    Public Shared slot8V As Vehicle = Nothing 'Vehicle Handle
    Public Shared slot9I As UIMenuItem = New UIMenuItem("Slot 9")
    Public Shared slot9P As Vector3 = New Vector3(0.0F, 0.0F, 0.0F) 'Position
    Public Shared slot9R As Vector3 = New Vector3(0.0F, 0.0F, 180.0F) 'Roate
    Public Shared slot9V As Vehicle = Nothing 'Vehicle Handle
    Public Shared slot10I As UIMenuItem = New UIMenuItem("Slot 10")
    Public Shared slot10P As Vector3 = New Vector3(0.0F, 0.0F, 0.0F) 'Position
    Public Shared slot10R As Vector3 = New Vector3(0.0F, 0.0F, 180.0F) 'Roate
    Public Shared slot10V As Vehicle = Nothing 'Vehicle Handle
    Public Shared slot11I As UIMenuItem = New UIMenuItem("Slot 11")
    Public Shared slot11P As Vector3 = New Vector3(0.0F, 0.0F, 0.0F) 'Position
    Public Shared slot11R As Vector3 = New Vector3(0.0F, 0.0F, 180.0F) 'Roate
    Public Shared slot11V As Vehicle = Nothing 'Vehicle Handle
    Public Shared slot12I As UIMenuItem = New UIMenuItem("Slot 12")
    Public Shared slot12P As Vector3 = New Vector3(0.0F, 0.0F, 0.0F) 'Position
    Public Shared slot12R As Vector3 = New Vector3(0.0F, 0.0F, 180.0F) 'Roate
    Public Shared slot12V As Vehicle = Nothing 'Vehicle Handle
    Public Shared slot13I As UIMenuItem = New UIMenuItem("Slot 13")
    Public Shared slot13P As Vector3 = New Vector3(0.0F, 0.0F, 0.0F) 'Position
    Public Shared slot13R As Vector3 = New Vector3(0.0F, 0.0F, 180.0F) 'Roate
    Public Shared slot13V As Vehicle = Nothing 'Vehicle Handle
    Public Shared slot14I As UIMenuItem = New UIMenuItem("Slot 14")
    Public Shared slot14P As Vector3 = New Vector3(0.0F, 0.0F, 0.0F) 'Position
    Public Shared slot14R As Vector3 = New Vector3(0.0F, 0.0F, 180.0F) 'Roate
    Public Shared slot14V As Vehicle = Nothing 'Vehicle Handle
    Public Shared slot15I As UIMenuItem = New UIMenuItem("Slot 15")
    Public Shared slot15P As Vector3 = New Vector3(0.0F, 0.0F, 0.0F) 'Position
    Public Shared slot15R As Vector3 = New Vector3(0.0F, 0.0F, 180.0F) 'Roate
    Public Shared slot15V As Vehicle = Nothing 'Vehicle Handle

    ''' <summary>
    ''' Twin items shown in the detach menu, one per slot with the same "Slot n" text. They are
    ''' separate objects, so ItemSelectHandler can tell by reference whether the attach or the
    ''' detach menu was used. Every change to a slot's label updates both the slotNI and slotNI2
    ''' items.
    ''' </summary>
    Public Shared slot1I2 As UIMenuItem = New UIMenuItem("Slot 1")
    Public Shared slot2I2 As UIMenuItem = New UIMenuItem("Slot 2")
    Public Shared slot3I2 As UIMenuItem = New UIMenuItem("Slot 3")
    Public Shared slot4I2 As UIMenuItem = New UIMenuItem("Slot 4")
    Public Shared slot5I2 As UIMenuItem = New UIMenuItem("Slot 5")
    Public Shared slot6I2 As UIMenuItem = New UIMenuItem("Slot 6")
    Public Shared slot7I2 As UIMenuItem = New UIMenuItem("Slot 7")
    Public Shared slot8I2 As UIMenuItem = New UIMenuItem("Slot 8")
    Public Shared slot9I2 As UIMenuItem = New UIMenuItem("Slot 9")
    Public Shared slot10I2 As UIMenuItem = New UIMenuItem("Slot 10")
    Public Shared slot11I2 As UIMenuItem = New UIMenuItem("Slot 11")
    Public Shared slot12I2 As UIMenuItem = New UIMenuItem("Slot 12")
    Public Shared slot13I2 As UIMenuItem = New UIMenuItem("Slot 13")
    Public Shared slot14I2 As UIMenuItem = New UIMenuItem("Slot 14")
    Public Shared slot15I2 As UIMenuItem = New UIMenuItem("Slot 15")
    'MAIN MENU ITEMS
    Public Shared itemNose As UIMenuItem = New UIMenuItem("Open/Close Nose", "Open the front Nose of the Cargo Plane, which can be raised above the cockpit for loading.")
    ''' <summary>
    ''' Toggles the plane's BackLeftDoor, which OnTick also marks unbreakable on an adopted plane.
    ''' </summary>
    Public Shared itemRamp As UIMenuItem = New UIMenuItem("Release/Raise Ramp", "Release the Ramp behind the Cargo Plane, so can drive into the Cargo Plane.")
    ''' <summary>
    ''' Calls Repair on the plane if one exists; otherwise it shows "Cargo Plane Not Found!".
    ''' </summary>
    Public Shared itemRepair As UIMenuItem = New UIMenuItem("Repair Cargo Plane")
    ''' <summary>
    ''' Bound to AttachMenu in CreateCargoMenu. ItemSelectHandler has no branch for this item.
    ''' </summary>
    Public Shared itemAttach As UIMenuItem = New UIMenuItem("Attach/Detach Vehicle", "Attach the vehicle to the Cargo Plane to avoid them crash to each other while the Cargo Plane making sharp turns.")
    ''' <summary>
    ''' Bound to DetachMenu in CreateDetachMenu. ItemSelectHandler has no branch for it either.
    ''' </summary>
    Public Shared itemDetach As UIMenuItem = New UIMenuItem("Detach Vehicle Only", "Only Detach vehicle, Player's Position un-change.")
    ''' <summary>
    ''' Added only to DetachMenu, as its last entry after the fifteen slot twins.
    ''' </summary>
    Public Shared itemDetachAll As UIMenuItem = New UIMenuItem("Detach All Vehicle")
    ''' <summary>
    ''' Puts the player in the driver seat and deletes any autopilot ped first. The player must be
    ''' within 100 units of the plane.
    ''' </summary>
    Public Shared itemWarp As UIMenuItem = New UIMenuItem("Enter Cockpit As Pilot")
    ''' <summary>
    ''' Puts the player in the passenger seat and leaves any autopilot ped in place. It uses the
    ''' same 100-unit rule.
    ''' </summary>
    Public Shared itemWarp2 As UIMenuItem = New UIMenuItem("Enter Cockpit As Co-pilot")
    ''' <summary>
    ''' Moves the player to the plane's "ladder" bone coordinate without a seat. It uses the same
    ''' 100-unit rule.
    ''' </summary>
    Public Shared itemCockpit As UIMenuItem = New UIMenuItem("Enter Cockpit", "Climb up to Cockpit area and walk around.")
    ''' <summary>
    ''' Needs a plane, an active waypoint and a plane at least 50 units above ground. It passes 40
    ''' to Helper.TaskFlyPlane, where the low-speed item passes 5.
    ''' </summary>
    Public Shared itemAutoPilot As UIMenuItem = New UIMenuItem("Full Speed Autopilot", "Turn into Automatic mode. Don't switch to Autopilot when you're on the ground.")
    Public Shared itemAutoPilotSlow As UIMenuItem = New UIMenuItem("Low Speed Autopilot", "Slow Automatic mode, If you want to drive out from Cargo Hold!")
    ''' <summary>
    ''' Deletes any plane already in CargoPlane before creating a new one at the player's position.
    ''' </summary>
    Public Shared itemSpawn As UIMenuItem = New UIMenuItem("Spawn a Cargo Plane", "Spawn a Cargo Plane, make sure you have enough space in this area.")
    ''' <summary>
    ''' Does the same as itemSpawn, then calls Helper.SpawnAll.
    ''' </summary>
    Public Shared itemSpawnAll As UIMenuItem = New UIMenuItem("Re-Spawn the Last Cargo Plane", "Spawn a Cargo Plane with Vehicles from the Last Flight.")


    Public Shared T As Timer = New Timer(1500)

    ''' <summary>
    ''' The order of the three builder calls matters. CreateCargoMenu and CreateDetachMenu bind
    ''' their menus to items of MainMenu, so MainMenu must exist before they run.
    ''' </summary>
    Sub New()
        ' Seeded here and refreshed again on every tick.
        PlayerChar = Game.Player.Character
        _MenuPool = New MenuPool()
        ' Starts with no plane, so the first itemSpawn takes the branch that creates a plane
        ' without deleting one.
        CargoPlane = Nothing
        CPModels.Add("cargoplane")
        CreateMainMenu()
        CreateCargoMenu()
        CreateDetachMenu()
    End Sub

    ''' <summary>
    ''' Builds the root menu and registers it with the pool. The item order here is the order shown
    ''' on screen, from spawning at the top to the attach and detach submenu entries at the bottom.
    ''' </summary>
    Public Sub CreateMainMenu()
        'MAIN MENU
        MainMenu = New UIMenu("", "CARGO PLANE MOD", New Point(0, -107))
        ' The banner is replaced by a rectangle whose ARGB alpha is 0, so it draws nothing. The
        ' menu is also created with a Point(0, -107) offset.
        Dim Rectangle = New UIResRectangle()
        Rectangle.Color = Color.FromArgb(0, 0, 0, 0)
        MainMenu.SetBannerType(Rectangle)
        ' Only menus added to _MenuPool are drawn and given input by ProcessMenus in OnTick.
        _MenuPool.Add(MainMenu)

        MainMenu.AddItem(itemSpawn)
        MainMenu.AddItem(itemSpawnAll)
        MainMenu.AddItem(itemNose)
        MainMenu.AddItem(itemRamp)
        MainMenu.AddItem(itemRepair)
        MainMenu.AddItem(itemWarp)
        MainMenu.AddItem(itemWarp2)
        MainMenu.AddItem(itemCockpit)
        MainMenu.AddItem(itemAutoPilot)
        MainMenu.AddItem(itemAutoPilotSlow)
        MainMenu.AddItem(itemAttach)
        MainMenu.AddItem(itemDetach)
        ' Resets the highlighted entry to the first item now that every item has been added.
        MainMenu.RefreshIndex()
        ' All three menus route their selections to this single handler, which compares the item
        ' by reference.
        AddHandler MainMenu.OnItemSelect, AddressOf ItemSelectHandler
    End Sub

    ''' <summary>
    ''' Builds the attach menu with one item per slot, hangs it under itemAttach, and routes its
    ''' selections to ItemSelectHandler.
    ''' </summary>
    Public Sub CreateCargoMenu()
        'Attach to Cargo Plane MENU
        AttachMenu = New UIMenu("", "ATTACH VEHICLE", New Point(0, -107))
        Dim Rectangle2 = New UIResRectangle()
        Rectangle2.Color = Color.FromArgb(0, 0, 0, 0)
        AttachMenu.SetBannerType(Rectangle2)
        _MenuPool.Add(AttachMenu)
        ' "Empty" is the exact text ItemSelectHandler compares against to decide whether a slot is
        ' free. Any change to this literal has to be matched in every comparison.
        slot1I.SetRightLabel("Empty")
        AttachMenu.AddItem(slot1I)
        slot2I.SetRightLabel("Empty")
        AttachMenu.AddItem(slot2I)
        slot3I.SetRightLabel("Empty")
        AttachMenu.AddItem(slot3I)
        slot4I.SetRightLabel("Empty")
        AttachMenu.AddItem(slot4I)
        slot5I.SetRightLabel("Empty")
        AttachMenu.AddItem(slot5I)
        slot6I.SetRightLabel("Empty")
        AttachMenu.AddItem(slot6I)
        slot7I.SetRightLabel("Empty")
        AttachMenu.AddItem(slot7I)
        slot8I.SetRightLabel("Empty")
        AttachMenu.AddItem(slot8I)
        slot9I.SetRightLabel("Empty")
        AttachMenu.AddItem(slot9I)
        slot10I.SetRightLabel("Empty")
        AttachMenu.AddItem(slot10I)
        slot11I.SetRightLabel("Empty")
        AttachMenu.AddItem(slot11I)
        slot12I.SetRightLabel("Empty")
        AttachMenu.AddItem(slot12I)
        slot13I.SetRightLabel("Empty")
        AttachMenu.AddItem(slot13I)
        slot14I.SetRightLabel("Empty")
        AttachMenu.AddItem(slot14I)
        slot15I.SetRightLabel("Empty")
        AttachMenu.AddItem(slot15I)

        ' Binding makes itemAttach open AttachMenu from the main menu. It needs MainMenu and
        ' itemAttach to exist already.
        MainMenu.BindMenuToItem(AttachMenu, itemAttach)
        ' Resets the highlighted entry to slot 1.
        AttachMenu.RefreshIndex()
        AddHandler AttachMenu.OnItemSelect, AddressOf ItemSelectHandler

    End Sub
    ''' <summary>
    ''' Builds the detach menu: fifteen slot twins at indexes 0 to 14 and itemDetachAll at index 15,
    ''' hung under itemDetach.
    ''' </summary>
    Public Sub CreateDetachMenu()
        DetachMenu = New UIMenu("", "DETACH VEHICLE", New Point(0, -107))
        Dim rectangle3 = New UIResRectangle()
        rectangle3.Color = Color.FromArgb(0, 0, 0, 0)
        DetachMenu.SetBannerType(rectangle3)
        _MenuPool.Add(DetachMenu)

        ' Same "Empty" marker as the attach items. ItemSelectHandler reads these twin labels when
        ' it detaches all.
        slot1I2.SetRightLabel("Empty")
        DetachMenu.AddItem(slot1I2)
        slot2I2.SetRightLabel("Empty")
        DetachMenu.AddItem(slot2I2)
        slot3I2.SetRightLabel("Empty")
        DetachMenu.AddItem(slot3I2)
        slot4I2.SetRightLabel("Empty")
        DetachMenu.AddItem(slot4I2)
        slot5I2.SetRightLabel("Empty")
        DetachMenu.AddItem(slot5I2)
        slot6I2.SetRightLabel("Empty")
        DetachMenu.AddItem(slot6I2)
        slot7I2.SetRightLabel("Empty")
        DetachMenu.AddItem(slot7I2)
        slot8I2.SetRightLabel("Empty")
        DetachMenu.AddItem(slot8I2)
        slot9I2.SetRightLabel("Empty")
        DetachMenu.AddItem(slot9I2)
        slot10I2.SetRightLabel("Empty")
        DetachMenu.AddItem(slot10I2)
        slot11I2.SetRightLabel("Empty")
        DetachMenu.AddItem(slot11I2)
        slot12I2.SetRightLabel("Empty")
        DetachMenu.AddItem(slot12I2)
        slot13I2.SetRightLabel("Empty")
        DetachMenu.AddItem(slot13I2)
        slot14I2.SetRightLabel("Empty")
        DetachMenu.AddItem(slot14I2)
        slot15I2.SetRightLabel("Empty")
        DetachMenu.AddItem(slot15I2)
        DetachMenu.AddItem(itemDetachAll)

        ' Makes itemDetach open DetachMenu.
        MainMenu.BindMenuToItem(DetachMenu, itemDetach)
        DetachMenu.RefreshIndex()
        AddHandler DetachMenu.OnItemSelect, AddressOf ItemSelectHandler
    End Sub

    ''' <summary>
    ''' Runs every game tick. In order it processes menus, refreshes the player, tracks the plane,
    ''' replaces the exit, keeps the autopilot engine running, measures distance, releases slots if
    ''' the plane is dead, and checks the gamepad toggle.
    ''' </summary>
    Public Sub OnTick(o As Object, e As EventArgs) Handles MyBase.Tick
        ' Runs first, so menus are drawn and take input on each tick before the rest of the tick's
        ' checks.
        _MenuPool.ProcessMenus()
        PlayerChar = Game.Player.Character
        ' Both Helper calls run on every tick while the player is in any vehicle, not just the
        ' plane, as long as CargoPlane has been set.
        If PlayerChar.IsInVehicle() AndAlso Not CargoPlane Is Nothing Then
            GroundHeight = Helper.GetGroundDistance(PlayerChar.CurrentVehicle)
            Helper.SaveVehicleCoords()
        End If
        ' When Helper reports a cargo plane, the player's last vehicle becomes CargoPlane. The
        ' ramp (BackLeftDoor) and nose (Hood) doors are then made unbreakable, since the menu
        ' toggles exactly those two doors.
        If Helper.IsThisCargoPlane() Then
            CargoPlane = Game.Player.Character.LastVehicle
            CargoPlane.SetDoorBreakable(VehicleDoor.BackLeftDoor, False)
            CargoPlane.SetDoorBreakable(VehicleDoor.Hood, False)
        End If

        ' Holding the exit control while in the plane runs this block instead of a normal exit.
        ' The fade and waits block this script for about 600 ms, during which the player is
        ' cleared out and placed at the "ladder" bone.
        If Helper.IsCargoPlaneExist() AndAlso PlayerChar.CurrentVehicle = CargoPlane AndAlso Game.IsControlPressed(0, Control.VehicleExit) Then
            Game.FadeScreenOut(300)
            Script.Wait(300)
            ' Clearing all tasks at once pulls the ped out of the seat without an exit animation.
            ' StandStill(1) then gives it a one-millisecond idle task.
            PlayerChar.Task.ClearAllImmediately()
            PlayerChar.Task.StandStill(1)
            PlayerChar.Position = CargoPlane.GetBoneCoord("ladder")
            Script.Wait(1)
            Script.Wait(300)
            Game.FadeScreenIn(300)
            ' Both cockpit doors are closed instantly (True) once the screen is back, so no door
            ' is left open after the teleport.
            CargoPlane.CloseDoor(VehicleDoor.FrontLeftDoor, True)
            CargoPlane.CloseDoor(VehicleDoor.FrontRightDoor, True)
        End If

        ' While the autopilot ped sits in the plane, a stopped engine is switched back on every
        ' tick.
        If Helper.IsCargoPlaneExist() AndAlso Not Pilot Is Nothing AndAlso Pilot.CurrentVehicle = CargoPlane AndAlso CargoPlane.EngineRunning = False Then
            CargoPlane.EngineRunning = True
        End If

        ' Refreshed only while the plane exists. Otherwise Distance keeps its last value.
        If Helper.IsCargoPlaneExist() Then
            Distance = CargoPlane.Position.DistanceTo(PlayerChar.Position)
        End If
        ' Once the plane is dead, every slot that has a handle is detached, unlocked and made
        ' non-persistent, and both its labels go back to "Empty". The block runs again on each
        ' tick while the plane stays dead, because the handles are not reset.
        If Not CargoPlane Is Nothing AndAlso CargoPlane.IsDead Then
            If Not slot1V Is Nothing Then
                slot1V.Detach()
                slot1V.LockStatus = VehicleLockStatus.Unlocked
                slot1V.IsPersistent = False
                slot1I.SetRightLabel("Empty")
                slot1I2.SetRightLabel("Empty")
            End If
            If Not slot2V Is Nothing Then
                slot2V.Detach()
                slot2V.LockStatus = VehicleLockStatus.Unlocked
                slot2V.IsPersistent = False
                slot2I.SetRightLabel("Empty")
                slot2I2.SetRightLabel("Empty")
            End If
            If Not slot3V Is Nothing Then
                slot3V.Detach()
                slot3V.LockStatus = VehicleLockStatus.Unlocked
                slot3V.IsPersistent = False
                slot3I.SetRightLabel("Empty")
                slot3I2.SetRightLabel("Empty")
            End If
            If Not slot4V Is Nothing Then
                slot4V.Detach()
                slot4V.LockStatus = VehicleLockStatus.Unlocked
                slot4V.IsPersistent = False
                slot4I.SetRightLabel("Empty")
                slot4I2.SetRightLabel("Empty")
            End If
            If Not slot5V Is Nothing Then
                slot5V.Detach()
                slot5V.LockStatus = VehicleLockStatus.Unlocked
                slot5V.IsPersistent = False
                slot5I.SetRightLabel("Empty")
                slot5I2.SetRightLabel("Empty")
            End If
            If Not slot6V Is Nothing Then
                slot6V.Detach()
                slot6V.LockStatus = VehicleLockStatus.Unlocked
                slot6V.IsPersistent = False
                slot6I.SetRightLabel("Empty")
                slot6I2.SetRightLabel("Empty")
            End If
            If Not slot7V Is Nothing Then
                slot7V.Detach()
                slot7V.LockStatus = VehicleLockStatus.Unlocked
                slot7V.IsPersistent = False
                slot7I.SetRightLabel("Empty")
                slot7I2.SetRightLabel("Empty")
            End If
            If Not slot8V Is Nothing Then
                slot8V.Detach()
                slot8V.LockStatus = VehicleLockStatus.Unlocked
                slot8V.IsPersistent = False
                slot8I.SetRightLabel("Empty")
                slot8I2.SetRightLabel("Empty")
            End If
            If Not slot9V Is Nothing Then
                slot9V.Detach()
                slot9V.LockStatus = VehicleLockStatus.Unlocked
                slot9V.IsPersistent = False
                slot9I.SetRightLabel("Empty")
                slot9I2.SetRightLabel("Empty")
            End If
            If Not slot10V Is Nothing Then
                slot10V.Detach()
                slot10V.LockStatus = VehicleLockStatus.Unlocked
                slot10V.IsPersistent = False
                slot10I.SetRightLabel("Empty")
                slot10I2.SetRightLabel("Empty")
            End If
            If Not slot11V Is Nothing Then
                slot11V.Detach()
                slot11V.LockStatus = VehicleLockStatus.Unlocked
                slot11V.IsPersistent = False
                slot11I.SetRightLabel("Empty")
                slot11I2.SetRightLabel("Empty")
            End If
            If Not slot12V Is Nothing Then
                slot12V.Detach()
                slot12V.LockStatus = VehicleLockStatus.Unlocked
                slot12V.IsPersistent = False
                slot12I.SetRightLabel("Empty")
                slot12I2.SetRightLabel("Empty")
            End If
            If Not slot13V Is Nothing Then
                slot13V.Detach()
                slot13V.LockStatus = VehicleLockStatus.Unlocked
                slot13V.IsPersistent = False
                slot13I.SetRightLabel("Empty")
                slot13I2.SetRightLabel("Empty")
            End If
            If Not slot14V Is Nothing Then
                slot14V.Detach()
                slot14V.LockStatus = VehicleLockStatus.Unlocked
                slot14V.IsPersistent = False
                slot14I.SetRightLabel("Empty")
                slot14I2.SetRightLabel("Empty")
            End If
            If Not slot15V Is Nothing Then
                slot15V.Detach()
                slot15V.LockStatus = VehicleLockStatus.Unlocked
                slot15V.IsPersistent = False
                slot15I.SetRightLabel("Empty")
                slot15I2.SetRightLabel("Empty")
            End If
        End If
        ' The gamepad toggle needs the _IS_INPUT_DISABLED native with argument 2 to return False,
        ' and both configured controls in group 2 held at once. They default to ScriptPadRight and
        ' ScriptRUp when the CONTROL section has no PADPRIMARY or PADSECONDARY entry. The INI is
        ' read on every tick this runs.
        If Not Native.Function.Call(Of Boolean)(Hash._IS_INPUT_DISABLED, 2) AndAlso Game.IsControlPressed(2, Config.GetValue(Of Control)("CONTROL", "PADPRIMARY", Control.ScriptPadRight)) AndAlso Game.IsControlPressed(2, Config.GetValue(Of Control)("CONTROL", "PADSECONDARY", Control.ScriptRUp)) Then
            ' If any menu in the pool is open, submenus included, the combo does nothing. Since
            ' the toggle below only runs with all menus closed, it can only open the main menu,
            ' not close it.
            If _MenuPool.IsAnyMenuOpen Then
                Return
            Else
                MainMenu.Visible = Not MainMenu.Visible
            End If
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all three menus. The plane actions are independent If blocks keyed on
    ''' item identity. The slot actions sit inside a single 30-unit distance check. Every action
    ''' that moves the player follows the pattern: fade out 300 ms, Script.Wait(300) so the move
    ''' happens on a black screen, act, Script.Wait(300), fade in.
    ''' </summary>
    Public Sub ItemSelectHandler(sender As UIMenu, selectedItem As UIMenuItem, index As Integer)
        ' Uses the hood's current open state to choose the direction. It closes with instantly set
        ' to False and opens with loose and instantly both False, so both directions animate.
        If selectedItem Is itemNose Then 'First Item checking until last one
            If Helper.IsCargoPlaneExist() Then
                If CargoPlane.IsDoorOpen(VehicleDoor.Hood) Then
                    CargoPlane.CloseDoor(VehicleDoor.Hood, False)
                Else
                    CargoPlane.OpenDoor(VehicleDoor.Hood, False, False)
                End If

            Else
                UI.ShowSubtitle("Cargo Plane Not Found!")
            End If
        End If
        ' Same toggle as the nose but on BackLeftDoor.
        If selectedItem Is itemRamp Then
            If Helper.IsCargoPlaneExist() Then
                If CargoPlane.IsDoorOpen(VehicleDoor.BackLeftDoor) Then
                    CargoPlane.CloseDoor(VehicleDoor.BackLeftDoor, False)
                Else
                    CargoPlane.OpenDoor(VehicleDoor.BackLeftDoor, False, False)
                End If

            Else
                UI.ShowSubtitle("Cargo Plane Not Found!")
            End If
        End If
        If selectedItem Is itemRepair Then
            If Helper.IsCargoPlaneExist() Then
                CargoPlane.Repair()
            Else
                UI.ShowSubtitle("Cargo Plane Not Found!")
            End If
        End If
        ' Any existing autopilot ped is deleted before the warp so the driver seat is free for the
        ' player.
        If selectedItem Is itemWarp Then
            If Helper.IsCargoPlaneExist() Then
                If Distance <= 100 Then
                    Game.FadeScreenOut(300)
                    Script.Wait(300)
                    If Not Pilot Is Nothing Then
                        Pilot.Delete()
                    End If
                    PlayerChar.Task.WarpIntoVehicle(CargoPlane, VehicleSeat.Driver)
                    Script.Wait(300)
                    Game.FadeScreenIn(300)
                Else
                    UI.ShowSubtitle("Too far away from Cargo Plane")
                End If
            Else
                UI.ShowSubtitle("Cargo Plane Not Found!")
            End If
        End If
        ' Warps into the passenger seat and leaves Pilot and its flight task in place.
        If selectedItem Is itemWarp2 Then
            If Helper.IsCargoPlaneExist() Then
                If Distance <= 100 Then
                    Game.FadeScreenOut(300)
                    Script.Wait(300)
                    PlayerChar.Task.WarpIntoVehicle(CargoPlane, VehicleSeat.Passenger)
                    Script.Wait(300)
                    Game.FadeScreenIn(300)
                Else
                    UI.ShowSubtitle("Too far away from Cargo Plane")
                End If
            Else
                UI.ShowSubtitle("Cargo Plane Not Found!")
            End If
        End If
        ' Moves the player to the "ladder" bone position, the same spot the exit override in
        ' OnTick uses.
        If selectedItem Is itemCockpit Then
            If Helper.IsCargoPlaneExist() Then
                If Distance <= 100 Then
                    Game.FadeScreenOut(300)
                    Script.Wait(300)
                    PlayerChar.Position = CargoPlane.GetBoneCoord("ladder")
                    Script.Wait(300)
                    Game.FadeScreenIn(300)
                Else
                    UI.ShowSubtitle("Too far away from Cargo Plane")
                End If
            Else
                UI.ShowSubtitle("Cargo Plane Not Found!")
            End If
        End If
        ' Full-speed autopilot. All three conditions share one failure message. For example, a
        ' plane with a waypoint set but 49 units above ground is refused.
        If selectedItem Is itemAutoPilot Then
            If Helper.IsCargoPlaneExist() AndAlso Game.IsWaypointActive AndAlso CargoPlane.HeightAboveGround >= 50 Then
                ' If the player is driving, the player moves to the next seat first so the driver
                ' seat is free for the new ped.
                If CargoPlane.Driver = PlayerChar Then
                    Game.FadeScreenOut(300)
                    Script.Wait(300)
                    PlayerChar.Task.ShuffleToNextVehicleSeat(CargoPlane)
                    Script.Wait(300)
                    Game.FadeScreenIn(300)
                End If
                If Pilot Is Nothing Then
                    ' The engine is started before the ped is created. OnTick then keeps it
                    ' running while Pilot is in the plane.
                    If Not CargoPlane.EngineRunning Then
                        CargoPlane.EngineRunning = True
                    End If
                    ' Creates the autopilot ped in the driver seat from this model hash.
                    Pilot = CargoPlane.CreatePedOnSeat(VehicleSeat.Driver, &H9B810FA2)
                    ' Alpha 0 makes the invincible ped fully transparent, so the plane appears to
                    ' fly itself.
                    Pilot.IsInvincible = True
                    Pilot.Alpha = 0
                    ' Sends the ped to the current waypoint position with 40 as the last argument.
                    ' The low-speed item passes 5 instead.
                    Helper.TaskFlyPlane(Pilot, CargoPlane, World.GetWaypointPosition, 40)
                    ' Keeps the flight task from being dropped by other game events.
                    Pilot.AlwaysKeepTask = True
                Else
                    ' The earlier ped is deleted before the replacement is created, so reselecting
                    ' autopilot re-targets the current waypoint and does not leave a second pilot
                    ' behind.
                    Pilot.Delete()
                    If Not CargoPlane.EngineRunning Then
                        CargoPlane.EngineRunning = True
                    End If
                    Pilot = CargoPlane.CreatePedOnSeat(VehicleSeat.Driver, &H9B810FA2)
                    Pilot.IsInvincible = True
                    Pilot.Alpha = 0
                    Helper.TaskFlyPlane(Pilot, CargoPlane, World.GetWaypointPosition, 40)
                    Pilot.AlwaysKeepTask = True
                End If
            Else
                UI.ShowSubtitle("Cargo Plane Not Found or No Waypoint Set or Too Close to Ground!")
            End If
        End If
        ' Same flow as the full-speed item, differing only in the value 5 given to
        ' Helper.TaskFlyPlane.
        If selectedItem Is itemAutoPilotSlow Then
            If Helper.IsCargoPlaneExist() AndAlso Game.IsWaypointActive AndAlso CargoPlane.HeightAboveGround >= 50 Then
                If CargoPlane.Driver = PlayerChar Then
                    Game.FadeScreenOut(300)
                    Script.Wait(300)
                    PlayerChar.Task.ShuffleToNextVehicleSeat(CargoPlane)
                    Script.Wait(300)
                    Game.FadeScreenIn(300)
                End If
                If Pilot Is Nothing Then
                    If Not CargoPlane.EngineRunning Then
                        CargoPlane.EngineRunning = True
                    End If
                    Pilot = CargoPlane.CreatePedOnSeat(VehicleSeat.Driver, &H9B810FA2)
                    Pilot.IsInvincible = True
                    Pilot.Alpha = 0
                    Helper.TaskFlyPlane(Pilot, CargoPlane, World.GetWaypointPosition, 5)
                    Pilot.AlwaysKeepTask = True
                Else
                    Pilot.Delete()
                    If Not CargoPlane.EngineRunning Then
                        CargoPlane.EngineRunning = True
                    End If
                    Pilot = CargoPlane.CreatePedOnSeat(VehicleSeat.Driver, &H9B810FA2)
                    Pilot.IsInvincible = True
                    Pilot.Alpha = 0
                    Helper.TaskFlyPlane(Pilot, CargoPlane, World.GetWaypointPosition, 5)
                    Pilot.AlwaysKeepTask = True
                End If
            Else
                UI.ShowSubtitle("Cargo Plane Not Found or No Waypoint Set or Too Close to Ground!")
            End If
        End If
        ' Spawns the plane at the player's position and heading, warps the player into the driver
        ' seat and repairs it. An existing plane is deleted first, so CargoPlane never refers to
        ' two planes.
        If selectedItem Is itemSpawn Then
            If CargoPlane Is Nothing Then
                ' The plane model is given by this hash, and both spawn items use the same value.
                CargoPlane = World.CreateVehicle(&H15F27762, PlayerChar.Position, PlayerChar.Heading)
                PlayerChar.Task.WarpIntoVehicle(CargoPlane, VehicleSeat.Driver)
                CargoPlane.Repair()

            Else
                CargoPlane.Delete()
                CargoPlane = World.CreateVehicle(&H15F27762, PlayerChar.Position, PlayerChar.Heading)
                PlayerChar.Task.WarpIntoVehicle(CargoPlane, VehicleSeat.Driver)
                CargoPlane.Repair()
            End If
        End If
        ' Creates or replaces the plane exactly as itemSpawn does and then calls Helper.SpawnAll.
        ' The call comes only after CargoPlane holds the new plane.
        If selectedItem Is itemSpawnAll Then
            If CargoPlane Is Nothing Then
                CargoPlane = World.CreateVehicle(&H15F27762, PlayerChar.Position, PlayerChar.Heading)
                PlayerChar.Task.WarpIntoVehicle(CargoPlane, VehicleSeat.Driver)
                CargoPlane.Repair()

            Else
                CargoPlane.Delete()
                CargoPlane = World.CreateVehicle(&H15F27762, PlayerChar.Position, PlayerChar.Heading)
                PlayerChar.Task.WarpIntoVehicle(CargoPlane, VehicleSeat.Driver)
                CargoPlane.Repair()
            End If
            Helper.SpawnAll()
        End If

        ' Every attach and detach item is ignored, with no message, unless a plane exists and the
        ' player is within 30 units of it. The distance is measured now, not taken from the
        ' Distance field.
        If Not CargoPlane Is Nothing AndAlso PlayerChar.Position.DistanceTo(CargoPlane.Position) <= 30 Then
            'Attach/Detach Slots
            If selectedItem Is slot1I Then
                Game.FadeScreenOut(300)
                Script.Wait(300)
                ' All three conditions are needed to attach. The class check reads LastVehicle,
                ' which is the same vehicle while the player is still inside it.
                If PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel = "Empty" AndAlso AllowClass.Contains(PlayerChar.LastVehicle.ClassType) Then
                    ' The vehicle is captured before the warp-out, because CurrentVehicle will no
                    ' longer point to it after the player leaves.
                    slot1V = PlayerChar.CurrentVehicle
                    slot1V.EngineRunning = False
                    ' Persistence keeps the game from removing the parked vehicle. The lock state
                    ' keeps the player from entering it while it is attached.
                    slot1V.IsPersistent = True
                    slot1V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
                    ' Both menus show the vehicle's friendly name, which marks the slot as
                    ' occupied.
                    selectedItem.SetRightLabel(slot1V.FriendlyName)
                    slot1I2.SetRightLabel(slot1V.FriendlyName)

                    If PlayerChar.IsInVehicle Then
                        ' After this warp, the code reaches the vehicle through LastVehicle.
                        PlayerChar.Task.WarpOutOfVehicle(PlayerChar.LastVehicle)
                    End If
                    Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")
                    ' The key is the vehicle's model hash as a decimal string under VEHCOORDS. The
                    ' lookup gives Nothing for a model with no entry.
                    Dim height As String = Config.GetValue(Of String)("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, Nothing)
                    ' VB's = treats Nothing and "" as equal, so an empty INI value counts as
                    ' missing just like an absent key. In either case a 0 entry is written under
                    ' the model hash and saved, and "0.0" is used for this attach.
                    If height = Nothing Then
                        Config.SetValue("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, 0)
                        Config.Save()
                        height = "0.0"
                    End If
                    ' Splits the stored height into a sign and a magnitude. For example, "-0.45"
                    ' becomes ("-", 0.45) after its first character is removed, and "0.3" becomes
                    ' ("+", 0.3). A value that Convert.ToSingle cannot parse under the current
                    ' culture throws here.
                    If height.Contains("-") Then
                        Helper.UpdateSLOT1ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
                    Else
                        Helper.UpdateSLOT1ZCoords("+", Convert.ToSingle(height))
                    End If
                    ' Attaches using the bone index of "bodyshell" and the slot's offset fields,
                    ' after the Z update above has run.
                    Helper.AttachTo(PlayerChar.LastVehicle, CargoPlane, CargoPlane.GetBoneIndex("bodyshell"), slot1P, slot1R)
                ElseIf Not PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel <> "Empty" Then
                    ' Detach path: the vehicle is released, both labels are cleared, and the
                    ' player is warped into its driver seat before its persistence and lock are
                    ' undone.
                    Helper.Detach(slot1V)
                    selectedItem.SetRightLabel("Empty")
                    slot1I2.SetRightLabel("Empty")
                    PlayerChar.Task.WarpIntoVehicle(slot1V, VehicleSeat.Driver)
                    slot1V.IsPersistent = False
                    slot1V.LockStatus = VehicleLockStatus.Unlocked
                End If
                ' The fade-in runs whichever branch was taken, including the case where neither
                ' branch applied.
                Script.Wait(300)
                Game.FadeScreenIn(300)
            ElseIf selectedItem Is slot2I Then
                ' Slot 2 follows slot 1's steps exactly, using the slot2 fields and
                ' Helper.UpdateSLOT2ZCoords.
                Game.FadeScreenOut(300)
                Script.Wait(300)
                If PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel = "Empty" AndAlso AllowClass.Contains(PlayerChar.LastVehicle.ClassType) Then
                    slot2V = PlayerChar.CurrentVehicle
                    slot2V.EngineRunning = False
                    slot2V.IsPersistent = True
                    slot2V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
                    selectedItem.SetRightLabel(slot2V.FriendlyName)
                    slot2I2.SetRightLabel(slot2V.FriendlyName)
                    If PlayerChar.IsInVehicle Then
                        PlayerChar.Task.WarpOutOfVehicle(PlayerChar.LastVehicle)
                    End If
                    Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")
                    ' Reads the height under the VEHCOORDS section with the model hash as a
                    ' decimal string for the key, so every vehicle of the same model shares one
                    ' entry.
                    Dim height As String = Config.GetValue(Of String)("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, Nothing)
                    If height = Nothing Then
                        Config.SetValue("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, 0)
                        Config.Save()
                        height = "0.0"
                    End If
                    If height.Contains("-") Then
                        Helper.UpdateSLOT2ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
                    Else
                        Helper.UpdateSLOT2ZCoords("+", Convert.ToSingle(height))
                    End If
                    ' Attaches to the same bone as every other slot. Only the slot's offset fields
                    ' decide where the vehicle ends up.
                    Helper.AttachTo(PlayerChar.LastVehicle, CargoPlane, CargoPlane.GetBoneIndex("bodyshell"), slot2P, slot2R)
                ElseIf Not PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot2V)
                    selectedItem.SetRightLabel("Empty")
                    slot2I2.SetRightLabel("Empty")
                    PlayerChar.Task.WarpIntoVehicle(slot2V, VehicleSeat.Driver)
                    slot2V.IsPersistent = False
                    slot2V.LockStatus = VehicleLockStatus.Unlocked
                End If
                Script.Wait(300)
                Game.FadeScreenIn(300)
            ElseIf selectedItem Is slot3I Then
                Game.FadeScreenOut(300)
                Script.Wait(300)
                ' Slot 3 uses the same three attach conditions. A driver selecting an occupied
                ' slot gets only the fade.
                If PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel = "Empty" AndAlso AllowClass.Contains(PlayerChar.LastVehicle.ClassType) Then
                    slot3V = PlayerChar.CurrentVehicle
                    slot3V.EngineRunning = False
                    slot3V.IsPersistent = True
                    slot3V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
                    selectedItem.SetRightLabel(slot3V.FriendlyName)
                    slot3I2.SetRightLabel(slot3V.FriendlyName)
                    If PlayerChar.IsInVehicle Then
                        PlayerChar.Task.WarpOutOfVehicle(PlayerChar.LastVehicle)
                    End If
                    ' The file is reloaded on every attach, so an edited height for a model takes
                    ' effect on its next attach.
                    Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")
                    Dim height As String = Config.GetValue(Of String)("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, Nothing)
                    If height = Nothing Then
                        Config.SetValue("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, 0)
                        Config.Save()
                        height = "0.0"
                    End If
                    If height.Contains("-") Then
                        Helper.UpdateSLOT3ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
                    Else
                        Helper.UpdateSLOT3ZCoords("+", Convert.ToSingle(height))
                    End If
                    Helper.AttachTo(PlayerChar.LastVehicle, CargoPlane, CargoPlane.GetBoneIndex("bodyshell"), slot3P, slot3R)
                ElseIf Not PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot3V)
                    selectedItem.SetRightLabel("Empty")
                    slot3I2.SetRightLabel("Empty")
                    PlayerChar.Task.WarpIntoVehicle(slot3V, VehicleSeat.Driver)
                    slot3V.IsPersistent = False
                    slot3V.LockStatus = VehicleLockStatus.Unlocked
                End If
                Script.Wait(300)

                Game.FadeScreenIn(300)
            ElseIf selectedItem Is slot4I Then
                Game.FadeScreenOut(300)
                Script.Wait(300)
                ' Slot 4 follows the same attach and detach flow, with slot4 fields.
                If PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel = "Empty" AndAlso AllowClass.Contains(PlayerChar.LastVehicle.ClassType) Then
                    slot4V = PlayerChar.CurrentVehicle
                    slot4V.EngineRunning = False
                    slot4V.IsPersistent = True
                    slot4V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
                    selectedItem.SetRightLabel(slot4V.FriendlyName)
                    slot4I2.SetRightLabel(slot4V.FriendlyName)

                    If PlayerChar.IsInVehicle Then
                        PlayerChar.Task.WarpOutOfVehicle(PlayerChar.LastVehicle)
                    End If
                    Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")
                    Dim height As String = Config.GetValue(Of String)("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, Nothing)
                    ' A first attach of a model with no entry saves 0 for it, so the next attach
                    ' finds a value instead of writing again.
                    If height = Nothing Then
                        Config.SetValue("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, 0)
                        Config.Save()
                        height = "0.0"
                    End If
                    If height.Contains("-") Then
                        Helper.UpdateSLOT4ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
                    Else
                        Helper.UpdateSLOT4ZCoords("+", Convert.ToSingle(height))
                    End If
                    Helper.AttachTo(PlayerChar.LastVehicle, CargoPlane, CargoPlane.GetBoneIndex("bodyshell"), slot4P, slot4R)
                ElseIf Not PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot4V)
                    selectedItem.SetRightLabel("Empty")
                    slot4I2.SetRightLabel("Empty")
                    PlayerChar.Task.WarpIntoVehicle(slot4V, VehicleSeat.Driver)
                    slot4V.IsPersistent = False
                    slot4V.LockStatus = VehicleLockStatus.Unlocked
                End If
                Script.Wait(300)

                Game.FadeScreenIn(300)
            ElseIf selectedItem Is slot5I Then
                Game.FadeScreenOut(300)
                Script.Wait(300)
                ' Slot 5 follows the same flow, with slot5 fields.
                If PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel = "Empty" AndAlso AllowClass.Contains(PlayerChar.LastVehicle.ClassType) Then
                    slot5V = PlayerChar.CurrentVehicle
                    slot5V.EngineRunning = False
                    slot5V.IsPersistent = True
                    slot5V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
                    selectedItem.SetRightLabel(slot5V.FriendlyName)
                    slot5I2.SetRightLabel(slot5V.FriendlyName)

                    If PlayerChar.IsInVehicle Then
                        PlayerChar.Task.WarpOutOfVehicle(PlayerChar.LastVehicle)
                    End If
                    Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")
                    Dim height As String = Config.GetValue(Of String)("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, Nothing)
                    If height = Nothing Then
                        Config.SetValue("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, 0)
                        Config.Save()
                        height = "0.0"
                    End If
                    If height.Contains("-") Then
                        Helper.UpdateSLOT5ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
                    Else
                        Helper.UpdateSLOT5ZCoords("+", Convert.ToSingle(height))
                    End If
                    Helper.AttachTo(PlayerChar.LastVehicle, CargoPlane, CargoPlane.GetBoneIndex("bodyshell"), slot5P, slot5R)
                ElseIf Not PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot5V)
                    selectedItem.SetRightLabel("Empty")
                    slot5I2.SetRightLabel("Empty")
                    PlayerChar.Task.WarpIntoVehicle(slot5V, VehicleSeat.Driver)
                    slot5V.IsPersistent = False
                    slot5V.LockStatus = VehicleLockStatus.Unlocked
                End If
                Script.Wait(300)
                Game.FadeScreenIn(300)
            ElseIf selectedItem Is slot6I Then
                Game.FadeScreenOut(300)
                Script.Wait(300)
                ' Slot 6 follows the same flow, with slot6 fields.
                If PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel = "Empty" AndAlso AllowClass.Contains(PlayerChar.LastVehicle.ClassType) Then
                    slot6V = PlayerChar.CurrentVehicle
                    slot6V.EngineRunning = False
                    slot6V.IsPersistent = True
                    slot6V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
                    selectedItem.SetRightLabel(slot6V.FriendlyName)
                    slot6I2.SetRightLabel(slot6V.FriendlyName)

                    If PlayerChar.IsInVehicle Then
                        PlayerChar.Task.WarpOutOfVehicle(PlayerChar.LastVehicle)
                    End If
                    Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")
                    Dim height As String = Config.GetValue(Of String)("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, Nothing)
                    If height = Nothing Then
                        Config.SetValue("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, 0)
                        Config.Save()
                        height = "0.0"
                    End If
                    If height.Contains("-") Then
                        Helper.UpdateSLOT6ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
                    Else
                        Helper.UpdateSLOT6ZCoords("+", Convert.ToSingle(height))
                    End If
                    Helper.AttachTo(PlayerChar.LastVehicle, CargoPlane, CargoPlane.GetBoneIndex("bodyshell"), slot6P, slot6R)
                ElseIf Not PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot6V)
                    selectedItem.SetRightLabel("Empty")
                    slot6I2.SetRightLabel("Empty")
                    PlayerChar.Task.WarpIntoVehicle(slot6V, VehicleSeat.Driver)
                    slot6V.IsPersistent = False
                    slot6V.LockStatus = VehicleLockStatus.Unlocked
                End If
                Script.Wait(300)
                Game.FadeScreenIn(300)
            ElseIf selectedItem Is slot7I Then
                Game.FadeScreenOut(300)
                Script.Wait(300)
                ' Slot 7 follows the same flow, with slot7 fields.
                If PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel = "Empty" AndAlso AllowClass.Contains(PlayerChar.LastVehicle.ClassType) Then
                    slot7V = PlayerChar.CurrentVehicle
                    slot7V.EngineRunning = False
                    slot7V.IsPersistent = True
                    slot7V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
                    selectedItem.SetRightLabel(slot7V.FriendlyName)
                    slot7I2.SetRightLabel(slot7V.FriendlyName)

                    If PlayerChar.IsInVehicle Then
                        PlayerChar.Task.WarpOutOfVehicle(PlayerChar.LastVehicle)
                    End If
                    Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")
                    Dim height As String = Config.GetValue(Of String)("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, Nothing)
                    If height = Nothing Then
                        Config.SetValue("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, 0)
                        Config.Save()
                        height = "0.0"
                    End If
                    If height.Contains("-") Then
                        Helper.UpdateSLOT7ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
                    Else
                        Helper.UpdateSLOT7ZCoords("+", Convert.ToSingle(height))
                    End If
                    Helper.AttachTo(PlayerChar.LastVehicle, CargoPlane, CargoPlane.GetBoneIndex("bodyshell"), slot7P, slot7R)
                ElseIf Not PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot7V)
                    selectedItem.SetRightLabel("Empty")
                    slot7I2.SetRightLabel("Empty")
                    PlayerChar.Task.WarpIntoVehicle(slot7V, VehicleSeat.Driver)
                    slot7V.IsPersistent = False
                    slot7V.LockStatus = VehicleLockStatus.Unlocked
                End If
                Script.Wait(300)
                Game.FadeScreenIn(300)
            ElseIf selectedItem Is slot8I Then
                Game.FadeScreenOut(300)
                Script.Wait(300)
                ' Slot 8 follows the same flow, with slot8 fields.
                If PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel = "Empty" AndAlso AllowClass.Contains(PlayerChar.LastVehicle.ClassType) Then
                    slot8V = PlayerChar.CurrentVehicle
                    slot8V.EngineRunning = False
                    slot8V.IsPersistent = True
                    slot8V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
                    selectedItem.SetRightLabel(slot8V.FriendlyName)
                    slot8I2.SetRightLabel(slot8V.FriendlyName)

                    If PlayerChar.IsInVehicle Then
                        PlayerChar.Task.WarpOutOfVehicle(PlayerChar.LastVehicle)
                    End If
                    Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")
                    Dim height As String = Config.GetValue(Of String)("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, Nothing)
                    If height = Nothing Then
                        Config.SetValue("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, 0)
                        Config.Save()
                        height = "0.0"
                    End If
                    If height.Contains("-") Then
                        Helper.UpdateSLOT8ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
                    Else
                        Helper.UpdateSLOT8ZCoords("+", Convert.ToSingle(height))
                    End If
                    Helper.AttachTo(PlayerChar.LastVehicle, CargoPlane, CargoPlane.GetBoneIndex("bodyshell"), slot8P, slot8R)
                ElseIf Not PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot8V)
                    selectedItem.SetRightLabel("Empty")
                    slot8I2.SetRightLabel("Empty")
                    PlayerChar.Task.WarpIntoVehicle(slot8V, VehicleSeat.Driver)
                    slot8V.IsPersistent = False
                    slot8V.LockStatus = VehicleLockStatus.Unlocked
                End If
                Script.Wait(300)
                Game.FadeScreenIn(300)
            ElseIf selectedItem Is slot9I Then
                Game.FadeScreenOut(300)
                Script.Wait(300)
                ' Slot 9 follows the same flow, with slot9 fields.
                If PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel = "Empty" AndAlso AllowClass.Contains(PlayerChar.LastVehicle.ClassType) Then
                    slot9V = PlayerChar.CurrentVehicle
                    slot9V.EngineRunning = False
                    slot9V.IsPersistent = True
                    slot9V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
                    selectedItem.SetRightLabel(slot9V.FriendlyName)
                    slot9I2.SetRightLabel(slot9V.FriendlyName)

                    If PlayerChar.IsInVehicle Then
                        PlayerChar.Task.WarpOutOfVehicle(PlayerChar.LastVehicle)
                    End If
                    Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")
                    Dim height As String = Config.GetValue(Of String)("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, Nothing)
                    If height = Nothing Then
                        Config.SetValue("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, 0)
                        Config.Save()
                        height = "0.0"
                    End If
                    If height.Contains("-") Then
                        Helper.UpdateSLOT9ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
                    Else
                        Helper.UpdateSLOT9ZCoords("+", Convert.ToSingle(height))
                    End If
                    Helper.AttachTo(PlayerChar.LastVehicle, CargoPlane, CargoPlane.GetBoneIndex("bodyshell"), slot9P, slot9R)
                ElseIf Not PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot9V)
                    selectedItem.SetRightLabel("Empty")
                    slot9I2.SetRightLabel("Empty")
                    PlayerChar.Task.WarpIntoVehicle(slot9V, VehicleSeat.Driver)
                    slot9V.IsPersistent = False
                    slot9V.LockStatus = VehicleLockStatus.Unlocked
                End If
                Script.Wait(300)
                Game.FadeScreenIn(300)
            ElseIf selectedItem Is slot10I Then
                Game.FadeScreenOut(300)
                Script.Wait(300)
                ' Slot 10 follows the same flow, with slot10 fields.
                If PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel = "Empty" AndAlso AllowClass.Contains(PlayerChar.LastVehicle.ClassType) Then
                    slot10V = PlayerChar.CurrentVehicle
                    slot10V.EngineRunning = False
                    slot10V.IsPersistent = True
                    slot10V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
                    selectedItem.SetRightLabel(slot10V.FriendlyName)
                    slot10I2.SetRightLabel(slot10V.FriendlyName)

                    If PlayerChar.IsInVehicle Then
                        PlayerChar.Task.WarpOutOfVehicle(PlayerChar.LastVehicle)
                    End If
                    Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")
                    Dim height As String = Config.GetValue(Of String)("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, Nothing)
                    If height = Nothing Then
                        Config.SetValue("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, 0)
                        Config.Save()
                        height = "0.0"
                    End If
                    If height.Contains("-") Then
                        Helper.UpdateSLOT10ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
                    Else
                        Helper.UpdateSLOT10ZCoords("+", Convert.ToSingle(height))
                    End If
                    Helper.AttachTo(PlayerChar.LastVehicle, CargoPlane, CargoPlane.GetBoneIndex("bodyshell"), slot10P, slot10R)
                ElseIf Not PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot10V)
                    selectedItem.SetRightLabel("Empty")
                    slot10I2.SetRightLabel("Empty")
                    PlayerChar.Task.WarpIntoVehicle(slot10V, VehicleSeat.Driver)
                    slot10V.IsPersistent = False
                    slot10V.LockStatus = VehicleLockStatus.Unlocked
                End If
                Script.Wait(300)
                Game.FadeScreenIn(300)
            ElseIf selectedItem Is slot11I Then
                Game.FadeScreenOut(300)
                Script.Wait(300)
                ' Slot 11 follows the same flow, with slot11 fields.
                If PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel = "Empty" AndAlso AllowClass.Contains(PlayerChar.LastVehicle.ClassType) Then
                    slot11V = PlayerChar.CurrentVehicle
                    slot11V.EngineRunning = False
                    slot11V.IsPersistent = True
                    slot11V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
                    selectedItem.SetRightLabel(slot11V.FriendlyName)
                    slot11I2.SetRightLabel(slot11V.FriendlyName)

                    If PlayerChar.IsInVehicle Then
                        PlayerChar.Task.WarpOutOfVehicle(PlayerChar.LastVehicle)
                    End If
                    Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")
                    Dim height As String = Config.GetValue(Of String)("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, Nothing)
                    If height = Nothing Then
                        Config.SetValue("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, 0)
                        Config.Save()
                        height = "0.0"
                    End If
                    If height.Contains("-") Then
                        Helper.UpdateSLOT11ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
                    Else
                        Helper.UpdateSLOT11ZCoords("+", Convert.ToSingle(height))
                    End If
                    Helper.AttachTo(PlayerChar.LastVehicle, CargoPlane, CargoPlane.GetBoneIndex("bodyshell"), slot11P, slot11R)
                ElseIf Not PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot11V)
                    selectedItem.SetRightLabel("Empty")
                    slot11I2.SetRightLabel("Empty")
                    PlayerChar.Task.WarpIntoVehicle(slot11V, VehicleSeat.Driver)
                    slot11V.IsPersistent = False
                    slot11V.LockStatus = VehicleLockStatus.Unlocked
                End If
                Script.Wait(300)
                Game.FadeScreenIn(300)
            ElseIf selectedItem Is slot12I Then
                Game.FadeScreenOut(300)
                Script.Wait(300)
                ' Slot 12 follows the same flow, with slot12 fields.
                If PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel = "Empty" AndAlso AllowClass.Contains(PlayerChar.LastVehicle.ClassType) Then
                    slot12V = PlayerChar.CurrentVehicle
                    slot12V.EngineRunning = False
                    slot12V.IsPersistent = True
                    slot12V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
                    selectedItem.SetRightLabel(slot12V.FriendlyName)
                    slot12I2.SetRightLabel(slot12V.FriendlyName)

                    If PlayerChar.IsInVehicle Then
                        PlayerChar.Task.WarpOutOfVehicle(PlayerChar.LastVehicle)
                    End If
                    Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")
                    Dim height As String = Config.GetValue(Of String)("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, Nothing)
                    If height = Nothing Then
                        Config.SetValue("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, 0)
                        Config.Save()
                        height = "0.0"
                    End If
                    If height.Contains("-") Then
                        Helper.UpdateSLOT12ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
                    Else
                        Helper.UpdateSLOT12ZCoords("+", Convert.ToSingle(height))
                    End If
                    Helper.AttachTo(PlayerChar.LastVehicle, CargoPlane, CargoPlane.GetBoneIndex("bodyshell"), slot12P, slot12R)
                ElseIf Not PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot12V)
                    selectedItem.SetRightLabel("Empty")
                    slot12I2.SetRightLabel("Empty")
                    PlayerChar.Task.WarpIntoVehicle(slot12V, VehicleSeat.Driver)
                    slot12V.IsPersistent = False
                    slot12V.LockStatus = VehicleLockStatus.Unlocked
                End If
                Script.Wait(300)

                Game.FadeScreenIn(300)
            ElseIf selectedItem Is slot13I Then
                Game.FadeScreenOut(300)
                Script.Wait(300)
                ' Slot 13 follows the same flow, with slot13 fields.
                If PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel = "Empty" AndAlso AllowClass.Contains(PlayerChar.LastVehicle.ClassType) Then
                    slot13V = PlayerChar.CurrentVehicle
                    slot13V.EngineRunning = False
                    slot13V.IsPersistent = True
                    slot13V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
                    selectedItem.SetRightLabel(slot13V.FriendlyName)
                    slot13I2.SetRightLabel(slot13V.FriendlyName)

                    If PlayerChar.IsInVehicle Then
                        PlayerChar.Task.WarpOutOfVehicle(PlayerChar.LastVehicle)
                    End If
                    Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")
                    Dim height As String = Config.GetValue(Of String)("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, Nothing)
                    If height = Nothing Then
                        Config.SetValue("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, 0)
                        Config.Save()
                        height = "0.0"
                    End If
                    If height.Contains("-") Then
                        Helper.UpdateSLOT13ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
                    Else
                        Helper.UpdateSLOT13ZCoords("+", Convert.ToSingle(height))
                    End If
                    Helper.AttachTo(PlayerChar.LastVehicle, CargoPlane, CargoPlane.GetBoneIndex("bodyshell"), slot13P, slot13R)
                ElseIf Not PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot13V)
                    selectedItem.SetRightLabel("Empty")
                    slot13I2.SetRightLabel("Empty")
                    PlayerChar.Task.WarpIntoVehicle(slot13V, VehicleSeat.Driver)
                    slot13V.IsPersistent = False
                    slot13V.LockStatus = VehicleLockStatus.Unlocked
                End If
                Script.Wait(300)
                Game.FadeScreenIn(300)
            ElseIf selectedItem Is slot14I Then
                Game.FadeScreenOut(300)
                Script.Wait(300)
                ' Slot 14 follows the same flow, with slot14 fields.
                If PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel = "Empty" AndAlso AllowClass.Contains(PlayerChar.LastVehicle.ClassType) Then
                    slot14V = PlayerChar.CurrentVehicle
                    slot14V.EngineRunning = False
                    slot14V.IsPersistent = True
                    slot14V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
                    selectedItem.SetRightLabel(slot14V.FriendlyName)
                    slot14I2.SetRightLabel(slot14V.FriendlyName)
                    If PlayerChar.IsInVehicle Then
                        PlayerChar.Task.WarpOutOfVehicle(PlayerChar.LastVehicle)
                    End If
                    Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")
                    Dim height As String = Config.GetValue(Of String)("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, Nothing)
                    If height = Nothing Then
                        Config.SetValue("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, 0)
                        Config.Save()
                        height = "0.0"
                    End If
                    If height.Contains("-") Then
                        Helper.UpdateSLOT14ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
                    Else
                        Helper.UpdateSLOT14ZCoords("+", Convert.ToSingle(height))
                    End If
                    Helper.AttachTo(PlayerChar.LastVehicle, CargoPlane, CargoPlane.GetBoneIndex("bodyshell"), slot14P, slot14R)
                ElseIf Not PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot14V)
                    selectedItem.SetRightLabel("Empty")
                    slot14I2.SetRightLabel("Empty")
                    PlayerChar.Task.WarpIntoVehicle(slot14V, VehicleSeat.Driver)
                    slot14V.IsPersistent = False
                    slot14V.LockStatus = VehicleLockStatus.Unlocked
                End If
                Script.Wait(300)
                Game.FadeScreenIn(300)
            ElseIf selectedItem Is slot15I Then
                Game.FadeScreenOut(300)
                Script.Wait(300)
                ' Slot 15 follows the same flow, with slot15 fields. It is the last slot the
                ' attach menu offers.
                If PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel = "Empty" AndAlso AllowClass.Contains(PlayerChar.LastVehicle.ClassType) Then
                    slot15V = PlayerChar.CurrentVehicle
                    slot15V.EngineRunning = False
                    slot15V.IsPersistent = True
                    slot15V.LockStatus = VehicleLockStatus.CannotBeTriedToEnter
                    selectedItem.SetRightLabel(slot15V.FriendlyName)
                    slot15I2.SetRightLabel(slot15V.FriendlyName)
                    If PlayerChar.IsInVehicle Then
                        PlayerChar.Task.WarpOutOfVehicle(PlayerChar.LastVehicle)
                    End If
                    Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")
                    Dim height As String = Config.GetValue(Of String)("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, Nothing)
                    If height = Nothing Then
                        Config.SetValue("VEHCOORDS", PlayerChar.LastVehicle.Model.Hash.ToString, 0)
                        Config.Save()
                        height = "0.0"
                    End If
                    If height.Contains("-") Then
                        Helper.UpdateSLOT15ZCoords("-", Convert.ToSingle(height.Remove(0, 1)))
                    Else
                        Helper.UpdateSLOT15ZCoords("+", Convert.ToSingle(height))
                    End If
                    Helper.AttachTo(PlayerChar.LastVehicle, CargoPlane, CargoPlane.GetBoneIndex("bodyshell"), slot15P, slot15R)
                ElseIf Not PlayerChar.IsInVehicle AndAlso selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot15V)
                    selectedItem.SetRightLabel("Empty")
                    slot15I2.SetRightLabel("Empty")
                    PlayerChar.Task.WarpIntoVehicle(slot15V, VehicleSeat.Driver)
                    slot15V.IsPersistent = False
                    slot15V.LockStatus = VehicleLockStatus.Unlocked
                End If
                Script.Wait(300)
                Game.FadeScreenIn(300)
            End If
            'Detach Selected Vehicle only
            If selectedItem Is slot1I2 Then
                ' Detach-only path from DetachMenu: the vehicle is released where it is, with no
                ' fade and no change to the player's position. A twin item still showing "Empty"
                ' is ignored.
                If selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot1V)
                    selectedItem.SetRightLabel("Empty")
                    slot1I.SetRightLabel("Empty")
                    ' The same release as the other detach paths: the game may remove the vehicle
                    ' again, and it can be entered.
                    slot1V.IsPersistent = False
                    slot1V.LockStatus = VehicleLockStatus.Unlocked
                End If
            ElseIf selectedItem Is slot2I2 Then
                ' Slots 2 to 15 below repeat this detach-only step with their own fields.
                If selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot2V)
                    selectedItem.SetRightLabel("Empty")
                    slot2I.SetRightLabel("Empty")
                    slot2V.IsPersistent = False
                    slot2V.LockStatus = VehicleLockStatus.Unlocked
                End If
            ElseIf selectedItem Is slot3I2 Then
                If selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot3V)
                    selectedItem.SetRightLabel("Empty")
                    slot3I.SetRightLabel("Empty")
                    slot3V.IsPersistent = False
                    slot3V.LockStatus = VehicleLockStatus.Unlocked
                End If
            ElseIf selectedItem Is slot4I2 Then
                If selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot4V)
                    selectedItem.SetRightLabel("Empty")
                    slot4I.SetRightLabel("Empty")
                    slot4V.IsPersistent = False
                    slot4V.LockStatus = VehicleLockStatus.Unlocked
                End If
            ElseIf selectedItem Is slot5I2 Then
                If selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot5V)
                    selectedItem.SetRightLabel("Empty")
                    slot5I.SetRightLabel("Empty")
                    slot5V.IsPersistent = False
                    slot5V.LockStatus = VehicleLockStatus.Unlocked
                End If
            ElseIf selectedItem Is slot6I2 Then
                If selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot6V)
                    selectedItem.SetRightLabel("Empty")
                    slot6I.SetRightLabel("Empty")
                    slot6V.IsPersistent = False
                    slot6V.LockStatus = VehicleLockStatus.Unlocked
                End If
            ElseIf selectedItem Is slot7I2 Then
                If selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot7V)
                    selectedItem.SetRightLabel("Empty")
                    slot7I.SetRightLabel("Empty")
                    slot7V.IsPersistent = False
                    slot7V.LockStatus = VehicleLockStatus.Unlocked
                End If
            ElseIf selectedItem Is slot8I2 Then
                If selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot8V)
                    selectedItem.SetRightLabel("Empty")
                    slot8I.SetRightLabel("Empty")
                    slot8V.IsPersistent = False
                    slot8V.LockStatus = VehicleLockStatus.Unlocked
                End If
            ElseIf selectedItem Is slot9I2 Then
                If selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot9V)
                    selectedItem.SetRightLabel("Empty")
                    slot9I.SetRightLabel("Empty")
                    slot9V.IsPersistent = False
                    slot9V.LockStatus = VehicleLockStatus.Unlocked
                End If
            ElseIf selectedItem Is slot10I2 Then
                If selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot10V)
                    selectedItem.SetRightLabel("Empty")
                    slot10I.SetRightLabel("Empty")
                    slot10V.IsPersistent = False
                    slot10V.LockStatus = VehicleLockStatus.Unlocked
                End If
            ElseIf selectedItem Is slot11I2 Then
                If selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot11V)
                    selectedItem.SetRightLabel("Empty")
                    slot11I.SetRightLabel("Empty")
                    slot11V.IsPersistent = False
                    slot11V.LockStatus = VehicleLockStatus.Unlocked
                End If
            ElseIf selectedItem Is slot12I2 Then
                If selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot12V)
                    selectedItem.SetRightLabel("Empty")
                    slot12I.SetRightLabel("Empty")
                    slot12V.IsPersistent = False
                    slot12V.LockStatus = VehicleLockStatus.Unlocked
                End If
            ElseIf selectedItem Is slot13I2 Then
                If selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot13V)
                    selectedItem.SetRightLabel("Empty")
                    slot13I.SetRightLabel("Empty")
                    slot13V.IsPersistent = False
                    slot13V.LockStatus = VehicleLockStatus.Unlocked
                End If
            ElseIf selectedItem Is slot14I2 Then
                If selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot14V)
                    selectedItem.SetRightLabel("Empty")
                    slot14I.SetRightLabel("Empty")
                    slot14V.IsPersistent = False
                    slot14V.LockStatus = VehicleLockStatus.Unlocked
                End If
            ElseIf selectedItem Is slot15I2 Then
                If selectedItem.RightLabel <> "Empty" Then
                    Helper.Detach(slot15V)
                    selectedItem.SetRightLabel("Empty")
                    slot15I.SetRightLabel("Empty")
                    slot15V.IsPersistent = False
                    slot15V.LockStatus = VehicleLockStatus.Unlocked
                End If
            ElseIf selectedItem Is itemDetachAll Then
                ' Detach All goes through slots 1 to 15 in order and releases each slot whose
                ' detach-menu label is not "Empty", clearing both labels for it. Free slots are
                ' skipped, so an empty hold changes nothing.
                If slot1I2.RightLabel <> "Empty" Then
                    Helper.Detach(slot1V)
                    slot1I.SetRightLabel("Empty")
                    slot1I2.SetRightLabel("Empty")
                    slot1V.IsPersistent = False
                    slot1V.LockStatus = VehicleLockStatus.Unlocked
                End If
                If slot2I2.RightLabel <> "Empty" Then
                    Helper.Detach(slot2V)
                    slot2I.SetRightLabel("Empty")
                    slot2I2.SetRightLabel("Empty")
                    slot2V.IsPersistent = False
                    slot2V.LockStatus = VehicleLockStatus.Unlocked
                End If
                If slot3I2.RightLabel <> "Empty" Then
                    Helper.Detach(slot3V)
                    slot3I.SetRightLabel("Empty")
                    slot3I2.SetRightLabel("Empty")
                    slot3V.IsPersistent = False
                    slot3V.LockStatus = VehicleLockStatus.Unlocked
                End If
                If slot4I2.RightLabel <> "Empty" Then
                    Helper.Detach(slot4V)
                    slot4I.SetRightLabel("Empty")
                    slot4I2.SetRightLabel("Empty")
                    slot4V.IsPersistent = False
                    slot4V.LockStatus = VehicleLockStatus.Unlocked
                End If
                If slot5I2.RightLabel <> "Empty" Then
                    Helper.Detach(slot5V)
                    slot5I.SetRightLabel("Empty")
                    slot5I2.SetRightLabel("Empty")
                    slot5V.IsPersistent = False
                    slot5V.LockStatus = VehicleLockStatus.Unlocked
                End If
                If slot6I2.RightLabel <> "Empty" Then
                    Helper.Detach(slot6V)
                    slot6I.SetRightLabel("Empty")
                    slot6I2.SetRightLabel("Empty")
                    slot6V.IsPersistent = False
                    slot6V.LockStatus = VehicleLockStatus.Unlocked
                End If
                If slot7I2.RightLabel <> "Empty" Then
                    Helper.Detach(slot7V)
                    slot7I.SetRightLabel("Empty")
                    slot7I2.SetRightLabel("Empty")
                    slot7V.IsPersistent = False
                    slot7V.LockStatus = VehicleLockStatus.Unlocked
                End If
                If slot8I2.RightLabel <> "Empty" Then
                    Helper.Detach(slot8V)
                    slot8I.SetRightLabel("Empty")
                    slot8I2.SetRightLabel("Empty")
                    slot8V.IsPersistent = False
                    slot8V.LockStatus = VehicleLockStatus.Unlocked
                End If
                If slot9I2.RightLabel <> "Empty" Then
                    Helper.Detach(slot9V)
                    slot9I.SetRightLabel("Empty")
                    slot9I2.SetRightLabel("Empty")
                    slot9V.IsPersistent = False
                    slot9V.LockStatus = VehicleLockStatus.Unlocked
                End If
                If slot10I2.RightLabel <> "Empty" Then
                    Helper.Detach(slot10V)
                    slot10I.SetRightLabel("Empty")
                    slot10I2.SetRightLabel("Empty")
                    slot10V.IsPersistent = False
                    slot10V.LockStatus = VehicleLockStatus.Unlocked
                End If
                If slot11I2.RightLabel <> "Empty" Then
                    Helper.Detach(slot11V)
                    slot11I.SetRightLabel("Empty")
                    slot11I2.SetRightLabel("Empty")
                    slot11V.IsPersistent = False
                    slot11V.LockStatus = VehicleLockStatus.Unlocked
                End If
                If slot12I2.RightLabel <> "Empty" Then
                    Helper.Detach(slot12V)
                    slot12I.SetRightLabel("Empty")
                    slot12I2.SetRightLabel("Empty")
                    slot12V.IsPersistent = False
                    slot12V.LockStatus = VehicleLockStatus.Unlocked
                End If
                If slot13I2.RightLabel <> "Empty" Then
                    Helper.Detach(slot13V)
                    slot13I.SetRightLabel("Empty")
                    slot13I2.SetRightLabel("Empty")
                    slot13V.IsPersistent = False
                    slot13V.LockStatus = VehicleLockStatus.Unlocked
                End If
                If slot14I2.RightLabel <> "Empty" Then
                    Helper.Detach(slot14V)
                    slot14I.SetRightLabel("Empty")
                    slot14I2.SetRightLabel("Empty")
                    slot14V.IsPersistent = False
                    slot14V.LockStatus = VehicleLockStatus.Unlocked
                End If
                If slot15I2.RightLabel <> "Empty" Then
                    Helper.Detach(slot15V)
                    slot15I.SetRightLabel("Empty")
                    slot15I2.SetRightLabel("Empty")
                    slot15V.IsPersistent = False
                    slot15V.LockStatus = VehicleLockStatus.Unlocked
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keyboard toggle for the main menu. The key comes from CONTROL/SECONDARY (default B) and the
    ''' modifier from CONTROL/PRIMARY (default Shift), both read from the INI on every key press.
    ''' </summary>
    Public Sub OnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' The modifiers must equal the configured value exactly, so holding an extra modifier, for
        ' example Ctrl+Shift+B, does not match.
        If e.KeyCode = Config.GetValue(Of Keys)("CONTROL", "SECONDARY", Keys.B) AndAlso e.Modifiers = Config.GetValue(Of Keys)("CONTROL", "PRIMARY", Keys.Shift) Then
            ' As with the gamepad combo, nothing happens while any menu is open, so this toggle
            ' only opens the main menu.
            If _MenuPool.IsAnyMenuOpen Then
                Return
            Else
                MainMenu.Visible = Not MainMenu.Visible
                ' Fades the screen in whenever the menu is toggled.
                Game.FadeScreenIn(300)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs when the script is aborted. It deletes the plane, every vehicle still referenced by a
    ''' slot field and the autopilot ped, each only if its field is not Nothing.
    ''' </summary>
    Public Sub OnAbort() Handles MyBase.Aborted
        If Not CargoPlane Is Nothing Then
            CargoPlane.Delete()
        End If
        ' Slot fields are not reset on detach, so a vehicle that was detached earlier is deleted
        ' here too.
        If Not slot1V Is Nothing Then
            slot1V.Delete()
        End If
        If Not slot2V Is Nothing Then
            slot2V.Delete()
        End If
        If Not slot3V Is Nothing Then
            slot3V.Delete()
        End If
        If Not slot4V Is Nothing Then
            slot4V.Delete()
        End If
        If Not slot5V Is Nothing Then
            slot5V.Delete()
        End If
        If Not slot6V Is Nothing Then
            slot6V.Delete()
        End If
        If Not slot7V Is Nothing Then
            slot7V.Delete()
        End If
        If Not slot8V Is Nothing Then
            slot8V.Delete()
        End If
        If Not slot9V Is Nothing Then
            slot9V.Delete()
        End If
        If Not slot10V Is Nothing Then
            slot10V.Delete()
        End If
        If Not slot11V Is Nothing Then
            slot11V.Delete()
        End If
        If Not slot12V Is Nothing Then
            slot12V.Delete()
        End If
        If Not slot13V Is Nothing Then
            slot13V.Delete()
        End If
        If Not slot14V Is Nothing Then
            slot14V.Delete()
        End If
        If Not slot15V Is Nothing Then
            slot15V.Delete()
        End If
        ' The autopilot ped is deleted last among the entities.
        If Not Pilot Is Nothing Then
            Pilot.Delete()
        End If
        ' Fades the screen back in, so an abort in the middle of a fade does not leave the screen
        ' black.
        Game.FadeScreenIn(300)

    End Sub

End Class

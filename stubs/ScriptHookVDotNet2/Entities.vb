' Stand-in for the game's script host (ScriptHookVDotNet): models, entities, vehicles and peds of the world in memory.
Imports GTA.Math

Namespace GTA
    ''' <summary>A model by its hash; a model made from a name keeps that name.</summary>
    Public Structure Model
        Private Shared ReadOnly Names As New Dictionary(Of Integer, String)

        Public ReadOnly Property Hash As Integer

        ''' <summary>Hashed as the game's GET_HASH_KEY does: Jenkins one-at-a-time over the lower-case name.</summary>
        Public Sub New(name As String)
            Dim value As ULong = 0
            For Each c As Char In name.ToLowerInvariant()
                value = (value + AscW(c)) And &HFFFFFFFFUL
                value = (value + (value << 10)) And &HFFFFFFFFUL
                value = value Xor (value >> 6)
            Next
            value = (value + (value << 3)) And &HFFFFFFFFUL
            value = value Xor (value >> 11)
            value = (value + (value << 15)) And &HFFFFFFFFUL
            Hash = BitConverter.ToInt32(BitConverter.GetBytes(value), 0)
            Names(Hash) = name
        End Sub

        Public Sub New(hash As Integer)
            Me.Hash = hash
        End Sub

        Friend ReadOnly Property Name As String
            Get
                Dim text As String = Nothing
                Return If(Names.TryGetValue(Hash, text), text, Hash.ToString())
            End Get
        End Property

        Public Shared Widening Operator CType(name As String) As Model
            Return New Model(name)
        End Operator

        Public Shared Widening Operator CType(hash As Integer) As Model
            Return New Model(hash)
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Model AndAlso DirectCast(obj, Model).Hash = Hash
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Hash
        End Function
    End Structure

    Public Class Entity
        Private ownPosition As Vector3
        Friend Dead As Boolean

        Public ReadOnly Property Handle As Integer
        Public ReadOnly Property Model As Model
        Public Property Heading As Single
        Public Property IsPersistent As Boolean
        Public Property Alpha As Integer = 255
        Public Property IsInvincible As Boolean
        ' The host's side: what ATTACH_ENTITY_TO_ENTITY recorded, Nothing when not attached.
        Public Property AttachedTo As Entity
        Public Property AttachBone As Integer
        Public Property AttachOffset As Vector3
        Public Property AttachRotation As Vector3

        Friend Sub New(handle As Integer, model As Model, position As Vector3)
            Me.Handle = handle
            Me.Model = model
            ownPosition = position
        End Sub

        ''' <summary>The host's side: False once deleted, and for an entity that never was.</summary>
        Public ReadOnly Property Exists As Boolean
            Get
                Return World.Entities.ContainsKey(Handle)
            End Get
        End Property

        ''' <summary>An attached entity sits at its parent's position plus its offset.</summary>
        Public Overridable Property Position As Vector3
            Get
                If AttachedTo Is Nothing Then Return ownPosition
                Dim parent As Vector3 = AttachedTo.Position
                ' The offset is added along the world axes, and the parent's heading, the bone and
                ' AttachRotation are ignored. In the game, an attached entity's position follows
                ' the parent's rotation and bone.
                Return New Vector3(parent.X + AttachOffset.X, parent.Y + AttachOffset.Y, parent.Z + AttachOffset.Z)
            End Get
            Set(value As Vector3)
                ownPosition = value
            End Set
        End Property

        Public ReadOnly Property IsDead As Boolean
            Get
                Return Dead
            End Get
        End Property

        ''' <summary>Height above a flat ground at Z 0.</summary>
        Public ReadOnly Property HeightAboveGround As Single
            Get
                Return Position.Z
            End Get
        End Property

        Public Overridable Sub Delete()
            If World.Entities.Remove(Handle) Then Host.Show("deleted " & ToString())
        End Sub

        Friend Sub Attach(parent As Entity, bone As Integer, offset As Vector3, rotation As Vector3)
            AttachedTo = parent
            AttachBone = bone
            AttachOffset = offset
            AttachRotation = rotation
            Host.Show("attached " & ToString() & " to " & parent.ToString() & " bone " & bone & " offset " & offset.ToString() & " rotation " & rotation.ToString())
        End Sub

        Public Sub Detach()
            If AttachedTo Is Nothing Then Return
            ownPosition = Position
            AttachedTo = Nothing
            Host.Show("detached " & ToString())
        End Sub

        Public Overrides Function ToString() As String
            Return Model.Name & " #" & Handle
        End Function

        Public Shared Operator =(left As Entity, right As Entity) As Boolean
            If left Is Nothing OrElse right Is Nothing Then Return left Is right
            Return left.Handle = right.Handle
        End Operator

        Public Shared Operator <>(left As Entity, right As Entity) As Boolean
            Return Not left = right
        End Operator
    End Class

    Public Class Vehicle
        Inherits Entity

        Private Shared ReadOnly Bones As String() = {"bodyshell", "ladder"}
        Friend ReadOnly Seats As New Dictionary(Of VehicleSeat, Ped)
        Private ReadOnly openDoors As New HashSet(Of VehicleDoor)
        Private ReadOnly fixedDoors As New HashSet(Of VehicleDoor)
        Private ReadOnly mods As New Dictionary(Of VehicleMod, Integer)
        Private ReadOnly variations As New Dictionary(Of VehicleMod, Boolean)
        Private ReadOnly toggleMods As New HashSet(Of VehicleToggleMod)
        Private ReadOnly neonLights As New HashSet(Of VehicleNeonLight)
        Private ReadOnly extras As New HashSet(Of Integer)
        Private modKit As Boolean
        Private lock As VehicleLockStatus

        Public ReadOnly Property ClassType As VehicleClass
        Public Property EngineRunning As Boolean
        Public Property ColorCombination As Integer
        Public Property PrimaryColor As Integer
        Public Property SecondaryColor As Integer
        Public Property DashboardColor As Integer
        Public Property NeonLightsColor As Color
        Public Property PearlescentColor As Integer
        Public Property RimColor As Integer
        Public Property TireSmokeColor As Color
        Public Property TrimColor As Integer
        Public Property WheelType As Integer
        Public Property WindowTint As Integer
        Public Property Livery As Integer
        Public Property RoofState As Integer
        Public Property NumberPlate As String = ""
        Public Property NumberPlateType As Integer
        Public Property DirtLevel As Single
        Public Property CanTiresBurst As Boolean = True

        Friend Sub New(handle As Integer, model As Model, vehicleClass As VehicleClass, position As Vector3, heading As Single)
            MyBase.New(handle, model, position)
            ' World.CreateVehicle passes the class the host registered for the model, or Compacts
            ' when none was registered. The game takes the class from the model itself.
            ClassType = vehicleClass
            Me.Heading = heading
        End Sub

        Public ReadOnly Property FriendlyName As String
            Get
                ' Gives the model name, or the hash as text for an unnamed model, not the game's
                ' display name for the model.
                Return Model.Name
            End Get
        End Property

        Public ReadOnly Property Driver As Ped
            Get
                Dim ped As Ped = Nothing
                Seats.TryGetValue(VehicleSeat.Driver, ped)
                Return ped
            End Get
        End Property

        Public Property LockStatus As VehicleLockStatus
            Get
                Return lock
            End Get
            Set(value As VehicleLockStatus)
                lock = value
                Host.Show("lock " & ToString() & ": " & value.ToString())
            End Set
        End Property

        ''' <summary>Occupants stay where the vehicle was.</summary>
        Public Overrides Sub Delete()
            For Each ped As Ped In Seats.Values.ToList()
                ped.LeaveSeat()
            Next
            MyBase.Delete()
        End Sub

        Public Function GetBoneIndex(boneName As String) As Integer
            ' Only the two names in Bones are known, at indexes 0 and 1, whereas the game's bone
            ' indexes come from the model.
            Return Array.IndexOf(Bones, boneName)
        End Function

        Public Function GetBoneCoord(boneName As String) As Vector3
            ' Every bone name gives the vehicle's own position in this stub, unlike the game,
            ' which returns that bone's world coordinate.
            Return Position
        End Function

        Public Sub SetDoorBreakable(door As VehicleDoor, isBreakable As Boolean)
            If isBreakable Then fixedDoors.Remove(door) Else fixedDoors.Add(door)
        End Sub

        ''' <summary>The host's side.</summary>
        Public Function IsDoorBreakable(door As VehicleDoor) As Boolean
            Return Not fixedDoors.Contains(door)
        End Function

        ''' <summary>
        ''' The loose and instantly arguments are ignored here, whereas the game uses them for a
        ''' freely swinging door and for skipping the opening movement.
        ''' </summary>
        Public Sub OpenDoor(door As VehicleDoor, loose As Boolean, instantly As Boolean)
            openDoors.Add(door)
            Host.Show("opened " & door.ToString() & " of " & ToString())
        End Sub

        Public Sub CloseDoor(door As VehicleDoor, instantly As Boolean)
            openDoors.Remove(door)
            Host.Show("closed " & door.ToString() & " of " & ToString())
        End Sub

        Public Function IsDoorOpen(door As VehicleDoor) As Boolean
            Return openDoors.Contains(door)
        End Function

        Public Sub Repair()
            ' Only clears the wreck flag set by Host.Wreck, whereas the game's repair also
            ' restores health and fixes visible damage.
            Dead = False
            Host.Show("repaired " & ToString())
        End Sub

        Public Function CreatePedOnSeat(seat As VehicleSeat, model As Model) As Ped
            Dim ped As Ped = World.Add(New Ped(World.NextHandle(), model, Position))
            ped.SitIn(Me, seat)
            Return ped
        End Function

        Public Sub InstallModKit()
            modKit = True
        End Sub

        ''' <summary>Takes effect only once the mod kit is installed.</summary>
        Public Sub SetMod(modType As VehicleMod, modIndex As Integer, variation As Boolean)
            If Not modKit Then Return
            mods(modType) = modIndex
            variations(modType) = variation
        End Sub

        ''' <summary>-1 is the stock part.</summary>
        Public Function GetMod(modType As VehicleMod) As Integer
            Dim index As Integer = -1
            Return If(mods.TryGetValue(modType, index), index, -1)
        End Function

        Friend Function GetModVariation(modType As VehicleMod) As Boolean
            Dim variation As Boolean
            variations.TryGetValue(modType, variation)
            Return variation
        End Function

        Public Sub ToggleMod(toggleMod As VehicleToggleMod, toggle As Boolean)
            Switch(toggleMods, toggleMod, toggle)
        End Sub

        Public Function IsToggleModOn(toggleMod As VehicleToggleMod) As Boolean
            Return toggleMods.Contains(toggleMod)
        End Function

        Public Sub SetNeonLightsOn(light As VehicleNeonLight, isOn As Boolean)
            Switch(neonLights, light, isOn)
        End Sub

        Public Function IsNeonLightsOn(light As VehicleNeonLight) As Boolean
            Return neonLights.Contains(light)
        End Function

        Public Sub ToggleExtra(extra As Integer, toggle As Boolean)
            Switch(extras, extra, toggle)
        End Sub

        Public Function IsExtraOn(extra As Integer) As Boolean
            Return extras.Contains(extra)
        End Function

        Private Shared Sub Switch(Of T)(switchedOn As HashSet(Of T), part As T, isOn As Boolean)
            If isOn Then switchedOn.Add(part) Else switchedOn.Remove(part)
        End Sub
    End Class

    Public Class Ped
        Inherits Entity

        Private inVehicle As Vehicle
        Private seat As VehicleSeat
        Private previousVehicle As Vehicle

        Public ReadOnly Property Task As Tasks
        Public Property AlwaysKeepTask As Boolean
        ' The host's side: the flight task TASK_PLANE_MISSION gave, Nothing as plane when none.
        Public Property FlightPlane As Vehicle
        Public Property FlightTarget As Vector3
        Public Property FlightSpeed As Single

        Friend Sub New(handle As Integer, model As Model, position As Vector3)
            MyBase.New(handle, model, position)
            Task = New Tasks(Me)
        End Sub

        Public Function IsInVehicle() As Boolean
            Return inVehicle IsNot Nothing
        End Function

        Public ReadOnly Property CurrentVehicle As Vehicle
            Get
                Return inVehicle
            End Get
        End Property

        ''' <summary>As the game's native answers: before any vehicle, a vehicle of handle 0 that does not exist.</summary>
        Public ReadOnly Property LastVehicle As Vehicle
            Get
                Return If(previousVehicle, New Vehicle(0, New Model(0), VehicleClass.Compacts, Vector3.Zero, 0))
            End Get
        End Property

        ''' <summary>A seated ped is where its vehicle is; a ped moved leaves its seat.</summary>
        Public Overrides Property Position As Vector3
            Get
                Return If(inVehicle Is Nothing, MyBase.Position, inVehicle.Position)
            End Get
            Set(value As Vector3)
                LeaveSeat()
                MyBase.Position = value
            End Set
        End Property

        Public Overrides Sub Delete()
            LeaveSeat()
            MyBase.Delete()
        End Sub

        ''' <summary>Whoever sat in that seat makes room.</summary>
        Friend Sub SitIn(vehicle As Vehicle, newSeat As VehicleSeat)
            LeaveSeat()
            Dim occupant As Ped = Nothing
            If vehicle.Seats.TryGetValue(newSeat, occupant) Then occupant.LeaveSeat()
            vehicle.Seats(newSeat) = Me
            inVehicle = vehicle
            seat = newSeat
            previousVehicle = vehicle
            Host.Show(ToString() & " sits in " & vehicle.ToString() & " as " & newSeat.ToString())
        End Sub

        Friend Sub LeaveSeat()
            If inVehicle Is Nothing Then Return
            Dim vehicle As Vehicle = inVehicle
            MyBase.Position = vehicle.Position
            vehicle.Seats.Remove(seat)
            inVehicle = Nothing
            Host.Show(ToString() & " leaves " & vehicle.ToString())
        End Sub

        Friend Sub NextSeat(vehicle As Vehicle)
            If inVehicle <> vehicle Then Return
            For Each candidate As VehicleSeat In [Enum].GetValues(GetType(VehicleSeat))
                If candidate > seat AndAlso Not vehicle.Seats.ContainsKey(candidate) Then
                    SitIn(vehicle, candidate)
                    Return
                End If
            Next
        End Sub
    End Class

    Public Class Tasks
        Private ReadOnly ped As Ped

        Friend Sub New(ped As Ped)
            Me.ped = ped
        End Sub

        Public Sub WarpIntoVehicle(vehicle As Vehicle, seat As VehicleSeat)
            ped.SitIn(vehicle, seat)
        End Sub

        Public Sub WarpOutOfVehicle(vehicle As Vehicle)
            If ped.CurrentVehicle = vehicle Then ped.LeaveSeat()
        End Sub

        Public Sub ClearAllImmediately()
            ped.LeaveSeat()
        End Sub

        ''' <summary>
        ''' The body is empty here, so the ped gets no task, whereas the game gives it a stand-still
        ''' task for the duration.
        ''' </summary>
        Public Sub StandStill(duration As Integer)
        End Sub

        Public Sub ShuffleToNextVehicleSeat(vehicle As Vehicle)
            ' Moves at once to the first free seat later in VehicleSeat order, or stays put if
            ' there is none. So a passenger never reaches the driver's seat, which the game's
            ' animated shuffle allows.
            ped.NextSeat(vehicle)
        End Sub
    End Class
End Namespace

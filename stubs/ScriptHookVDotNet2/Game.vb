' Stand-in for the game's script host (ScriptHookVDotNet): Game, World and UI over a small world in memory.
' The renderer is not rebuilt: what the game would show is written to standard output as a line of text.
Imports GTA.Math

Namespace GTA
    Public Class Player
        Public ReadOnly Property Character As Ped

        Friend Sub New(character As Ped)
            Me.Character = character
        End Sub
    End Class

    Public NotInheritable Class Game
        Public Shared ReadOnly Property Player As Player
            Get
                Return Host.Player
            End Get
        End Property

        Public Shared ReadOnly Property IsWaypointActive As Boolean
            Get
                Return Host.Waypoint.HasValue
            End Get
        End Property

        ''' <summary>A control counts as pressed for the one tick the host pressed it in; the index is not told apart.</summary>
        Public Shared Function IsControlPressed(index As Integer, control As Control) As Boolean
            Return Host.Pressed.Contains(control)
        End Function

        Public Shared Sub FadeScreenIn(ms As Integer)
            Host.Show("fade in")
        End Sub

        Public Shared Sub FadeScreenOut(ms As Integer)
            Host.Show("fade out")
        End Sub
    End Class

    Public NotInheritable Class World
        Friend Shared ReadOnly Entities As New Dictionary(Of Integer, Entity)
        ''' <summary>The class of each model, as the host's vehicles registered it.</summary>
        Friend Shared ReadOnly Classes As New Dictionary(Of Integer, VehicleClass)
        Private Shared lastHandle As Integer

        Public Shared Function CreateVehicle(model As Model, position As Vector3, Optional heading As Single = 0) As Vehicle
            Dim vehicleClass As VehicleClass
            Classes.TryGetValue(model.Hash, vehicleClass)
            Return Add(New Vehicle(NextHandle(), model, vehicleClass, position, heading))
        End Function

        Public Shared Function GetWaypointPosition() As Vector3
            Return Host.Waypoint.GetValueOrDefault()
        End Function

        Friend Shared Function NextHandle() As Integer
            lastHandle += 1
            Return lastHandle
        End Function

        Friend Shared Function Add(Of T As Entity)(entity As T) As T
            Entities(entity.Handle) = entity
            Host.Show("created " & entity.ToString() & " at " & entity.Position.ToString())
            Return entity
        End Function

        Friend Shared Sub Clear()
            Entities.Clear()
            Classes.Clear()
            lastHandle = 0
        End Sub
    End Class

    Public NotInheritable Class UI
        Public Shared Sub ShowSubtitle(text As String)
            Host.Show("subtitle: " & text)
        End Sub
    End Class

    ''' <summary>
    ''' The host's side, used by the example host and the tests and by nothing in the mod: it makes the
    ''' player, ticks a script, types keys, presses controls, sets the waypoint and moves and wrecks things.
    ''' </summary>
    Public NotInheritable Class Host
        Friend Shared Player As Player
        Friend Shared Waypoint As Vector3?
        Friend Shared ReadOnly Pressed As New HashSet(Of Control)
        ''' <summary>True while the last input came from the keyboard, False after pad input.</summary>
        Friend Shared KeyboardInput As Boolean = True
        ''' <summary>Every line shown since the last Reset.</summary>
        Public Shared ReadOnly Log As New List(Of String)

        ''' <summary>A new world holding only the player, standing at the origin.</summary>
        Public Shared Sub Reset()
            World.Clear()
            Log.Clear()
            Pressed.Clear()
            Waypoint = Nothing
            KeyboardInput = True
            World.Classes(New Model("cargoplane").Hash) = VehicleClass.Planes
            Player = New Player(World.Add(New Ped(World.NextHandle(), New Model("player"), Vector3.Zero)))
        End Sub

        ''' <summary>One tick: the pressed controls count for it and are released after it.</summary>
        Public Shared Sub Tick(script As Script)
            script.RaiseTick()
            Pressed.Clear()
        End Sub

        Public Shared Sub Key(script As Script, keyData As Keys)
            KeyboardInput = True
            script.RaiseKeyDown(New KeyEventArgs(keyData))
        End Sub

        Public Shared Sub Abort(script As Script)
            script.RaiseAborted()
        End Sub

        ''' <summary>Holds these pad controls down for the next tick.</summary>
        Public Shared Sub Press(ParamArray controls As Control())
            KeyboardInput = False
            Pressed.UnionWith(controls)
        End Sub

        Public Shared Sub SetWaypoint(position As Vector3)
            Waypoint = position
            Show("waypoint " & position.ToString())
        End Sub

        ''' <summary>Puts the player at the wheel of a new vehicle of this model and class, where the player stands.</summary>
        Public Shared Function Drive(model As String, vehicleClass As VehicleClass) As Vehicle
            Dim character As Ped = Player.Character
            World.Classes(New Model(model).Hash) = vehicleClass
            Dim vehicle As Vehicle = World.CreateVehicle(model, character.Position, character.Heading)
            vehicle.EngineRunning = True
            character.Task.WarpIntoVehicle(vehicle, VehicleSeat.Driver)
            Return vehicle
        End Function

        ''' <summary>Moves the player's vehicle, or the player on foot.</summary>
        Public Shared Sub MoveTo(position As Vector3)
            Dim character As Ped = Player.Character
            If character.IsInVehicle() Then character.CurrentVehicle.Position = position Else character.Position = position
            Show("moved to " & position.ToString())
        End Sub

        Public Shared Sub Wreck(entity As Entity)
            entity.Dead = True
            Show("wrecked " & entity.ToString())
        End Sub

        Friend Shared Sub Show(line As String)
            Log.Add(line)
            Console.WriteLine(line)
        End Sub
    End Class
End Namespace

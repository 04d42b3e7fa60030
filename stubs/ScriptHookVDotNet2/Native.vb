' Stand-in for the game's script host (ScriptHookVDotNet): GTA.Native, the natives the mod calls, worked on the world in memory.
Imports GTA.Math

Namespace GTA.Native
    Public Enum Hash
        ATTACH_ENTITY_TO_ENTITY
        DETACH_ENTITY
        GET_ENTITY_ATTACHED_TO
        IS_ENTITY_ATTACHED_TO_ANY_VEHICLE
        GET_VEHICLE_MOD_VARIATION
        IS_ANY_PED_NEAR_POINT
        IS_ANY_VEHICLE_NEAR_POINT
        TASK_PLANE_MISSION
        _IS_INPUT_DISABLED
        _SET_TEXT_COMPONENT_FORMAT
        _ADD_TEXT_COMPONENT_SUBSTRING_PLAYER_NAME
        _DISPLAY_HELP_TEXT_FROM_STRING_LABEL
    End Enum

    ''' <summary>Arguments are entities or their handles, numbers, Booleans and strings.</summary>
    Public NotInheritable Class [Function]
        Private Shared ReadOnly TextComponents As New List(Of String)

        Public Shared Sub [Call](hash As Hash, ParamArray arguments As Object())
            Run(hash, arguments)
        End Sub

        Public Shared Function [Call](Of T)(hash As Hash, ParamArray arguments As Object()) As T
            Return CType(Run(hash, arguments), T)
        End Function

        Private Shared Function Run(hash As Hash, a As Object()) As Object
            Select Case hash
                Case Hash.ATTACH_ENTITY_TO_ENTITY
                    ' Reads only the entity, parent, bone, offset and rotation, whereas the game's
                    ' native takes further arguments, such as collision and fixed rotation, that
                    ' are ignored here.
                    EntityOf(a(0)).Attach(EntityOf(a(1)), CInt(a(2)), New Vector3(a(3), a(4), a(5)), New Vector3(a(6), a(7), a(8)))
                Case Hash.DETACH_ENTITY
                    EntityOf(a(0)).Detach()
                Case Hash.GET_ENTITY_ATTACHED_TO
                    Return EntityOf(a(0)).AttachedTo
                Case Hash.IS_ENTITY_ATTACHED_TO_ANY_VEHICLE
                    Return TypeOf EntityOf(a(0)).AttachedTo Is Vehicle
                Case Hash.GET_VEHICLE_MOD_VARIATION
                    Return DirectCast(EntityOf(a(0)), Vehicle).GetModVariation(CType(a(1), VehicleMod))
                Case Hash.IS_ANY_PED_NEAR_POINT
                    Return AnyNear(Of Ped)(a)
                Case Hash.IS_ANY_VEHICLE_NEAR_POINT
                    Return AnyNear(Of Vehicle)(a)
                Case Hash.TASK_PLANE_MISSION
                    ' Only records the plane, target and speed and logs them, so the plane does
                    ' not fly as it would under the game's task, and the other arguments are
                    ' ignored.
                    Dim pilot As Ped = DirectCast(EntityOf(a(0)), Ped)
                    pilot.FlightPlane = DirectCast(EntityOf(a(1)), Vehicle)
                    pilot.FlightTarget = New Vector3(a(4), a(5), a(6))
                    pilot.FlightSpeed = CSng(a(8))
                    Host.Show(pilot.ToString() & " flies " & pilot.FlightPlane.ToString() & " to " & pilot.FlightTarget.ToString() & " at speed " & pilot.FlightSpeed)
                Case Hash._IS_INPUT_DISABLED
                    Return Host.KeyboardInput
                Case Hash._SET_TEXT_COMPONENT_FORMAT
                    TextComponents.Clear()
                Case Hash._ADD_TEXT_COMPONENT_SUBSTRING_PLAYER_NAME
                    ' The game keeps at most 99 characters of one component.
                    TextComponents.Add(Left(CStr(a(0)), 99))
                Case Hash._DISPLAY_HELP_TEXT_FROM_STRING_LABEL
                    Host.Show("help: " & String.Concat(TextComponents))
            End Select
            Return Nothing
        End Function

        ''' <summary>Whether an entity of this kind stands within radius a(3) of the point a(0), a(1), a(2).</summary>
        Private Shared Function AnyNear(Of T As Entity)(a As Object()) As Boolean
            Dim point As New Vector3(a(0), a(1), a(2))
            Return World.Entities.Values.OfType(Of T)().Any(Function(e) e.Position.DistanceTo(point) <= CSng(a(3)))
        End Function

        Private Shared Function EntityOf(argument As Object) As Entity
            If TypeOf argument Is Entity Then Return DirectCast(argument, Entity)
            Dim entity As Entity = Nothing
            World.Entities.TryGetValue(CInt(argument), entity)
            Return entity
        End Function
    End Class
End Namespace

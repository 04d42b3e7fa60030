' The example host: plays the game's part for the mod. It creates the player and the script as the
' game's script host would, ticks it, and turns each line of standard input into what a player does.
Imports GTA
Imports GTA.Math
Imports CargoPlaneMod

Module Program
    ''' <summary>Ticks run after each command, so that the mod sees it and settles.</summary>
    Private Const TicksPerCommand As Integer = 3

    Sub Main()
        ' The program's own folder is the game folder, where the mod finds scripts\CargoPlaneMod.ini.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Host.Reset()
        Dim script As New Cargo()
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing
            line = line.Trim()
            If line <> "" Then
                Console.WriteLine("# " & line)
                Try
                    Run(script, line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
                Catch ex As Exception When TypeOf ex Is ArgumentException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is IndexOutOfRangeException
                    Console.WriteLine("cannot run '" & line & "': " & ex.Message)
                End Try
            End If
            line = Console.ReadLine()
        End While
        ' Scripts stop when the game's input ends.
        Host.Abort(script)
    End Sub

    Private Sub Run(script As Cargo, words As String())
        Dim ticks As Integer = TicksPerCommand
        Select Case words(0).ToLowerInvariant()
            Case "key"
                Host.Key(script, words(1).Split("+"c).Select(Function(name) ParseEnum(Of Keys)(name)).Aggregate(Function(a, b) a Or b))
            Case "press"
                Host.Press(words.Skip(1).Select(Function(name) ParseEnum(Of Control)(name)).ToArray())
            Case "drive"
                Host.Drive(words(1), ParseEnum(Of VehicleClass)(words(2)))
            Case "move"
                Host.MoveTo(ParseVector(words))
            Case "waypoint"
                Host.SetWaypoint(ParseVector(words))
            Case "wreck"
                If Cargo.CargoPlane Is Nothing Then Console.WriteLine("no plane to wreck") Else Host.Wreck(Cargo.CargoPlane)
            Case "wait"
                ticks = Integer.Parse(words(1))
            Case Else
                Console.WriteLine("unknown command: " & words(0))
                Return
        End Select
        For i As Integer = 1 To ticks
            Host.Tick(script)
        Next
    End Sub

    Private Function ParseEnum(Of T)(name As String) As T
        Return CType([Enum].Parse(GetType(T), name, True), T)
    End Function

    Private Function ParseVector(words As String()) As Vector3
        Return New Vector3(Single.Parse(words(1)), Single.Parse(words(2)), Single.Parse(words(3)))
    End Function
End Module

' Stand-in for the game's script host (ScriptHookVDotNet): GTA.Math, only what the mod calls.
Namespace GTA.Math
    Public Structure Vector3
        Public X As Single
        Public Y As Single
        Public Z As Single

        Public Sub New(x As Single, y As Single, z As Single)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public Shared ReadOnly Property Zero As Vector3
            Get
                Return New Vector3(0, 0, 0)
            End Get
        End Property

        Public Function DistanceTo(other As Vector3) As Single
            Return CSng(System.Math.Sqrt((X - other.X) ^ 2 + (Y - other.Y) ^ 2 + (Z - other.Z) ^ 2))
        End Function

        Public Overrides Function ToString() As String
            ' Written as (X, Y, Z) here, whereas the script host's Vector3 writes X:1 Y:2 Z:3.
            Return String.Format("({0}, {1}, {2})", X, Y, Z)
        End Function
    End Structure
End Namespace

' Stand-in for the game's script host (ScriptHookVDotNet): the script base class, its settings file and timer.
Namespace GTA
    ''' <summary>A script the host creates and ticks; Host raises its events.</summary>
    Public Class Script
        Public Event Tick As EventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event Aborted As EventHandler

        ''' <summary>The game would yield to other scripts here; this world has none, so it returns at once.</summary>
        Public Shared Sub Wait(ms As Integer)
        End Sub

        Friend Sub RaiseTick()
            RaiseEvent Tick(Me, EventArgs.Empty)
        End Sub

        Friend Sub RaiseKeyDown(e As KeyEventArgs)
            RaiseEvent KeyDown(Me, e)
        End Sub

        Friend Sub RaiseAborted()
            RaiseEvent Aborted(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>An INI file: sections and keys without regard to case, read on Load and written on Save.</summary>
    Public Class ScriptSettings
        Private ReadOnly file As String
        Private ReadOnly sections As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)

        Private Sub New(file As String)
            Me.file = file
        End Sub

        ''' <summary>The game's paths use backslashes; here they are opened as folder paths of this machine.</summary>
        Public Shared Function Load(filename As String) As ScriptSettings
            Dim settings As New ScriptSettings(filename.Replace("\"c, Path.DirectorySeparatorChar))
            If Not IO.File.Exists(settings.file) Then Return settings
            Dim section As String = ""
            For Each raw As String In IO.File.ReadAllLines(settings.file)
                Dim line As String = raw.Trim()
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    section = line.Substring(1, line.Length - 2).Trim()
                ElseIf line.Contains("=") Then
                    settings.Store(section, line.Substring(0, line.IndexOf("="c)).Trim(), line.Substring(line.IndexOf("="c) + 1).Trim())
                End If
            Next
            Return settings
        End Function

        ''' <summary>The stored text converted to T (enum names for enums); the default only when the key is missing.</summary>
        Public Function GetValue(Of T)(section As String, name As String, defaultvalue As T) As T
            Dim keys As Dictionary(Of String, String) = Nothing
            Dim text As String = Nothing
            If Not sections.TryGetValue(section, keys) OrElse Not keys.TryGetValue(name, text) Then Return defaultvalue
            If GetType(T).IsEnum Then Return CType([Enum].Parse(GetType(T), text, True), T)
            Return CType(Convert.ChangeType(text, GetType(T)), T)
        End Function

        Public Sub SetValue(Of T)(section As String, name As String, value As T)
            Store(section, name, Convert.ToString(value))
        End Sub

        Public Sub Save()
            Dim lines As New List(Of String)
            For Each section In sections
                lines.Add("[" & section.Key & "]")
                lines.AddRange(section.Value.Select(Function(pair) pair.Key & "=" & pair.Value))
            Next
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(file)))
            IO.File.WriteAllLines(file, lines)
        End Sub

        Private Sub Store(section As String, name As String, value As String)
            If Not sections.ContainsKey(section) Then sections(section) = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            sections(section)(name) = value
        End Sub
    End Class

    Public Class Timer
        Public ReadOnly Property Interval As Integer

        Public Sub New(interval As Integer)
            Me.Interval = interval
        End Sub
    End Class
End Namespace

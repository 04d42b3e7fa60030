Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports GTA
Imports GTA.Math
Imports INMNativeUI
Imports Xunit

''' <summary>
''' A fresh game for each test: a new world, a game folder holding the settings file the mod ships,
''' Cargo's Shared state as at a first start, and a New Cargo() ticked as the host ticks it. The
''' menus are worked with the controls the menu stand-in reads. Cargo keeps its state in Shared
''' fields, so every test class is in the one collection "Cargo", and they run one at a time.
''' </summary>
<Collection("Cargo")>
Public MustInherit Class ModTest
    Implements IDisposable

    ''' <summary>The main menu's items, in order.</summary>
    Protected Enum Item
        Spawn
        ReSpawn
        Nose
        Ramp
        Repair
        Pilot
        CoPilot
        Cockpit
        AutoPilot
        AutoPilotSlow
        AttachDetach
        DetachOnly
    End Enum

    ''' <summary>Detach All's place in the detach menu, after the fifteen slots.</summary>
    Protected Const DetachAll As Integer = 16
    Protected Shared ReadOnly SlotY As Single() = {24.5F, 18.4F, 12.4F, 6.4F, 0.4F, -5.6F, -11.6F, -17.5F, 18.4F, 12.4F, 6.4F, 0.4F, -5.6F, -11.6F, -17.5F}

    Protected ReadOnly Script As Cargo
    Private ReadOnly gameFolder As String = Path.Combine(Path.GetTempPath(), "cargo-test-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly cursors As New Dictionary(Of UIMenu, Integer)

    Protected Sub New()
        Directory.CreateDirectory(Path.Combine(gameFolder, "scripts"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "scripts", "CargoPlaneMod.ini"), Path.Combine(gameFolder, "scripts", "CargoPlaneMod.ini"))
        Environment.CurrentDirectory = gameFolder
        Host.Reset()
        For Each field As FieldInfo In GetType(Cargo).GetFields(BindingFlags.Public Or BindingFlags.Static)
            If field.FieldType Is GetType(Vehicle) OrElse field.FieldType Is GetType(Ped) Then field.SetValue(Nothing, Nothing)
            If field.FieldType Is GetType(Vector3) AndAlso field.Name.EndsWith("P") Then field.SetValue(Nothing, Vector3.Zero)
        Next
        Cargo.Distance = 0
        LoadSettings()
        Script = New Cargo()
        Tick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Directory.Delete(gameFolder, True)
    End Sub

    Protected ReadOnly Property Player As Ped
        Get
            Return Game.Player.Character
        End Get
    End Property

    ''' <summary>Replaces the settings file and loads it, as the mod does when the game starts.</summary>
    Protected Sub WriteSettings(ParamArray lines As String())
        File.WriteAllLines(Path.Combine("scripts", "CargoPlaneMod.ini"), lines)
        LoadSettings()
    End Sub

    Private Sub LoadSettings()
        Cargo.Config = ScriptSettings.Load("scripts\CargoPlaneMod.ini")
    End Sub

    Protected Function StoredHeight(model As String) As String
        Return ScriptSettings.Load("scripts\CargoPlaneMod.ini").GetValue("VEHCOORDS", New Model(model).Hash.ToString(), "none")
    End Function

    Protected Sub Tick()
        Host.Tick(Script)
    End Sub

    Protected Sub Press(ParamArray controls As GTA.Control())
        Host.Press(controls)
        Tick()
    End Sub

    Protected Sub Key(keyData As Keys)
        Host.Key(Script, keyData)
        Tick()
    End Sub

    Protected Function Drive(model As String, Optional vehicleClass As VehicleClass = VehicleClass.Super) As Vehicle
        Dim vehicle As Vehicle = Host.Drive(model, vehicleClass)
        Tick()
        Return vehicle
    End Function

    Protected Sub MoveTo(x As Single, y As Single, z As Single)
        Host.MoveTo(New Vector3(x, y, z))
        Tick()
    End Sub

    ''' <summary>Opens the main menu with Shift+B, or goes back to it, and selects the item.</summary>
    Protected Sub Choose(menuItem As Item)
        If Cargo.AttachMenu.Visible OrElse Cargo.DetachMenu.Visible Then Press(GTA.Control.FrontendCancel)
        If Not Cargo.MainMenu.Visible Then Key(Keys.Shift Or Keys.B)
        Accept(Cargo.MainMenu, menuItem)
    End Sub

    Protected Sub ChooseSlot(slot As Integer)
        If Not Cargo.AttachMenu.Visible Then Choose(Item.AttachDetach)
        Accept(Cargo.AttachMenu, slot - 1)
    End Sub

    Protected Sub ChooseDetach(slot As Integer)
        If Not Cargo.DetachMenu.Visible Then Choose(Item.DetachOnly)
        Accept(Cargo.DetachMenu, slot - 1)
    End Sub

    ''' <summary>Moves the menu's cursor from where this test last left it, then accepts.</summary>
    Private Sub Accept(menu As UIMenu, index As Integer)
        Dim at As Integer = 0
        cursors.TryGetValue(menu, at)
        For i As Integer = at To index - 1
            Press(GTA.Control.FrontendDown)
        Next
        For i As Integer = index To at - 1
            Press(GTA.Control.FrontendUp)
        Next
        cursors(menu) = index
        Press(GTA.Control.FrontendAccept)
    End Sub

    Protected Shared Function SlotVehicle(slot As Integer) As Vehicle
        Return DirectCast(GetType(Cargo).GetField("slot" & slot & "V").GetValue(Nothing), Vehicle)
    End Function

    ''' <summary>The slot's right label in the attach menu and in the detach menu.</summary>
    Protected Shared Function Labels(slot As Integer) As String()
        Return {"", "2"}.Select(Function(suffix) DirectCast(GetType(Cargo).GetField("slot" & slot & "I" & suffix).GetValue(Nothing), UIMenuItem).RightLabel).ToArray()
    End Function

    Protected Sub AssertSubtitle(text As String, action As Action)
        Host.Log.Clear()
        action()
        Assert.Contains("subtitle: " & text, Host.Log)
    End Sub
End Class

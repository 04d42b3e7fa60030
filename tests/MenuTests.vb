Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Checks which keys and pad controls open the main menu and that an open menu blocks a second one.
''' It also checks that the bindings are read from the CONTROL section of the settings file.
''' </summary>
Public Class MenuTests
    Inherits ModTest

    <Fact>
    Public Sub ShiftBOrThePadOpensTheMainMenuAndNothingElseDoes()
        ' B alone, Shift+B with Control added, and ScriptPadRight alone must all leave every menu
        ' shut.
        Key(Keys.B)
        Key(Keys.Control Or Keys.Shift Or Keys.B)
        Press(GTA.Control.ScriptPadRight)
        Assert.False(Cargo._MenuPool.IsAnyMenuOpen)
        Key(Keys.Shift Or Keys.B)
        Assert.True(Cargo.MainMenu.Visible)
        Press(GTA.Control.FrontendCancel)
        Assert.False(Cargo._MenuPool.IsAnyMenuOpen)
        Press(GTA.Control.ScriptPadRight, GTA.Control.ScriptRUp)
        Assert.True(Cargo.MainMenu.Visible)
    End Sub

    <Fact>
    Public Sub NoSecondMenuOpensOverAnOpenOne()
        Choose(Item.AttachDetach)
        Key(Keys.Shift Or Keys.B)
        Press(GTA.Control.ScriptPadRight, GTA.Control.ScriptRUp)
        Assert.True(Cargo.AttachMenu.Visible)
        Assert.False(Cargo.MainMenu.Visible)
    End Sub

    <Fact>
    Public Sub TheBindingsComeFromTheSettingsFile()
        ' Once Control+F5 and FrontendUp with FrontendDown are bound, the default Shift+B and pad
        ' pair no longer open the menu.
        WriteSettings("[CONTROL]", "PRIMARY=Control", "SECONDARY=F5", "PADPRIMARY=FrontendUp", "PADSECONDARY=FrontendDown")
        Key(Keys.Shift Or Keys.B)
        Press(GTA.Control.ScriptPadRight, GTA.Control.ScriptRUp)
        Assert.False(Cargo._MenuPool.IsAnyMenuOpen)
        Key(Keys.Control Or Keys.F5)
        Assert.True(Cargo.MainMenu.Visible)
        Press(GTA.Control.FrontendCancel)
        Press(GTA.Control.FrontendUp, GTA.Control.FrontendDown)
        Assert.True(Cargo.MainMenu.Visible)
    End Sub
End Class

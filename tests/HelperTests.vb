Imports GTA
Imports GTA.Math
Imports Xunit

''' <summary>
''' Checks the Helper functions against the world after a plane spawn and a slot attach: the
''' player's nearness to slot 1, ground distance, which plane holds a car, and help text longer than
''' 99 characters.
''' </summary>
Public Class HelperTests
    Inherits ModTest

    <Fact>
    Public Sub TheHelpersReadNearnessAttachmentAndHeightFromTheWorld()
        Player.Position = New Vector3(40, 100, 0)
        Choose(Item.Spawn)
        Dim plane As Vehicle = Cargo.CargoPlane
        Assert.True(Helper.IsPlayerPedNearSlot1(plane, 1))
        Assert.True(Helper.IsPlayerVehicleNearSlot1(plane, 1))
        Player.Position = New Vector3(40, 105, 0)
        ' At this spot, a range of 4 fails and a range of 5 passes.
        Assert.False(Helper.IsPlayerPedNearSlot1(plane, 4))
        Assert.True(Helper.IsPlayerPedNearSlot1(plane, 5))
        Dim car As Vehicle = Drive("adder")
        MoveTo(40, 105, 2)
        Assert.Equal(2.0F, Helper.GetGroundDistance(car))
        Assert.False(Helper.IsVehicleAttachedTo(car))
        ChooseSlot(1)
        Assert.True(Helper.IsVehicleAttachedTo(car))
        Assert.True(Helper.GetVehicleAttachedToCargoPlane(car) = plane)
    End Sub

    <Fact>
    Public Sub HelpTextIsShownWholeThroughPiecesOf99()
        Dim text As String = New String("a"c, 120) & New String("b"c, 130)
        ' The 250 characters go out in pieces of 99, 99 and 52, yet the log must show the whole
        ' text.
        Helper.DisplayHelpTextThisFrame(text)
        Assert.Equal("help: " & text, Host.Log.Last())
    End Sub
End Class

' Stand-in for the menu library (INMNativeUI): menus worked with the game's controls through the host stand-in.
' Drawing is the renderer's and is not rebuilt: a menu writes itself to standard output as text.
Imports GTA

Namespace INMNativeUI
    Public Class MenuPool
        Private ReadOnly menus As New List(Of UIMenu)

        Public Sub Add(menu As UIMenu)
            menus.Add(menu)
        End Sub

        Public ReadOnly Property IsAnyMenuOpen As Boolean
            Get
                Return menus.Any(Function(menu) menu.Visible)
            End Get
        End Property

        ''' <summary>Works the visible menu with this tick's controls.</summary>
        Public Sub ProcessMenus()
            Dim open As UIMenu = menus.FirstOrDefault(Function(menu) menu.Visible)
            If open IsNot Nothing Then open.ProcessControls()
        End Sub
    End Class

    Public Class UIMenu
        Private ReadOnly subtitle As String
        Private ReadOnly offset As Point
        Private ReadOnly items As New List(Of UIMenuItem)
        Private ReadOnly submenus As New Dictionary(Of UIMenuItem, UIMenu)
        Private banner As UIResRectangle
        Private parent As UIMenu
        Private cursor As Integer
        Private shown As Boolean

        Public Event OnItemSelect(sender As UIMenu, selectedItem As UIMenuItem, index As Integer)

        ''' <summary>
        ''' The title is dropped in this stub and never written out, whereas NativeUI draws it on
        ''' the menu's banner.
        ''' </summary>
        Public Sub New(title As String, subtitle As String, offset As Point)
            Me.subtitle = subtitle
            Me.offset = offset
        End Sub

        Public Sub SetBannerType(rectangle As UIResRectangle)
            banner = rectangle
        End Sub

        Public Sub AddItem(item As UIMenuItem)
            items.Add(item)
            item.Parent = Me
        End Sub

        Public Sub RefreshIndex()
            cursor = 0
        End Sub

        Public Sub BindMenuToItem(menuToBind As UIMenu, itemToBindTo As UIMenuItem)
            submenus(itemToBindTo) = menuToBind
            menuToBind.parent = Me
        End Sub

        Public Property Visible As Boolean
            Get
                Return shown
            End Get
            Set(value As Boolean)
                shown = value
                If value Then Draw()
            End Set
        End Property

        ''' <summary>Up and down move the cursor round; accept selects and opens a bound submenu; cancel goes back.</summary>
        Friend Sub ProcessControls()
            If Game.IsControlPressed(2, Control.FrontendUp) Then
                cursor = (cursor + items.Count - 1) Mod items.Count
                Draw()
            ElseIf Game.IsControlPressed(2, Control.FrontendDown) Then
                cursor = (cursor + 1) Mod items.Count
                Draw()
            ElseIf Game.IsControlPressed(2, Control.FrontendAccept) Then
                Dim item As UIMenuItem = items(cursor)
                RaiseEvent OnItemSelect(Me, item, cursor)
                Dim submenu As UIMenu = Nothing
                If submenus.TryGetValue(item, submenu) Then
                    Visible = False
                    submenu.Visible = True
                End If
            ElseIf Game.IsControlPressed(2, Control.FrontendCancel) Then
                Visible = False
                If parent IsNot Nothing Then parent.Visible = True
            End If
        End Sub

        Friend Sub Draw()
            Console.WriteLine("== " & subtitle)
            For i As Integer = 0 To items.Count - 1
                Console.WriteLine(If(i = cursor, " > ", "   ") & items(i).Text & If(items(i).RightLabel = "", "", "  [" & items(i).RightLabel & "]"))
            Next
        End Sub
    End Class

    Public Class UIMenuItem
        Private label As String = ""
        Friend ReadOnly Text As String
        Private ReadOnly description As String
        Friend Parent As UIMenu

        Public Sub New(text As String)
            Me.New(text, "")
        End Sub

        ''' <summary>
        ''' The description is stored but never shown here, whereas NativeUI shows the highlighted
        ''' item's description under the menu.
        ''' </summary>
        Public Sub New(text As String, description As String)
            Me.Text = text
            Me.description = description
        End Sub

        Public ReadOnly Property RightLabel As String
            Get
                Return label
            End Get
        End Property

        Public Sub SetRightLabel(text As String)
            label = text
            If Parent IsNot Nothing AndAlso Parent.Visible Then Parent.Draw()
        End Sub
    End Class

    ''' <summary>A banner of one colour; kept, not drawn.</summary>
    Public Class UIResRectangle
        Public Property Color As Color
    End Class
End Namespace

' Stand-in for ComponentOne's C1.Win.C1Command commands: C1Command, C1CommandControl, C1CommandMenu,
' C1ContextMenu, C1CommandLink and their event args, written from the callers in EasyRSGZ and the main program.
' A command is shown where its links are placed; each link becomes one ToolStrip item (menu item,
' toolbar button, split button, drop-down or control host) that follows the command's state.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace C1.Win.C1Command

    <Flags()>
    Public Enum ButtonLookFlags
        [Default] = 0
        Text = 1
        Image = 2
        TextAndImage = 3
    End Enum

    Public Enum ButtonLayoutEnum
        TextOnRight
        TextBelow
    End Enum

    ''' <summary>Drawing style of the bars of a holder: Office2003 = professional look (the default), Classic = system look.</summary>
    Public Enum LookAndFeelEnum
        Office2003 = 0
        Classic = 1
    End Enum

    ''' <summary>
    ''' Carries no data in this stub, unlike ComponentOne's ClickEventArgs, which also tells the
    ''' handler which link was clicked through CallerLink.
    ''' </summary>
    Public Class ClickEventArgs
        Inherits EventArgs
    End Class

    Public Class CommandClickEventArgs
        Inherits EventArgs
        Private ReadOnly _command As C1Command
        Public Sub New(ByVal command As C1Command)
            _command = command
        End Sub
        Public ReadOnly Property Command() As C1Command
            Get
                Return _command
            End Get
        End Property
    End Class

    Public Class DropDownEventArgs
        Inherits EventArgs
        Private ReadOnly _link As C1CommandLink
        Public Sub New(ByVal callerLink As C1CommandLink)
            _link = callerLink
        End Sub
        Public ReadOnly Property CallerLink() As C1CommandLink
            Get
                Return _link
            End Get
        End Property
    End Class

    ''' <summary>What holds links: a main menu, a toolbar or a command menu.</summary>
    Friend Interface ILinkHost
        Sub LinksChanged()
        ReadOnly Property HostHolder() As C1CommandHolder
    End Interface

    <DefaultEvent("Click")>
    Public Class C1Command
        Inherits Component

        Friend Holder As C1CommandHolder
        Friend ReadOnly Links As New List(Of C1CommandLink)
        Private _text As String = ""
        Private _visible As Boolean = True
        Private _enabled As Boolean = True
        Private _checked As Boolean
        Private _image As Image
        Private _imageIndex As Integer = -1
        Private _shortcut As Shortcut = Shortcut.None
        Private _showShortcut As Boolean = True
        Private _shortcutText As String = ""
        Private _dropDown As Boolean

        Public Event Click(ByVal sender As Object, ByVal e As ClickEventArgs)
        Public Event DropDownClicked(ByVal sender As Object, ByVal e As DropDownEventArgs)

        Public Property Name() As String = ""
        Public Property Category() As String = ""

        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
                RefreshLinks()
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                RefreshLinks()
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                _enabled = value
                RefreshLinks()
            End Set
        End Property

        Public Property Checked() As Boolean
            Get
                Return _checked
            End Get
            Set(ByVal value As Boolean)
                _checked = value
                RefreshLinks()
            End Set
        End Property

        Public Property Image() As Image
            Get
                Return _image
            End Get
            Set(ByVal value As Image)
                _image = value
                RefreshLinks()
            End Set
        End Property

        ''' <summary>Index into the holder's ImageList (used when Image is not set).</summary>
        Public Property ImageIndex() As Integer
            Get
                Return _imageIndex
            End Get
            Set(ByVal value As Integer)
                _imageIndex = value
                RefreshLinks()
            End Set
        End Property

        Public Property Shortcut() As Shortcut
            Get
                Return _shortcut
            End Get
            Set(ByVal value As Shortcut)
                _shortcut = value
                RefreshLinks()
            End Set
        End Property

        Public Property ShowShortcut() As Boolean
            Get
                Return _showShortcut
            End Get
            Set(ByVal value As Boolean)
                _showShortcut = value
                RefreshLinks()
            End Set
        End Property

        ''' <summary>Text shown for the shortcut in menus instead of the key names.</summary>
        Public Property ShortcutText() As String
            Get
                Return _shortcutText
            End Get
            Set(ByVal value As String)
                _shortcutText = value
                RefreshLinks()
            End Set
        End Property

        ''' <summary>On a toolbar the command shows a drop-down arrow; clicking it raises DropDownClicked.</summary>
        Public Property DropDown() As Boolean
            Get
                Return _dropDown
            End Get
            Set(ByVal value As Boolean)
                _dropDown = value
                For Each l As C1CommandLink In Links.ToArray()
                    l.Changed()
                Next
            End Set
        End Property

        Friend Sub RefreshLinks()
            For Each l As C1CommandLink In Links.ToArray()
                l.UpdateItem()
            Next
        End Sub

        Friend Function GetImage(ByVal h As C1CommandHolder) As Image
            If _image IsNot Nothing Then Return _image
            If h Is Nothing OrElse h.ImageList Is Nothing OrElse _imageIndex < 0 Then Return Nothing
            If _imageIndex >= h.ImageList.Images.Count Then Return Nothing
            Return h.ImageList.Images(_imageIndex)
        End Function

        ''' <summary>A link of this command was clicked: its Click, then the holder's CommandClick.</summary>
        Friend Sub OnClick(ByVal link As C1CommandLink)
            If Not _enabled Then Return
            RaiseEvent Click(Me, New ClickEventArgs())
            Dim h As C1CommandHolder = Holder
            If h Is Nothing AndAlso link IsNot Nothing Then h = link.HostHolder
            If h IsNot Nothing Then h.OnCommandClick(Me)
        End Sub

        Friend Sub OnDropDownClicked(ByVal link As C1CommandLink)
            If Not _enabled Then Return
            RaiseEvent DropDownClicked(Me, New DropDownEventArgs(link))
        End Sub
    End Class

    ''' <summary>A command that shows a control (e.g. a GroupBox) where it is linked.</summary>
    Public Class C1CommandControl
        Inherits C1Command
        Private _control As Control

        Public Property Control() As Control
            Get
                Return _control
            End Get
            Set(ByVal value As Control)
                _control = value
                For Each l As C1CommandLink In Links.ToArray()
                    l.Changed()
                Next
            End Set
        End Property
    End Class

    ''' <summary>A command that opens a drop-down of links (a menu or submenu).</summary>
    Public Class C1CommandMenu
        Inherits C1Command
        Implements ILinkHost

        Private ReadOnly _links As C1CommandLinks

        Public Event Popup(ByVal sender As Object, ByVal e As EventArgs)

        Public Sub New()
            _links = New C1CommandLinks(Me)
        End Sub

        Public ReadOnly Property CommandLinks() As C1CommandLinks
            Get
                Return _links
            End Get
        End Property

        ''' <summary>
        ''' Only stored in this stub, so every link whose command is visible is shown, whereas in
        ''' ComponentOne setting it to True hides the links not used recently until the user expands
        ''' the menu.
        ''' </summary>
        Public Property HideNonRecentLinks() As Boolean

        Friend Overridable Sub LinksChanged() Implements ILinkHost.LinksChanged
            For Each l As C1CommandLink In Links.ToArray()
                If TypeOf l.Item Is ToolStripDropDownItem Then FillDropDown(CType(l.Item, ToolStripDropDownItem))
            Next
        End Sub

        Friend ReadOnly Property HostHolder() As C1CommandHolder Implements ILinkHost.HostHolder
            Get
                Return Holder
            End Get
        End Property

        Friend Sub FillDropDown(ByVal item As ToolStripDropDownItem)
            C1CommandLink.FillItems(item.DropDownItems, _links, Nothing)
        End Sub

        ''' <summary>The drop-down of one of its links is opening: Popup, then the items are put in that drop-down.</summary>
        Friend Sub OnPopup(ByVal item As ToolStripDropDownItem)
            RaiseEvent Popup(Me, EventArgs.Empty)
            If item IsNot Nothing Then FillDropDown(item)
        End Sub
    End Class

    ''' <summary>A command menu shown as a pop-up (ContextMenuStrip) by ShowContextMenu.</summary>
    Public Class C1ContextMenu
        Inherits C1CommandMenu

        Private _strip As ContextMenuStrip

        Friend Overrides Sub LinksChanged()
            MyBase.LinksChanged()
            If _strip IsNot Nothing Then C1CommandLink.FillItems(_strip.Items, CommandLinks, Nothing)
        End Sub

        ''' <summary>Shows the menu at pos: relative to control, or a screen point when control is Nothing.</summary>
        Public Sub ShowContextMenu(ByVal control As Control, ByVal pos As Point)
            If _strip Is Nothing Then _strip = New ContextMenuStrip()
            OnPopup(Nothing)
            C1CommandLink.FillItems(_strip.Items, CommandLinks, Nothing)
            If control Is Nothing Then
                _strip.Show(pos)
            Else
                _strip.Show(control, pos)
            End If
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso _strip IsNot Nothing Then _strip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>Places a command in a menu or toolbar; Text, if set, overrides the command's text there.</summary>
    Public Class C1CommandLink
        Private _command As C1Command
        Private _text As String = ""
        Private _delimiter As Boolean
        Private _buttonLook As ButtonLookFlags = ButtonLookFlags.Default

        Friend Host As ILinkHost
        Friend Item As ToolStripItem
        Friend Separator As ToolStripSeparator
        Friend Toolbar As C1ToolBar

        Public Sub New()
        End Sub

        Public Sub New(ByVal command As C1Command)
            Me.Command = command
        End Sub

        Public Property Command() As C1Command
            Get
                Return _command
            End Get
            Set(ByVal value As C1Command)
                If _command IsNot Nothing Then _command.Links.Remove(Me)
                _command = value
                If value IsNot Nothing Then value.Links.Add(Me)
                Changed()
            End Set
        End Property

        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
                UpdateItem()
            End Set
        End Property

        ''' <summary>A separator is drawn before this link.</summary>
        Public Property Delimiter() As Boolean
            Get
                Return _delimiter
            End Get
            Set(ByVal value As Boolean)
                _delimiter = value
                Changed()
            End Set
        End Property

        Public Property ButtonLook() As ButtonLookFlags
            Get
                Return _buttonLook
            End Get
            Set(ByVal value As ButtonLookFlags)
                _buttonLook = value
                UpdateItem()
            End Set
        End Property

        ' Order and MDI merge settings of the designer; links show in the order of their collection.
        Public Property SortOrder() As Integer
        ''' <summary>
        ''' Only stored in this stub, so no MDI menu merging takes place, whereas ComponentOne uses
        ''' MergeType and MergeOrder to merge a child form's menu links into the parent form's menu.
        ''' </summary>
        Public Property MergeOrder() As Integer
        Public Property MergeType() As MenuMerge

        ''' <summary>Where the link's item is, in its bar's coordinates.</summary>
        Public ReadOnly Property Bounds() As Rectangle
            Get
                If Item Is Nothing Then Return Rectangle.Empty
                Return Item.Bounds
            End Get
        End Property

        Friend ReadOnly Property HostHolder() As C1CommandHolder
            Get
                If Host Is Nothing Then Return Nothing
                Return Host.HostHolder
            End Get
        End Property

        Friend Sub Changed()
            If Host IsNot Nothing Then Host.LinksChanged()
        End Sub

        ''' <summary>Puts the items of links into items (bar = the toolbar, or Nothing for menus).</summary>
        Friend Shared Sub FillItems(ByVal items As ToolStripItemCollection, ByVal links As C1CommandLinks, ByVal bar As C1ToolBar)
            items.Clear()
            For Each l As C1CommandLink In links
                l.Toolbar = bar
                Dim it As ToolStripItem = l.MakeItem(bar)
                If it Is Nothing Then Continue For
                If l._delimiter AndAlso items.Count > 0 Then
                    If l.Separator Is Nothing Then l.Separator = New ToolStripSeparator()
                    items.Add(l.Separator)
                End If
                items.Add(it)
                l.UpdateItem()
            Next
        End Sub

        Private Function MakeItem(ByVal bar As C1ToolBar) As ToolStripItem
            If _command Is Nothing Then Return Nothing
            If TypeOf _command Is C1CommandControl Then
                Dim c As Control = CType(_command, C1CommandControl).Control
                If c Is Nothing Then Return Nothing
                If Not (TypeOf Item Is ToolStripControlHost AndAlso CType(Item, ToolStripControlHost).Control Is c) Then
                    Item = New ToolStripControlHost(c)
                    ' Disposed with its bar (a ToolStrip disposes its items); its finalizer would dispose the hosted
                    ' control from the finalizer thread at process end and lay out windows that are gone.
                    GC.SuppressFinalize(Item)
                End If
                Return Item
            End If
            Dim want As Type
            If TypeOf _command Is C1CommandMenu Then
                want = If(bar Is Nothing, GetType(ToolStripMenuItem), GetType(ToolStripDropDownButton))
            ElseIf bar IsNot Nothing Then
                want = If(_command.DropDown, GetType(ToolStripSplitButton), GetType(ToolStripButton))
            Else
                want = GetType(ToolStripMenuItem)
            End If
            If Item Is Nothing OrElse Item.GetType() IsNot want Then
                Item = CType(Activator.CreateInstance(want), ToolStripItem)
                If TypeOf _command Is C1CommandMenu Then
                    AddHandler CType(Item, ToolStripDropDownItem).DropDownOpening, AddressOf Item_DropDownOpening
                ElseIf TypeOf Item Is ToolStripSplitButton Then
                    AddHandler CType(Item, ToolStripSplitButton).ButtonClick, AddressOf Item_Click
                    AddHandler CType(Item, ToolStripSplitButton).DropDownOpening, AddressOf Item_DropDownClicked
                Else
                    AddHandler Item.Click, AddressOf Item_Click
                End If
            End If
            If TypeOf _command Is C1CommandMenu Then CType(_command, C1CommandMenu).FillDropDown(CType(Item, ToolStripDropDownItem))
            Return Item
        End Function

        Private Sub Item_Click(ByVal sender As Object, ByVal e As EventArgs)
            If _command IsNot Nothing Then _command.OnClick(Me)
        End Sub

        Private Sub Item_DropDownClicked(ByVal sender As Object, ByVal e As EventArgs)
            If _command IsNot Nothing Then _command.OnDropDownClicked(Me)
        End Sub

        Private Sub Item_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs)
            If TypeOf _command Is C1CommandMenu Then CType(_command, C1CommandMenu).OnPopup(CType(sender, ToolStripDropDownItem))
        End Sub

        ''' <summary>Shows the command's state on the link's item.</summary>
        Friend Sub UpdateItem()
            If Item Is Nothing OrElse _command Is Nothing Then Return
            Dim cmd As C1Command = _command
            Item.Name = cmd.Name
            Item.Available = cmd.Visible
            Item.Enabled = cmd.Enabled
            If Separator IsNot Nothing Then Separator.Available = cmd.Visible
            If TypeOf Item Is ToolStripControlHost Then Return
            Item.Text = If(String.IsNullOrEmpty(_text), cmd.Text, _text)
            Item.Image = cmd.GetImage(If(cmd.Holder, HostHolder))
            If TypeOf Item Is ToolStripMenuItem Then
                Dim mi As ToolStripMenuItem = CType(Item, ToolStripMenuItem)
                mi.Checked = cmd.Checked
                If Not TypeOf cmd Is C1CommandMenu Then
                    mi.ShortcutKeys = If(cmd.Shortcut = Shortcut.None, Keys.None, CType(cmd.Shortcut, Keys))
                    mi.ShowShortcutKeys = cmd.ShowShortcut
                    mi.ShortcutKeyDisplayString = If(String.IsNullOrEmpty(cmd.ShortcutText), Nothing, cmd.ShortcutText)
                End If
                mi.DisplayStyle = If(_buttonLook = ButtonLookFlags.Text, ToolStripItemDisplayStyle.Text, ToolStripItemDisplayStyle.ImageAndText)
            Else
                If TypeOf Item Is ToolStripButton Then CType(Item, ToolStripButton).Checked = cmd.Checked
                Dim look As ButtonLookFlags = _buttonLook
                If look = ButtonLookFlags.Default AndAlso Toolbar IsNot Nothing Then
                    look = If(Toolbar.Horizontal, Toolbar.ButtonLookHorz, Toolbar.ButtonLookVert)
                End If
                Select Case look
                    Case ButtonLookFlags.Text
                        Item.DisplayStyle = ToolStripItemDisplayStyle.Text
                    Case ButtonLookFlags.Image
                        Item.DisplayStyle = ToolStripItemDisplayStyle.Image
                    Case ButtonLookFlags.TextAndImage
                        Item.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                    Case Else
                        Item.DisplayStyle = If(Item.Image Is Nothing, ToolStripItemDisplayStyle.Text, ToolStripItemDisplayStyle.Image)
                End Select
                If Toolbar IsNot Nothing AndAlso Not Toolbar.Horizontal AndAlso Toolbar.ButtonLayoutVert = ButtonLayoutEnum.TextBelow Then
                    Item.TextImageRelation = TextImageRelation.ImageAboveText
                Else
                    Item.TextImageRelation = TextImageRelation.ImageBeforeText
                End If
            End If
        End Sub
    End Class

    ''' <summary>The links of a menu or bar, in the order they show.</summary>
    Public Class C1CommandLinks
        Inherits Collection(Of C1CommandLink)

        Private ReadOnly _host As ILinkHost

        Friend Sub New(ByVal host As ILinkHost)
            _host = host
        End Sub

        Public Sub AddRange(ByVal links As C1CommandLink())
            For Each l As C1CommandLink In links
                Items.Add(l)
                l.Host = _host
            Next
            _host.LinksChanged()
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As C1CommandLink)
            MyBase.InsertItem(index, item)
            item.Host = _host
            _host.LinksChanged()
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As C1CommandLink)
            Release(Me(index))
            MyBase.SetItem(index, item)
            item.Host = _host
            _host.LinksChanged()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Dim l As C1CommandLink = Me(index)
            MyBase.RemoveItem(index)
            Release(l)
            _host.LinksChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each l As C1CommandLink In Me
                Release(l)
            Next
            MyBase.ClearItems()
            _host.LinksChanged()
        End Sub

        Private Sub Release(ByVal l As C1CommandLink)
            If l.Host Is _host Then l.Host = Nothing
        End Sub
    End Class

End Namespace

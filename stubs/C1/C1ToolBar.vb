' Stand-in for ComponentOne's C1.Win.C1Command bars: C1MainMenu (a MenuStrip), C1ToolBar (a ToolStrip)
' and C1CommandDock (the panel that docks toolbars), showing the commands of their CommandLinks.
Imports System.ComponentModel

Namespace C1.Win.C1Command

    ''' <summary>
    ''' Derives from the Windows Forms MenuStrip in this stub, whereas ComponentOne's C1MainMenu is
    ''' a bar control of its own and not a MenuStrip.
    ''' </summary>
    Public Class C1MainMenu
        Inherits MenuStrip
        Implements ILinkHost

        Private ReadOnly _links As C1CommandLinks
        Private _holder As C1CommandHolder

        Public Sub New()
            _links = New C1CommandLinks(Me)
        End Sub

        Public ReadOnly Property CommandLinks() As C1CommandLinks
            Get
                Return _links
            End Get
        End Property

        Public Property CommandHolder() As C1CommandHolder
            Get
                Return _holder
            End Get
            Set(ByVal value As C1CommandHolder)
                If _holder IsNot Nothing Then _holder.Bars.Remove(Me)
                _holder = value
                If value IsNot Nothing Then
                    value.Bars.Add(Me)
                    value.ApplyLook(Me)
                End If
                LinksChanged()
            End Set
        End Property

        Friend Sub LinksChanged() Implements ILinkHost.LinksChanged
            C1CommandLink.FillItems(Items, _links, Nothing)
        End Sub

        Friend ReadOnly Property HostHolder() As C1CommandHolder Implements ILinkHost.HostHolder
            Get
                Return _holder
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Derives from the Windows Forms ToolStrip in this stub, whereas ComponentOne's C1ToolBar is a
    ''' bar control of its own and not a ToolStrip.
    ''' </summary>
    Public Class C1ToolBar
        Inherits ToolStrip
        Implements ILinkHost

        Private ReadOnly _links As C1CommandLinks
        Private ReadOnly _controls As New ControlList()
        Private _holder As C1CommandHolder
        Private _horizontal As Boolean = True
        Private _movable As Boolean = True
        Private _lookHorz As ButtonLookFlags = ButtonLookFlags.Default
        Private _lookVert As ButtonLookFlags = ButtonLookFlags.Default
        Private _layoutVert As ButtonLayoutEnum = ButtonLayoutEnum.TextOnRight

        Public Sub New()
            MyBase.New(New ToolStripItem() {})
            _links = New C1CommandLinks(Me)
            Dock = DockStyle.None
            ApplyDirection()
        End Sub

        ' Set explicitly (also after docking), so a bar docked left or right keeps its own direction.
        Private Sub ApplyDirection()
            LayoutStyle = If(_horizontal, ToolStripLayoutStyle.HorizontalStackWithOverflow, ToolStripLayoutStyle.VerticalStackWithOverflow)
        End Sub

        Public Overrides Property Dock() As DockStyle
            Get
                Return MyBase.Dock
            End Get
            Set(ByVal value As DockStyle)
                MyBase.Dock = value
                ApplyDirection()
            End Set
        End Property

        Public ReadOnly Property CommandLinks() As C1CommandLinks
            Get
                Return _links
            End Get
        End Property

        Public Property CommandHolder() As C1CommandHolder
            Get
                Return _holder
            End Get
            Set(ByVal value As C1CommandHolder)
                If _holder IsNot Nothing Then _holder.Bars.Remove(Me)
                _holder = value
                If value IsNot Nothing Then
                    value.Bars.Add(Me)
                    value.ApplyLook(Me)
                End If
                LinksChanged()
            End Set
        End Property

        ''' <summary>False lays the buttons out top to bottom.</summary>
        Public Property Horizontal() As Boolean
            Get
                Return _horizontal
            End Get
            Set(ByVal value As Boolean)
                _horizontal = value
                ApplyDirection()
                LinksChanged()
            End Set
        End Property

        ''' <summary>Whether the bar shows a grip to move it.</summary>
        Public Property Movable() As Boolean
            Get
                Return _movable
            End Get
            Set(ByVal value As Boolean)
                _movable = value
                GripStyle = If(value, ToolStripGripStyle.Visible, ToolStripGripStyle.Hidden)
            End Set
        End Property

        Public Property ButtonLookHorz() As ButtonLookFlags
            Get
                Return _lookHorz
            End Get
            Set(ByVal value As ButtonLookFlags)
                _lookHorz = value
                LinksChanged()
            End Set
        End Property

        Public Property ButtonLookVert() As ButtonLookFlags
            Get
                Return _lookVert
            End Get
            Set(ByVal value As ButtonLookFlags)
                _lookVert = value
                LinksChanged()
            End Set
        End Property

        Public Property ButtonLayoutVert() As ButtonLayoutEnum
            Get
                Return _layoutVert
            End Get
            Set(ByVal value As ButtonLayoutEnum)
                _layoutVert = value
                LinksChanged()
            End Set
        End Property

        ''' <summary>
        ''' The designer adds the controls of C1CommandControls here; they show through the link of the
        ''' C1CommandControl that names them (a ToolStrip takes no other child controls).
        ''' </summary>
        Public Shadows ReadOnly Property Controls() As ControlList
            Get
                Return _controls
            End Get
        End Property

        ''' <summary>
        ''' Only records each control in a list that nothing reads. Unlike the Controls collection
        ''' of a real control, adding a control here neither makes it a child of the bar nor shows
        ''' it.
        ''' </summary>
        Public Class ControlList
            Private ReadOnly _list As New List(Of Control)
            Public Sub Add(ByVal value As Control)
                _list.Add(value)
            End Sub
        End Class

        Friend Sub LinksChanged() Implements ILinkHost.LinksChanged
            C1CommandLink.FillItems(Items, _links, Me)
        End Sub

        Friend ReadOnly Property HostHolder() As C1CommandHolder Implements ILinkHost.HostHolder
            Get
                Return _holder
            End Get
        End Property
    End Class

    ''' <summary>The panel toolbars sit in; docked at the top unless set otherwise.</summary>
    Public Class C1CommandDock
        Inherits Panel
        Implements ISupportInitialize

        Public Sub New()
            Dock = DockStyle.Top
        End Sub

        Public Property Id() As Integer

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

' Stand-in for ComponentOne's C1.Win.C1Command.C1CommandHolder: keeps a form's commands (Commands,
' found by Name), their ImageList and look, and raises CommandClick for any of its commands clicked.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace C1.Win.C1Command

    Public Class C1CommandHolder
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly _commands As C1Commands
        Private _imageList As ImageList
        Private _lookAndFeel As LookAndFeelEnum = LookAndFeelEnum.Office2003
        Friend ReadOnly Bars As New List(Of ToolStrip)

        Public Event CommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)

        Public Sub New()
            _commands = New C1Commands(Me)
        End Sub

        Public ReadOnly Property Commands() As C1Commands
            Get
                Return _commands
            End Get
        End Property

        ''' <summary>The form the commands belong to.</summary>
        Public Property Owner() As Control

        Public Property ImageList() As ImageList
            Get
                Return _imageList
            End Get
            Set(ByVal value As ImageList)
                _imageList = value
                RefreshAll()
            End Set
        End Property

        Public Property LookAndFeel() As LookAndFeelEnum
            Get
                Return _lookAndFeel
            End Get
            Set(ByVal value As LookAndFeelEnum)
                _lookAndFeel = value
                For Each b As ToolStrip In Bars
                    ApplyLook(b)
                Next
            End Set
        End Property

        Friend Sub ApplyLook(ByVal b As ToolStrip)
            b.RenderMode = If(_lookAndFeel = LookAndFeelEnum.Classic, ToolStripRenderMode.System, ToolStripRenderMode.Professional)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>The designer fills the ImageList after setting it; the images are shown from here on.</summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            RefreshAll()
        End Sub

        Private Sub RefreshAll()
            For Each c As C1Command In _commands
                c.RefreshLinks()
            Next
        End Sub

        Friend Sub OnCommandClick(ByVal cmd As C1Command)
            RaiseEvent CommandClick(Me, New CommandClickEventArgs(cmd))
        End Sub
    End Class

    ''' <summary>The commands of a holder; Item(name) finds one by Name (Nothing if none).</summary>
    Public Class C1Commands
        Inherits Collection(Of C1Command)

        Private ReadOnly _holder As C1CommandHolder

        Friend Sub New(ByVal holder As C1CommandHolder)
            _holder = holder
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As C1Command
            Get
                For Each c As C1Command In Me
                    If c.Name = name Then Return c
                Next
                Return Nothing
            End Get
        End Property

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As C1Command)
            MyBase.InsertItem(index, item)
            item.Holder = _holder
            item.RefreshLinks()
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As C1Command)
            Release(Me(index))
            MyBase.SetItem(index, item)
            item.Holder = _holder
            item.RefreshLinks()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Dim c As C1Command = Me(index)
            MyBase.RemoveItem(index)
            Release(c)
        End Sub

        Protected Overrides Sub ClearItems()
            Dim all As C1Command() = Me.ToArray()
            MyBase.ClearItems()
            For Each c As C1Command In all
                Release(c)
            Next
        End Sub

        Private Sub Release(ByVal c As C1Command)
            If c.Holder Is _holder Then c.Holder = Nothing
        End Sub
    End Class

End Namespace

' Stand-in for the maker's framework Easy.Win (not available): Easy.Win.MdiTabControl.TabControl -- a tab strip
' whose pages host forms (TabPages.Add(form)); a page can be fixed and without close button.
Namespace Easy.Win.MdiTabControl

    Public Class TabControl
        Inherits UserControl
        Public Enum TabAlignment
            Top = 0
            Bottom = 1
        End Enum
        Public Enum Weight
            Soft = 0
            Medium = 1
            Bold = 2
        End Enum
        Public Enum FlowDirection
            LeftToRight = 0
            RightToLeft = 1
        End Enum

        Public Alignment As TabAlignment
        Public HideTabWhenSDI As Boolean
        Public MenuRenderer As Object
        Public SmoothingMode As System.Drawing.Drawing2D.SmoothingMode
        Public TabBorderEnhanceWeight As Weight
        Public TabCloseButtonImage As Image
        Public TabCloseButtonImageDisabled As Image
        Public TabCloseButtonImageHot As Image
        Public TabsDirection As FlowDirection
        Public TabVisible As Boolean = True
        Public BackHighColor As Color
        Public TabBackHighColor As Color

        Friend ReadOnly Tabs As New System.Windows.Forms.TabControl With {.Dock = DockStyle.Fill, .Name = "Tabs"}
        Private m_Pages As TabPageCollection

        Public Sub New()
            m_Pages = New TabPageCollection(Me)
            Controls.Add(Tabs)
            AddHandler Tabs.MouseDoubleClick, Sub(s As Object, e As MouseEventArgs)
                                                  For i As Integer = 0 To Tabs.TabCount - 1
                                                      If Tabs.GetTabRect(i).Contains(e.Location) Then CType(Tabs.TabPages(i), TabPage).CloseTab()
                                                  Next
                                              End Sub
        End Sub

        Public ReadOnly Property TabPages As TabPageCollection
            Get
                Return m_Pages
            End Get
        End Property

        Public ReadOnly Property SelectedTab As TabPage
            Get
                Return CType(Tabs.SelectedTab, TabPage)
            End Get
        End Property
    End Class

    Public Class TabPageCollection
        Implements IEnumerable
        Private m_Owner As TabControl
        Friend Sub New(ByVal Owner As TabControl)
            m_Owner = Owner
        End Sub

        ' Shows Form inside a new page and returns the page.
        Public Function Add(ByVal Form As Form) As TabPage
            Dim p As New TabPage(Form)
            m_Owner.Tabs.TabPages.Add(p)
            m_Owner.Tabs.SelectedTab = p
            Return p
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Integer) As TabPage
            Get
                Return CType(m_Owner.Tabs.TabPages(Index), TabPage)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return m_Owner.Tabs.TabPages.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Owner.Tabs.TabPages.GetEnumerator()
        End Function
    End Class

    Public Class TabPage
        Inherits System.Windows.Forms.TabPage
        Public CloseButtonVisible As Boolean = True
        Public Fixed As Boolean
        Public ReadOnly Form As Form

        Friend Sub New(ByVal Form As Form)
            Me.Form = Form
            Me.Text = Form.Text
            ' The form fills the page. (Docking a maximized child form makes Mono resize it endlessly.)
            Form.WindowState = FormWindowState.Maximized
            Form.TopLevel = False
            Form.FormBorderStyle = FormBorderStyle.None
            Controls.Add(Form)
            Form.Show()
            AddHandler Me.Resize, Sub() Form.Bounds = Me.ClientRectangle
            ' Mono disables every other open form while a dialog is up, this hosted one too: it follows its host instead.
            AddHandler Form.EnabledChanged, Sub()
                                                If Not Form.Enabled AndAlso FindForm() IsNot Nothing AndAlso FindForm().Enabled Then Form.Enabled = True
                                            End Sub
            AddHandler Form.TextChanged, Sub() Me.Text = Form.Text
            AddHandler Form.FormClosed, Sub() If Parent IsNot Nothing Then CType(Parent, System.Windows.Forms.TabControl).TabPages.Remove(Me)
        End Sub

        ' Brings this page to the front.
        Public Shadows Sub [Select]()
            CType(Parent, System.Windows.Forms.TabControl).SelectedTab = Me
        End Sub

        Friend Sub CloseTab()
            If Not Fixed AndAlso CloseButtonVisible Then Form.Close()
        End Sub
    End Class
End Namespace

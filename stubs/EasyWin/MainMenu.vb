' Stand-in for the maker's framework Easy.Win (not available): Easy.Win.MainMenu -- the navigation menu
' (layers t_menu_nvg_layer and their commands t_menu_nvg_command of the database), the navigation panel
' that shows one layer's commands, its CommandClick event, and the window-layout option.
Namespace Easy.Win.MainMenu

    Public Class EasyMenu
        Public Enum WindowsLayoutStyleEnum
            SingleForm_NavigationMenu = 0
            MdiForm_NavigationMenu = 1
            MdiTab_NavigationMenu = 2
        End Enum

        Public UserID As Integer
        Private m_Connection As Easy.Win.EasyDBConnection
        Private m_Event As New EventHandler
        Private m_Commands As DataTable
        ' The menu that panels without their own MainMenu use: the last one given a connection.
        Friend Shared Current As EasyMenu

        Public ReadOnly Property EventHandler As EventHandler
            Get
                Return m_Event
            End Get
        End Property

        Public Property Connection As Easy.Win.EasyDBConnection
            Get
                Return m_Connection
            End Get
            Set(ByVal Value As Easy.Win.EasyDBConnection)
                m_Connection = Value
                m_Commands = Nothing
                Current = Me
            End Set
        End Property

        Public Property WindowsLayoutStyle As WindowsLayoutStyleEnum
            Get
                Return CType(CInt(Val(LocalStore.Read("EasyMenu-WindowsLayoutStyle", 0))), WindowsLayoutStyleEnum)
            End Get
            Set(ByVal Value As WindowsLayoutStyleEnum)
                LocalStore.Save("EasyMenu-WindowsLayoutStyle", CInt(Value))
            End Set
        End Property

        ' The commands of every layer (downloaded from the database once, again by ReDownloadNvgMenu).
        Friend Function Commands() As DataTable
            If m_Commands Is Nothing AndAlso m_Connection IsNot Nothing Then
                m_Commands = m_Connection.GetDataTable("Select c.FLayerID,c.FCommandName,c.FText from t_menu_nvg_command c inner join t_menu_nvg_layer l on c.FLayerID=l.FLayerID order by l.FIndex,c.FIndex")
            End If
            Return m_Commands
        End Function

        Public Sub ReDownloadNvgMenu()
            m_Commands = Nothing
            Commands()
        End Sub

        Friend Sub RaiseCommandClick(ByVal CommandName As String)
            m_Event.RaiseCommandClick(Me, New EventHandler.CommandClickEventArgs(CommandName))
        End Sub

        ' The window-layout option of the navigation panel.
        Public Sub ShowOption(ByVal Panel As NavigationPanel)
            Dim f As New FieldsForm("窗口布局设置")
            f.Name = "frmNvgOption"
            Dim cbo As New ComboBox With {.Name = "cboLayout", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(110, 12), .Width = 250}
            f.AddLabel("lblLayout", "窗口布局:")
            For Each s As String In [Enum].GetNames(GetType(WindowsLayoutStyleEnum))
                cbo.Items.Add(s)
            Next
            cbo.SelectedIndex = CInt(WindowsLayoutStyle)
            f.Controls.Add(cbo)
            cbo.BringToFront()
            If f.ShowDialog() = DialogResult.OK Then WindowsLayoutStyle = CType(cbo.SelectedIndex, WindowsLayoutStyleEnum)
            f.Dispose()
        End Sub
    End Class

    ' Shows the commands of the active layer as buttons; a click raises the menu's CommandClick.
    Public Class NavigationPanel
        Inherits Panel
        Public MdiTabControl As Object
        Public MainMenu As EasyMenu
        Private m_Layer As String = ""
        Private lblLayer As New Label With {.Dock = DockStyle.Top, .Height = 28, .Font = New Font(SystemFonts.DefaultFont.FontFamily, 12, FontStyle.Bold), .Name = "lblLayer"}
        Public ReadOnly Commands As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .Name = "Commands", .Padding = New Padding(16)}

        Public Sub New()
            Controls.Add(Commands)
            Controls.Add(lblLayer)
        End Sub

        Private ReadOnly Property Menu As EasyMenu
            Get
                Return If(MainMenu, EasyMenu.Current)
            End Get
        End Property

        Public Property ActiveLayerID As String
            Get
                Return m_Layer
            End Get
            Set(ByVal Value As String)
                ShowLayer(Value)
            End Set
        End Property

        Public Sub ShowLayer(ByVal LayerID As String)
            m_Layer = LayerID
            lblLayer.Text = LayerID
            Commands.Controls.Clear()
            If Menu Is Nothing OrElse Menu.Commands() Is Nothing Then Exit Sub
            For Each r As DataRow In Menu.Commands().Rows
                If CStr(r("FLayerID")) = LayerID Then
                    Dim Name As String = CStr(r("FCommandName"))
                    Dim b As New Button With {.Name = Name, .Text = CStr(r("FText")), .Size = New Size(120, 48)}
                    Dim m As EasyMenu = Menu
                    AddHandler b.Click, Sub() m.RaiseCommandClick(Name)
                    Commands.Controls.Add(b)
                End If
            Next
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            ShowLayer(m_Layer)
        End Sub
    End Class

    Public Class EventHandler
        Public Class CommandClickEventArgs
            Inherits System.EventArgs
            Public ReadOnly CommandName As String
            Public Sub New(ByVal CommandName As String)
                Me.CommandName = CommandName
            End Sub
        End Class
        Public Event CommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Friend Sub RaiseCommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent CommandClick(sender, e)
        End Sub
    End Class
End Namespace

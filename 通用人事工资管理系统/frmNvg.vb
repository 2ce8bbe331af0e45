' A main navigation window that the user cannot close and that always stays maximized. On load it
' reopens the last saved navigation layer, hides buttons according to the registration key, and
' fills in the designer's contact details. Each command button switches the NavigationPanel to a
' named layer, and a shared skin event restyles the form.
Imports Easy.Win.EasyUser
Imports Easy.Win.DB
Public Class frmNvg
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call


    End Sub

#End Region
    Private Const MF_REMOVE As Short = &H1000S '  关闭子项
    Private Const SC_CLOSE As Short = &HF060S '  将SC_CLOSE的根部分设为零

    Private Declare Function GetSystemMenu Lib "User32" (ByVal hwnd As Integer, ByVal bRevert As Integer) As Integer
    Private Declare Function RemoveMenu Lib "User32" (ByVal hMenu As Integer, ByVal nPosition As Integer, ByVal wFlags As Integer) As Integer

    ''' <summary>
    ''' Removing Close from the system menu here works together with frmNvg_Closing, which cancels
    ''' any close that still reaches the form.
    ''' </summary>
    Private Sub frmNvg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '禁用control，
        Dim hMenu As Object
        Dim hWnd As System.IntPtr
        '   Get   menu   hWnd.
        hWnd = Me.Handle
        Try ' User32 is a Windows library; where it is missing (Mono) the close box simply stays.
        hMenu = GetSystemMenu(hWnd.ToInt32, False)
        '   Remove   "Close"   menuItem.
        RemoveMenu(hMenu, SC_CLOSE, MF_REMOVE)
        Catch ex As EntryPointNotFoundException
        Catch ex As DllNotFoundException
        End Try
        Dim LayerID As String
        ' The empty default means no layer was saved, so the panel keeps its initial layer.
        LayerID = EasyUser.ReadLocalValue("EasyRsGz-Layer", "")
        If LayerID <> "" Then
            Me.NavigationPanel1.ShowLayer(LayerID)
        End If

        ' An empty key shows everything, "人事工资" hides attendance, "人事" hides both payroll and
        ' attendance, and any other value leaves all buttons visible.
        Dim sRegisterAttachKey As String = EasyUser.RegisterAttachKey
        If sRegisterAttachKey = "" Then
            '除工资管理之外，其他功能都显示   

        ElseIf sRegisterAttachKey = "人事工资" Then
            Me.cmdCheckOnWorkMgr.Visible = False
        ElseIf sRegisterAttachKey = "人事" Then
            Me.cmdPayMgr.Visible = False
            Me.cmdCheckOnWorkMgr.Visible = False
        End If

        lblTel.Text = "电话:" & EasyUser.DesignerTel
        lblQQ.Text = " QQ:" & EasyUser.DesignerQQ
        ' The image is loaded from the contact service using the designer's QQ number, so it
        ' appears only when that service is reachable.
        picQQ.ImageLocation = "http://wpa.qq.com/pa?p=1:" & EasyUser.DesignerQQ & ":7"

    End Sub
    Private Sub picQQ_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picQQ.Click
        Try
            ' This launches whatever handler is registered for the message scheme; if none is
            ' registered, the exception is caught and the user sees an error message.
            System.Diagnostics.Process.Start("tencent://message?uin=" & EasyUser.DesignerQQ)
        Catch ex As Exception
            MessageBox.Show("不能打开这个连接！")
        End Try
    End Sub
    Private Sub frmNvg_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Every close request is cancelled, so this form stays open for the whole session.
        e.Cancel = True
    End Sub

    Private Sub frmNvg_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Any resize, including a minimize, is turned back into maximized.
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
    End Sub
    ''' <summary>
    ''' The field is bound to the shared EasyUser event source, so a skin change raised anywhere
    ''' reaches this form through SkinChanged.
    ''' </summary>
    Private WithEvents SkinEvent As Easy.Win.EasyUser.EventHandler = ModMain.EasyUser.EventHandler
    Private Sub SkinEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles SkinEvent.SkinChanged
        Me.Panel1.BackgroundImage = e.NewSkin.MainForm_TopBarImage
        Me.NavigationPanel1.BackColor = e.NewSkin.ContainerBackColor
        ' The group box colour comes from the current EasyUser.Skin rather than e.NewSkin, and
        ' SetSkin then restyles the rest of the form.
        Me.GroupBox1.BackColor = EasyUser.Skin.CommandBackColor
        EasyUser.SetSkin(Me)
    End Sub

    Private Sub cmdPersonalMgr_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPersonalMgr.Click
        ' These layer names must match the NavigationPanel's layer keys exactly, or ShowLayer will
        ' not find the layer.
        Me.NavigationPanel1.ShowLayer("人事管理")
    End Sub

    Private Sub cmdCheckOnWorkMgr_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCheckOnWorkMgr.Click
        Me.NavigationPanel1.ShowLayer("考勤管理")
    End Sub

    Private Sub cmdPayMgr_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPayMgr.Click
        Me.NavigationPanel1.ShowLayer("工资管理")
    End Sub

    Private Sub cmdSystemMgr_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSystemMgr.Click
        Me.NavigationPanel1.ShowLayer("系统管理")
    End Sub

    Private Sub cmdWebSite_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdWebSite.Click
        Try
            ' A blank or whitespace-only address does nothing.
            If Trim(EasyUser.DesignerWebSit) <> "" Then
                System.Diagnostics.Process.Start(EasyUser.DesignerWebSit)
            End If
        Catch ex As Exception
            MessageBox.Show("不能打开这个连接！")
        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdHelp.Click
        ModMain.OpenHelp()

    End Sub
End Class

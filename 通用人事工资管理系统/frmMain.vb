' Main window of the personnel and payroll program. It hosts the navigation form frmNvg as a fixed
' tab in TabControl1 and routes menu commands to the Easy library modules. Load restores the last
' navigation layer and the panel toggles from local values, hides menus according to the
' registration key, and hands the Cnn connection and UserID to EasyRSGZ. Closing saves the active
' layer. Change-user re-login pushes a fresh Cnn and UserID into all Easy modules, and language
' and skin changes arrive through UserEvent.
Imports Easy.Win.MainMenu
Imports Easy.Win.EasyBase

Public Class frmMain
    ''' <summary>
    ''' Created together with the form. The constructor adds it as a tab, Load and FormClosed read
    ''' and write its active layer ID, and the section handlers switch its layer by name.
    ''' </summary>
    Dim frmNvg As New frmNvg

    Private Sub cmdBaseMgr_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdBaseMgr.Click
        EasyBase.Show(Me)
    End Sub

    Private Sub cmdUserMgr_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUserMgr.Click
        EasyUser.ShowUser(Me)
    End Sub


    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The layer ID is saved under the same key "EasyRsGz-Layer" that Load reads, so the next start
    ''' reopens the layer that was active at close.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        AlarmItem1.Dispose()
        MessageReceiver1.Dispose()

        EasyUser.SaveLocalValue("EasyRsGz-Layer", frmNvg.NavigationPanel1.ActiveLayerID)
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '打开软件前用过的页面
        Dim NView As String

        ' The default "" means nothing was saved, and the navigation panel then keeps its own
        ' starting layer.
        NView = EasyUser.ReadLocalValue("EasyRsGz-Layer", "")
        If NView <> "" Then
            frmNvg.NavigationPanel1.ShowLayer(NView)
        End If


        '隐藏一些菜单项
        Select Case EasyUser.RegisterAttachKey
            ' An empty key hides nothing, "人事工资" hides only attendance, and "人事" hides both pay
            ' and attendance. With no Case Else, any other key value also leaves all menus
            ' visible.
            Case ""
            Case "人事工资"
                cmdCheckOnWorkMgr.Visible = False
            Case "人事"
                cmdPayMgr.Visible = False
                cmdCheckOnWorkMgr.Visible = False
        End Select


        lblTel.Text = "电话:" & EasyUser.DesignerTel
        lblQQ.Text = " QQ:" & EasyUser.DesignerQQ
        ' The picture is loaded from a URL built from DesignerQQ, so an empty DesignerQQ still
        ' produces a request, just with an empty number.
        picQQ.ImageLocation = "http://wpa.qq.com/pa?p=1:" & EasyUser.DesignerQQ & ":7"

        stbClientName.Text = "使用单位:" & EasyUser.ClientName
        stbUserName.Text = "操作员:" & EasyUser.GetLoginUserRealName()
        stbDeveloper.Text = "开发单位:" & EasyUser.Designer
        ' Only EasyRSGZ receives the connection and user ID here. cmdChangeUser_Click is where all
        ' the Easy modules get them after a re-login.
        EasyRSGZ.Connection = Cnn
        EasyRSGZ.UserID = UserID
        EasyRSGZ.ApplicationTitle = Application.ProductName

        ' The timer is enabled only when the stored value is exactly "1". Its tick then opens the
        ' alarm window once.
        If EasyUser.ReadLocalValue("AutoShowAfterStart", "0") = "1" Then
            Timer1.Enabled = True
        End If
        If EasyUser.BuyOnLine = "" Then
            cmdBuyOnLine.Visible = False
        End If
        ' The default is the integer 1, and the result is compared with "1", so a missing value
        ' shows the logo panel. A stored "0" unchecks the command and hides Panel1.
        cmdShowLogoPanel.Checked = (EasyUser.ReadLocalValue("ShowLogoPanel", 1) = "1")
        Panel1.Visible = cmdShowLogoPanel.Checked

        ' Same rule for the message panel. When it is unchecked, Panel2 of the splitter is
        ' collapsed, not just hidden.
        cmdShowMessagePanel.Checked = (EasyUser.ReadLocalValue("ShowMessagePanel", 1) = "1")
        SplitContainer1.Panel2Collapsed = Not (cmdShowMessagePanel.Checked)

        ' All three modules report to the same status bar panels. EasyBase gets only the state
        ' panel.
        EasyReport.StatusBarStatePanel = stbState
        EasyReport.StatusBarHelpPanel = stbHelp

        EasyBill.StatusBarStatePanel = stbState
        EasyBill.StatusBarHelpPanel = stbHelp

        EasyBase.StatusBarStatePanel = stbState
    End Sub

    Private Sub picQQ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picQQ.Click
        Try
            ' The tencent: URI works only where a handler for it is registered. Any exception from
            ' Process.Start ends in the same message.
            Process.Start("tencent://message?uin=" & EasyUser.DesignerQQ)
        Catch ex As Exception
            MessageBox.Show("不能打开这个连接！")
        End Try

    End Sub

    Private Sub cmdReports_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdReports.Click
        ' The "人事" edition passes "01" as the first argument and every other edition passes "",
        ' which matches the menus hidden for that edition in Load.
        If EasyUser.RegisterAttachKey <> "人事" Then
            EasyReport.ShowReportList("", , Me)
        Else
            EasyReport.ShowReportList("01", , Me)
        End If

    End Sub

    Private Sub cmdSN_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSN.Click
        EasyUser.Register()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdHelp.Click
        OpenHelp()
    End Sub

    Private Sub cmdAbout_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAbout.Click
        ' Modal, so Dispose runs only after the dialog closes.
        Dim f As New frmAbout()
        f.ShowDialog()
        f.Dispose()
        f = Nothing
    End Sub

    ''' <summary>
    ''' Bound at construction to the shared EasyMenu handler object. WithEvents lets CommandClick
    ''' below receive menu commands defined outside this form.
    ''' </summary>
    Private WithEvents MenuEvent As Easy.Win.MainMenu.EventHandler = EasyMenu.EventHandler

    Private Sub MenuEvent_CommandClick(ByVal sender As System.Object, ByVal e As Easy.Win.MainMenu.EventHandler.CommandClickEventArgs) Handles MenuEvent.CommandClick
        ' Commands are matched by name, and a name with no Case here is ignored without error.
        Select Case e.CommandName
            Case "WorkSchemeMgr" '命令菜单：工作日历表管理
                EasyRSGZ.WorkSchemeMgr()
            Case "WorkCardDataMgr" '命令菜单：原始考勤记录管理
                EasyRSGZ.WorkCardDataMgr()
            Case "WorkCalculateMgr" '命令菜单：考勤计算
                EasyRSGZ.WorkCalculateMgr()

            Case "WorkCountMgr" '命令菜单：考勤结果查询
                EasyRSGZ.WorkCountMgr()

            Case "PayProjectMgr" '命令菜单：工资项目管理
                EasyRSGZ.ProjectMgr()
            Case "ProjectDistribute" '命令菜单：工资项目分配
                EasyRSGZ.ProjDistribute()


            Case "StandardPayMgr" '命令菜单：标准工资设置
                EasyRSGZ.StandardPayMgr()
            Case "MonthPayMgr" '命令菜单：月度工资
                EasyRSGZ.PayMgr()
            Case "DeviceMgr"
                Easy.Win.ICDevice.ICDevice.DeviceMgr()
            Case "WorkDataClearUp"
                EasyRSGZ.WorkDataClearUp()
            Case "SignIn" '签到功能
                EasyRSGZ.WorkSignIn()
            Case "SignOut" '签退功能
                EasyRSGZ.WorkSignOut()
            Case "ReadCard"
                EasyRSGZ.ComputerReadCardTime()
            Case "DBBackup"
                EasyUser.DBBackup()
            Case "DBInitialize"
                ' Routing through cmdInit_Click keeps the administrator check. Passing Nothing for
                ' e works because that handler does not read it.
                cmdInit_Click(cmdInit, Nothing)

        End Select
    End Sub

    ''' <summary>
    ''' Shared EasyUser handler object whose LanguageChanged, SkinChanged and AfterRegisterClient
    ''' events update this form.
    ''' </summary>
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler = EasyUser.EventHandler


    Private Sub UserEvent_LanguageChanged(ByVal sender As System.Object, ByVal e As Easy.Win.EasyUser.EventHandler.LanguageChangedEventArgs) Handles UserEvent.LanguageChanged
        ' The form and its menu holder are re-translated under the keys "MainWin" and
        ' "MainWin.Menu".
        EasyUser.SetFormLanguage("MainWin", Me)
        EasyUser.SetCommandLanguage("MainWin.Menu", C1CommandHolder1)
    End Sub

    Private Sub UserEvent_SkinChanged(ByVal sender As System.Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        ' Layout is suspended so the many colour changes cause a single relayout at ResumeLayout.
        Me.SuspendLayout()
        Panel1.BackgroundImage = e.NewSkin.MainForm_TopBarImage
        frmNvg.NavigationPanel1.BackColor = e.NewSkin.ContainerBackColor
        GroupBox1.BackColor = EasyUser.Skin.CommandBackColor

        ' The menu, dock, toolbar, status strip and tab colours are assigned after SetSkin, so
        ' these explicit values from the new skin are the ones that stay.
        EasyUser.SetSkin(Me)

        C1MainMenu1.BackColor = e.NewSkin.CommandBackColor
        C1CommandDock1.BackColor = e.NewSkin.CommandBackColor
        C1ToolBar1.BackColor = e.NewSkin.CommandBackColor


        C1CommandHolder1.LookAndFeel = e.NewSkin.CommandLookAndFeel

        StatusStrip1.BackColor = e.NewSkin.CommandBackColor

        TabControl1.BackHighColor = e.NewSkin.CommandBackColor
        TabControl1.TabBackHighColor = e.NewSkin.CommandBackColor
        Me.ResumeLayout()

    End Sub

    Private Sub cmdChangeUser_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdChangeUser.Click
        ' Nothing changes when login fails. On success, every module listed gets the new
        ' connection and user ID, so a module added to the program later must also be added to
        ' both lists here.
        If EasyUser.Login() Then
            Cnn = EasyUser.Connection
            EasyBase.Connection = Cnn
            EasyBill.Connection = Cnn
            EasyReport.Connection = Cnn
            EasyWhere.Connection = Cnn
            EasyPrint.Connection = Cnn
            EasyMenu.Connection = Cnn
            EasyRSGZ.Connection = Cnn
            EasyOA.Connection = Cnn

            UserID = EasyUser.LoginUserID
            EasyBase.UserID = UserID
            EasyBill.UserID = UserID
            EasyReport.UserID = UserID
            EasyWhere.UserID = UserID
            EasyPrint.UserID = UserID
            EasyMenu.UserID = UserID
            EasyRSGZ.UserID = UserID
            EasyOA.UserID = UserID

            stbUserName.Text = "操作员:" & EasyUser.GetLoginUserRealName()
        End If
    End Sub

    Private Sub cmdDBBackup_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDBBackup.Click
        EasyUser.DBBackup()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Me.ActiveMdiChild.Close()
    End Sub

    ''' <summary>
    ''' Refreshes the client name shown in the status bar after registration.
    ''' </summary>
    Private Sub UserEvent_AfterRegisterClient(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserEvent.AfterRegisterClient
        stbClientName.Text = "使用单位:" & EasyUser.ClientName
    End Sub

    Private Sub cmdParaSet_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdParaSet.Click
        ' Parameter setup opens only for administrators. CheckIsAdministrator decides what a
        ' non-administrator sees.
        If EasyUser.CheckIsAdministrator() Then
            EasyRSGZ.ParaSet()
        End If
    End Sub

    Private Sub cmdInit_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdInit.Click
        If EasyUser.CheckIsAdministrator() Then
            Dim f As New frmSysInitialize()
            f.ShowDialog()
            f.Dispose()
            f = Nothing
        End If
    End Sub

    Private Sub cmdWebSite_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdWebSite.Click
        Try
            ' An empty website address is skipped quietly, and a failed launch shows the same
            ' message as the other links.
            If EasyUser.DesignerWebSit <> "" Then
                Process.Start(EasyUser.DesignerWebSit)
            End If
        Catch ex As Exception
            MessageBox.Show("不能打开这个连接！")
        End Try
    End Sub

    Private Sub cmdAlarm_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAlarm.Click
        Dim f As New frmAlarm()
        ' Opened modeless with this form as its owner, so it stays above the main window and is
        ' not disposed here.
        f.Owner = Me
        f.Show()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabled first so the alarm window opens only once per start.
        Timer1.Enabled = False
        cmdAlarm_Click(cmdAlarm, Nothing)
    End Sub

    Private Sub cmdOperaterLog_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdOperaterLog.Click
        EasyUser.ShowOperateLog(Me)
    End Sub

    Private Sub cmdLockSystem_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLockSystem.Click
        EasyUser.LockSystem()
    End Sub

    Private Sub cmdSetPeriodDay_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetPeriodDay.Click
        EasyRSGZ.PeriodDaySet()
    End Sub

    Private Sub cmdBuyOnLine_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdBuyOnLine.Click
        Try
            Process.Start(EasyUser.BuyOnLine)
        Catch ex As Exception
            MessageBox.Show("不能打开这个连接！")
        End Try
    End Sub

    Private Sub cmdCheckCenter_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCheckCenter.Click
        EasyBill.BillMgrCenter(Me, "信息批处理中心")
    End Sub

    Private Sub cmdUpdateModeSet_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUpdateModeSet.Click
        EasyUser.UpdateModeSet()
    End Sub

    Private Sub cmdUpdateOnLine_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUpdateOnLine.Click
        EasyUser.UpdateOnLine()
    End Sub

    Private Sub cmdCodeFormatMgr_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCodeFormatMgr.Click
        EasyUser.DataCodeFormatSet()
    End Sub

    Private Sub cmdRefreshNvgMenu_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRefreshNvgMenu.Click
        ' After the menu is re-downloaded, the current layer is shown again so the panel redraws
        ' it from the new menu data.
        EasyMenu.ReDownloadNvgMenu()
        frmNvg.NavigationPanel1.ShowLayer(frmNvg.NavigationPanel1.ActiveLayerID)
    End Sub

    Private Sub cmdDesigner_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDesigner.Click
        ' Nothing happens when the designer executable is missing from the startup folder.
        ' Administrators get UserID appended after "ValdaLor", and everyone else gets only
        ' "ValdaLor".
        If System.IO.File.Exists(Application.StartupPath & "\Easy.Designer.exe") Then
            If EasyUser.CheckIsAdministrator(, False) Then

                Process.Start(Application.StartupPath & "\Easy.Designer.exe", "ValdaLor " & UserID)
            Else
                Process.Start(Application.StartupPath & "\Easy.Designer.exe", "ValdaLor")
            End If
        End If
    End Sub

    Private Sub cmdShowMessagePanel_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShowMessagePanel.Click
        ' sender is used late-bound. The new checked state drives the splitter and is saved as 1
        ' or 0 for Load to read.
        sender.Checked = (Not sender.Checked)
        SplitContainer1.Panel2Collapsed = Not sender.Checked
        EasyUser.SaveLocalValue("ShowMessagePanel", IIf(sender.Checked, 1, 0))
    End Sub

    Private Sub cmdPersonalMgr_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPersonalMgr.Click
        ' Switches the navigation layer by name and selects the first tab page. The other section
        ' handlers below follow the same pattern.
        frmNvg.NavigationPanel1.ShowLayer("人事管理")
        TabControl1.TabPages(0).Select()
    End Sub


    Private Sub cmdCheckOnWorkMgr_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCheckOnWorkMgr.Click
        frmNvg.NavigationPanel1.ShowLayer("考勤管理")
        TabControl1.TabPages(0).Select()
    End Sub

    Private Sub cmdPayMgr_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPayMgr.Click
        frmNvg.NavigationPanel1.ShowLayer("工资管理")
        TabControl1.TabPages(0).Select()
    End Sub

    Private Sub cmdSystemMgr_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSystemMgr.Click
        frmNvg.NavigationPanel1.ShowLayer("系统管理")
        TabControl1.TabPages(0).Select()

    End Sub

    Private Sub cmdShowLogoPanel_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShowLogoPanel.Click
        ' Toggles the command, then shows or hides Panel1 to match and saves 1 or 0 under
        ' "ShowLogoPanel".
        cmdShowLogoPanel.Checked = (Not cmdShowLogoPanel.Checked)
        Panel1.Visible = cmdShowLogoPanel.Checked
        EasyUser.SaveLocalValue("ShowLogoPanel", IIf(cmdShowLogoPanel.Checked, 1, 0))
    End Sub

    Private Sub cmdNvgOption_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdNvgOption.Click
        EasyMenu.ShowOption(frmNvg.NavigationPanel1)
        ' Checked is set to the opposite of the wanted state because the click handler flips it.
        ' With SingleForm_NavigationMenu, False becomes True, so the logo panel is shown and 1 is
        ' saved. With any other style, True becomes False, so the panel is hidden and 0 is saved.
        If EasyMenu.WindowsLayoutStyle = EasyMenu.WindowsLayoutStyleEnum.SingleForm_NavigationMenu Then
            cmdShowLogoPanel.Checked = False
        Else
            cmdShowLogoPanel.Checked = True
        End If
        ' Passing Nothing works because the handler reads only the cmdShowLogoPanel field, not
        ' sender or e.
        cmdShowLogoPanel_Click(Nothing, Nothing)

    End Sub

#Region " Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' Fills the language and skin menus, then places frmNvg in the tab control so it exists before
    ''' Load restores a layer.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器要求此调用。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化

        EasyUser.LoadLanguagesMenu(cmdLanguageMenu)
        ' The language menu is hidden when loading produced no entries.
        If cmdLanguageMenu.CommandLinks.Count = 0 Then
            cmdLanguageMenu.Visible = False
        End If

        EasyUser.LoadSkinsMenu(cmdSkinMenu)

        ' The navigation panel is linked to TabControl1 and frmNvg is added as a tab with no close
        ' button, fixed in place.
        frmNvg.NavigationPanel1.MdiTabControl = TabControl1
        With TabControl1.TabPages.Add(frmNvg)
            .CloseButtonVisible = False
            .Fixed = True
        End With
    End Sub

#End Region


End Class

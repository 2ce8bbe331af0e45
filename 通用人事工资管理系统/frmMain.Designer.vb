Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意：以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    Friend WithEvents C1MainMenu1 As C1.Win.C1Command.C1MainMenu
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdBaseSetMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdHelpMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdHelp As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdAbout As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdBaseMgr As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink15 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdUserMgr As C1.Win.C1Command.C1Command
    Friend WithEvents cmdExit As C1.Win.C1Command.C1Command
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandLink17 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents C1CommandLink26 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSN As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink27 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFileMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink28 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink30 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSkinMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink32 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdChangeUser As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink35 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDBBackup As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink31 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdParaSet As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink18 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink19 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink20 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdInit As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReports As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdWebSite As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdAlarm As C1.Win.C1Command.C1Command
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents stbState As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbHelp As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbClientName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbUserName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbDeveloper As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdOperaterLog As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdLockSystem As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSetPeriodDay As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdBuyOnLine As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCheckCenter As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink14 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink16 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink21 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdUpdateModeSet As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink22 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdUpdateOnLine As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink23 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCodeFormatMgr As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink24 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdRefreshNvgMenu As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink25 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDesigner As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink29 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink33 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdShowMessagePanel As C1.Win.C1Command.C1Command
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdPersonalMgr As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPayMgr As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSystemMgr As C1.Win.C1Command.C1Command
    Friend WithEvents C1Command1 As C1.Win.C1Command.C1Command
    Friend WithEvents C1Command2 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCheckOnWorkMgr As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandControl2 As C1.Win.C1Command.C1CommandControl
    Friend WithEvents C1ToolBar2 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandLink34 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink36 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink37 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink38 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink39 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink40 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandControl3 As C1.Win.C1Command.C1CommandControl
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents picQQ As System.Windows.Forms.PictureBox
    Friend WithEvents lblTel As System.Windows.Forms.Label
    Friend WithEvents lblQQ As System.Windows.Forms.Label
    Friend WithEvents C1CommandLink42 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents AlarmItem1 As Easy.Win.EasyReport.AlarmItem
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents MessageReceiver1 As Easy.Win.EasyReport.MessageReceiver
    Friend WithEvents MessageSender1 As Easy.Win.EasyReport.MessageSender
    Friend WithEvents TabControl1 As Easy.Win.MdiTabControl.TabControl
    Friend WithEvents C1CommandLink41 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdShowLogoPanel As C1.Win.C1Command.C1Command
    Friend WithEvents C1ToolBar3 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandLink43 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdNvgOption As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink45 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents C1CommandDock2 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1CommandLink44 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdLanguageMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    '注意：以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdBaseSetMenu = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink23 = New C1.Win.C1Command.C1CommandLink
        Me.cmdCodeFormatMgr = New C1.Win.C1Command.C1Command
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink
        Me.cmdBaseMgr = New C1.Win.C1Command.C1Command
        Me.C1CommandLink15 = New C1.Win.C1Command.C1CommandLink
        Me.cmdUserMgr = New C1.Win.C1Command.C1Command
        Me.C1CommandLink31 = New C1.Win.C1Command.C1CommandLink
        Me.cmdParaSet = New C1.Win.C1Command.C1Command
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSetPeriodDay = New C1.Win.C1Command.C1Command
        Me.C1CommandLink20 = New C1.Win.C1Command.C1CommandLink
        Me.cmdInit = New C1.Win.C1Command.C1Command
        Me.cmdHelpMenu = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink
        Me.cmdHelp = New C1.Win.C1Command.C1Command
        Me.C1CommandLink25 = New C1.Win.C1Command.C1CommandLink
        Me.cmdDesigner = New C1.Win.C1Command.C1Command
        Me.C1CommandLink21 = New C1.Win.C1Command.C1CommandLink
        Me.cmdUpdateModeSet = New C1.Win.C1Command.C1Command
        Me.C1CommandLink22 = New C1.Win.C1Command.C1CommandLink
        Me.cmdUpdateOnLine = New C1.Win.C1Command.C1Command
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        Me.cmdBuyOnLine = New C1.Win.C1Command.C1Command
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.cmdWebSite = New C1.Win.C1Command.C1Command
        Me.C1CommandLink26 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSN = New C1.Win.C1Command.C1Command
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.cmdAbout = New C1.Win.C1Command.C1Command
        Me.cmdExit = New C1.Win.C1Command.C1Command
        Me.cmdFileMenu = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdAlarm = New C1.Win.C1Command.C1Command
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink
        Me.cmdCheckCenter = New C1.Win.C1Command.C1Command
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink
        Me.cmdReports = New C1.Win.C1Command.C1Command
        Me.C1CommandLink32 = New C1.Win.C1Command.C1CommandLink
        Me.cmdChangeUser = New C1.Win.C1Command.C1Command
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.cmdOperaterLog = New C1.Win.C1Command.C1Command
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.cmdLockSystem = New C1.Win.C1Command.C1Command
        Me.C1CommandLink44 = New C1.Win.C1Command.C1CommandLink
        Me.cmdLanguageMenu = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink30 = New C1.Win.C1Command.C1CommandLink
        Me.cmdSkinMenu = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink24 = New C1.Win.C1Command.C1CommandLink
        Me.cmdRefreshNvgMenu = New C1.Win.C1Command.C1Command
        Me.C1CommandLink41 = New C1.Win.C1Command.C1CommandLink
        Me.cmdShowLogoPanel = New C1.Win.C1Command.C1Command
        Me.C1CommandLink33 = New C1.Win.C1Command.C1CommandLink
        Me.cmdShowMessagePanel = New C1.Win.C1Command.C1Command
        Me.C1CommandLink35 = New C1.Win.C1Command.C1CommandLink
        Me.cmdDBBackup = New C1.Win.C1Command.C1Command
        Me.C1CommandLink28 = New C1.Win.C1Command.C1CommandLink
        Me.cmdPersonalMgr = New C1.Win.C1Command.C1Command
        Me.cmdPayMgr = New C1.Win.C1Command.C1Command
        Me.cmdSystemMgr = New C1.Win.C1Command.C1Command
        Me.C1Command1 = New C1.Win.C1Command.C1Command
        Me.C1Command2 = New C1.Win.C1Command.C1Command
        Me.cmdCheckOnWorkMgr = New C1.Win.C1Command.C1Command
        Me.C1CommandControl2 = New C1.Win.C1Command.C1CommandControl
        Me.C1CommandControl3 = New C1.Win.C1Command.C1CommandControl
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.picQQ = New System.Windows.Forms.PictureBox
        Me.lblTel = New System.Windows.Forms.Label
        Me.lblQQ = New System.Windows.Forms.Label
        Me.cmdNvgOption = New C1.Win.C1Command.C1Command
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1CommandLink27 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.C1ToolBar3 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandLink43 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink45 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandLink18 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink19 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink16 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink29 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink17 = New C1.Win.C1Command.C1CommandLink
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.stbState = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbHelp = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbClientName = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbUserName = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbDeveloper = New System.Windows.Forms.ToolStripStatusLabel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.C1ToolBar2 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandLink34 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink36 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink37 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink38 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink39 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink40 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink42 = New C1.Win.C1Command.C1CommandLink
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.TabControl1 = New Easy.Win.MdiTabControl.TabControl
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.AlarmItem1 = New Easy.Win.EasyReport.AlarmItem
        Me.Label3 = New System.Windows.Forms.Label
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.MessageReceiver1 = New Easy.Win.EasyReport.MessageReceiver
        Me.MessageSender1 = New Easy.Win.EasyReport.MessageSender
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.C1CommandDock2 = New C1.Win.C1Command.C1CommandDock
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.picQQ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.C1ToolBar2.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.C1CommandDock2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock2.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1MainMenu1
        '
        Me.C1MainMenu1.AccessibleName = "Menu Bar"
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink27, Me.C1CommandLink7, Me.C1CommandLink9})
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.C1MainMenu1.Name = "C1MainMenu1"
        Me.C1MainMenu1.Size = New System.Drawing.Size(840, 19)
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdBaseSetMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelpMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelp)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAbout)
        Me.C1CommandHolder1.Commands.Add(Me.cmdBaseMgr)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUserMgr)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExit)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSN)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFileMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSkinMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdChangeUser)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDBBackup)
        Me.C1CommandHolder1.Commands.Add(Me.cmdParaSet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdInit)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReports)
        Me.C1CommandHolder1.Commands.Add(Me.cmdWebSite)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAlarm)
        Me.C1CommandHolder1.Commands.Add(Me.cmdOperaterLog)
        Me.C1CommandHolder1.Commands.Add(Me.cmdLockSystem)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetPeriodDay)
        Me.C1CommandHolder1.Commands.Add(Me.cmdBuyOnLine)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCheckCenter)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUpdateModeSet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUpdateOnLine)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCodeFormatMgr)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRefreshNvgMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDesigner)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowMessagePanel)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPersonalMgr)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPayMgr)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSystemMgr)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command1)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCheckOnWorkMgr)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandControl2)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandControl3)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowLogoPanel)
        Me.C1CommandHolder1.Commands.Add(Me.cmdNvgOption)
        Me.C1CommandHolder1.Commands.Add(Me.cmdLanguageMenu)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdBaseSetMenu
        '
        Me.cmdBaseSetMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink23, Me.C1CommandLink12, Me.C1CommandLink15, Me.C1CommandLink31, Me.C1CommandLink6, Me.C1CommandLink20})
        Me.cmdBaseSetMenu.HideNonRecentLinks = False
        Me.cmdBaseSetMenu.Name = "cmdBaseSetMenu"
        Me.cmdBaseSetMenu.Text = "基础设置(&B)"
        '
        'C1CommandLink23
        '
        Me.C1CommandLink23.Command = Me.cmdCodeFormatMgr
        '
        'cmdCodeFormatMgr
        '
        Me.cmdCodeFormatMgr.Name = "cmdCodeFormatMgr"
        Me.cmdCodeFormatMgr.Text = "编码格式管理"
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.cmdBaseMgr
        Me.C1CommandLink12.SortOrder = 1
        '
        'cmdBaseMgr
        '
        Me.cmdBaseMgr.ImageIndex = 1
        Me.cmdBaseMgr.Name = "cmdBaseMgr"
        Me.cmdBaseMgr.Text = "基础资料管理(&B)"
        '
        'C1CommandLink15
        '
        Me.C1CommandLink15.Command = Me.cmdUserMgr
        Me.C1CommandLink15.Delimiter = True
        Me.C1CommandLink15.SortOrder = 2
        '
        'cmdUserMgr
        '
        Me.cmdUserMgr.ImageIndex = 3
        Me.cmdUserMgr.Name = "cmdUserMgr"
        Me.cmdUserMgr.Text = "操作用户及权限管理(&U)"
        '
        'C1CommandLink31
        '
        Me.C1CommandLink31.Command = Me.cmdParaSet
        Me.C1CommandLink31.SortOrder = 3
        '
        'cmdParaSet
        '
        Me.cmdParaSet.Name = "cmdParaSet"
        Me.cmdParaSet.Text = "扣缴个人所得税报告表参数设置"
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdSetPeriodDay
        Me.C1CommandLink6.SortOrder = 4
        '
        'cmdSetPeriodDay
        '
        Me.cmdSetPeriodDay.Name = "cmdSetPeriodDay"
        Me.cmdSetPeriodDay.Text = "月末统计日设定"
        '
        'C1CommandLink20
        '
        Me.C1CommandLink20.Command = Me.cmdInit
        Me.C1CommandLink20.Delimiter = True
        Me.C1CommandLink20.SortOrder = 5
        '
        'cmdInit
        '
        Me.cmdInit.ImageIndex = 11
        Me.cmdInit.Name = "cmdInit"
        Me.cmdInit.Text = "系统初始化"
        '
        'cmdHelpMenu
        '
        Me.cmdHelpMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink10, Me.C1CommandLink25, Me.C1CommandLink21, Me.C1CommandLink22, Me.C1CommandLink8, Me.C1CommandLink3, Me.C1CommandLink26, Me.C1CommandLink11})
        Me.cmdHelpMenu.HideNonRecentLinks = False
        Me.cmdHelpMenu.Name = "cmdHelpMenu"
        Me.cmdHelpMenu.Text = "帮助(&H)"
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Text
        Me.C1CommandLink10.Command = Me.cmdHelp
        '
        'cmdHelp
        '
        Me.cmdHelp.ImageIndex = 14
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.cmdHelp.Text = "帮助(&H)"
        '
        'C1CommandLink25
        '
        Me.C1CommandLink25.Command = Me.cmdDesigner
        Me.C1CommandLink25.SortOrder = 1
        '
        'cmdDesigner
        '
        Me.cmdDesigner.ImageIndex = 13
        Me.cmdDesigner.Name = "cmdDesigner"
        Me.cmdDesigner.Text = "开发平台"
        '
        'C1CommandLink21
        '
        Me.C1CommandLink21.Command = Me.cmdUpdateModeSet
        Me.C1CommandLink21.SortOrder = 2
        '
        'cmdUpdateModeSet
        '
        Me.cmdUpdateModeSet.Name = "cmdUpdateModeSet"
        Me.cmdUpdateModeSet.Text = "升级模式设置"
        '
        'C1CommandLink22
        '
        Me.C1CommandLink22.Command = Me.cmdUpdateOnLine
        Me.C1CommandLink22.SortOrder = 3
        '
        'cmdUpdateOnLine
        '
        Me.cmdUpdateOnLine.Name = "cmdUpdateOnLine"
        Me.cmdUpdateOnLine.Text = "在线升级"
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdBuyOnLine
        Me.C1CommandLink8.SortOrder = 4
        '
        'cmdBuyOnLine
        '
        Me.cmdBuyOnLine.Name = "cmdBuyOnLine"
        Me.cmdBuyOnLine.Text = "在线购买"
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Text
        Me.C1CommandLink3.Command = Me.cmdWebSite
        Me.C1CommandLink3.SortOrder = 5
        '
        'cmdWebSite
        '
        Me.cmdWebSite.ImageIndex = 14
        Me.cmdWebSite.Name = "cmdWebSite"
        Me.cmdWebSite.Text = "公司主页(&W)"
        '
        'C1CommandLink26
        '
        Me.C1CommandLink26.Command = Me.cmdSN
        Me.C1CommandLink26.Delimiter = True
        Me.C1CommandLink26.SortOrder = 6
        '
        'cmdSN
        '
        Me.cmdSN.Name = "cmdSN"
        Me.cmdSN.Text = "使用单位身份认证"
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdAbout
        Me.C1CommandLink11.Delimiter = True
        Me.C1CommandLink11.SortOrder = 7
        '
        'cmdAbout
        '
        Me.cmdAbout.Name = "cmdAbout"
        Me.cmdAbout.Text = "关于(&A)"
        '
        'cmdExit
        '
        Me.cmdExit.ImageIndex = 0
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Shortcut = System.Windows.Forms.Shortcut.AltF4
        Me.cmdExit.Text = "退出(&X)"
        '
        'cmdFileMenu
        '
        Me.cmdFileMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink2, Me.C1CommandLink13, Me.C1CommandLink14, Me.C1CommandLink32, Me.C1CommandLink4, Me.C1CommandLink5, Me.C1CommandLink44, Me.C1CommandLink30, Me.C1CommandLink24, Me.C1CommandLink41, Me.C1CommandLink33, Me.C1CommandLink35, Me.C1CommandLink28})
        Me.cmdFileMenu.HideNonRecentLinks = False
        Me.cmdFileMenu.Name = "cmdFileMenu"
        Me.cmdFileMenu.Text = "文件(&F)"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdAlarm
        '
        'cmdAlarm
        '
        Me.cmdAlarm.Name = "cmdAlarm"
        Me.cmdAlarm.Text = "人事提醒(&A)"
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.cmdCheckCenter
        Me.C1CommandLink13.Delimiter = True
        Me.C1CommandLink13.SortOrder = 1
        '
        'cmdCheckCenter
        '
        Me.cmdCheckCenter.ImageIndex = 12
        Me.cmdCheckCenter.Name = "cmdCheckCenter"
        Me.cmdCheckCenter.Text = "信息批处理中心(&C)"
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Command = Me.cmdReports
        Me.C1CommandLink14.SortOrder = 2
        '
        'cmdReports
        '
        Me.cmdReports.ImageIndex = 9
        Me.cmdReports.Name = "cmdReports"
        Me.cmdReports.Text = "帐簿报表"
        '
        'C1CommandLink32
        '
        Me.C1CommandLink32.Command = Me.cmdChangeUser
        Me.C1CommandLink32.Delimiter = True
        Me.C1CommandLink32.SortOrder = 3
        '
        'cmdChangeUser
        '
        Me.cmdChangeUser.Name = "cmdChangeUser"
        Me.cmdChangeUser.Text = "更换操作员(&R)"
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdOperaterLog
        Me.C1CommandLink4.SortOrder = 4
        '
        'cmdOperaterLog
        '
        Me.cmdOperaterLog.Name = "cmdOperaterLog"
        Me.cmdOperaterLog.Text = "操作日志(&G)"
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdLockSystem
        Me.C1CommandLink5.SortOrder = 5
        '
        'cmdLockSystem
        '
        Me.cmdLockSystem.Name = "cmdLockSystem"
        Me.cmdLockSystem.Text = "系统挂起(&L)"
        '
        'C1CommandLink44
        '
        Me.C1CommandLink44.Command = Me.cmdLanguageMenu
        Me.C1CommandLink44.Delimiter = True
        Me.C1CommandLink44.SortOrder = 6
        '
        'cmdLanguageMenu
        '
        Me.cmdLanguageMenu.HideNonRecentLinks = False
        Me.cmdLanguageMenu.Name = "cmdLanguageMenu"
        Me.cmdLanguageMenu.Text = "语言"
        '
        'C1CommandLink30
        '
        Me.C1CommandLink30.Command = Me.cmdSkinMenu
        Me.C1CommandLink30.Delimiter = True
        Me.C1CommandLink30.SortOrder = 7
        '
        'cmdSkinMenu
        '
        Me.cmdSkinMenu.Name = "cmdSkinMenu"
        Me.cmdSkinMenu.Text = "皮肤"
        '
        'C1CommandLink24
        '
        Me.C1CommandLink24.Command = Me.cmdRefreshNvgMenu
        Me.C1CommandLink24.SortOrder = 8
        '
        'cmdRefreshNvgMenu
        '
        Me.cmdRefreshNvgMenu.ImageIndex = 15
        Me.cmdRefreshNvgMenu.Name = "cmdRefreshNvgMenu"
        Me.cmdRefreshNvgMenu.Text = "刷新导航图"
        '
        'C1CommandLink41
        '
        Me.C1CommandLink41.Command = Me.cmdShowLogoPanel
        Me.C1CommandLink41.SortOrder = 9
        '
        'cmdShowLogoPanel
        '
        Me.cmdShowLogoPanel.Name = "cmdShowLogoPanel"
        Me.cmdShowLogoPanel.Text = "显示logo栏"
        '
        'C1CommandLink33
        '
        Me.C1CommandLink33.Command = Me.cmdShowMessagePanel
        Me.C1CommandLink33.SortOrder = 10
        '
        'cmdShowMessagePanel
        '
        Me.cmdShowMessagePanel.Name = "cmdShowMessagePanel"
        Me.cmdShowMessagePanel.Text = "显示消息面板"
        '
        'C1CommandLink35
        '
        Me.C1CommandLink35.Command = Me.cmdDBBackup
        Me.C1CommandLink35.Delimiter = True
        Me.C1CommandLink35.SortOrder = 11
        '
        'cmdDBBackup
        '
        Me.cmdDBBackup.Name = "cmdDBBackup"
        Me.cmdDBBackup.Text = "数据备份..."
        '
        'C1CommandLink28
        '
        Me.C1CommandLink28.Command = Me.cmdExit
        Me.C1CommandLink28.Delimiter = True
        Me.C1CommandLink28.MergeOrder = 100
        Me.C1CommandLink28.SortOrder = 12
        '
        'cmdPersonalMgr
        '
        Me.cmdPersonalMgr.ImageIndex = 14
        Me.cmdPersonalMgr.Name = "cmdPersonalMgr"
        Me.cmdPersonalMgr.ShowShortcut = False
        Me.cmdPersonalMgr.Text = "人事管理"
        '
        'cmdPayMgr
        '
        Me.cmdPayMgr.ImageIndex = 14
        Me.cmdPayMgr.Name = "cmdPayMgr"
        Me.cmdPayMgr.Text = "工资管理"
        '
        'cmdSystemMgr
        '
        Me.cmdSystemMgr.ImageIndex = 14
        Me.cmdSystemMgr.Name = "cmdSystemMgr"
        Me.cmdSystemMgr.Text = "系统管理"
        '
        'C1Command1
        '
        Me.C1Command1.ImageIndex = 0
        Me.C1Command1.Name = "C1Command1"
        Me.C1Command1.Text = "帮    助"
        '
        'C1Command2
        '
        Me.C1Command2.ImageIndex = 0
        Me.C1Command2.Name = "C1Command2"
        Me.C1Command2.Text = "公司主页"
        '
        'cmdCheckOnWorkMgr
        '
        Me.cmdCheckOnWorkMgr.ImageIndex = 14
        Me.cmdCheckOnWorkMgr.Name = "cmdCheckOnWorkMgr"
        Me.cmdCheckOnWorkMgr.Text = "考勤管理"
        '
        'C1CommandControl2
        '
        Me.C1CommandControl2.Name = "C1CommandControl2"
        '
        'C1CommandControl3
        '
        Me.C1CommandControl3.Control = Me.GroupBox1
        Me.C1CommandControl3.Name = "C1CommandControl3"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.picQQ)
        Me.GroupBox1.Controls.Add(Me.lblTel)
        Me.GroupBox1.Controls.Add(Me.lblQQ)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 160)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(122, 95)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "技术支持"
        '
        'picQQ
        '
        Me.picQQ.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picQQ.ErrorImage = CType(resources.GetObject("picQQ.ErrorImage"), System.Drawing.Image)
        Me.picQQ.ImageLocation = ""
        Me.picQQ.InitialImage = CType(resources.GetObject("picQQ.InitialImage"), System.Drawing.Image)
        Me.picQQ.Location = New System.Drawing.Point(45, 39)
        Me.picQQ.Name = "picQQ"
        Me.picQQ.Size = New System.Drawing.Size(71, 24)
        Me.picQQ.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picQQ.TabIndex = 13
        Me.picQQ.TabStop = False
        '
        'lblTel
        '
        Me.lblTel.AutoSize = True
        Me.lblTel.Location = New System.Drawing.Point(3, 69)
        Me.lblTel.Name = "lblTel"
        Me.lblTel.Size = New System.Drawing.Size(35, 12)
        Me.lblTel.TabIndex = 0
        Me.lblTel.Text = "电话:"
        '
        'lblQQ
        '
        Me.lblQQ.AutoSize = True
        Me.lblQQ.Location = New System.Drawing.Point(9, 20)
        Me.lblQQ.Name = "lblQQ"
        Me.lblQQ.Size = New System.Drawing.Size(29, 12)
        Me.lblQQ.TabIndex = 0
        Me.lblQQ.Text = " QQ:"
        '
        'cmdNvgOption
        '
        Me.cmdNvgOption.ImageIndex = 16
        Me.cmdNvgOption.Name = "cmdNvgOption"
        Me.cmdNvgOption.Text = "窗口布局设置"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "")
        Me.ImageList1.Images.SetKeyName(11, "")
        Me.ImageList1.Images.SetKeyName(12, "Metallix Subscriptions.ico")
        Me.ImageList1.Images.SetKeyName(13, "PEN06.ICO")
        Me.ImageList1.Images.SetKeyName(14, "10.ICO")
        Me.ImageList1.Images.SetKeyName(15, "REFRESH.ICO")
        Me.ImageList1.Images.SetKeyName(16, "TOOLS.ICO")
        '
        'C1CommandLink27
        '
        Me.C1CommandLink27.Command = Me.cmdFileMenu
        Me.C1CommandLink27.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdBaseSetMenu
        Me.C1CommandLink7.MergeOrder = 100
        Me.C1CommandLink7.SortOrder = 1
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdHelpMenu
        Me.C1CommandLink9.MergeOrder = 101
        Me.C1CommandLink9.SortOrder = 2
        '
        'C1ToolBar3
        '
        Me.C1ToolBar3.AccessibleName = "Tool Bar"
        Me.C1ToolBar3.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar3.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink43, Me.C1CommandLink45})
        Me.C1ToolBar3.Dock = System.Windows.Forms.DockStyle.Right
        Me.C1ToolBar3.Location = New System.Drawing.Point(85, 0)
        Me.C1ToolBar3.Movable = False
        Me.C1ToolBar3.Name = "C1ToolBar3"
        Me.C1ToolBar3.Size = New System.Drawing.Size(48, 30)
        Me.C1ToolBar3.Text = "C1ToolBar3"
        '
        'C1CommandLink43
        '
        Me.C1CommandLink43.Command = Me.cmdNvgOption
        '
        'C1CommandLink45
        '
        Me.C1CommandLink45.Command = Me.cmdRefreshNvgMenu
        Me.C1CommandLink45.SortOrder = 1
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 19)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(840, 31)
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink18, Me.C1CommandLink19, Me.C1CommandLink16, Me.C1CommandLink1, Me.C1CommandLink29, Me.C1CommandLink17})
        Me.C1ToolBar1.Location = New System.Drawing.Point(1, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(607, 24)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        '
        'C1CommandLink18
        '
        Me.C1CommandLink18.Command = Me.cmdBaseMgr
        Me.C1CommandLink18.Text = "基础资料管理"
        '
        'C1CommandLink19
        '
        Me.C1CommandLink19.Command = Me.cmdUserMgr
        Me.C1CommandLink19.SortOrder = 1
        Me.C1CommandLink19.Text = "操作用户及权限管理"
        '
        'C1CommandLink16
        '
        Me.C1CommandLink16.Command = Me.cmdCheckCenter
        Me.C1CommandLink16.Delimiter = True
        Me.C1CommandLink16.SortOrder = 2
        Me.C1CommandLink16.Text = "信息批处理中心"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdReports
        Me.C1CommandLink1.SortOrder = 3
        Me.C1CommandLink1.Text = "帐簿报表"
        '
        'C1CommandLink29
        '
        Me.C1CommandLink29.Command = Me.cmdDesigner
        Me.C1CommandLink29.Delimiter = True
        Me.C1CommandLink29.SortOrder = 4
        '
        'C1CommandLink17
        '
        Me.C1CommandLink17.Command = Me.cmdExit
        Me.C1CommandLink17.Delimiter = True
        Me.C1CommandLink17.SortOrder = 5
        Me.C1CommandLink17.Text = "退出"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stbState, Me.stbHelp, Me.stbClientName, Me.stbUserName, Me.stbDeveloper})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 487)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(840, 22)
        Me.StatusStrip1.TabIndex = 10
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'stbState
        '
        Me.stbState.AutoSize = False
        Me.stbState.Name = "stbState"
        Me.stbState.Size = New System.Drawing.Size(82, 17)
        Me.stbState.Spring = True
        Me.stbState.Text = "就绪"
        Me.stbState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbHelp
        '
        Me.stbHelp.Name = "stbHelp"
        Me.stbHelp.Size = New System.Drawing.Size(82, 17)
        Me.stbHelp.Spring = True
        Me.stbHelp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbClientName
        '
        Me.stbClientName.AutoSize = False
        Me.stbClientName.Name = "stbClientName"
        Me.stbClientName.Size = New System.Drawing.Size(350, 17)
        Me.stbClientName.Text = "使用单位:"
        Me.stbClientName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbUserName
        '
        Me.stbUserName.AutoSize = False
        Me.stbUserName.Name = "stbUserName"
        Me.stbUserName.Size = New System.Drawing.Size(120, 17)
        Me.stbUserName.Text = "操作员:"
        Me.stbUserName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbDeveloper
        '
        Me.stbDeveloper.Name = "stbDeveloper"
        Me.stbDeveloper.Size = New System.Drawing.Size(191, 17)
        Me.stbDeveloper.Text = "开发单位:prironor"
        Me.stbDeveloper.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 50)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(840, 64)
        Me.Panel1.TabIndex = 13
        '
        'C1ToolBar2
        '
        Me.C1ToolBar2.AccessibleName = "Tool Bar"
        Me.C1ToolBar2.ButtonLayoutVert = C1.Win.C1Command.ButtonLayoutEnum.TextOnRight
        Me.C1ToolBar2.ButtonLookVert = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1ToolBar2.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar2.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink34, Me.C1CommandLink36, Me.C1CommandLink37, Me.C1CommandLink38, Me.C1CommandLink39, Me.C1CommandLink40, Me.C1CommandLink42})
        Me.C1ToolBar2.Controls.Add(Me.GroupBox1)
        Me.C1ToolBar2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.C1ToolBar2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1ToolBar2.Horizontal = False
        Me.C1ToolBar2.Location = New System.Drawing.Point(0, 30)
        Me.C1ToolBar2.Movable = False
        Me.C1ToolBar2.Name = "C1ToolBar2"
        Me.C1ToolBar2.Size = New System.Drawing.Size(133, 343)
        Me.C1ToolBar2.Text = "C1ToolBar2"
        '
        'C1CommandLink34
        '
        Me.C1CommandLink34.Command = Me.cmdPersonalMgr
        '
        'C1CommandLink36
        '
        Me.C1CommandLink36.Command = Me.cmdCheckOnWorkMgr
        Me.C1CommandLink36.Delimiter = True
        Me.C1CommandLink36.SortOrder = 1
        '
        'C1CommandLink37
        '
        Me.C1CommandLink37.Command = Me.cmdPayMgr
        Me.C1CommandLink37.Delimiter = True
        Me.C1CommandLink37.SortOrder = 2
        '
        'C1CommandLink38
        '
        Me.C1CommandLink38.Command = Me.cmdSystemMgr
        Me.C1CommandLink38.Delimiter = True
        Me.C1CommandLink38.SortOrder = 3
        '
        'C1CommandLink39
        '
        Me.C1CommandLink39.Command = Me.cmdHelp
        Me.C1CommandLink39.Delimiter = True
        Me.C1CommandLink39.SortOrder = 4
        Me.C1CommandLink39.Text = "帮    助"
        '
        'C1CommandLink40
        '
        Me.C1CommandLink40.Command = Me.cmdWebSite
        Me.C1CommandLink40.Delimiter = True
        Me.C1CommandLink40.SortOrder = 5
        Me.C1CommandLink40.Text = "公司主页"
        '
        'C1CommandLink42
        '
        Me.C1CommandLink42.Command = Me.C1CommandControl3
        Me.C1CommandLink42.SortOrder = 6
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(133, 114)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TabControl1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(707, 373)
        Me.SplitContainer1.SplitterDistance = 546
        Me.SplitContainer1.TabIndex = 16
        '
        'TabControl1
        '
        Me.TabControl1.Alignment = Easy.Win.MdiTabControl.TabControl.TabAlignment.Top
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.HideTabWhenSDI = False
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.MenuRenderer = Nothing
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Size = New System.Drawing.Size(546, 373)
        Me.TabControl1.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None
        Me.TabControl1.TabBorderEnhanceWeight = Easy.Win.MdiTabControl.TabControl.Weight.Bold
        Me.TabControl1.TabCloseButtonImage = Nothing
        Me.TabControl1.TabCloseButtonImageDisabled = Nothing
        Me.TabControl1.TabCloseButtonImageHot = Nothing
        Me.TabControl1.TabIndex = 0
        Me.TabControl1.TabsDirection = Easy.Win.MdiTabControl.TabControl.FlowDirection.LeftToRight
        Me.TabControl1.TabStop = False
        Me.TabControl1.TabVisible = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.AlarmItem1)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label3)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Size = New System.Drawing.Size(157, 373)
        Me.SplitContainer2.SplitterDistance = 209
        Me.SplitContainer2.TabIndex = 4
        '
        'AlarmItem1
        '
        Me.AlarmItem1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AlarmItem1.Location = New System.Drawing.Point(0, 30)
        Me.AlarmItem1.Name = "AlarmItem1"
        Me.AlarmItem1.ShowLastRefreshTime = True
        Me.AlarmItem1.Size = New System.Drawing.Size(157, 179)
        Me.AlarmItem1.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(157, 30)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "报警/提醒："
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.MessageReceiver1)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.MessageSender1)
        Me.SplitContainer3.Size = New System.Drawing.Size(157, 160)
        Me.SplitContainer3.SplitterDistance = 70
        Me.SplitContainer3.TabIndex = 0
        '
        'MessageReceiver1
        '
        Me.MessageReceiver1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessageReceiver1.Location = New System.Drawing.Point(0, 0)
        Me.MessageReceiver1.Name = "MessageReceiver1"
        Me.MessageReceiver1.Size = New System.Drawing.Size(157, 70)
        Me.MessageReceiver1.TabIndex = 0
        '
        'MessageSender1
        '
        Me.MessageSender1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessageSender1.Location = New System.Drawing.Point(0, 0)
        Me.MessageSender1.Name = "MessageSender1"
        Me.MessageSender1.Size = New System.Drawing.Size(157, 86)
        Me.MessageSender1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.C1ToolBar2)
        Me.Panel2.Controls.Add(Me.C1CommandDock2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(0, 114)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(133, 373)
        Me.Panel2.TabIndex = 1
        '
        'C1CommandDock2
        '
        Me.C1CommandDock2.AutoSize = False
        Me.C1CommandDock2.Controls.Add(Me.C1ToolBar3)
        Me.C1CommandDock2.Id = 2
        Me.C1CommandDock2.Location = New System.Drawing.Point(0, 0)
        Me.C1CommandDock2.Name = "C1CommandDock2"
        Me.C1CommandDock2.Size = New System.Drawing.Size(133, 30)
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(840, 509)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "中易通用人事工资管理系统"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.picQQ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.C1ToolBar2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.C1CommandDock2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

' The form's designer part: the commands, menus, toolbar, tree, grid and status bar that the
' code of frmPayMgr.vb and the other partial files frmPayMgr.*.vb uses, and each of its handlers joined to its event.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPayMgr
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer
    Friend WithEvents C1MainMenu1 As C1.Win.C1Command.C1MainMenu
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdFileMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdEditMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdViewMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdCheckMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdHelpMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdPreview As C1.Win.C1Command.C1Command
    Friend WithEvents cmdExport As C1.Win.C1Command.C1Command
    Friend WithEvents cmdExportUDF As C1.Win.C1Command.C1Command
    Friend WithEvents cmdBankText As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSendSMS As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSendWeiXin As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadData16 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDataReadCommandMgr As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFind As C1.Win.C1Command.C1Command
    Friend WithEvents cmdEmpLocate As C1.Win.C1Command.C1Command
    Friend WithEvents cmdViewEmpProp As C1.Win.C1Command.C1Command
    Friend WithEvents cmdShowTree As C1.Win.C1Command.C1Command
    Friend WithEvents cmdShowPiece_Detail As C1.Win.C1Command.C1Command
    Friend WithEvents cmdShowTime_Detail As C1.Win.C1Command.C1Command
    Friend WithEvents cmdShow员工奖励明细表 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdShow员工惩处明细表 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdHelp As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink14 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink15 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink16 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink17 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink18 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink19 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink20 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink21 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink22 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink23 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink24 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink25 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink26 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink27 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink28 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink29 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink30 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink31 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink32 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink33 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink34 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink35 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink36 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink37 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink38 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink39 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink40 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink41 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink42 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink43 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink44 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink45 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink46 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink47 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink48 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink49 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink50 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink51 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink52 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink53 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink54 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink55 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink56 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink57 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink58 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink59 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink60 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink61 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink62 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink63 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink64 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink65 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink66 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink67 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink68 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink69 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink70 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink71 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink72 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink73 As C1.Win.C1Command.C1CommandLink

    '注意: 以下过程是 Windows 窗体设计器所必需的
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.stbState = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbHelp = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbCount = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbOrderBy = New System.Windows.Forms.ToolStripStatusLabel
        Me.BasicNodeTreeView1 = New Easy.Win.EasyBase.BasicNodeTreeView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.EasyGrid1 = New Easy.Win.EasyGrid
        Me.cmdGridSetMenu = New C1.Win.C1Command.C1ContextMenu
        Me.cmdFileMenu = New C1.Win.C1Command.C1CommandMenu
        Me.cmdEditMenu = New C1.Win.C1Command.C1CommandMenu
        Me.cmdViewMenu = New C1.Win.C1Command.C1CommandMenu
        Me.cmdCheckMenu = New C1.Win.C1Command.C1CommandMenu
        Me.cmdHelpMenu = New C1.Win.C1Command.C1CommandMenu
        Me.cmdPreview = New C1.Win.C1Command.C1Command
        Me.cmdPrint = New C1.Win.C1Command.C1Command
        Me.cmdExport = New C1.Win.C1Command.C1Command
        Me.cmdExportUDF = New C1.Win.C1Command.C1Command
        Me.cmdBankText = New C1.Win.C1Command.C1Command
        Me.cmdSendSMS = New C1.Win.C1Command.C1Command
        Me.cmdSendWeiXin = New C1.Win.C1Command.C1Command
        Me.cmdClose = New C1.Win.C1Command.C1Command
        Me.cmdAddEmployee = New C1.Win.C1Command.C1Command
        Me.cmdDelEmployee = New C1.Win.C1Command.C1Command
        Me.cmdDelEmployeeAll = New C1.Win.C1Command.C1Command
        Me.cmdChangeAll = New C1.Win.C1Command.C1Command
        Me.cmdReCalculate = New C1.Win.C1Command.C1Command
        Me.cmdReadDefaultColumn = New C1.Win.C1Command.C1Command
        Me.cmdReadHisColumn = New C1.Win.C1Command.C1Command
        Me.cmdImportFromExcel = New C1.Win.C1Command.C1Command
        Me.cmdReadAllData = New C1.Win.C1Command.C1Command
        Me.cmdReadData0 = New C1.Win.C1Command.C1Command
        Me.cmdReadData1 = New C1.Win.C1Command.C1Command
        Me.cmdReadData2 = New C1.Win.C1Command.C1Command
        Me.cmdReadData3 = New C1.Win.C1Command.C1Command
        Me.cmdReadData4 = New C1.Win.C1Command.C1Command
        Me.cmdReadData5 = New C1.Win.C1Command.C1Command
        Me.cmdReadData6 = New C1.Win.C1Command.C1Command
        Me.cmdReadData7 = New C1.Win.C1Command.C1Command
        Me.cmdReadData8 = New C1.Win.C1Command.C1Command
        Me.cmdReadData9 = New C1.Win.C1Command.C1Command
        Me.cmdReadData10 = New C1.Win.C1Command.C1Command
        Me.cmdReadData11 = New C1.Win.C1Command.C1Command
        Me.cmdReadData12 = New C1.Win.C1Command.C1Command
        Me.cmdReadData13 = New C1.Win.C1Command.C1Command
        Me.cmdReadData14 = New C1.Win.C1Command.C1Command
        Me.cmdReadData15 = New C1.Win.C1Command.C1Command
        Me.cmdReadData16 = New C1.Win.C1Command.C1Command
        Me.cmdDataReadCommandMgr = New C1.Win.C1Command.C1Command
        Me.cmdUpdateEmpData = New C1.Win.C1Command.C1Command
        Me.cmdRefresh = New C1.Win.C1Command.C1Command
        Me.cmdFind = New C1.Win.C1Command.C1Command
        Me.cmdEmpLocate = New C1.Win.C1Command.C1Command
        Me.cmdViewEmpProp = New C1.Win.C1Command.C1Command
        Me.cmdShowTree = New C1.Win.C1Command.C1Command
        Me.cmdShowPiece_Detail = New C1.Win.C1Command.C1Command
        Me.cmdShowTime_Detail = New C1.Win.C1Command.C1Command
        Me.cmdShow员工奖励明细表 = New C1.Win.C1Command.C1Command
        Me.cmdShow员工惩处明细表 = New C1.Win.C1Command.C1Command
        Me.cmdShowPayTotalReport = New C1.Win.C1Command.C1Command
        Me.cmdGridSet = New C1.Win.C1Command.C1Command
        Me.cmdCheck = New C1.Win.C1Command.C1Command
        Me.cmdUnCheck = New C1.Win.C1Command.C1Command
        Me.cmdOAExamine = New C1.Win.C1Command.C1Command
        Me.cmdOAUnExamine = New C1.Win.C1Command.C1Command
        Me.cmdOAExamineDetail = New C1.Win.C1Command.C1Command
        Me.cmdHelp = New C1.Win.C1Command.C1Command
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink15 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink16 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink17 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink18 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink19 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink20 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink21 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink22 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink23 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink24 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink25 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink26 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink27 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink28 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink29 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink30 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink31 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink32 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink33 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink34 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink35 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink36 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink37 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink38 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink39 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink40 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink41 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink42 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink43 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink44 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink45 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink46 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink47 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink48 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink49 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink50 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink51 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink52 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink53 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink54 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink55 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink56 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink57 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink58 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink59 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink60 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink61 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink62 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink63 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink64 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink65 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink66 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink67 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink68 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink69 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink70 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink71 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink72 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink73 = New C1.Win.C1Command.C1CommandLink
        Me.Panel2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdFileMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEditMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdViewMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCheckMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelpMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPreview)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrint)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExport)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExportUDF)
        Me.C1CommandHolder1.Commands.Add(Me.cmdBankText)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSendSMS)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSendWeiXin)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAddEmployee)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelEmployee)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDelEmployeeAll)
        Me.C1CommandHolder1.Commands.Add(Me.cmdChangeAll)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReCalculate)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadDefaultColumn)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadHisColumn)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImportFromExcel)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadAllData)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData0)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData3)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData4)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData5)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData6)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData7)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData8)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData9)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData10)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData11)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData12)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData13)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData14)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData15)
        Me.C1CommandHolder1.Commands.Add(Me.cmdReadData16)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDataReadCommandMgr)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUpdateEmpData)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRefresh)
        Me.C1CommandHolder1.Commands.Add(Me.cmdFind)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEmpLocate)
        Me.C1CommandHolder1.Commands.Add(Me.cmdViewEmpProp)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowTree)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowPiece_Detail)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowTime_Detail)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShow员工奖励明细表)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShow员工惩处明细表)
        Me.C1CommandHolder1.Commands.Add(Me.cmdShowPayTotalReport)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGridSet)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCheck)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnCheck)
        Me.C1CommandHolder1.Commands.Add(Me.cmdOAExamine)
        Me.C1CommandHolder1.Commands.Add(Me.cmdOAUnExamine)
        Me.C1CommandHolder1.Commands.Add(Me.cmdOAExamineDetail)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelp)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGridSetMenu)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdFileMenu
        '
        Me.cmdFileMenu.Name = "cmdFileMenu"
        Me.cmdFileMenu.Text = "文件(&F)"
        '
        'cmdEditMenu
        '
        Me.cmdEditMenu.Name = "cmdEditMenu"
        Me.cmdEditMenu.Text = "数据(&E)"
        '
        'cmdViewMenu
        '
        Me.cmdViewMenu.Name = "cmdViewMenu"
        Me.cmdViewMenu.Text = "查看(&V)"
        '
        'cmdCheckMenu
        '
        Me.cmdCheckMenu.Name = "cmdCheckMenu"
        Me.cmdCheckMenu.Text = "审核(&C)"
        '
        'cmdHelpMenu
        '
        Me.cmdHelpMenu.Name = "cmdHelpMenu"
        Me.cmdHelpMenu.Text = "帮助(&H)"
        '
        'cmdPreview
        '
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Text = "打印预览(&V)"
        '
        'cmdPrint
        '
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Text = "打印(&P)"
        '
        'cmdExport
        '
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Text = "导出(&E)"
        '
        'cmdExportUDF
        '
        Me.cmdExportUDF.Name = "cmdExportUDF"
        Me.cmdExportUDF.Text = "自定义导出"
        '
        'cmdBankText
        '
        Me.cmdBankText.Name = "cmdBankText"
        Me.cmdBankText.Text = "生成银行报盘文件"
        '
        'cmdSendSMS
        '
        Me.cmdSendSMS.Name = "cmdSendSMS"
        Me.cmdSendSMS.Text = "发送短信通知"
        '
        'cmdSendWeiXin
        '
        Me.cmdSendWeiXin.Name = "cmdSendWeiXin"
        Me.cmdSendWeiXin.Text = "发送微信通知"
        '
        'cmdClose
        '
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "关闭(&X)"
        '
        'cmdAddEmployee
        '
        Me.cmdAddEmployee.Name = "cmdAddEmployee"
        Me.cmdAddEmployee.Text = "添加人员"
        '
        'cmdDelEmployee
        '
        Me.cmdDelEmployee.Name = "cmdDelEmployee"
        Me.cmdDelEmployee.Text = "删除人员"
        '
        'cmdDelEmployeeAll
        '
        Me.cmdDelEmployeeAll.Name = "cmdDelEmployeeAll"
        Me.cmdDelEmployeeAll.Text = "删除全部人员"
        '
        'cmdChangeAll
        '
        Me.cmdChangeAll.Name = "cmdChangeAll"
        Me.cmdChangeAll.Text = "全部修改"
        '
        'cmdReCalculate
        '
        Me.cmdReCalculate.Name = "cmdReCalculate"
        Me.cmdReCalculate.Text = "重新计算"
        '
        'cmdReadDefaultColumn
        '
        Me.cmdReadDefaultColumn.Name = "cmdReadDefaultColumn"
        Me.cmdReadDefaultColumn.Text = "读入默认值"
        '
        'cmdReadHisColumn
        '
        Me.cmdReadHisColumn.Name = "cmdReadHisColumn"
        Me.cmdReadHisColumn.Text = "读入历史数据"
        '
        'cmdImportFromExcel
        '
        Me.cmdImportFromExcel.Name = "cmdImportFromExcel"
        Me.cmdImportFromExcel.Text = "从Excel导入"
        '
        'cmdReadAllData
        '
        Me.cmdReadAllData.Name = "cmdReadAllData"
        Me.cmdReadAllData.Text = "读入全部数据"
        '
        'cmdReadData0
        '
        Me.cmdReadData0.Name = "cmdReadData0"
        Me.cmdReadData0.Text = "读入数据0"
        '
        'cmdReadData1
        '
        Me.cmdReadData1.Name = "cmdReadData1"
        Me.cmdReadData1.Text = "读入数据1"
        '
        'cmdReadData2
        '
        Me.cmdReadData2.Name = "cmdReadData2"
        Me.cmdReadData2.Text = "读入数据2"
        '
        'cmdReadData3
        '
        Me.cmdReadData3.Name = "cmdReadData3"
        Me.cmdReadData3.Text = "读入数据3"
        '
        'cmdReadData4
        '
        Me.cmdReadData4.Name = "cmdReadData4"
        Me.cmdReadData4.Text = "读入数据4"
        '
        'cmdReadData5
        '
        Me.cmdReadData5.Name = "cmdReadData5"
        Me.cmdReadData5.Text = "读入数据5"
        '
        'cmdReadData6
        '
        Me.cmdReadData6.Name = "cmdReadData6"
        Me.cmdReadData6.Text = "读入数据6"
        '
        'cmdReadData7
        '
        Me.cmdReadData7.Name = "cmdReadData7"
        Me.cmdReadData7.Text = "读入数据7"
        '
        'cmdReadData8
        '
        Me.cmdReadData8.Name = "cmdReadData8"
        Me.cmdReadData8.Text = "读入数据8"
        '
        'cmdReadData9
        '
        Me.cmdReadData9.Name = "cmdReadData9"
        Me.cmdReadData9.Text = "读入数据9"
        '
        'cmdReadData10
        '
        Me.cmdReadData10.Name = "cmdReadData10"
        Me.cmdReadData10.Text = "读入数据10"
        '
        'cmdReadData11
        '
        Me.cmdReadData11.Name = "cmdReadData11"
        Me.cmdReadData11.Text = "读入数据11"
        '
        'cmdReadData12
        '
        Me.cmdReadData12.Name = "cmdReadData12"
        Me.cmdReadData12.Text = "读入数据12"
        '
        'cmdReadData13
        '
        Me.cmdReadData13.Name = "cmdReadData13"
        Me.cmdReadData13.Text = "读入数据13"
        '
        'cmdReadData14
        '
        Me.cmdReadData14.Name = "cmdReadData14"
        Me.cmdReadData14.Text = "读入数据14"
        '
        'cmdReadData15
        '
        Me.cmdReadData15.Name = "cmdReadData15"
        Me.cmdReadData15.Text = "读入数据15"
        '
        'cmdReadData16
        '
        Me.cmdReadData16.Name = "cmdReadData16"
        Me.cmdReadData16.Text = "读入数据16"
        '
        'cmdDataReadCommandMgr
        '
        Me.cmdDataReadCommandMgr.Name = "cmdDataReadCommandMgr"
        Me.cmdDataReadCommandMgr.Text = "数据读入命令管理"
        '
        'cmdUpdateEmpData
        '
        Me.cmdUpdateEmpData.Name = "cmdUpdateEmpData"
        Me.cmdUpdateEmpData.Text = "更新员工资料"
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Text = "刷新(&R)"
        '
        'cmdFind
        '
        Me.cmdFind.Name = "cmdFind"
        Me.cmdFind.Text = "查找(&F)"
        '
        'cmdEmpLocate
        '
        Me.cmdEmpLocate.Name = "cmdEmpLocate"
        Me.cmdEmpLocate.Text = "人员定位"
        '
        'cmdViewEmpProp
        '
        Me.cmdViewEmpProp.Name = "cmdViewEmpProp"
        Me.cmdViewEmpProp.Text = "查看人员资料"
        '
        'cmdShowTree
        '
        Me.cmdShowTree.Name = "cmdShowTree"
        Me.cmdShowTree.Text = "隐藏人员树"
        Me.cmdShowTree.Checked = True
        '
        'cmdShowPiece_Detail
        '
        Me.cmdShowPiece_Detail.Name = "cmdShowPiece_Detail"
        Me.cmdShowPiece_Detail.Text = "查看计件工资明细"
        '
        'cmdShowTime_Detail
        '
        Me.cmdShowTime_Detail.Name = "cmdShowTime_Detail"
        Me.cmdShowTime_Detail.Text = "查看计时工资明细"
        '
        'cmdShow员工奖励明细表
        '
        Me.cmdShow员工奖励明细表.Name = "cmdShow员工奖励明细表"
        Me.cmdShow员工奖励明细表.Text = "查看员工奖励明细表"
        '
        'cmdShow员工惩处明细表
        '
        Me.cmdShow员工惩处明细表.Name = "cmdShow员工惩处明细表"
        Me.cmdShow员工惩处明细表.Text = "查看员工惩处明细表"
        '
        'cmdShowPayTotalReport
        '
        Me.cmdShowPayTotalReport.Name = "cmdShowPayTotalReport"
        Me.cmdShowPayTotalReport.Text = "月度工资汇总表"
        Me.cmdShowPayTotalReport.Visible = False
        '
        'cmdGridSet
        '
        Me.cmdGridSet.Name = "cmdGridSet"
        Me.cmdGridSet.Text = "表格设置"
        Me.cmdGridSet.DropDown = True
        '
        'cmdCheck
        '
        Me.cmdCheck.Name = "cmdCheck"
        Me.cmdCheck.Text = "审核"
        '
        'cmdUnCheck
        '
        Me.cmdUnCheck.Name = "cmdUnCheck"
        Me.cmdUnCheck.Text = "弃审"
        '
        'cmdOAExamine
        '
        Me.cmdOAExamine.Name = "cmdOAExamine"
        Me.cmdOAExamine.Text = "审批"
        '
        'cmdOAUnExamine
        '
        Me.cmdOAUnExamine.Name = "cmdOAUnExamine"
        Me.cmdOAUnExamine.Text = "反审批"
        '
        'cmdOAExamineDetail
        '
        Me.cmdOAExamineDetail.Name = "cmdOAExamineDetail"
        Me.cmdOAExamineDetail.Text = "审批记录"
        '
        'cmdHelp
        '
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Text = "帮助(&H)"
        '
        'cmdGridSetMenu
        '
        Me.cmdGridSetMenu.Name = "cmdGridSetMenu"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdFileMenu
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdEditMenu
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdViewMenu
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdCheckMenu
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdHelpMenu
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdPreview
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdPrint
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdExport
        Me.C1CommandLink8.Delimiter = True
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdExportUDF
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdBankText
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdSendSMS
        Me.C1CommandLink11.Delimiter = True
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.cmdSendWeiXin
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.cmdClose
        Me.C1CommandLink13.Delimiter = True
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Command = Me.cmdAddEmployee
        '
        'C1CommandLink15
        '
        Me.C1CommandLink15.Command = Me.cmdDelEmployee
        '
        'C1CommandLink16
        '
        Me.C1CommandLink16.Command = Me.cmdDelEmployeeAll
        '
        'C1CommandLink17
        '
        Me.C1CommandLink17.Command = Me.cmdChangeAll
        Me.C1CommandLink17.Delimiter = True
        '
        'C1CommandLink18
        '
        Me.C1CommandLink18.Command = Me.cmdReCalculate
        '
        'C1CommandLink19
        '
        Me.C1CommandLink19.Command = Me.cmdReadDefaultColumn
        '
        'C1CommandLink20
        '
        Me.C1CommandLink20.Command = Me.cmdReadHisColumn
        '
        'C1CommandLink21
        '
        Me.C1CommandLink21.Command = Me.cmdImportFromExcel
        '
        'C1CommandLink22
        '
        Me.C1CommandLink22.Command = Me.cmdReadAllData
        Me.C1CommandLink22.Delimiter = True
        '
        'C1CommandLink23
        '
        Me.C1CommandLink23.Command = Me.cmdReadData0
        '
        'C1CommandLink24
        '
        Me.C1CommandLink24.Command = Me.cmdReadData1
        '
        'C1CommandLink25
        '
        Me.C1CommandLink25.Command = Me.cmdReadData2
        '
        'C1CommandLink26
        '
        Me.C1CommandLink26.Command = Me.cmdReadData3
        '
        'C1CommandLink27
        '
        Me.C1CommandLink27.Command = Me.cmdReadData4
        '
        'C1CommandLink28
        '
        Me.C1CommandLink28.Command = Me.cmdReadData5
        '
        'C1CommandLink29
        '
        Me.C1CommandLink29.Command = Me.cmdReadData6
        '
        'C1CommandLink30
        '
        Me.C1CommandLink30.Command = Me.cmdReadData7
        '
        'C1CommandLink31
        '
        Me.C1CommandLink31.Command = Me.cmdReadData8
        '
        'C1CommandLink32
        '
        Me.C1CommandLink32.Command = Me.cmdReadData9
        '
        'C1CommandLink33
        '
        Me.C1CommandLink33.Command = Me.cmdReadData10
        '
        'C1CommandLink34
        '
        Me.C1CommandLink34.Command = Me.cmdReadData11
        '
        'C1CommandLink35
        '
        Me.C1CommandLink35.Command = Me.cmdReadData12
        '
        'C1CommandLink36
        '
        Me.C1CommandLink36.Command = Me.cmdReadData13
        '
        'C1CommandLink37
        '
        Me.C1CommandLink37.Command = Me.cmdReadData14
        '
        'C1CommandLink38
        '
        Me.C1CommandLink38.Command = Me.cmdReadData15
        '
        'C1CommandLink39
        '
        Me.C1CommandLink39.Command = Me.cmdReadData16
        '
        'C1CommandLink40
        '
        Me.C1CommandLink40.Command = Me.cmdDataReadCommandMgr
        Me.C1CommandLink40.Delimiter = True
        '
        'C1CommandLink41
        '
        Me.C1CommandLink41.Command = Me.cmdUpdateEmpData
        Me.C1CommandLink41.Delimiter = True
        '
        'C1CommandLink42
        '
        Me.C1CommandLink42.Command = Me.cmdRefresh
        '
        'C1CommandLink43
        '
        Me.C1CommandLink43.Command = Me.cmdFind
        '
        'C1CommandLink44
        '
        Me.C1CommandLink44.Command = Me.cmdEmpLocate
        '
        'C1CommandLink45
        '
        Me.C1CommandLink45.Command = Me.cmdViewEmpProp
        '
        'C1CommandLink46
        '
        Me.C1CommandLink46.Command = Me.cmdShowTree
        '
        'C1CommandLink47
        '
        Me.C1CommandLink47.Command = Me.cmdShowPiece_Detail
        Me.C1CommandLink47.Delimiter = True
        '
        'C1CommandLink48
        '
        Me.C1CommandLink48.Command = Me.cmdShowTime_Detail
        '
        'C1CommandLink49
        '
        Me.C1CommandLink49.Command = Me.cmdShow员工奖励明细表
        '
        'C1CommandLink50
        '
        Me.C1CommandLink50.Command = Me.cmdShow员工惩处明细表
        '
        'C1CommandLink51
        '
        Me.C1CommandLink51.Command = Me.cmdShowPayTotalReport
        '
        'C1CommandLink52
        '
        Me.C1CommandLink52.Command = Me.cmdGridSet
        Me.C1CommandLink52.Delimiter = True
        '
        'C1CommandLink53
        '
        Me.C1CommandLink53.Command = Me.cmdCheck
        '
        'C1CommandLink54
        '
        Me.C1CommandLink54.Command = Me.cmdUnCheck
        '
        'C1CommandLink55
        '
        Me.C1CommandLink55.Command = Me.cmdOAExamine
        Me.C1CommandLink55.Delimiter = True
        '
        'C1CommandLink56
        '
        Me.C1CommandLink56.Command = Me.cmdOAUnExamine
        '
        'C1CommandLink57
        '
        Me.C1CommandLink57.Command = Me.cmdOAExamineDetail
        '
        'C1CommandLink58
        '
        Me.C1CommandLink58.Command = Me.cmdHelp
        '
        'C1CommandLink59
        '
        Me.C1CommandLink59.Command = Me.cmdPreview
        '
        'C1CommandLink60
        '
        Me.C1CommandLink60.Command = Me.cmdPrint
        '
        'C1CommandLink61
        '
        Me.C1CommandLink61.Command = Me.cmdRefresh
        Me.C1CommandLink61.Delimiter = True
        '
        'C1CommandLink62
        '
        Me.C1CommandLink62.Command = Me.cmdFind
        '
        'C1CommandLink63
        '
        Me.C1CommandLink63.Command = Me.cmdEmpLocate
        '
        'C1CommandLink64
        '
        Me.C1CommandLink64.Command = Me.cmdAddEmployee
        Me.C1CommandLink64.Delimiter = True
        '
        'C1CommandLink65
        '
        Me.C1CommandLink65.Command = Me.cmdDelEmployee
        '
        'C1CommandLink66
        '
        Me.C1CommandLink66.Command = Me.cmdChangeAll
        '
        'C1CommandLink67
        '
        Me.C1CommandLink67.Command = Me.cmdReCalculate
        '
        'C1CommandLink68
        '
        Me.C1CommandLink68.Command = Me.cmdReadAllData
        '
        'C1CommandLink69
        '
        Me.C1CommandLink69.Command = Me.cmdCheck
        Me.C1CommandLink69.Delimiter = True
        '
        'C1CommandLink70
        '
        Me.C1CommandLink70.Command = Me.cmdUnCheck
        '
        'C1CommandLink71
        '
        Me.C1CommandLink71.Command = Me.cmdGridSet
        Me.C1CommandLink71.Delimiter = True
        '
        'C1CommandLink72
        '
        Me.C1CommandLink72.Command = Me.cmdHelp
        Me.C1CommandLink72.Delimiter = True
        '
        'C1CommandLink73
        '
        Me.C1CommandLink73.Command = Me.cmdClose
        Me.cmdFileMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink6, Me.C1CommandLink7, Me.C1CommandLink8, Me.C1CommandLink9, Me.C1CommandLink10, Me.C1CommandLink11, Me.C1CommandLink12, Me.C1CommandLink13})
        Me.cmdEditMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink14, Me.C1CommandLink15, Me.C1CommandLink16, Me.C1CommandLink17, Me.C1CommandLink18, Me.C1CommandLink19, Me.C1CommandLink20, Me.C1CommandLink21, Me.C1CommandLink22, Me.C1CommandLink23, Me.C1CommandLink24, Me.C1CommandLink25, Me.C1CommandLink26, Me.C1CommandLink27, Me.C1CommandLink28, Me.C1CommandLink29, Me.C1CommandLink30, Me.C1CommandLink31, Me.C1CommandLink32, Me.C1CommandLink33, Me.C1CommandLink34, Me.C1CommandLink35, Me.C1CommandLink36, Me.C1CommandLink37, Me.C1CommandLink38, Me.C1CommandLink39, Me.C1CommandLink40, Me.C1CommandLink41})
        Me.cmdViewMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink42, Me.C1CommandLink43, Me.C1CommandLink44, Me.C1CommandLink45, Me.C1CommandLink46, Me.C1CommandLink47, Me.C1CommandLink48, Me.C1CommandLink49, Me.C1CommandLink50, Me.C1CommandLink51, Me.C1CommandLink52})
        Me.cmdCheckMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink53, Me.C1CommandLink54, Me.C1CommandLink55, Me.C1CommandLink56, Me.C1CommandLink57})
        Me.cmdHelpMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink58})
        '
        'C1MainMenu1
        '
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink2, Me.C1CommandLink3, Me.C1CommandLink4, Me.C1CommandLink5})
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.C1MainMenu1.Name = "C1MainMenu1"
        Me.C1MainMenu1.Size = New System.Drawing.Size(900, 24)
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink59, Me.C1CommandLink60, Me.C1CommandLink61, Me.C1CommandLink62, Me.C1CommandLink63, Me.C1CommandLink64, Me.C1CommandLink65, Me.C1CommandLink66, Me.C1CommandLink67, Me.C1CommandLink68, Me.C1CommandLink69, Me.C1CommandLink70, Me.C1CommandLink71, Me.C1CommandLink72, Me.C1CommandLink73})
        Me.C1ToolBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.C1ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(640, 25)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(650, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "回车方向:"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(720, 4)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Text = "向右"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Checked = True
        Me.RadioButton2.Location = New System.Drawing.Point(780, 4)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Text = "向下"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.C1ToolBar1)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.RadioButton1)
        Me.Panel2.Controls.Add(Me.RadioButton2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 24)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(900, 28)
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.Images.Add("BreakColumnSet", New System.Drawing.Bitmap(16, 16))
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stbState, Me.stbHelp, Me.stbCount, Me.stbOrderBy})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 578)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(900, 22)
        '
        'stbState
        '
        Me.stbState.Name = "stbState"
        Me.stbState.Text = "就绪"
        '
        'stbHelp
        '
        Me.stbHelp.Name = "stbHelp"
        Me.stbHelp.Spring = True
        Me.stbHelp.Text = ""
        '
        'stbCount
        '
        Me.stbCount.Name = "stbCount"
        Me.stbCount.Text = ""
        '
        'stbOrderBy
        '
        Me.stbOrderBy.Name = "stbOrderBy"
        Me.stbOrderBy.Text = "排序:部门,工号"
        '
        'BasicNodeTreeView1
        '
        Me.BasicNodeTreeView1.Dock = System.Windows.Forms.DockStyle.Left
        Me.BasicNodeTreeView1.HideSelection = False
        Me.BasicNodeTreeView1.Location = New System.Drawing.Point(0, 52)
        Me.BasicNodeTreeView1.Name = "BasicNodeTreeView1"
        Me.BasicNodeTreeView1.Size = New System.Drawing.Size(180, 526)
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(180, 52)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 526)
        '
        'EasyGrid1
        '
        Me.EasyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EasyGrid1.Location = New System.Drawing.Point(183, 52)
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.Size = New System.Drawing.Size(717, 526)
        '
        'frmPayMgr
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 600)
        Me.Controls.Add(Me.EasyGrid1)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.BasicNodeTreeView1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.Name = "frmPayMgr"
        Me.Text = "月度工资数据管理"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
        '
        'Event handlers
        '
        AddHandler MyBase.Load, AddressOf frmPayMgr_Load
        AddHandler MyBase.Closed, AddressOf frmPayMgr_Closed
        AddHandler Me.BasicNodeTreeView1.AfterSelect, AddressOf BasicNodeTreeView1_AfterSelect
        AddHandler Me.EasyGrid1.ItemChanged, AddressOf EasyGrid1_ItemChanged
        AddHandler Me.EasyGrid1.RetrieveStart, AddressOf EasyGrid1_RetrieveStart
        AddHandler Me.EasyGrid1.RetrieveEnd, AddressOf EasyGrid1_RetrieveEnd
        AddHandler Me.EasyGrid1.DoubleClick, AddressOf EasyGrid1_DoubleClick
        AddHandler Me.C1CommandHolder1.CommandClick, AddressOf C1CommandHolder1_CommandClick
        AddHandler Me.cmdClose.Click, AddressOf cmdClose_Click
        AddHandler Me.cmdPreview.Click, AddressOf cmdPreview_Click
        AddHandler Me.cmdPrint.Click, AddressOf cmdPrint_Click
        AddHandler Me.cmdFind.Click, AddressOf cmdFind_Click
        AddHandler Me.cmdRefresh.Click, AddressOf cmdRefresh_Click
        AddHandler Me.cmdReCalculate.Click, AddressOf cmdReCalculate_Click
        AddHandler Me.cmdChangeAll.Click, AddressOf cmdChangeAll_Click
        AddHandler Me.cmdGridSet.Click, AddressOf cmdGridSet_Click
        AddHandler Me.cmdGridSet.DropDownClicked, AddressOf cmdGridSet_DropDownClicked
        AddHandler Me.cmdCheck.Click, AddressOf cmdCheck_Click
        AddHandler Me.cmdUnCheck.Click, AddressOf cmdUnCheck_Click
        AddHandler Me.cmdShowTree.Click, AddressOf cmdShowTree_Click
        AddHandler Me.cmdAddEmployee.Click, AddressOf cmdAddEmployee_Click
        AddHandler Me.cmdDelEmployee.Click, AddressOf cmdDelEmployee_Click
        AddHandler Me.cmdDelEmployeeAll.Click, AddressOf cmdDelEmployeeAll_Click
        AddHandler Me.cmdReadData0.Click, AddressOf cmdReadData0_Click
        AddHandler Me.cmdReadData1.Click, AddressOf cmdReadData0_Click
        AddHandler Me.cmdReadData2.Click, AddressOf cmdReadData0_Click
        AddHandler Me.cmdReadData3.Click, AddressOf cmdReadData0_Click
        AddHandler Me.cmdReadData4.Click, AddressOf cmdReadData0_Click
        AddHandler Me.cmdReadData5.Click, AddressOf cmdReadData0_Click
        AddHandler Me.cmdReadData6.Click, AddressOf cmdReadData0_Click
        AddHandler Me.cmdReadData7.Click, AddressOf cmdReadData0_Click
        AddHandler Me.cmdReadData8.Click, AddressOf cmdReadData0_Click
        AddHandler Me.cmdReadData9.Click, AddressOf cmdReadData0_Click
        AddHandler Me.cmdReadData10.Click, AddressOf cmdReadData0_Click
        AddHandler Me.cmdReadData11.Click, AddressOf cmdReadData0_Click
        AddHandler Me.cmdReadData12.Click, AddressOf cmdReadData0_Click
        AddHandler Me.cmdReadData13.Click, AddressOf cmdReadData0_Click
        AddHandler Me.cmdReadData14.Click, AddressOf cmdReadData0_Click
        AddHandler Me.cmdReadData15.Click, AddressOf cmdReadData0_Click
        AddHandler Me.cmdReadData16.Click, AddressOf cmdReadData0_Click
        AddHandler Me.RadioButton1.CheckedChanged, AddressOf RadioButton1_CheckedChanged
        AddHandler Me.RadioButton2.CheckedChanged, AddressOf RadioButton2_CheckedChanged
        AddHandler Me.cmdBankText.Click, AddressOf cmdBankText_Click
        AddHandler Me.cmdExport.Click, AddressOf cmdExport_Click
        AddHandler Me.cmdEmpLocate.Click, AddressOf cmdEmpLocate_Click
        AddHandler Me.cmdViewEmpProp.Click, AddressOf cmdViewEmpProp_Click
        AddHandler Me.cmdReadDefaultColumn.Click, AddressOf cmdReadDefaultColumn_Click
        AddHandler Me.cmdReadHisColumn.Click, AddressOf cmdReadHisColumn_Click
        AddHandler Me.cmdShowPiece_Detail.Click, AddressOf cmdShowPiece_Detail_Click
        AddHandler Me.cmdShowTime_Detail.Click, AddressOf cmdShowTime_Detail_Click
        AddHandler Me.cmdShow员工奖励明细表.Click, AddressOf cmdShow员工奖励明细表_Click
        AddHandler Me.cmdShow员工惩处明细表.Click, AddressOf cmdShow员工惩处明细表_Click
        AddHandler Me.cmdImportFromExcel.Click, AddressOf cmdImportFromExcel_Click
        AddHandler Me.cmdExportUDF.Click, AddressOf cmdExportUDF_Click
        AddHandler Me.cmdUpdateEmpData.Click, AddressOf cmdUpdateEmpData_Click
        AddHandler Me.cmdDataReadCommandMgr.Click, AddressOf cmdDataReadCommandMgr_Click
        AddHandler Me.cmdReadAllData.Click, AddressOf cmdReadAll_Click
        AddHandler Me.cmdViewMenu.Popup, AddressOf cmdViewMenu_Popup
        AddHandler Me.cmdHelp.Click, AddressOf cmdHelp_Click
        AddHandler Me.cmdSendSMS.Click, AddressOf cmdSendSMS_Click
        AddHandler Me.cmdSendWeiXin.Click, AddressOf cmdSendWeiXin_Click
        AddHandler Me.cmdOAExamine.Click, AddressOf cmdOAExamine_Click
        AddHandler Me.cmdOAExamineDetail.Click, AddressOf cmdOAExamineDetail_Click
        AddHandler Me.cmdOAUnExamine.Click, AddressOf cmdOAUnExamine_Click
        AddHandler Me.cmdShowPayTotalReport.Click, AddressOf cmdShowPayTotalReport_Click
        SkinEvent = EasyUser.EventHandler
    End Sub
End Class

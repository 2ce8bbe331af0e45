Imports System.Reflection
Imports Xunit

' The main program's own jobs on top of the framework: 人事提醒, 系统初始化, auto sign-in, ModMain's
' answers to the framework's base-data and report events, and 月度工资's OA approval, each run from frmMain as a user runs it.
Public Class HrJobsTests
    Implements IDisposable

    Public Sub New()
        ' Each test begins on a fresh machine. The program is run once, up to the main window, so
        ' its tables exist before the test's Sql inserts rows.
        FreshMachine()
        ExitProgram(StartToMainWindow()) ' installs the database
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Shutdown()
        ' Restores the edition key that the report test changes, so the next test runs as the full
        ' edition.
        EasyUser.RegisterAttachKey = ""
        LeaveMachine()
    End Sub

    Private Shared Sub Sql(ByVal Text As String, ByVal ParamArray Values() As Object)
        ' Values are bound positionally, and the texts below refer to them as @p1.
        Using c As Easy.Win.EasyDBConnection = Db()
            c.Execute(Text, Values)
        End Using
    End Sub

    Private Shared Function Value(ByVal Text As String) As Object
        Using c As Easy.Win.EasyDBConnection = Db()
            ' Gives the first column of the first row. Callers convert it with CLng, CStr or CDec.
            Return c.GetSingleValue(Text)
        End Using
    End Function

    ' Clicks Name (which opens a window) and returns the window that shows.
    Private Shared Function Opening(ByVal f As Form, ByVal Act As Action) As Form
        ' The windows shown are captured before Act is posted, so the window returned is one that
        ' was not open before the action.
        Dim Before As List(Of Form) = Shown()
        Post(f, Act)
        Dim w As Form = NewWindow(Before)
        Assert.True(w IsNot Nothing, "no window opened")
        Return w
    End Function

    Private Shared Function ClickOpening(ByVal f As Form, ByVal Name As String) As Form
        ' Name may be a Button or a menu or tool item. Anything that is not a Button is clicked
        ' through Item.
        Return Opening(f, Sub() If TypeOf Find(f, Name) Is Button Then CType(Find(f, Name), Button).PerformClick() Else Item(f, Name).PerformClick())
    End Function

    ' A message box's text (Mono keeps it in a field).
    Private Shared Function MsgText(ByVal m As Form) As String
        Dim fi As FieldInfo = m.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' Unlike UI.MsgText, this gives "" and never the caption, so a text assertion against a
        ' window that is not a message box fails.
        Return If(fi Is Nothing, "", CStr(fi.GetValue(m)))
    End Function

    Private Shared Sub Answer(ByVal m As Form, ByVal Result As DialogResult)
        OnUi(m, Sub() m.DialogResult = Result)
        ' The box counts as answered when it is gone, disposed or no longer visible.
        Assert.True(Gone(m.Name) OrElse m.IsDisposed OrElse Not OnUi(m, Function() m.Visible))
    End Sub

    ' Waits (up to 10 s) for Condition, then tells whether it holds.
    Private Shared Function Soon(ByVal Condition As Func(Of Boolean)) As Boolean
        Dim Until As Date = Now.AddSeconds(10)
        While Not Condition() AndAlso Now < Until
            Threading.Thread.Sleep(100)
        End While
        ' Condition is evaluated once more after the loop, so the result reflects the state at the
        ' end even when time ran out.
        Return Condition()
    End Function

    ' Closes a window (again, when it was still opening).
    Private Shared Sub Close(ByVal w As Form)
        ' Cancel and Close are repeated until the window is disposed or hidden. An
        ' InvalidOperationException from OnUi is taken to mean the window has already gone.
        Assert.True(Soon(Function()
                             Try
                                 OnUi(w, Sub()
                                             w.DialogResult = DialogResult.Cancel
                                             w.Close()
                                         End Sub)
                                 Threading.Thread.Sleep(200)
                                 Return w.IsDisposed OrElse Not OnUi(w, Function() w.Visible)
                             Catch ex As InvalidOperationException
                                 Return True
                             End Try
                         End Function), w.Name & " stays open")
    End Sub

    Private Shared Sub Raise(ByVal c As Control, ByVal Method As String, ByVal e As EventArgs)
        ' The protected handler is found by its name and the exact runtime type of e. For example,
        ' a DataGridViewCellEventArgs selects OnCellDoubleClick(DataGridViewCellEventArgs).
        c.GetType().GetMethod(Method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    ' Selects the row of the framework window's grid whose Column holds Text.
    Private Shared Sub SelectRow(ByVal f As Form, ByVal Column As String, ByVal Text As String)
        Dim g As DataGridView = CType(f, Easy.Win.FrameworkForm).Grid
        ' The grid may still be loading, so the wait lasts until a row with Text in Column exists
        ' before that row is made current.
        Assert.True(Soon(Function() OnUi(f, Function() g.Rows.Cast(Of DataGridViewRow).Any(Function(r) g.Columns.Contains(Column) AndAlso CStr(r.Cells(Column).Value) = Text))))
        OnUi(f, Sub() g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(Column).Value) = Text).Cells(Column))
    End Sub

    <Fact>
    Public Sub Alarm_ListsInOrderWithCounts_LeadDaysRefusedOrSaved_ButtonsReachTheFramework_AutoShowAtStart()
        ' 001's contract ends in 10 days and 002's in 50, and 003 has no end date. So Alarm4's
        ' 30-day count is 1 (001), and Alarm1 lists 003.
        Sql("Insert Into t_Employee(FCode,FName,FHtEndDate) Values('001','张三',@p1)", Today.AddDays(10))
        Sql("Insert Into t_Employee(FCode,FName,FHtEndDate) Values('002','李四',@p1)", Today.AddDays(50))
        Sql("Insert Into t_Employee(FCode,FName) Values('003','王五')")
        Dim Main As Form = StartToMainWindow()
        Click(Main, "cmdAlarm")
        Dim f As Form = Window("frmAlarm")
        Dim Items As Easy.Win.EasyGrid = CType(Member(f, "GridItem"), Easy.Win.EasyGrid)
        Dim Detail As Easy.Win.EasyGrid = CType(Member(f, "GridDetail"), Easy.Win.EasyGrid)
        ' Each report becomes "ID name count", with "*" added when the row has a style set.
        Dim Rows As Func(Of String) = Function() String.Join(",", Enumerable.Range(0, Items.Rows.Count).Select(Function(i) Items(i, "FReportID") & " " & Items(i, "FReportName") & " " & Items(i, "FNumber") & If(Items.Rows(i).Style Is Nothing, "", "*")).ToArray())
        ' sorted by FIndex (Alarm1 was added last), highlighted when there are records, the first report's records shown
        Assert.Equal("Alarm1 未签合同人员 1*,Alarm4 合同30天内到期 1*,Alarm14 试用30天内到期 0", OnUi(f, Rows))
        Assert.Equal("王五", OnUi(f, Function() CStr(Detail(0, "FName"))))
        ' Row 1 is Alarm4, so the detail grid switches to its one record, 张三.
        OnUi(f, Sub() Items.Row = 1)
        Assert.Equal("张三", OnUi(f, Function() String.Join(",", Enumerable.Range(0, Detail.Rows.Count).Select(Function(i) CStr(Detail(i, "FName"))).ToArray())))
        ' lead days: 0 or text are refused, 60 is saved and recounted
        For Each Days As String In {"0", "abc", "60"}
            ' Double-clicking the item grid opens the lead-days box for the current report,
            ' Alarm4.
            Dim Box As Form = Opening(f, Sub() Raise(Items, "OnDoubleClick", EventArgs.Empty))
            OnUi(Box, Sub() Box.Controls.OfType(Of TextBox).First().Text = Days)
            Dim OK As Button = OnUi(Box, Function() Box.Controls.OfType(Of Button).First(Function(b) b.Text = "OK"))
            If Days = "60" Then
                ' A valid value brings up no message box, so the click is posted without waiting
                ' for a window.
                OnUi(Box, Sub() OK.PerformClick())
            Else
                Dim m As Form = Opening(Box, Sub() OK.PerformClick())
                Assert.Equal("报警提前天数必须大于零！", MsgText(m))
                Answer(m, DialogResult.OK)
                ' "none" as the default proves that a refused value wrote nothing.
                Assert.Equal("none", EasyUser.ReadLocalValue("Alarm4-AlarmLimitDays", "none"))
            End If
        Next
        Assert.True(Soon(Function() EasyUser.ReadLocalValue("Alarm4-AlarmLimitDays", "") = "60"))
        ' With 60 days both the 10-day and the 50-day contract fall inside the window: the count
        ' becomes 2 and the name follows the new number.
        Assert.Contains("Alarm4 合同60天内到期 2*", OnUi(f, Rows))
        Assert.Equal(2, OnUi(f, Function() Detail.Rows.Count))
        ' 过滤, 表格设置, 查看信息 and 打印 reach their framework calls
        Dim w As Form = ClickOpening(f, "btnFind")
        Assert.Equal("frmWhere", w.Name)
        ' The filter text is a condition on the employee alias e, so only 002 (李四) remains in the
        ' details.
        SetText(w, "txtWhere", "e.FCode='002'")
        Click(w, "btnOK")
        Assert.True(Soon(Function() OnUi(f, Function() Detail.Rows.Count = 1 AndAlso CStr(Detail(0, "FName")) = "李四")))
        Close(ClickOpening(f, "btnGridSet"))
        w = ClickOpening(f, "btnOpen")
        Assert.Equal("李四", GetText(w, "FName"))
        Close(w)
        Dim Ask As Form = ClickOpening(f, "btnPrint")
        Assert.Equal("是否进行预览？", MsgText(Ask))
        OnUi(Ask, Sub() Ask.DialogResult = DialogResult.Yes)
        Assert.True(Soon(Function() IsOpen("frmPrintPreview")))
        w = Window("frmPrintPreview")
        ' Message boxes are left out of the baseline, so a message box such as Mono's printer
        ' notice counts as new.
        Dim NoPrinter As Form = NewWindow(Shown().FindAll(Function(x) x.GetType().Name <> "MessageBoxForm")) ' Mono: "No printers are installed."
        If NoPrinter IsNot Nothing Then Answer(NoPrinter, DialogResult.OK)
        If Not Soon(Function() Not IsOpen("PrintingDialog")) Then Close(Window("PrintingDialog")) ' Mono's page-making dialog
        Close(w)
        ' 启动时自动提醒: the next start opens the reminders by itself
        OnUi(f, Sub() CType(Member(f, "chkAutoShowAfterStart"), CheckBox).Checked = True)
        Click(f, "btnClose")
        Assert.Equal("1", EasyUser.ReadLocalValue("AutoShowAfterStart", ""))
        ExitProgram(Main)
        Main = StartToMainWindow()
        f = Window("frmAlarm")
        Close(f)
        ExitProgram(Main)
    End Sub

    <Fact>
    Public Sub SysInitialize_AdminOnly_ConfirmEnablesOK_FailureRollsBack_ThenEmptiesAndKeepsEmployees()
        Sql("Insert Into t_Employee(FCode,FName) Values('001','张三')")
        Sql("Insert Into Emp_ManStory(FID,FDescript) Values(1,'入职')")
        Sql("Insert Into gz_pay(FYear,FMonth,FProjID,FEmpID) Values(2026,1,1,1)")
        Sql("Insert Into chk_Emp_WorkCard_Data(FDate,FCardID,FEmpID) Values('2026-01-05','C1',1)")
        Sql("Insert Into chk_Emp_WorkCard_Data(FDate,FCardID,FEmpID) Values('2026-01-06','C1',1)")
        Sql("Insert Into Bill_EmpPieceDayReport_Base(FBillID) Values(1)")
        Sql("Insert Into Base_gz_Materiel(FName,FStockNumber,FStockMoney) Values('布',5,50)")
        ' A counter row and a listed table that does not exist are set up, so the first
        ' initialisation fails partway.
        Sql("Insert Into t_DBKey(FTableName,FMaxKey) Values('t_Employee','9')")
        Sql("Insert Into t_m_DBTable(FSQLTableName) Values('NoSuchTable')")
        ' U1 is not an administrator and has an empty password, so cmdInit must refuse it.
        Sql("Insert Into t_User(FName,FRealName,FPwd,FIsAdmin) Values('U1','操作员','',0)")
        Start()
        SignIn("U1", "")
        Dim Main As Form = Window("frmMain")
        Dim m As Form = ClickOpening(Main, "cmdInit")
        Assert.Equal("对不起，只有系统管理员才能执行此操作！", MsgText(m))
        Answer(m, DialogResult.OK)
        Assert.False(IsOpen("frmSysInitialize"))
        ExitProgram(Main)
        Main = StartToMainWindow()
        Dim f As Form = ClickOpening(Main, "cmdInit")
        Assert.Equal("frmSysInitialize", f.Name)
        Dim OK As Button = CType(Find(f, "btnOK"), Button)
        ' OK stays disabled until the confirm box is checked.
        Assert.False(OnUi(f, Function() OK.Enabled))
        OnUi(f, Sub() CType(Find(f, "chkConfirm"), CheckBox).Checked = True)
        Assert.True(OnUi(f, Function() OK.Enabled))
        ' a failing statement (a listed table that does not exist) undoes everything, employees included
        OnUi(f, Sub() CType(Find(f, "chkKeepEmpData"), CheckBox).Checked = False)
        Dim Ask As Form = ClickOpening(f, "btnOK")
        m = Opening(Ask, Sub() Ask.DialogResult = DialogResult.Yes)
        Assert.StartsWith("初始化失败", MsgText(m))
        Answer(m, DialogResult.OK)
        Assert.Equal(1L, CLng(Value("Select count(*) from gz_pay")))
        Assert.Equal(2L, CLng(Value("Select count(*) from chk_Emp_WorkCard_Data")))
        Assert.Equal(1L, CLng(Value("Select count(*) from t_Employee")))
        Assert.True(IsOpen("frmSysInitialize"))
        ' then, keeping the employees: pay, attendance and listed tables emptied, counters cleared, the log written
        Sql("Delete from t_m_DBTable Where FSQLTableName='NoSuchTable'")
        OnUi(f, Sub() CType(Find(f, "chkKeepEmpData"), CheckBox).Checked = True)
        Ask = ClickOpening(f, "btnOK")
        m = Opening(Ask, Sub() Ask.DialogResult = DialogResult.Yes)
        Assert.Equal("初始化完毕！", MsgText(m))
        Answer(m, DialogResult.OK)
        Assert.True(Gone("frmSysInitialize"))
        For Each t As String In {"gz_pay", "chk_Emp_WorkCard_Data", "Bill_EmpPieceDayReport_Base"}
            Assert.Equal(0L, CLng(Value("Select count(*) from " & t)))
        Next
        Assert.Equal(1L, CLng(Value("Select count(*) from t_Employee")))
        Assert.Equal(1L, CLng(Value("Select count(*) from Emp_ManStory")))
        ' Materials are kept, but their stock quantity is reset to zero.
        Assert.Equal(0D, CDec(Value("Select FStockNumber from Base_gz_Materiel")))
        Assert.Equal("", CStr(Value("Select FMaxKey from t_DBKey")))
        Assert.Equal("系统初始化！", CStr(Value("Select FDescript from t_OperateLog")))
        Assert.Equal(1L, CLng(Value("Select count(*) from t_OperateLog")))
        ' FIndex numbering starts again
        Sql("Insert Into chk_Emp_WorkCard_Data(FDate,FCardID,FEmpID) Values('2026-02-01','C1',1)")
        ' The FIndex of a new row being 1 shows the table's numbering was reset, not only its rows
        ' deleted.
        Assert.Equal(1L, CLng(Value("Select FIndex from chk_Emp_WorkCard_Data")))
        ExitProgram(Main)
    End Sub

    <Fact>
    Public Sub AutoSignIn_FirstStartOfTheDayInsertsOnePunch_SecondStartNone()
        ' This employee gets id 1 on the fresh database. Its card C01 and FParentID 7 reappear in
        ' the punch as FCardID and FDeptID.
        Sql("Insert Into t_Employee(FCode,FName,FWorkCardID,FParentID) Values('001','张三','C01',7)")
        Sql("Update t_User Set FEmpID=1 Where FName='Admin'")
        ' Auto sign-in is switched on for employee 1, the employee linked to Admin.
        EasyUser.SaveLocalValue("AutoSignIn-1", "1")
        ExitProgram(StartToMainWindow())
        ' Trace: one row holding "C01 1 7" and today's date.
        Assert.Equal("C01 1 7 " & Format(Today, "yyyy-MM-dd"), CStr(Value("Select FCardID||' '||FEmpID||' '||FDeptID||' '||substr(FDate,1,10) from chk_Emp_WorkCard_Data")))
        ExitProgram(StartToMainWindow())
        Assert.Equal(1L, CLng(Value("Select count(*) from chk_Emp_WorkCard_Data")))
        ' The date stored under SignIn-1 is what stops the second start from punching again.
        Assert.Equal(Format(Today, "yyyy-MM-dd"), EasyUser.ReadLocalValue("SignIn-1", ""))
    End Sub

    <Fact>
    Public Sub BaseData_ImportFillsFromIdNumber_RenameRespells_PhysicalDeleteTakesRelatedRows_LogicalKeepsThem()
        Sql("Insert Into Base_gz_Product(FCode,FName) Values('P1','衬衫')")
        Sql("Insert Into Prod_WorkingProcedure(FID,FName) Values(1,'裁剪')")
        Sql("Insert Into Base_gz_Materiel(FName,FName_Spell) Values('布','B')")
        Dim Main As Form = StartToMainWindow()
        Dim f As Form = ClickOpening(Main, "cmdBaseMgr")
        ' 引入 of an 18- and a 15-digit ID number: birthday, sex (odd = 男) and spelling filled
        Dim File As String = IO.Path.Combine(ServerDir, "emp.txt")
        ' For the 18-digit number, digits 7–14 give 19850312 and the 17th digit, 1, is odd, so 男.
        ' For the 15-digit number, 850312 becomes 1985-03-12 and the last digit, 2, is even, so 女.
        IO.File.WriteAllText(File, "FCode" & vbTab & "FName" & vbTab & "FSFZH" & vbLf & "101" & vbTab & "张三" & vbTab & "110101198503126513" & vbLf & "102" & vbTab & "李四" & vbTab & "110101850312622" & vbLf, Text.Encoding.UTF8)
        Dim w As Form = ClickOpening(f, "cmdImport")
        SetText(w, "txtFile", File)
        Click(w, "btnOK")
        Assert.True(Gone("frmImportBasicData"))
        Assert.Equal("ZS 1985-03-12 男", CStr(Value("Select FName_Spell||' '||substr(FBirthDay,1,10)||' '||FSex from t_Employee Where FCode='101'")))
        Assert.Equal("LS 1985-03-12 女", CStr(Value("Select FName_Spell||' '||substr(FBirthDay,1,10)||' '||FSex from t_Employee Where FCode='102'")))
        ' renaming rewrites the spelling
        SelectRow(f, "FCode", "101")
        w = ClickOpening(f, "cmdEdit")
        SetText(w, "FName", "王五")
        Click(w, "btnOK")
        Assert.Equal("WW", CStr(Value("Select FName_Spell from t_Employee Where FCode='101'")))
        ' 作废 (logical delete) keeps the 履历/社会关系/证书 rows, 删除 takes them
        For Each t As String In {"Emp_ManStory", "Emp_CommunityConnection", "Emp_Certificate"}
            Sql("Insert Into " & t & "(FID) Values(1)")
            Sql("Insert Into " & t & "(FID) Values(2)")
        Next
        SelectRow(f, "FCode", "102")
        Click(f, "cmdLogicDelete")
        Assert.True(CBool(Value("Select FDisabled from t_Employee Where FCode='102'")))
        SelectRow(f, "FCode", "101")
        Click(f, "cmdDelete")
        Assert.Equal(1L, CLng(Value("Select count(*) from t_Employee")))
        For Each t As String In {"Emp_ManStory", "Emp_CommunityConnection", "Emp_Certificate"}
            Assert.Equal("2", CStr(Value("Select group_concat(FID) from " & t)))
        Next
        ' a product's 工序 go with it; a material's new name is spelled
        Dim Classes As ToolStripComboBox = CType(Item(f, "cboItemClass"), ToolStripComboBox)
        ' Entry 2 lists products such as P1, and entry 3 materials such as 布.
        OnUi(f, Sub() Classes.SelectedIndex = 2)
        SelectRow(f, "FCode", "P1")
        Click(f, "cmdDelete")
        Assert.Equal(0L, CLng(Value("Select count(*) from Prod_WorkingProcedure")))
        OnUi(f, Sub() Classes.SelectedIndex = 3)
        SelectRow(f, "FName", "布")
        w = ClickOpening(f, "cmdEdit")
        SetText(w, "FName", "纽扣")
        Click(w, "btnOK")
        Assert.Equal("NK", CStr(Value("Select FName_Spell from Base_gz_Materiel")))
        Close(f)
        ExitProgram(Main)
    End Sub

    <Fact>
    Public Sub ReportCommands_UndoneOrRefusedByEdition_AlarmRowOpensEmployee_HelpAndAboutFromEveryScreen()
        Sql("Insert Into t_Employee(FCode,FName,FHtEndDate) Values('001','张三',@p1)", Today.AddDays(10))
        Dim Main As Form = StartToMainWindow()
        Dim List As Form = ClickOpening(Main, "cmdReports")
        SelectRow(List, "FReportID", "chk_Emp_WorkCard_Data")
        Dim r As Easy.Win.EasyReport.ReportForm = CType(ClickOpening(List, "cmdOpen"), Easy.Win.EasyReport.ReportForm)
        ' full edition: the default action is undone, no message
        Dim Before As List(Of Form) = Shown()
        Click(r, "cmdReadData")
        Threading.Thread.Sleep(1000)
        Assert.Null(NewWindow(Before, 0))
        Assert.DoesNotContain("已执行", GetText(r, "Status"))
        ' This edition key makes the program treat the add command's module as not bought.
        EasyUser.RegisterAttachKey = "人事工资"
        Dim m As Form = ClickOpening(r, "cmdAddData")
        Assert.Equal("对不起，您没有购买此模块！", MsgText(m))
        Answer(m, DialogResult.OK)
        Assert.DoesNotContain("已执行", GetText(r, "Status"))
        Close(r)
        ' a row of an alarm report opens that employee
        SelectRow(List, "FReportID", "Alarm4")
        Dim a As Easy.Win.EasyReport.ReportForm = CType(ClickOpening(List, "cmdOpen"), Easy.Win.EasyReport.ReportForm)
        ' Double-clicking cell (0,0) opens the employee of the first row, 张三, who alone falls
        ' within 30 days.
        Dim Card As Form = Opening(a, Sub() Raise(a.Grid, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, 0)))
        Assert.Equal("张三", GetText(Card, "FName"))
        Close(Card)
        ' 帮助 and 关于 of the report, base-data, bill and user screens
        For Each c As String In {"", "cmdBaseMgr", "cmdCheckCenter", "cmdUserMgr"}
            Dim s As Form = If(c = "", a, ClickOpening(Main, c))
            Dim Help As Form = ClickOpening(s, "cmdHelp")
            Assert.Equal("没有找到帮助文件。", MsgText(Help))
            Answer(Help, DialogResult.OK)
            Dim About As Form = ClickOpening(s, "cmdAbout")
            Assert.Equal("frmAbout", About.Name)
            Close(About)
            Close(s)
        Next
        Close(List)
        ExitProgram(Main)
    End Sub

    ' 月度工资 of a scheme with an approval flow (t_OA_DocInfo), opened from the navigation panel after a plain sign-in.
    <Fact>
    Public Sub PayMonthInOA_SubmitApprove_WithdrawRefused_UnapproveLogWithdraw()
        Sql("Insert Into t_Employee(FCode,FName,FParentID) Values('E001','张三',1)")
        Sql("Insert Into gz_Projects(FProjID,FProjName,FIndex) Values(1,'职员工资',1)")
        Sql("Insert Into gz_projects_pay(FProjID,FYear,FMonth,FCheck) Values(1,2024,5,0)")
        Sql("Insert Into gz_column(FProjID,FColumnName,FColumnDesc,FColumnCaption,FDataType,FVisible,FAllowEdit,FProtect,FIndex,FColumnExpression) Values(1,'gz_01','基本工资','',2,1,1,0,1,'')")
        Sql("Insert Into gz_pay(FYear,FMonth,FProjID,FEmpID,FDeptID,gz_01) Values(2024,5,1,1,1,6000)")
        ' Source type 4 with id Sys-PayProject-1 puts project 1 under an approval flow.
        Sql("Insert Into t_OA_DocInfo(FSrcType,FSrcID) Values(4,'Sys-PayProject-1')")
        ' Easy.Win.QyWeiXin's OA-event notice of the month's submission reads a bill window, which a pay month has not: nothing is sent.
        Sql("Insert Into t_WeiXin_Scheme(FSchemeID,FModule,FDataID,FCreateWhen,FCommandName,FActive,FIndex,FContent) Values('s1',0,'Sys-PayProject-1','OASubmit','1',1,1,'text:text:待审')")
        Dim Main As Form = StartToMainWindow()
        Click(Main, "cmdPayMgr")
        ClickNavigation(Main, CType(Member(Member(Main, "frmNvg"), "NavigationPanel1"), Control), "MonthPayMgr")
        Dim Sel As Form = Window("frmMonthPayProjSel")
        OnUi(Sel, Sub()
                      CType(Find(Sel, "cmbProj"), ComboBox).SelectedValue = 1
                      CType(Find(Sel, "nudYear"), NumericUpDown).Value = 2024
                      CType(Find(Sel, "nudMonth"), NumericUpDown).Value = 5
                      CType(Find(Sel, "btnNewMonth"), Button).PerformClick()
                  End Sub)
        Click(Sel, "btnOK")
        Dim Pay As Form = Window("frmPayMgr")
        ' The file id is the project's id followed by year and month (2024 and 5). The result
        ' reads "FCheckStep/number of examine rows".
        Dim Steps As Func(Of String) = Function() Value("Select FCheckStep from t_oa_files Where FFileID='Sys-PayProject-1-20245'") & "/" & Value("Select count(*) from t_OA_Examine")
        ' Trace: check submits (0/1), approve passes a step (1/2), unchecking is refused (1/2),
        ' and withdrawing the approval resets the step (0/3).
        For Each c As String() In {({"cmdCheck", "审核成功！", "0/1"}), ({"cmdOAExamine", "审批通过！", "1/2"}), ({"cmdUnCheck", "当前工资数据已进入审批或已终审，不能弃审！", "1/2"}), ({"cmdOAUnExamine", "已撤销审批！", "0/3"})}
            Dim m As Form = ClickOpening(Pay, c(0))
            Assert.Equal(c(1), MsgText(m))
            Answer(m, DialogResult.OK)
            Assert.Equal(c(2), Steps())
        Next
        Dim Log As Form = ClickOpening(Pay, "cmdOAExamineDetail")
        ' The three examine rows are listed in the order they were made.
        Assert.Equal({"提交", "通过", "撤销"}, OnUi(Log, Function() CType(Log, Easy.Win.FrameworkForm).Table.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("FAction"))).ToArray()))
        Close(Log)
        ' 撤回 with no step passed: asked, then the month is open again
        Dim Ask As Form = ClickOpening(Pay, "cmdUnCheck")
        Assert.Equal("确定反审核当前工资数据表？", MsgText(Ask))
        Dim Done As Form = Opening(Ask, Sub() Ask.DialogResult = DialogResult.Yes)
        Assert.Equal("反审核成功！", MsgText(Done))
        Answer(Done, DialogResult.OK)
        Assert.Equal(0, CInt(Value("Select FCheck from gz_projects_pay Where FProjID=1 And FYear=2024 And FMonth=5")))
        Close(Pay)
        ExitProgram(Main)
    End Sub
End Class

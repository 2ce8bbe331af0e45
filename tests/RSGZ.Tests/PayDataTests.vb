Imports System.IO
Imports Xunit
Imports NPOI.SS.UserModel

' The data commands of 月度工资 (frmPayMgr): 读入… types 0-16 and 设置, 读入全部数据, user read commands and their
' manager, 读入默认值/读入历史数据, 自定义导出 → 从Excel导入, 生成银行报盘文件, and all of them off after 审核.
Public Class PayDataTests
    ' Scheme 1 of May 2024 with 张三 (1) and 李四 (2); pay items gz_01..gz_20 (项目01..项目20); read types 0-16 aimed
    ' at gz_01..gz_17 except type 3, which is left unset.
    Private Shared Sub Seed(ByVal D As Db)
        ' Each statement runs on its own through D.Cnn, in list order. Only 张三 (FEmpID 1) has rows
        ' in the bills and in the attendance total, so each read type below reaches exactly one
        ' employee.
        Dim Sql As New List(Of String) From {
            "Insert Into Base_Dept(FCode,FName,FFullName,FNodeKey) Values('01','生产部','公司/生产部','01')",
            "Insert Into t_Employee(FCode,FName,FParentID) Values('E001','张三',1)",
            "Insert Into t_Employee(FCode,FName,FParentID) Values('E002','李四',1)",
            "Insert Into gz_Projects(FProjID,FProjName,FIndex) Values(1,'职员工资',1)",
            "Insert Into gz_projects_pay(FProjID,FYear,FMonth,FCheck) Values(1,2024,5,0)",
            "Insert Into gz_pay(FYear,FMonth,FProjID,FEmpID,FDeptID,FGZKH) Values(2024,5,1,1,1,'6222001')",
            "Insert Into gz_pay(FYear,FMonth,FProjID,FEmpID,FDeptID,FGZKH,gz_20) Values(2024,5,1,2,1,'6222002',8)",
            "Insert Into gz_pay(FYear,FMonth,FProjID,FEmpID,FDeptID,gz_19) Values(2024,4,1,1,1,2800)",
            "Insert Into Gz_pay_Standard(FProjID,FEmpID,gz_18) Values(1,1,3000)",
            "Insert Into Gz_pay_Standard(FProjID,FEmpID,gz_18) Values(1,2,4000)",
            "Insert Into Bill_EmpPieceDayReport_Base(FBillID,FDate,FCheck1) Values(1,'2024-05-31',1)",
            "Insert Into Bill_EmpPieceDayReport_Base(FBillID,FDate,FCheck1) Values(2,'2024-05-20',0)",
            "Insert Into Bill_EmpPieceDayReport_Detail(FBillID,FEmpID,FMoney) Values(1,1,100)",
            "Insert Into Bill_EmpPieceDayReport_Detail(FBillID,FEmpID,FMoney) Values(2,1,900)",
            "Insert Into Bill_EmpTimeDayReport_Base(FBillID,FDate,FCheck1) Values(1,'2024-05-01',1)",
            "Insert Into Bill_EmpTimeDayReport_Detail(FBillID,FEmpID,FMoney) Values(1,1,50)",
            "Insert Into Bill_EmpRewardsAndPunishment_Base(FBillID,FDate,FCheck1,FKind) Values(1,'2024-05-10',1,'奖励')",
            "Insert Into Bill_EmpRewardsAndPunishment_Base(FBillID,FDate,FCheck1,FKind) Values(2,'2024-05-11',1,'惩处')",
            "Insert Into Bill_EmpRewardsAndPunishment_Detail(FBillID,FEmpID,FMoney) Values(1,1,30)",
            "Insert Into Bill_EmpRewardsAndPunishment_Detail(FBillID,FEmpID,FMoney) Values(2,1,20)",
            "Insert Into chk_Emp_Work_Month(FYear,FMonth,FCheck) Values(2024,5,1)",
            "Insert Into chk_Emp_Work_Total(FYear,FMonth,FEmpID,FWorkDays,FOverMinutes1,FOverMinutes2,FOverMinutes3,FLeaveDays1,FLeaveDays2,FLeaveDays3,FLeaveDays4,FLeaveDays5,FOnWorkLateDays,FOffWorkEarlyDays,FAbsentDays,FOffDays) Values(2024,5,1,22,90,120,30,1,2,3,4,5,6,7,8,9)"}
        ' Twenty columns, ordered by FIndex 1..20, with an empty FColumnCaption; the export test
        ' later finds this row's FColumnDesc, 项目20, as a header.
        For i As Integer = 1 To 20
            Sql.Add("Insert Into gz_column(FProjID,FColumnName,FColumnDesc,FColumnCaption,FDataType,FVisible,FAllowEdit,FProtect,FIndex,FColumnExpression) Values(1,'gz_" & i.ToString("00") & "','项目" & i.ToString("00") & "','',2,1,1,0," & i & ",'')")
        Next
        For n As Integer = 0 To 16
            ' Keys have the shape '<scheme>-<type>-Column', and type n targets gz_(n+1), so
            ' '1-5-Column' points to gz_06. Skipping n = 3 leaves that read type without a target,
            ' which the first test then sets through 设置.
            If n <> 3 Then Sql.Add("Insert Into t_r_syspara(FKey,FValue) Values('1-" & n & "-Column','gz_" & (n + 1).ToString("00") & "')")
            If n >= 12 Then Sql.Add("Insert Into t_r_syspara(FKey,FValue) Values('1-" & n & "-Visible','1')")
        Next
        For Each s As String In Sql
            D.Cnn.Execute(s)
        Next
    End Sub

    ' Signs the operator (the administrator) in and opens 月度工资 for May 2024, scheme 1, as frmMain's "MonthPayMgr" does.
    Private Shared Function Open(ByVal D As Db, Optional ByVal User As String = "Admin") As Form
        ' Open seeds on every call, so each Db is opened once; a second call would insert the seed
        ' rows again.
        Seed(D)
        PayMgrTests.SignIn(User)
        ' The operator's FID is looked up by name, so the user row must exist before opening. The
        ' name goes straight into the SQL text and must not contain a quote.
        Return PayMgrTests.Open(D, 2024, 5, 1, CInt(D.Value("Select FID from t_User Where FName='" & User & "'")))
    End Function

    ' The entry Text of the main menu (any of its menus).
    Private Shared Function Item(ByVal Pay As Form, ByVal Text As String) As ToolStripItem
        For Each Top As ToolStripMenuItem In Db.Find(Of MenuStrip)(Pay, "C1MainMenu1").Items.OfType(Of ToolStripMenuItem)()
            ' Each top menu is shown and hidden before its items are read, so that items put in
            ' place when a drop-down opens are there to be searched.
            Top.ShowDropDown()
            Top.HideDropDown()
            ' Only the direct items of each top menu are compared, by exact Text including any
            ' '&'. The first match in menu order wins, and nested sub-menus are not searched.
            Dim i As ToolStripItem = Top.DropDownItems.Cast(Of ToolStripItem)().FirstOrDefault(Function(x) x.Text = Text)
            If i IsNot Nothing Then Return i
        Next
        ' Returns Nothing when no top menu has the entry; Run then fails at PerformClick with a
        ' NullReferenceException.
        Return Nothing
    End Function

    ' Clicks the menu entry Text; OnForm gets each window it opens; returns the messages shown.
    Private Shared Function Run(ByVal Pay As Form, ByVal Text As String, ByVal OnForm As Action(Of Form)) As List(Of String)
        ' OnForm may also see windows other than the wanted one, so callers test f.Name. Nothing
        ' may be passed when no window needs handling.
        Return Db.Drive(Sub() Item(Pay, Text).PerformClick(), OnForm)
    End Function

    ''' <summary>
    ''' Reads a non-public instance property of the form's runtime type by Name, to get a command's
    ''' Text or Enabled. For a wrong Name, GetProperty returns Nothing and the call throws.
    ''' </summary>
    Private Shared Function Cmd(ByVal Pay As Form, ByVal Name As String) As C1.Win.C1Command.C1Command
        Return CType(Pay.GetType().GetProperty(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Pay), C1.Win.C1Command.C1Command)
    End Function

    ''' <summary>
    ''' There is no FProjID filter, which is enough because only scheme 1 has pay rows here. The
    ''' tests expect a NULL column to come back as DBNull.
    ''' </summary>
    Private Shared Function Pay1(ByVal D As Db, ByVal Col As String, Optional ByVal Emp As Integer = 1) As Object
        Return D.Value("Select " & Col & " from gz_pay Where FYear=2024 And FMonth=5 And FEmpID=" & Emp)
    End Function

    ''' <summary>
    ''' Finds the button by its control Name, not by its caption.
    ''' </summary>
    Private Shared Sub Click(ByVal f As Form, ByVal Button As String)
        Db.Find(Of Button)(f, Button).PerformClick()
    End Sub

    <Fact>
    Public Sub EachReadCommandFillsItsColumnAndSetStoresTheTarget()
        Using D As New Db
            Dim Pay As Form = Open(D)
            Try
                ' Type 3 has no target yet. Each other type is started through the menu entry
                ' whose Text equals its command's Text, and btnRead is clicked on the read form.
                For n As Integer = 0 To 16
                    If n = 3 Then Continue For
                    Dim Msgs = Run(Pay, Cmd(Pay, "cmdReadData" & n).Text, Sub(f) If f.Name = "frmReadSumData" Then Click(f, "btnRead"))
                    ' Always one employee, since only 张三 has source data for every type.
                    Assert.Contains(Msgs, Function(m) m.Contains("成功读入1位员工数据"))
                Next
                ' Index n is read type n. Type 0 is 100 because the unchecked 900 piece bill is
                ' left out. Type 2 takes only the 奖励 30, not the 惩处 20. Overtime minutes become
                ' hours: 90/60 = 1.5, 120/60 = 2, 30/60 = 0.5. Types 8 to 16 copy the counts 1 to
                ' 9. Index 3 is never compared.
                Dim Expected As Decimal() = {100, 50, 30, 0, 22, 1.5D, 2, 0.5D, 1, 2, 3, 4, 5, 6, 7, 8, 9}
                For n As Integer = 0 To 16
                    If n <> 3 Then Assert.Equal(Expected(n), CDec(Pay1(D, "gz_" & (n + 1).ToString("00"))))
                Next
                ' 读入惩处金额数据 without a target column: the code's message; 设置 stores 项目04, and the read fills it.
                Dim Texts = Run(Pay, Cmd(Pay, "cmdReadData3").Text, Sub(f) If f.Name = "frmReadSumData" Then Click(f, "btnRead"))
                Assert.Contains(Texts, Function(m) m.Contains("还没有设置数据接口"))
                ' This run goes 设置 → choose gz_04 → OK, then reads. One lambda handles both
                ' windows by Name, because OnForm is called for each window that opens.
                Texts = Run(Pay, Cmd(Pay, "cmdReadData3").Text,
                            Sub(f)
                                If f.Name = "frmReadSumData" Then Click(f, "btnSet")
                                If f.Name = "frmReadSumDataSet" Then
                                    Db.Find(Of ComboBox)(f, "cmbColumn").SelectedValue = "gz_04"
                                    Click(f, "btnOK")
                                    ' The read form is looked up while it is still open behind the
                                    ' settings window, so the timer can click it later.
                                    Dim Read As Form = Application.OpenForms.Cast(Of Form)().First(Function(x) x.Name = "frmReadSumData")
                                    ' Once the settings window has closed and the read form has read them again.
                                    Dim T As New Timer With {.Interval = 300}
                                    AddHandler T.Tick, Sub()
                                                           T.Stop()
                                                           Click(Read, "btnRead")
                                                       End Sub
                                    T.Start()
                                End If
                            End Sub)
                ' 设置 stores the target under the same key shape that Seed writes, here for scheme
                ' 1, type 3.
                Assert.Equal("gz_04", D.Value("Select FValue from t_r_syspara Where FKey='1-3-Column'"))
                ' 20 is 张三's one 惩处 detail amount, not the 30 of his 奖励 bill.
                Assert.Equal(20D, CDec(Pay1(D, "gz_04")))
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ReadAllRunsEveryConfiguredType()
        Using D As New Db
            Dim Pay As Form = Open(D)
            Try
                ' A single btnRead click on frmReadAllData reads each type that has a target
                ' column.
                Dim Msgs = Run(Pay, "读入全部数据", Sub(f) If f.Name = "frmReadAllData" Then Click(f, "btnRead"))
                Assert.Contains(Msgs, Function(m) m.Contains("读入数据完成"))
                Assert.Equal(100D, CDec(Pay1(D, "gz_01")))
                Assert.Equal(50D, CDec(Pay1(D, "gz_02")))
                Assert.Equal(1.5D, CDec(Pay1(D, "gz_06")))
                Assert.Equal(9D, CDec(Pay1(D, "gz_17")))
                ' Type 3 has no target here, so gz_04 keeps its NULL while the other types are
                ' still read.
                Assert.True(IsDBNull(Pay1(D, "gz_04")))
                ' This is checked after Run has returned, so any splash window shown during the
                ' read must already be closed.
                Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) f.Name = "frmSplash")
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub UserReadCommandFromTheManagerAppearsInTheMenuAndFillsItsColumn()
        Using D As New Db
            Dim Pay As Form = Open(D)
            Try
                ' The manager saves a command with a menu Text, a target column and a source
                ' query. The query returns employee id and amount for the period given as
                ' @StartDate and @EndDate.
                Run(Pay, "数据读入命令管理",
                    Sub(f)
                        If f.Name <> "frmGzReadCommandMgr" Then Exit Sub
                        Db.Find(Of TextBox)(f, "txtCommandText").Text = "读入餐费"
                        Db.Find(Of ComboBox)(f, "cmbColumn").SelectedValue = "gz_18"
                        Db.Find(Of TextBox)(f, "txtSourceString").Text = "Select FEmpID,FMoney*2 from Bill_EmpTimeDayReport_Detail Where FBillID in (Select FBillID from Bill_EmpTimeDayReport_Base Where FDate between @StartDate and @EndDate)"
                        Click(f, "btnSave")
                        Click(f, "btnClose")
                    End Sub)
                ' The saved row is found by scheme 1 and the command text, and FTagColumnName
                ' holds the chosen column.
                Assert.Equal("gz_18", D.Value("Select FTagColumnName from gz_readcommand Where FProjID=1 And FCommandText='读入餐费'"))
                ' The new command is found in the main menu under its own Text once the manager
                ' has closed.
                Dim Msgs = Run(Pay, "读入餐费", Sub(f) If f.Name = "frmReadUDFData" Then Click(f, "btnRead"))
                Assert.Contains(Msgs, Function(m) m.Contains("成功读入1位员工数据"))
                ' Worked: the only time bill is dated 2024-05-01, inside May, with FMoney 50 for
                ' 张三, and the query doubles it to 100.
                Assert.Equal(100D, CDec(Pay1(D, "gz_18")))
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub CommandManagerIsForAdministratorsAndACommandWithoutColumnIsRefused()
        Using D As New Db
            ' The rights rows below use FUserID 2, the id this Clerk is expected to get after
            ' Admin.
            D.Cnn.Execute("Insert Into t_User(FName,FPwd,FIsAdmin) Values('Clerk','',0)")
            D.Cnn.Execute("Insert Into t_UserRight(FUserID,FRightCode) Values(2,'Sys-PayProject-1.View')")
            D.Cnn.Execute("Insert Into t_UserRight(FUserID,FRightCode) Values(2,'Sys-PayProject-1.cmdInput')")
            ' A visible user command with an empty FTagColumnName, so reading it has no column to
            ' write to.
            D.Cnn.Execute("Insert Into gz_readcommand(FProjID,FCommandName,FCommandText,FVisible,FTagColumnName,FIndex,FSourceString) Values(1,'cmdUDFRead1','读入餐费',1,'',1,'Select 1,2')")
            Dim Pay As Form = Open(D, "Clerk")
            Try
                Dim Opened As Boolean
                ' Opened records whether the manager window ever appeared; a non-administrator
                ' should only get the refusal.
                Dim Msgs = Run(Pay, "数据读入命令管理", Sub(f) Opened = Opened Or f.Name = "frmGzReadCommandMgr")
                Assert.Contains(Msgs, Function(m) m.Contains("只有系统管理员"))
                Assert.False(Opened)
                Msgs = Run(Pay, "读入餐费",
                           Sub(f)
                               If f.Name <> "frmReadUDFData" Then Exit Sub
                               Click(f, "btnRead")
                               ' The read form is closed with BeginInvoke, so the close runs after
                               ' the current click has returned.
                               f.BeginInvoke(Sub() f.Close())
                           End Sub)
                Assert.Contains(Msgs, Function(m) m.Contains("还没有设置数据接口"))
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub StandardPayAndHistoryMonthColumns()
        Using D As New Db
            Dim Pay As Form = Open(D)
            Try
                ' 读入默认值 copies the chosen column from Gz_pay_Standard into the May rows: 3000 for
                ' 张三 and 4000 for 李四.
                Run(Pay, "读入默认值",
                    Sub(f)
                        If f.Name <> "frmReadDefaultColumn" Then Exit Sub
                        Db.Find(Of ComboBox)(f, "cmbColumn").SelectedValue = "gz_18"
                        Click(f, "btnOK")
                    End Sub)
                Assert.Equal(3000D, CDec(Pay1(D, "gz_18")))
                Assert.Equal(4000D, CDec(Pay1(D, "gz_18", 2)))
                ' April: 张三 had 2800 in 项目19; 李四 had no April row and keeps his value.
                D.Cnn.Execute("Update gz_pay Set gz_19=7 Where FYear=2024 And FMonth=5 And FEmpID=2")
                ' 刷新 reloads the grid, so it holds the 7 that was written straight to the table
                ' before the history read.
                Run(Pay, "刷新(&R)", Nothing)
                Run(Pay, "读入历史数据",
                    Sub(f)
                        If f.Name <> "frmReadHisColumn" Then Exit Sub
                        Db.Find(Of ComboBox)(f, "cmbColumn").SelectedValue = "gz_19"
                        ' The month offered defaults to 4, the month before the open May period.
                        Assert.Equal(4D, Db.Find(Of NumericUpDown)(f, "nudMonth").Value)
                        Click(f, "btnOK")
                    End Sub)
                ' 张三 takes his April 2800.
                Assert.Equal(2800D, CDec(Pay1(D, "gz_19")))
                Assert.Equal(7D, CDec(Pay1(D, "gz_19", 2)))
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ExportEditAndImportBackAndANonWorkbookChangesNothing()
        Using D As New Db
            Dim Pay As Form = Open(D)
            Dim Xls As String = Path.Combine(D.Dir, "pay.xls")
            Try
                Run(Pay, "自定义导出",
                    Sub(f)
                        If f.Name <> "frmExport" Then Exit Sub
                        Db.Find(Of TextBox)(f, "txtFile").Text = Xls
                        Click(f, "btnOK")
                    End Sub)
                Dim Book As IWorkbook
                Using fs As New FileStream(Xls, FileMode.Open, FileAccess.Read)
                    Book = WorkbookFactory.Create(fs)
                End Using
                Dim Sheet As ISheet = Book.GetSheetAt(0)
                ' Layout: column 0 is 工号, and the items end at column 21 with 项目20. Row 1 is 张三
                ' and row 2 is 李四 (E002), whose gz_20 is 8.
                Assert.Equal("工号", Sheet.GetRow(0).GetCell(0).StringCellValue)
                Assert.Equal("项目20", Sheet.GetRow(0).GetCell(21).StringCellValue)
                Assert.Equal("E002", Sheet.GetRow(2).GetCell(0).StringCellValue)
                Assert.Equal(8.0, Sheet.GetRow(2).GetCell(21).NumericCellValue)
                ' Row 1 gets a new cell because 张三's gz_20 is NULL; row 2's cell, which held 8, is
                ' set to 99.
                Sheet.GetRow(1).CreateCell(21).SetCellValue(1234.5)
                Sheet.GetRow(2).GetCell(21).SetCellValue(99)
                Using fs As New FileStream(Xls, FileMode.Create, FileAccess.Write)
                    Book.Write(fs)
                End Using
                Dim Bad As String = Path.Combine(D.Dir, "bad.xls")
                ' bad.xls is comma-separated text with a workbook extension, and the import must
                ' refuse it.
                File.WriteAllText(Bad, "工号,项目20" & vbLf & "E001,5")
                ' The bad file goes first, so its no-change check runs against the exported
                ' values.
                For Each FileName As String In {Bad, Xls}
                    Dim Msgs = Run(Pay, "从Excel导入",
                        Sub(f)
                            If f.Name <> "frmImport" Then Exit Sub
                            Db.Find(Of TextBox)(f, "txtFile").Text = FileName
                            Click(f, "btnOK")
                            ' After the refusal, the btnCancel click is posted so that it runs
                            ' once OK's handler has returned.
                            If FileName = Bad Then f.BeginInvoke(Sub() Click(f, "btnCancel"))
                        End Sub)
                    If FileName = Bad Then
                        Assert.Contains(Msgs, Function(m) m.Contains("不能读取Excel文件"))
                        ' Nothing changed: 张三's value is still NULL and 李四's is still 8.
                        Assert.True(IsDBNull(Pay1(D, "gz_20")))
                        Assert.Equal(8D, CDec(Pay1(D, "gz_20", 2)))
                    Else
                        Assert.Contains(Msgs, Function(m) m.Contains("成功导入2位员工"))
                    End If
                Next
                Assert.Equal(1234.5D, CDec(Pay1(D, "gz_20")))
                Assert.Equal(99D, CDec(Pay1(D, "gz_20", 2)))
                ' Grid row 1 (李四) also shows 99, so the import updates the screen as well as the
                ' table.
                Assert.Equal(99D, CDec(Db.Find(Of Easy.Win.EasyGrid)(Pay, "EasyGrid1")(1, "gz_20")))
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub BankFileHasALinePerShownEmployee()
        Using D As New Db
            Dim Pay As Form = Open(D)
            Dim Txt As String = Path.Combine(D.Dir, "bank.txt")
            Try
                Dim Grid As Easy.Win.EasyGrid = Db.Find(Of Easy.Win.EasyGrid)(Pay, "EasyGrid1")
                ' The amount is set only in the grid; 张三's gz_20 in gz_pay stays NULL, so the
                ' expected 3120.50 shows the file is built from the grid rows.
                Grid(0, "gz_20") = 3120.5
                Run(Pay, "生成银行报盘文件",
                    Sub(f)
                        If f.Name <> "frmBankText" Then Exit Sub
                        Db.Find(Of ComboBox)(f, "cmbColumn").SelectedValue = "gz_20"
                        Db.Find(Of TextBox)(f, "txtFile").Text = Txt
                        Click(f, "btnOK")
                    End Sub)
                ' Each line is card number, name and amount with two decimals (8 → 8.00), in grid
                ' order, read back as GB2312.
                Assert.Equal({"6222001,张三,3120.50", "6222002,李四,8.00"}, File.ReadAllLines(Txt, System.Text.Encoding.GetEncoding("GB2312")))
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AfterCheckEveryDataCommandIsDisabled()
        Using D As New Db
            ' A user command with a target column, so its menu entry starts enabled and its state
            ' after approval can be checked.
            D.Cnn.Execute("Insert Into gz_readcommand(FProjID,FCommandName,FCommandText,FVisible,FTagColumnName,FIndex,FSourceString) Values(1,'cmdUDFRead1','读入餐费',1,'gz_18',1,'Select 1,2')")
            Dim Pay As Form = Open(D)
            Try
                ' The four fixed data commands and the seventeen read types 0-16, 21 names in all,
                ' as non-public property names.
                Dim Names As New List(Of String) From {"cmdReadAllData", "cmdReadDefaultColumn", "cmdReadHisColumn", "cmdImportFromExcel"}
                For n As Integer = 0 To 16
                    Names.Add("cmdReadData" & n)
                Next
                ' The name is passed as the assertion message, so a failure names the command.
                Assert.All(Names, Sub(n) Assert.True(Cmd(Pay, n).Enabled, n))
                Assert.True(Item(Pay, "读入餐费").Enabled)
                Run(Pay, "审核", Nothing)
                ' FCheck goes through CBool, so any non-zero stored value counts as approved.
                Assert.Equal(True, CBool(D.Value("Select FCheck from gz_projects_pay Where FProjID=1 And FYear=2024 And FMonth=5")))
                Assert.All(Names, Sub(n) Assert.False(Cmd(Pay, n).Enabled, n))
                Assert.False(Item(Pay, "读入餐费").Enabled)
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub
End Class

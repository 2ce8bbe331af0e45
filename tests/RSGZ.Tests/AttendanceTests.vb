Imports Xunit

' The attendance jobs of EasyRSGZ as frmMain's navigation commands run them: 电脑打卡 (ComputerReadCardTime →
' frmWorkCardTimeRead), 签到/签退, the four attendance reports and 考勤数据整理.
Public Class AttendanceTests
    <Fact>
    Public Sub CardPunchRecordsTheEmployeeAndRefusesAnUnknownCard()
        ' Each Db restores a fresh database of its own, and Dispose removes its folder.
        Using D As New Db
            D.Cnn.Execute("Insert Into Base_Dept(FCode,FName,FFullName,FNodeKey) Values('01','生产部','生产部','01')")
            ' The department and the employee are each the first row of their table, so both get
            ' id 1, as the punch assertions expect.
            D.Cnn.Execute("Insert Into t_Employee(FCode,FName,FParentID,FWorkCardID) Values('E001','张三',1,'C100')")
            Dim RSGZ As New EasyRSGZ.EasyRSGZ
            RSGZ.Connection = D.Cnn
            Dim Shown As New List(Of String)
            ' The handler ignores every window except the card reader.
            Db.Drive(Sub() RSGZ.ComputerReadCardTime(),
                     Sub(f As Form)
                         If f.Name <> "frmWorkCardTimeRead" Then Exit Sub
                         ' The spaces around C100 are trimmed and the employee is found. C999
                         ' matches no one, so both fields show 无效！. Either way the card box is
                         ' cleared after reading.
                         For Each Card As String In {" C100 ", "C999"}
                             Db.Find(Of TextBox)(f, "txtCardNo").Text = Card
                             Db.Find(Of Button)(f, "btnRead").PerformClick()
                             Shown.Add(Db.Find(Of Control)(f, "txtEmpCode").Text & "/" & Db.Find(Of Control)(f, "txtEmpName").Text & "/" & Db.Find(Of TextBox)(f, "txtCardNo").Text)
                         Next
                         f.Close()
                     End Sub)
            Assert.Equal({"E001/张三/", "无效！/无效！/"}, Shown.ToArray())
            ' Only the known card wrote a punch.
            Assert.Equal(1, CInt(D.Value("Select count(*) from chk_Emp_WorkCard_Data")))
            Dim Punch As DataRow = D.Connect().GetSingleRow("Select FEmpID,FDeptID,FCardID,FDate,FDateTime from chk_Emp_WorkCard_Data")
            ' FDate holds today's date, while the employee and department ids come from the
            ' employee row.
            Assert.Equal("1|1|C100|" & Format(Today, "yyyy-MM-dd"), Punch("FEmpID") & "|" & Punch("FDeptID") & "|" & Punch("FCardID") & "|" & Format(CDate(Punch("FDate")), "yyyy-MM-dd"))
            Assert.InRange(CDate(Punch("FDateTime")), Now.AddMinutes(-1), Now.AddSeconds(1))
        End Using
    End Sub
    ' Signs in operator Name (empty password) as the program's sign-in window does.
    Private Shared Sub SignIn(ByVal Name As String)
        PayMgrTests.SignIn(Name)
    End Sub

    ' Runs Job; when the window named Name shows, Prepare gets it and its button Button is clicked. Returns the
    ' windows that showed and the message texts.
    Private Shared Function Run(ByVal Job As Action, ByVal Name As String, ByVal Button As String, Optional ByVal Prepare As Action(Of Form) = Nothing) As String
        ' Opened records every window that shows, in order, including those the handler does not
        ' act on.
        Dim Opened As New List(Of String)
        Dim Messages As List(Of String) = Db.Drive(Job, Sub(f As Form)
                                                            Opened.Add(f.Name)
                                                            If f.Name <> Name Then Exit Sub
                                                            If Prepare IsNot Nothing Then Prepare(f)
                                                            Db.Find(Of Button)(f, Button).PerformClick()
                                                        End Sub)
        ' The result is the window names, a bar, then the message texts; a job that opens no
        ' window gives a string that starts with the bar.
        Return String.Join(";", Opened) & "|" & String.Join(";", Messages)
    End Function

    <Fact>
    Public Sub SignInAndSignOutPunchForTheOperatorsEmployeeOnly()
        Using D As New Db
            D.Cnn.Execute("Insert Into Base_Dept(FCode,FName,FFullName,FNodeKey) Values('01','生产部','生产部','01')")
            D.Cnn.Execute("Insert Into t_Employee(FCode,FName,FParentID,FWorkCardID) Values('E001','张三',1,'C100')")
            SignIn("Admin")
            Dim RSGZ As New EasyRSGZ.EasyRSGZ
            RSGZ.Connection = D.Cnn
            ' No employee behind the operator: refused, nothing opens.
            For Each Job As Action In {Sub() RSGZ.WorkSignIn(), Sub() RSGZ.WorkSignOut()}
                ' A refusal opens no window. The text ends in a space because MessageText appends
                ' the box's empty title after a space.
                Assert.Equal("|当前操作用户没有关联员工档案，不能进行本操作！ ", Run(Job, "", ""))
            Next
            ' Links the operator to employee 1, which is what sign-in and sign-out require.
            D.Cnn.Execute("Update t_User Set FEmpID=1 Where FName='Admin'")
            ' One second of slack for the stored time's rounding.
            Dim Before As Date = Now.AddSeconds(-1)
            Assert.StartsWith("frmSignIn|签到成功！", Run(Sub() RSGZ.WorkSignIn(), "frmSignIn", "btnOK", Sub(f) Db.Find(Of CheckBox)(f, "chkAutoSignIn").Checked = True))
            Assert.StartsWith("frmSignOut|签退成功！", Run(Sub() RSGZ.WorkSignOut(), "frmSignOut", "btnOK"))
            Dim Rows As DataTable = D.Connect().GetDataTable("Select FDate,FCardID,FEmpID,FDeptID,FDateTime from chk_Emp_WorkCard_Data")
            ' One sign-in and one sign-out, both stored as punches of the operator's card for
            ' today.
            Assert.Equal(2, Rows.Rows.Count)
            For Each r As DataRow In Rows.Rows
                Assert.Equal(Format(Today, "yyyy-MM-dd") & "|C100|1|1", Format(CDate(r("FDate")), "yyyy-MM-dd") & "|" & r("FCardID") & "|" & r("FEmpID") & "|" & r("FDeptID"))
                Assert.InRange(CDate(r("FDateTime")), Before, Now.AddSeconds(1))
            Next
            ' The main program's auto sign-in is switched on for this employee and takes today as signed in.
            Dim U As New Easy.Win.EasyUser.EasyUser
            ' Both values are saved locally under keys that end in the employee id.
            Assert.Equal("1", U.ReadLocalValue("AutoSignIn-1", ""))
            Assert.Equal(Format(Today, "yyyy-MM-dd"), U.ReadLocalValue("SignIn-1", ""))
            ' Cleared so that later runs start without an auto sign-in.
            U.SaveLocalValue("AutoSignIn-1", "")
            U.SaveLocalValue("SignIn-1", "")
        End Using
    End Sub
    ' An operator without rights: the attendance reports and 考勤数据整理 are refused and open nothing.
    Private Shared Sub RefusedWithoutRight(ByVal D As Db, ByVal Job As Action)
        ' A new operator with no admin flag and no rights granted.
        D.Cnn.Execute("Insert Into t_User(FName,FRealName,FPwd,FEmpID,FIsAdmin,FDisabled) Values('u1','u1','',0,0,0)")
        SignIn("u1")
        Assert.StartsWith("|对不起，您没有此操作权限！", Run(Job, "", ""))
        ' The refusal must leave no window open.
        Assert.Empty(Application.OpenForms.Cast(Of Form)())
    End Sub

    <Fact>
    Public Sub AttendanceReportsShowTheirRowsForTheFullEditionAndTheRight()
        Using D As New Db
            ' One row for each report table, and two punches, so each report has something to
            ' show.
            For Each Sql As String In {"Insert Into t_Employee(FCode,FName,FParentID,FWorkCardID) Values('E001','张三',1,'C100')",
                                       "Insert Into chk_Emp_WorkScheme_Data(FDate,FEmpID,FDeptID,FWorkDay) Values('2024-05-06',1,1,1)",
                                       "Insert Into chk_Emp_WorkCard_Data(FDate,FCardID,FEmpID,FDeptID,FDateTime) Values('2024-05-06','C100',1,1,'2024-05-06 08:01:00')",
                                       "Insert Into chk_Emp_WorkCard_Data(FDate,FCardID,FEmpID,FDeptID,FDateTime) Values('2024-05-06','C100',1,1,'2024-05-06 17:31:00')",
                                       "Insert Into chk_Emp_Work_Detail(FDate,FEmpID,FOnWorkTime,FOffWorkTime,FLateMinutes,FEarlyMinutes) Values('2024-05-06',1,'2024-05-06 08:01:00','2024-05-06 17:31:00',1,0)",
                                       "Insert Into chk_Emp_Work_Total(FYear,FMonth,FEmpID,FWorkDays,FAbsentDays) Values(2024,5,1,22,0)"}
                D.Cnn.Execute(Sql)
            Next
            SignIn("Admin")
            Dim RSGZ As New EasyRSGZ.EasyRSGZ
            RSGZ.Connection = D.Cnn
            Dim Jobs As Action() = {Sub() RSGZ.WorkSchemeMgr(), Sub() RSGZ.WorkCardDataMgr(), Sub() RSGZ.WorkCalculateMgr(), Sub() RSGZ.WorkCountMgr()}
            Dim Shown As New List(Of String)
            For Each Job As Action In Jobs
                ' The reports open beside the main window (not modal), as frmMain opens them.
                Job()
                ' Each job must leave exactly one report window open.
                Dim r As Easy.Win.EasyReport.ReportForm = Application.OpenForms.OfType(Of Easy.Win.EasyReport.ReportForm)().Single()
                ' ReportID names the table, and FCode comes from the employee joined to the rows.
                Shown.Add(r.ReportID & ":" & r.Table.Rows.Count & ":" & r.Table.Rows(0)("FCode"))
                r.Close()
            Next
            Assert.Equal({"chk_Emp_WorkScheme_Data:1:E001", "chk_Emp_WorkCard_Data:2:E001", "chk_Emp_Work_Detail:1:E001", "chk_Emp_Work_Total:1:E001"}, Shown.ToArray())
            ' The same four jobs run again under an operator without rights.
            RefusedWithoutRight(D, Sub()
                                       For Each Job As Action In Jobs
                                           Job()
                                       Next
                                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub DataClearUpDeletesThePeriodsAttendanceDataOnly()
        Using D As New Db
            ' The employee and the leave row must survive the clear-up.
            For Each Sql As String In {"Insert Into t_Employee(FCode,FName,FParentID,FWorkCardID) Values('E001','张三',1,'C100')",
                                       "Insert Into ChkLeave(FEmpID,FStartDate,FEndDate,FKind) Values(1,'2024-05-06','2024-05-07','事假')"}
                D.Cnn.Execute(Sql)
            Next
            ' Four days: the day before the period, its first and last days, and the day after.
            For Each Day As String In {"2024-04-30", "2024-05-01", "2024-05-31", "2024-06-01"}
                D.Cnn.Execute("Insert Into chk_Emp_WorkCard_Data(FDate,FCardID,FEmpID,FDeptID,FDateTime) Values(@p1,'C100',1,1,@p2)", Day, Day & " 08:00:00")
                D.Cnn.Execute("Insert Into chk_Emp_WorkScheme_Data(FDate,FEmpID,FDeptID,FWorkDay) Values(@p1,1,1,1)", Day)
                D.Cnn.Execute("Insert Into chk_Emp_Work_Detail(FDate,FEmpID,FLateMinutes) Values(@p1,1,0)", Day)
            Next
            ' The months before, in and after the period.
            For Month As Integer = 4 To 6
                D.Cnn.Execute("Insert Into chk_Emp_Work_Total(FYear,FMonth,FEmpID,FWorkDays) Values(2024,@p1,1,20)", Month)
                D.Cnn.Execute("Insert Into chk_Emp_Work_Month(FYear,FMonth,FCheck) Values(2024,@p1,1)", Month)
            Next
            SignIn("Admin")
            Dim RSGZ As New EasyRSGZ.EasyRSGZ
            RSGZ.Connection = D.Cnn
            ' 2024-05-01 .. 2024-05-31, answered Yes.
            Dim Result As String = Run(Sub() RSGZ.WorkDataClearUp(), "frmWorkDataClearUp", "btnOK", Sub(f)
                                                                                          Db.Find(Of DateTimePicker)(f, "dtpStart").Value = #5/1/2024#
                                                                                          Db.Find(Of DateTimePicker)(f, "dtpEnd").Value = #5/31/2024#
                                                                                      End Sub)
            ' The confirmation question shows the period, and Drive answers it Yes.
            Assert.StartsWith("frmWorkDataClearUp|将要清除 2024-05-01 至 2024-05-31", Result)
            Assert.Contains(";考勤数据清除完毕！", Result)
            Using C As Easy.Win.EasyDBConnection = D.Connect()
                For Each t As String In {"chk_Emp_WorkCard_Data", "chk_Emp_WorkScheme_Data", "chk_Emp_Work_Detail"}
                    ' Both ends of the period are inclusive, so only the two days outside it
                    ' remain.
                    Assert.Equal("2024-04-30,2024-06-01", String.Join(",", C.GetDataTable("Select FDate from " & t & " order by FDate").Rows.Cast(Of DataRow).Select(Function(r) Format(CDate(r(0)), "yyyy-MM-dd"))))
                Next
                For Each t As String In {"chk_Emp_Work_Total", "chk_Emp_Work_Month"}
                    ' Only the rows of the period's month are gone from the monthly tables.
                    Assert.Equal("4,6", String.Join(",", C.GetDataTable("Select FMonth from " & t & " order by FMonth").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)))))
                Next
                Assert.Equal("1|1", C.GetSingleValue("Select count(*) from t_Employee") & "|" & C.GetSingleValue("Select count(*) from ChkLeave"))
            End Using
            ' Runs after the Admin jobs, because it signs in a different operator.
            RefusedWithoutRight(D, Sub() RSGZ.WorkDataClearUp())
        End Using
    End Sub
End Class

' 签到: the signed-in operator's employee clocks in: one chk_Emp_WorkCard_Data row (card, employee, department,
' server date and time), as the main program's auto sign-in writes it. 启动程序时自动签到 switches that auto sign-in on or off
' (local value AutoSignIn-<emp>, which the main program's ModMain.Main reads).
Public Class frmSignIn
    Private EmpID As Integer

    ' One punch of employee EmpID at the server's time; the day is kept as SignIn-<emp>, the value the main program's
    ' auto sign-in keeps, so that it signs in once a day in all. Returns the punch time.
    Friend Shared Function Punch(ByVal EmpID As Integer) As String
        Dim ServerNow As Date = EasyUser.GetServerDate
        Dim emp As DataRow = CnnMain.GetSingleRow("Select IsNull(FWorkCardID,'') as FWorkCardID,FParentID from t_Employee Where FID=@p1", EmpID)
        CnnMain.Execute("Insert Into chk_Emp_WorkCard_Data(FDate,FCardID,FEmpID,FDeptID,FDateTime) Values(@p1,@p2,@p3,@p4,@p5)", _
                        Format(ServerNow, "yyyy-MM-dd"), If(emp Is Nothing, "", emp("FWorkCardID")), EmpID, If(emp Is Nothing, DBNull.Value, emp("FParentID")), Format(ServerNow, "yyyy-MM-dd HH:mm:ss"))
        Return Format(ServerNow, "yyyy-MM-dd HH:mm:ss")
    End Function

    ' The employee's code and name, e.g. "E001 张三".
    Friend Shared Function EmployeeText(ByVal EmpID As Integer) As String
        Dim emp As DataRow = CnnMain.GetSingleRow("Select FCode,FName from t_Employee Where FID=@p1", EmpID)
        If emp Is Nothing Then Return ""
        Return emp("FCode") & " " & emp("FName")
    End Function

    Private Sub frmSignIn_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EmpID = EasyUser.GetLoginEmployeeID()
        lblEmp.Text = EmployeeText(EmpID)
        lblTime.Text = Format(EasyUser.GetServerDate, "yyyy-MM-dd HH:mm")
        chkAutoSignIn.Checked = (EasyUser.ReadLocalValue("AutoSignIn-" & EmpID, "") = "1")
        AddHandler chkAutoSignIn.CheckedChanged, AddressOf chkAutoSignIn_CheckedChanged
        EasyUser.SetSkin(Me)
    End Sub

    Private Sub chkAutoSignIn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        EasyUser.SaveLocalValue("AutoSignIn-" & EmpID, IIf(chkAutoSignIn.Checked, "1", "0"))
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim t As String = Punch(EmpID)
        EasyUser.SaveLocalValue("SignIn-" & EmpID, Strings.Left(t, 10))
        MsgBox("签到成功！签到时间：" & t, MsgBoxStyle.Information, ApplicationTitle)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class

' 签退: the signed-in operator's employee clocks out: one chk_Emp_WorkCard_Data row, as 签到 writes it.
Public Class frmSignOut
    ''' <summary>
    ''' The login employee: it is set on load and punched by btnOK.
    ''' </summary>
    Private EmpID As Integer

    Private Sub frmSignOut_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EmpID = EasyUser.GetLoginEmployeeID()
        lblEmp.Text = frmSignIn.EmployeeText(EmpID)
        lblTime.Text = Format(EasyUser.GetServerDate, "yyyy-MM-dd HH:mm")
        EasyUser.SetSkin(Me)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The punch is the same row that 签到 writes, but no SignIn-<emp> day is saved here.
        MsgBox("签退成功！签退时间：" & frmSignIn.Punch(EmpID), MsgBoxStyle.Information, ApplicationTitle)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class

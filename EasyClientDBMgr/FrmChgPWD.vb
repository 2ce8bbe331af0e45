' Changes the operator password of Admin in master..EasyDBMgr, kept in the Cryptogram form that frmLoginMaster checks.
Public Class FrmChgPWD

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Cryptogram encodes the typed password and the count of matching Admin rows decides;
        ' IsNull lets an empty entry match a NULL FPwd, and & "" turns Cryptogram's Nothing for
        ' empty input into "".
        If CnnMaster.GetSingleValue("Select count(*) from EasyDBMgr where FUserName='Admin' and IsNull(FPwd,'')=@p1", Cryptogram(txtOldPWD.Text) & "") = 0 Then
            MsgBox("原密码不正确！", MsgBoxStyle.Exclamation, "提示")
            txtOldPWD.Focus()
            Exit Sub
        End If
        If txtNewPWD.Text <> txtConfirmPWD.Text Then
            MsgBox("两次输入的新密码不一致！", MsgBoxStyle.Exclamation, "提示")
            txtConfirmPWD.Focus()
            Exit Sub
        End If
        ' Stored in the same encoded form the check above compares against.
        CnnMaster.Execute("Update EasyDBMgr set FPWD=@p1 where FUserName='Admin'", Cryptogram(txtNewPWD.Text) & "")
        MsgBox("密码修改成功！", MsgBoxStyle.Information)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class

' Picks a folder on the database server (txtPath, always ending in "\") for the restored database's files.
Public Class frmDBServerDir

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        txtPath.Text = Trim(txtPath.Text)
        If txtPath.Text <> "" AndAlso Not txtPath.Text.EndsWith("\") AndAlso Not txtPath.Text.EndsWith("/") Then txtPath.Text &= "\"
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class

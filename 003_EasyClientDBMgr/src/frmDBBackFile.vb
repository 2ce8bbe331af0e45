' Picks a backup file on the database server: a folder (txtPath, always ending in "\") and a file name (txtFile).
Public Class frmDBBackFile

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        txtPath.Text = Trim(txtPath.Text)
        If txtPath.Text <> "" AndAlso Not txtPath.Text.EndsWith("\") AndAlso Not txtPath.Text.EndsWith("/") Then txtPath.Text &= "\"
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class

' Picks a database data file on the database server (txtFile: its full path).
Public Class frmAttachDBFile

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        txtFile.Text = Trim(txtFile.Text)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class

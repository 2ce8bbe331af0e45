' Picks a backup file on the database server: a folder (txtPath, always ending in "\") and a file name (txtFile),
' typed or chosen from the folder's files in lstFile.
Public Class frmDBBackFile

    ' The files of the folder as the database server sees them (xp_dirtree: subdirectory, depth, file).
    Private Sub ListFiles(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, txtPath.TextChanged
        lstFile.Items.Clear()
        For Each Row As DataRow In CnnMaster.GetDataTable("xp_dirtree @p1, 1, 1", Trim(txtPath.Text)).Rows
            If Row("file") = 1 Then lstFile.Items.Add(Row("subdirectory"))
        Next
    End Sub

    Private Sub lstFile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFile.SelectedIndexChanged
        If lstFile.SelectedIndex >= 0 Then txtFile.Text = lstFile.SelectedItem
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        txtPath.Text = Trim(txtPath.Text)
        If txtPath.Text <> "" AndAlso Not txtPath.Text.EndsWith("\") AndAlso Not txtPath.Text.EndsWith("/") Then txtPath.Text &= "\"
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class

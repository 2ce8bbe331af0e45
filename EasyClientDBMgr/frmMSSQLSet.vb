''' <summary>
''' Windows Forms dialog whose Cancel button closes the form; its load and OK handlers run no code,
''' so nothing else happens.
''' </summary>
Public Class frmMSSQLSet


    Private Sub frmMSSQLSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class

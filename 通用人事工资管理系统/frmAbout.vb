''' <summary>
''' Shows an about box: on load it applies the current skin and fills the title and labels from
''' EasyUser, showing the unregistered trial text when ClientName is empty; OK just closes it.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        Me.Text = "关于 " & EasyUser.ProgramName
        lblProgramName.Text = EasyUser.ProgramName
        lblVersion.Text = "版本:" & EasyUser.ProgramVersion
        lblClientName.Text = "使用单位:" & IIf(EasyUser.ClientName = "", "未注册(试用版)", EasyUser.ClientName)
        lblDeveloper.Text = "开发单位:" & EasyUser.Designer
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class

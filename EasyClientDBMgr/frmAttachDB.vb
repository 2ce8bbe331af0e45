' Attaches a database file to the server under a user-chosen name, running its commands through
' CnnMaster. The file button fills the path box from a picker dialog. OK then checks both fields,
' asks the server whether the file exists, and rejects a name already listed in sysdatabases. It
' then runs sp_attach_db while a splash form is shown, and returns DialogResult.OK on success.
Option Strict Off

Public Class frmAttachDB
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private Sub btnGetMdfFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMdfFile.Click
        Dim FrmAttachDBFileLib As frmAttachDBFile
        FrmAttachDBFileLib = New frmAttachDBFile()
        ' The path is copied only when the picker closes with OK, so cancelling keeps the current
        ' text.
        If FrmAttachDBFileLib.ShowDialog() = DialogResult.OK Then
            Me.txtMDFFile.Text = FrmAttachDBFileLib.txtFile.Text
        End If
        FrmAttachDBFileLib.Dispose()
        FrmAttachDBFileLib = Nothing
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ''判断数据库名称是否填写
        If Trim(Me.txtDBName.Text) = "" Then
            MsgBox("请指定数据库名称！", MsgBoxStyle.Exclamation)
            Me.txtDBName.Focus()
            Exit Sub
        End If
        If Trim(Me.txtMDFFile.Text) = "" Then
            MsgBox("请指定数据库文件！", MsgBoxStyle.Exclamation)
            Me.txtMDFFile.Focus()
            Exit Sub
        End If

        ' Single quotes are doubled so a path containing an apostrophe stays inside the SQL
        ' literal; the file is checked from the server's side.
        Dim dt As DataTable = CnnMaster.GetDataTable("xp_fileexist '" + Replace(txtMDFFile.Text, "'", "''") + "'")

        ' Option Strict Off lets the returned cell be compared directly with 0.
        If dt.Rows(0).Item(0) = 0 Then
            MsgBox("指定数据库文件不存在！", MsgBoxStyle.Exclamation)
            Me.txtMDFFile.Focus()
            Exit Sub
        End If


        ''已经存在的数据库名
        If CnnMaster.GetSingleValue("Select Count(*) From sysdatabases Where name='" + Replace(Trim(Me.txtDBName.Text), "'", "''") + "'") > 0 Then ''判断 数据库名是否已存在
            MsgBox("指定的数据库名称已经存在！", MsgBoxStyle.Exclamation)
            Me.txtDBName.Focus()
            Exit Sub
        End If

        ' The name is trimmed here just as in the duplicate check, so both commands see the same
        ' name.
        Dim strSQL As String = "sp_attach_db @dbname = '" + Replace(Trim(Me.txtDBName.Text), "'", "''") + "', @filename1 = '" + Replace(Me.txtMDFFile.Text, "'", "''") + "'"
        Dim FrmSplashLib As New frmSplash()
        FrmSplashLib.Label1.Text = "正在附加数据库..."
        FrmSplashLib.Show()
        ' Refresh paints the splash before Execute blocks the UI thread.
        FrmSplashLib.Refresh()
        Try
            CnnMaster.Execute(strSQL)
            FrmSplashLib.Close()
            FrmSplashLib = Nothing
            MsgBox("数据库附加成功！", MsgBoxStyle.Information)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ' On failure the dialog stays open so the user can correct the inputs and retry.
            FrmSplashLib.Close()
            FrmSplashLib = Nothing
            MsgBox("附加数据库错误，信息：" + ex.Message, MsgBoxStyle.Exclamation)
            Return
        End Try

    End Sub
End Class

' A login dialog for the master database. Load fills the fields from the shared m_DBServer,
' m_DBUser, m_DBPWD and m_ConnectType values. Clicking OK writes those values back, builds
' ConnectionString and reopens the shared CnnMaster. It then creates the EasyDBMgr table with an
' Admin row if the table is missing, and checks the operator password. The dialog returns OK only
' when all of these steps succeed.
Option Explicit On

Public Class frmLoginMaster

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        ' An entry of "." becomes the uppercased local machine name; any other name is trimmed and
        ' uppercased.
        m_DBServer = IIf(Trim(TxtDBServer.Text) = ".", UCase(Environment.MachineName), UCase(Trim(TxtDBServer.Text)))
        m_DBUser = Trim(TxtDBUser.Text)
        m_DBPWD = Trim(TxtDBPWD.Text)
        ' Code 0 means integrated security and 1 means SQL login; Load maps these codes back to
        ' the radio buttons.
        m_ConnectType = IIf(rdoCnnectType1.Checked, 0, 1)

        If m_ConnectType = 0 Then
            ConnectionString = "workstation id=" & m_DBServer & ";packet size=4096;integrated security=SSPI;data source=" & m_DBServer & ";persist security info=False;initial catalog=master"
        Else
            ' The builder adds the typed server, user and password as escaped keywords, so special
            ' characters cannot break the string.
            Dim Builder As New SqlClient.SqlConnectionStringBuilder("packet size=4096;persist security info=True;initial catalog=master")
            Builder.WorkstationID = m_DBServer : Builder.DataSource = m_DBServer
            Builder.UserID = m_DBUser : Builder.Password = m_DBPWD
            ConnectionString = Builder.ConnectionString
        End If

        ' The connection is closed before its string is replaced, so the next Open uses the new
        ' settings.
        CnnMaster.Close()
        CnnMaster.ConnectionString = ConnectionString
        Try
            CnnMaster.Open()

            '如果不存在数据库表则创建
            If CnnMaster.TableExists("EasyDBMgr") = False Then
                CnnMaster.Execute("Create Table EasyDBMgr(FUserName varchar(50) Null,FPWD varchar(255) Null)")
                CnnMaster.Execute("Insert Into EasyDBMgr(FUserName,FPWD)Values('Admin','')")
            End If

            ' The typed password passes through Cryptogram and SQLEncode before it is compared
            ' with the Admin row. On a mismatch the connection is closed and the dialog stays open
            ' for another try.
            If CnnMaster.GetSingleValue("Select count(*) from EasyDBMgr where FUserName='Admin' and IsNull(FPwd,'')='" & SQLEncode(Cryptogram(txtUserPWD.Text)) & "'") = 0 Then
                CnnMaster.Close()
                MsgBox("操作员密码不正确！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
        Catch err As Exception
            ' Open, table or query failures all end here, and DialogResult is left unset.
            MsgBox("数据库服务器连接失败！原因：" & err.Message, MsgBoxStyle.Exclamation)
            Exit Sub
        End Try

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub frmLoginMaster_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TxtDBServer.Text = m_DBServer
        TxtDBUser.Text = m_DBUser
        TxtDBPWD.Text = m_DBPWD
        ' Checking a radio button fires CheckedChanged, which sets whether the user and password
        ' boxes are enabled.
        If m_ConnectType = 0 Then
            rdoCnnectType1.Checked = True
        Else
            rdoCnnectType2.Checked = True
        End If
    End Sub

    Private Sub rdoCnnectType1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoCnnectType1.CheckedChanged
        ' The user and password boxes are used only by SQL login.
        TxtDBUser.Enabled = Not (rdoCnnectType1.Checked)
        TxtDBPWD.Enabled = Not (rdoCnnectType1.Checked)
    End Sub
End Class

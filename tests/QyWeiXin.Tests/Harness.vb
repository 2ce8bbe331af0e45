Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Easy.QyWeiXin
Imports Easy.Win

''' <summary>
''' The WeiXinServer stand-in on a free loopback port, with Easy.QyWeiXin pointed at it (QyWeiXinApiBase), and a test
''' database (EasyDBConnection over a temporary server folder) holding the tables Easy.QyWeiXin reads and writes.
''' </summary>
Public Module Harness
    Public ReadOnly Server As WeiXinServer.Server = StartServer()
    Public ReadOnly Cnn As EasyDBConnection = OpenTestDB()

    Private Const Schema As String =
        "CREATE TABLE t_weixin (FAppID varchar(50) NOT NULL, FType int NOT NULL DEFAULT 1, FAppSecret varchar(200) NOT NULL DEFAULT '', FAccessToken varchar(600) NOT NULL DEFAULT ''," &
        " FAccessToken_Time datetime NULL, FExpiresIn int NOT NULL DEFAULT 0, FSenderAgent varchar(200) NOT NULL DEFAULT '')" & vbCrLf & "GO" & vbCrLf &
        "CREATE TABLE t_weixin_agent (FAppID varchar(50) NOT NULL, FAgentID int NOT NULL, FAppSecret varchar(200) NOT NULL DEFAULT '', FAccessToken varchar(600) NOT NULL DEFAULT ''," &
        " FAccessToken_Time datetime NULL, FExpiresIn int NOT NULL DEFAULT 0, Fjsapi_ticket varchar(600) NOT NULL DEFAULT '', Fjsapi_Time datetime NULL, Fjsapi_ExpiresIn int NOT NULL DEFAULT 0)" & vbCrLf & "GO" & vbCrLf &
        "CREATE TABLE t_weixin_usergroup (FAppID varchar(50) NOT NULL, FGroupID int NOT NULL, FParentID int NOT NULL DEFAULT 0)" & vbCrLf & "GO" & vbCrLf &
        "CREATE TABLE t_weixin_messages (FMsgID varchar(50) NOT NULL, FMediaID varchar(200) NOT NULL DEFAULT '', FMsgContent text NULL, FUploadDate datetime NULL)" & vbCrLf

    Private Function StartServer() As WeiXinServer.Server
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim Port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim s As New WeiXinServer.Server(Port)
        s.Start()
        Environment.SetEnvironmentVariable("QyWeiXinApiBase", s.BaseAddress)
        Return s
    End Function

    Private Function OpenTestDB() As EasyDBConnection
        Dim Dir As String = Path.Combine(Path.GetTempPath(), "QyWeiXin.Tests." & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Dir)
        Environment.SetEnvironmentVariable("EASY_SQLSERVER_DIR", Dir)
        Dim Script As String = Path.Combine(Dir, "weixin.sql")
        File.WriteAllText(Script, Schema)
        Using m As New EasyDBConnection("Data Source=.;Initial Catalog=master;Integrated Security=SSPI")
            m.Open()
            m.Execute("RESTORE DATABASE WeiXin FROM DISK='" & Script & "'")
        End Using
        Dim c As New EasyDBConnection("Data Source=.;Initial Catalog=WeiXin;Integrated Security=SSPI")
        c.Open()
        Dim Drop As EventHandler = Sub()
                                       c.Close()
                                       If Directory.Exists(Dir) Then Directory.Delete(Dir, True)
                                   End Sub
        AddHandler AppDomain.CurrentDomain.DomainUnload, Drop
        AddHandler AppDomain.CurrentDomain.ProcessExit, Drop
        Return c
    End Function

    ''' <summary>
    ''' A Util as a new process has it: the corp's row in t_weixin (made with this secret when missing, and the
    ''' agent's row in t_weixin_agent for AgentID > 0), the module's token dropped, then Connection set, which
    ''' loads the secret, token and relay from the rows.
    ''' </summary>
    Public Function NewUtil(ByVal CorpID As String, ByVal Secret As String, Optional ByVal AgentID As Integer = 0) As Util
        If CInt(Cnn.GetSingleValue("Select count(*) from t_weixin where FAppID=@p1", CorpID)) = 0 Then
            Cnn.Execute("Insert into t_weixin (FAppID, FType, FAppSecret) values (@p1, 1, @p2)", CorpID, Secret)
        End If
        If AgentID > 0 AndAlso CInt(Cnn.GetSingleValue("Select count(*) from t_weixin_agent where FAppID=@p1 And FAgentID=@p2", CorpID, AgentID)) = 0 Then
            Cnn.Execute("Insert into t_weixin_agent (FAppID, FAgentID, FAppSecret) values (@p1, @p2, @p3)", CorpID, AgentID, Secret)
        End If
        Dim u As New Util
        u.Connection = Nothing
        u.DirectSend = False
        u.CorpId = ""
        u.AgentID = 0
        u.CorpId = CorpID
        u.AgentID = AgentID
        u.Connection = Cnn
        Return u
    End Function

    ''' <summary>
    ''' Runs f; a message box it shows (MsgBox is modal) is read and closed by a timer on this thread.
    ''' Shown gets the text of the message box, or Nothing.
    ''' </summary>
    Public Function CloseMsgBox(Of T)(ByVal f As Func(Of T), ByRef Shown As String) As T
        Dim Text As String = Nothing
        Dim Tmr As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Tmr.Tick, Sub()
                                 For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                     If frm.GetType().Name.Contains("MessageBox") Then
                                         Dim fld As FieldInfo = frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                         Text = If(fld Is Nothing, frm.Text, CStr(fld.GetValue(frm)))
                                         frm.Close()
                                     End If
                                 Next
                             End Sub
        Tmr.Start()
        Try
            Return f()
        Finally
            Tmr.Stop()
            Tmr.Dispose()
            Shown = Text
        End Try
    End Function
End Module

' Stand-in for the enterprise-WeChat API server (https://qyapi.weixin.qq.com/cgi-bin/...), which can't be had here,
' and for the message relay whose address t_weixin.FSenderAgent holds (path /relay).
' A small HTTP server on 127.0.0.1 that keeps corps (corp id and secrets), tokens, jsapi tickets, users, departments,
' tags, menus, media and messages in memory and answers the endpoints that Easy.QyWeiXin.dll calls, in their
' documented JSON shapes, with errcode/errmsg for bad secrets, bad or expired tokens and unknown ids.
' Point Easy.QyWeiXin at it with the setting QyWeiXinApiBase=http://127.0.0.1:<port>.
' What the real service's administrator and users do is asked on the paths /admin/tag?corpid=&name= (makes a tag)
' and /admin/code?corpid=&userid= (the OAuth code of a user's sign-in).
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace WeiXinServer

    ''' <summary>One corp (企业号) and everything the server keeps for it.</summary>
    Public Class Corp
        Public ReadOnly CorpID As String
        Public ReadOnly Secrets As New List(Of String)
        Public ReadOnly Users As New Dictionary(Of String, JObject)
        Public ReadOnly Departments As New SortedDictionary(Of Integer, JObject)
        Public ReadOnly Tags As New SortedDictionary(Of Integer, String)
        Public ReadOnly Menus As New Dictionary(Of Integer, String)
        Public ReadOnly Media As New Dictionary(Of String, Byte())
        Public ReadOnly MediaNames As New Dictionary(Of String, String)
        Public ReadOnly Messages As New List(Of String)
        Public ReadOnly Relayed As New List(Of String)
        Public ReadOnly Codes As New Dictionary(Of String, String)
        Public TokenRequests As Integer
        Public Busy As Boolean   ' message/send answers the service's busy reply (errcode -1)

        Public Sub New(ByVal CorpID As String)
            Me.CorpID = CorpID
            Departments(1) = New JObject From {{"id", 1}, {"name", CorpID}, {"parentid", 0}, {"order", 1}}
        End Sub

        ''' <summary>Adds a tag (tags are made in the WeChat console; Easy.QyWeiXin only lists them).</summary>
        Public Function AddTag(ByVal Name As String) As Integer
            Dim id As Integer = If(Tags.Count = 0, 1, Tags.Keys.Max() + 1)
            Tags(id) = Name
            Return id
        End Function

        ''' <summary>The OAuth code WeChat hands to the page of a user who opened it (one use).</summary>
        Public Function IssueCode(ByVal UserID As String) As String
            Dim code As String = Guid.NewGuid.ToString("N")
            ' An issued code stays valid here until user/getuserinfo exchanges it, whereas the
            ' real service's OAuth codes also lapse five minutes after they are issued.
            Codes(code) = UserID
            Return code
        End Function
    End Class

    Public Class Server
        Public ReadOnly Port As Integer
        Public TokenExpiresIn As Integer = 7200
        Public Log As Boolean = False   ' one line per request on the console (WeiXinServer.exe)
        Private ReadOnly Corps As New Dictionary(Of String, Corp)
        Private ReadOnly Tokens As New Dictionary(Of String, KeyValuePair(Of Corp, Date))
        Private Listener As HttpListener
        Private Worker As Thread

        Public Sub New(ByVal Port As Integer)
            Me.Port = Port
        End Sub

        Public ReadOnly Property BaseAddress() As String
            Get
                Return "http://127.0.0.1:" & Port
            End Get
        End Property

        ''' <summary>A corp with the secrets it accepts (the corp secret and the apps' secrets).</summary>
        Public Function AddCorp(ByVal CorpID As String, ByVal ParamArray Secrets() As String) As Corp
            SyncLock Me
                If Not Corps.ContainsKey(CorpID) Then Corps(CorpID) = New Corp(CorpID)
                Corps(CorpID).Secrets.AddRange(Secrets)
                Return Corps(CorpID)
            End SyncLock
        End Function

        Public Sub Start()
            Listener = New HttpListener
            Listener.Prefixes.Add(BaseAddress & "/")
            Listener.Start()
            Worker = New Thread(AddressOf Serve) With {.IsBackground = True}
            Worker.Start()
        End Sub

        Public Sub [Stop]()
            Try
                Listener.Stop()
                Listener.Close()
            Catch
            End Try
        End Sub

        Private Sub Serve()
            Do
                Dim ctx As HttpListenerContext
                Try
                    ctx = Listener.GetContext()
                Catch
                    Exit Do
                End Try
                Try
                    Dim Body() As Byte = ReadAll(ctx.Request.InputStream)
                    Dim Reply As Object
                    SyncLock Me
                        Reply = Handle(ctx.Request.Url.AbsolutePath.ToLower(), ctx.Request.QueryString, ctx.Request.ContentType, Body, ctx.Response)
                    End SyncLock
                    Dim Bytes() As Byte
                    If Log Then Console.WriteLine(ctx.Request.HttpMethod & " " & ctx.Request.Url.PathAndQuery & If(Body.Length > 0 AndAlso Not If(ctx.Request.ContentType, "").StartsWith("multipart/"), " " & Encoding.UTF8.GetString(Body), "") & " -> " & If(TypeOf Reply Is Byte(), CType(Reply, Byte()).Length & " bytes", JsonConvert.SerializeObject(Reply)))
                    If TypeOf Reply Is Byte() Then
                        Bytes = Reply
                    Else
                        ctx.Response.ContentType = "application/json; charset=utf-8"
                        Bytes = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(Reply, Formatting.None))
                    End If
                    ctx.Response.ContentLength64 = Bytes.Length
                    ctx.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
                    ctx.Response.Close()
                Catch ex As Exception
                    Console.Error.WriteLine("WeiXinServer: " & ex.ToString())
                    Try
                        ctx.Response.StatusCode = 500
                        ctx.Response.Close()
                    Catch
                    End Try
                End Try
            Loop
        End Sub

        Private Shared Function ReadAll(ByVal s As Stream) As Byte()
            Dim ms As New MemoryStream
            s.CopyTo(ms)
            Return ms.ToArray()
        End Function

        Private Shared Function Err(ByVal Code As Integer, ByVal Msg As String) As JObject
            Return New JObject From {{"errcode", Code}, {"errmsg", Msg}}
        End Function

        Private Shared Function Ok(Optional ByVal Msg As String = "ok") As JObject
            Return Err(0, Msg)
        End Function

        Private Shared Function ToInt(ByVal t As JToken, ByRef Value As Integer) As Boolean
            If t Is Nothing OrElse t.Type = JTokenType.Null Then Return False
            Return Integer.TryParse(CStr(t), Value)
        End Function

        Private Function Handle(ByVal Path As String, ByVal Q As Specialized.NameValueCollection, ByVal ContentType As String, ByVal Body() As Byte, ByVal Response As HttpListenerResponse) As Object
            Dim c As Corp = Nothing
            If Path = "/relay" Then
                ' The relay (t_weixin.FSenderAgent) gets the message JSON with ?corpid=; it keeps what it got.
                If Q("corpid") Is Nothing OrElse Not Corps.TryGetValue(Q("corpid"), c) Then Return Err(40013, "invalid corpid")
                c.Relayed.Add(Encoding.UTF8.GetString(Body))
                Return Ok()
            End If
            If Path = "/admin/tag" OrElse Path = "/admin/code" Then
                If Q("corpid") Is Nothing OrElse Not Corps.TryGetValue(Q("corpid"), c) Then Return Err(40013, "invalid corpid")
                If Path = "/admin/tag" Then Return New JObject From {{"errcode", 0}, {"errmsg", "ok"}, {"tagid", c.AddTag(If(Q("name"), ""))}}
                Return New JObject From {{"errcode", 0}, {"errmsg", "ok"}, {"code", c.IssueCode(If(Q("userid"), ""))}}
            End If
            If Path = "/cgi-bin/gettoken" Then
                If Q("corpid") Is Nothing OrElse Not Corps.TryGetValue(Q("corpid"), c) Then Return Err(40013, "invalid corpid")
                c.TokenRequests += 1
                If Not c.Secrets.Contains(If(Q("corpsecret"), "")) Then Return Err(40001, "invalid credential")
                Dim NewToken As String = Guid.NewGuid.ToString("N") & Guid.NewGuid.ToString("N")
                Tokens(NewToken) = New KeyValuePair(Of Corp, Date)(c, Now.AddSeconds(TokenExpiresIn))
                Return New JObject From {{"access_token", NewToken}, {"expires_in", TokenExpiresIn}}
            End If
            If Not Path.StartsWith("/cgi-bin/") Then
                Response.StatusCode = 404
                Return Err(-1, "system error")
            End If

            ' Every other call needs a valid access_token.
            Dim Token As String = Q("access_token")
            If Token = "" Then Return Err(41001, "access_token missing")
            If Not Tokens.ContainsKey(Token) Then Return Err(40014, "invalid access_token")
            If Tokens(Token).Value <= Now Then Return Err(42001, "access_token expired")
            c = Tokens(Token).Key

            Dim Json As JObject = Nothing
            If Body.Length > 0 AndAlso Not If(ContentType, "").StartsWith("multipart/") Then
                Try
                    Json = JObject.Parse(Encoding.UTF8.GetString(Body))
                Catch ex As Exception
                    Return Err(47001, "data format error")
                End Try
            End If

            Select Case Path.Substring("/cgi-bin/".Length)
                Case "get_jsapi_ticket"
                    Return New JObject From {{"errcode", 0}, {"errmsg", "ok"}, {"ticket", Guid.NewGuid.ToString("N")}, {"expires_in", TokenExpiresIn}}

                Case "menu/create"
                    Dim AgentID As Integer
                    If Not Integer.TryParse(Q("agentid"), AgentID) Then Return Err(40056, "invalid agentid")
                    If Json Is Nothing OrElse Not TypeOf Json("button") Is JArray OrElse Json("button").Count = 0 Then Return Err(40016, "invalid button size")
                    For Each b As JToken In Json("button")
                        If CStr(b("name")) = "" Then Return Err(40018, "invalid button name size")
                    Next
                    c.Menus(AgentID) = Json.ToString(Formatting.None)
                    Return Ok()

                Case "media/upload"
                    Dim MediaType As String = Q("type")
                    If Array.IndexOf({"image", "voice", "video", "thumb", "file"}, MediaType) < 0 Then Return Err(40004, "invalid media type")
                    Dim FileName As String = ""
                    Dim Data() As Byte = ReadMultipartFile(ContentType, Body, FileName)
                    If Data Is Nothing OrElse Data.Length = 0 Then Return Err(41005, "media data missing")
                    Dim MediaID As String = "M" & Guid.NewGuid.ToString("N")
                    ' Uploaded media stays here for the life of the process, whereas media from
                    ' the real media/upload is temporary and expires after three days.
                    c.Media(MediaID) = Data
                    c.MediaNames(MediaID) = FileName
                    Return New JObject From {{"type", MediaType}, {"media_id", MediaID}, {"created_at", CStr(CLng((Date.UtcNow - New Date(1970, 1, 1)).TotalSeconds))}}

                Case "media/get"
                    Dim MediaID As String = If(Q("media_id"), "")
                    If Not c.Media.ContainsKey(MediaID) Then Return Err(40007, "invalid media_id")
                    Response.ContentType = "application/octet-stream"
                    Response.AddHeader("Content-disposition", "attachment; filename=""" & c.MediaNames(MediaID) & """")
                    Return c.Media(MediaID)

                Case "user/get"
                    Dim u As JObject = Nothing
                    If Not c.Users.TryGetValue(If(Q("userid"), ""), u) Then Return Err(60111, "userid not found")
                    Dim r As JObject = Ok()
                    r.Merge(u)
                    Return r

                Case "user/create", "user/update"
                    If Json Is Nothing Then Return Err(44004, "empty post data")
                    Dim UserID As String = CStr(Json("userid"))
                    If UserID = "" Then Return Err(41009, "missing userid")
                    Dim Creating As Boolean = Path.EndsWith("create")
                    If Creating AndAlso c.Users.ContainsKey(UserID) Then Return Err(60102, "userid existed")
                    If Not Creating AndAlso Not c.Users.ContainsKey(UserID) Then Return Err(60111, "userid not found")
                    If Creating AndAlso CStr(Json("name")) = "" Then Return Err(60112, "invalid username")
                    If Json("department") IsNot Nothing AndAlso Json("department").Type = JTokenType.Array Then
                        For Each d As JToken In Json("department")
                            If Not c.Departments.ContainsKey(CInt(d)) Then Return Err(60003, "department not found")
                        Next
                    End If
                    Dim u As JObject = If(Creating, New JObject From {{"userid", UserID}, {"department", New JArray(1)}, {"status", 4}}, c.Users(UserID))
                    For Each p As JProperty In Json.Properties()
                        ' Fields left out (null) stay as they are; the follow status is WeChat's own.
                        If p.Value.Type <> JTokenType.Null AndAlso p.Name <> "status" AndAlso p.Name <> "userid" Then u(p.Name) = p.Value
                    Next
                    c.Users(UserID) = u
                    Return Ok(If(Creating, "created", "updated"))

                Case "user/delete"
                    If Not c.Users.Remove(If(Q("userid"), "")) Then Return Err(60111, "userid not found")
                    Return Ok("deleted")

                Case "user/simplelist"
                    Dim DeptID, Status As Integer
                    If Not Integer.TryParse(Q("department_id"), DeptID) OrElse Not c.Departments.ContainsKey(DeptID) Then Return Err(60003, "department not found")
                    Integer.TryParse(Q("status"), Status)
                    Dim Depts As List(Of Integer) = If(Q("fetch_child") = "1", SubDepartments(c, DeptID), New List(Of Integer) From {DeptID})
                    Dim List As New JArray
                    For Each u As JObject In c.Users.Values
                        If Status <> 0 AndAlso (Status And CInt(u("status"))) = 0 Then Continue For
                        If u("department").Any(Function(d) Depts.Contains(CInt(d))) Then List.Add(New JObject From {{"userid", u("userid")}, {"name", u("name")}})
                    Next
                    Dim r As JObject = Ok()
                    r("userlist") = List
                    Return r

                Case "user/authsucc"
                    Dim u As JObject = Nothing
                    If Not c.Users.TryGetValue(If(Q("userid"), ""), u) Then Return Err(60111, "userid not found")
                    u("status") = 1
                    Return Ok()

                Case "user/getuserinfo"
                    Dim UserID As String = Nothing
                    If Not c.Codes.TryGetValue(If(Q("code"), ""), UserID) Then Return Err(40029, "invalid code")
                    c.Codes.Remove(Q("code"))
                    Dim r As JObject = Ok()
                    r("UserId") = UserID
                    r("DeviceId") = "D" & Math.Abs(UserID.GetHashCode())
                    Return r

                Case "department/list"
                    Dim r As JObject = Ok()
                    Dim DeptID As Integer
                    Dim Ids As IEnumerable(Of Integer) = If(Integer.TryParse(Q("id"), DeptID), SubDepartments(c, DeptID), c.Departments.Keys)
                    r("department") = New JArray(Ids.Select(Function(i) c.Departments(i)))
                    Return r

                Case "department/create"
                    If Json Is Nothing OrElse CStr(Json("name")) = "" Then Return Err(60001, "department length exceeded")
                    Dim Parent, Order As Integer
                    If Not ToInt(Json("parentid"), Parent) OrElse Not c.Departments.ContainsKey(Parent) Then Return Err(60004, "parent department not found")
                    ToInt(Json("order"), Order)
                    If c.Departments.Values.Any(Function(d) CInt(d("parentid")) = Parent AndAlso CStr(d("name")) = CStr(Json("name"))) Then Return Err(60008, "department name existed")
                    Dim NewID As Integer = c.Departments.Keys.Max() + 1
                    c.Departments(NewID) = New JObject From {{"id", NewID}, {"name", CStr(Json("name"))}, {"parentid", Parent}, {"order", Order}}
                    Dim r As JObject = Ok("created")
                    r("id") = NewID
                    Return r

                Case "department/update"
                    Dim DeptID, Parent, Order As Integer
                    If Json Is Nothing OrElse Not ToInt(Json("id"), DeptID) OrElse Not c.Departments.ContainsKey(DeptID) Then Return Err(60003, "department not found")
                    If ToInt(Json("parentid"), Parent) Then
                        If Not c.Departments.ContainsKey(Parent) OrElse SubDepartments(c, DeptID).Contains(Parent) Then Return Err(60004, "parent department not found")
                        c.Departments(DeptID)("parentid") = Parent
                    End If
                    If CStr(Json("name")) <> "" Then c.Departments(DeptID)("name") = CStr(Json("name"))
                    If ToInt(Json("order"), Order) Then c.Departments(DeptID)("order") = Order
                    Return Ok("updated")

                Case "department/delete"
                    Dim DeptID As Integer
                    If Not Integer.TryParse(Q("id"), DeptID) OrElse Not c.Departments.ContainsKey(DeptID) Then Return Err(60003, "department not found")
                    If c.Departments.Values.Any(Function(d) CInt(d("parentid")) = DeptID) Then Return Err(60006, "department contains sub-department")
                    If c.Users.Values.Any(Function(u) u("department").Any(Function(d) CInt(d) = DeptID)) Then Return Err(60005, "department contains user")
                    c.Departments.Remove(DeptID)
                    Return Ok("deleted")

                Case "tag/list"
                    Dim r As JObject = Ok()
                    r("taglist") = New JArray(c.Tags.Select(Function(t) New JObject From {{"tagid", t.Key}, {"tagname", t.Value}}))
                    Return r

                Case "message/send"
                    Return SendMessage(c, Json)
            End Select
            Response.StatusCode = 404
            Return Err(-1, "system error")
        End Function

        Private Function SendMessage(ByVal c As Corp, ByVal Json As JObject) As JObject
            If c.Busy Then Return Err(-1, "system busy")
            If Json Is Nothing Then Return Err(44004, "empty post data")
            Dim MsgType As String = CStr(Json("msgtype"))
            If Array.IndexOf({"text", "image", "voice", "video", "file", "news", "mpnews"}, MsgType) < 0 Then Return Err(40008, "invalid message type")
            Dim AgentID As Integer
            If Not ToInt(Json("agentid"), AgentID) Then Return Err(40056, "invalid agentid")
            Dim ToUser As String = CStr(Json("touser")), ToParty As String = CStr(Json("toparty")), ToTag As String = CStr(Json("totag"))
            If ToUser = "" AndAlso ToParty = "" AndAlso ToTag = "" Then Return Err(40031, "invalid user list")
            Dim Body As JToken = Json(MsgType)
            If Body Is Nothing OrElse Body.Type <> JTokenType.Object Then Return Err(44004, "empty content")
            Select Case MsgType
                Case "text"
                    If CStr(Body("content")) = "" Then Return Err(44004, "empty content")
                Case "news", "mpnews"
                    If Not TypeOf Body("articles") Is JArray OrElse Body("articles").Count = 0 Then Return Err(40022, "invalid articles size")
                    If MsgType = "mpnews" Then
                        For Each a As JToken In Body("articles")
                            If Not c.Media.ContainsKey(If(CStr(a("thumb_media_id")), "")) Then Return Err(40007, "invalid media_id")
                        Next
                    End If
                Case Else
                    If Not c.Media.ContainsKey(If(CStr(Body("media_id")), "")) Then Return Err(40007, "invalid media_id")
            End Select
            c.Messages.Add(Json.ToString(Formatting.None))
            Dim r As JObject = Ok()
            ' Only unknown user ids are reported back here, whereas the real service also lists
            ' unknown departments and tags in invalidparty and invalidtag.
            If ToUser <> "" AndAlso ToUser <> "@all" Then
                Dim Invalid As String = String.Join("|", ToUser.Split("|"c).Where(Function(u) Not c.Users.ContainsKey(u)))
                If Invalid <> "" Then r("invaliduser") = Invalid
            End If
            Return r
        End Function

        ''' <summary>The department and all departments under it.</summary>
        Private Shared Function SubDepartments(ByVal c As Corp, ByVal DeptID As Integer) As List(Of Integer)
            Dim Result As New List(Of Integer)
            If Not c.Departments.ContainsKey(DeptID) Then Return Result
            Result.Add(DeptID)
            Dim i As Integer = 0
            Do While i < Result.Count
                For Each d As JObject In c.Departments.Values
                    If CInt(d("parentid")) = Result(i) AndAlso Not Result.Contains(CInt(d("id"))) Then Result.Add(CInt(d("id")))
                Next
                i += 1
            Loop
            Return Result
        End Function

        ''' <summary>The bytes and file name of the first part of a multipart/form-data body.</summary>
        Private Shared Function ReadMultipartFile(ByVal ContentType As String, ByVal Body() As Byte, ByRef FileName As String) As Byte()
            Dim i As Integer = If(ContentType, "").IndexOf("boundary=")
            If i < 0 Then Return Nothing
            Dim Boundary As String = ContentType.Substring(i + 9).Trim(""""c)
            Dim Latin As Encoding = Encoding.GetEncoding(28591)
            Dim Text As String = Latin.GetString(Body)   ' one char per byte, so positions are byte offsets
            Dim PartStart As Integer = Text.IndexOf("--" & Boundary)
            If PartStart < 0 Then Return Nothing
            Dim HeaderEnd As Integer = Text.IndexOf(vbCrLf & vbCrLf, PartStart)
            If HeaderEnd < 0 Then Return Nothing
            Dim Headers As String = Encoding.UTF8.GetString(Body, PartStart, HeaderEnd - PartStart)
            Dim f As Integer = Headers.IndexOf("filename=""")
            If f >= 0 Then FileName = Headers.Substring(f + 10, Headers.IndexOf(""""c, f + 10) - f - 10)
            Dim DataStart As Integer = HeaderEnd + 4
            Dim DataEnd As Integer = Text.IndexOf(vbCrLf & "--" & Boundary, DataStart)
            If DataEnd < 0 Then Return Nothing
            Dim Data(DataEnd - DataStart - 1) As Byte
            Array.Copy(Body, DataStart, Data, 0, Data.Length)
            Return Data
        End Function
    End Class

    Module Program
        ''' <summary>WeiXinServer.exe [port] [corpid secret [secret...]]: serves until killed.</summary>
        Sub Main(ByVal args() As String)
            Dim Port As Integer = If(args.Length > 0, CInt(args(0)), 18080)
            Dim s As New Server(Port) With {.Log = True}
            If args.Length > 2 Then s.AddCorp(args(1), args.Skip(2).ToArray())
            s.Start()
            Console.WriteLine("WeiXinServer listening on " & s.BaseAddress & "/")
            Thread.Sleep(Timeout.Infinite)
        End Sub
    End Module
End Namespace

Imports Newtonsoft.Json
Imports System.IO
Imports System.Net
Imports System.Text
Imports Easy.Win.EasyFC

Module ModWeiXin
    '微信access_token
    Public m_AppId As String
    ''' <summary>
    ''' Zero makes the token cache use t_weixin, keyed by app ID alone. Any other value uses
    ''' t_weixin_agent, keyed by app ID and agent ID. JS-SDK tickets always use t_weixin_agent, so
    ''' they need this set.
    ''' </summary>
    Public m_AgentID As Integer
    Public m_AppSecret As String
    ''' <summary>
    ''' AccessToken, ExpiresIn and AccessToken_Time form one in-memory cache. The token is treated
    ''' as stale from ten seconds before AccessToken_Time plus ExpiresIn seconds.
    ''' </summary>
    Public AccessToken As String
    Public ExpiresIn As Integer
    Public AccessToken_Time As Date
    '微信jsapi_ticket
    Public jsapi_ticket As String
    ''' <summary>
    ''' The ticket time and lifetime follow the same staleness rule as the access token, including
    ''' the ten-second margin.
    ''' </summary>
    Public jsapi_ticket_Time As Date
    Public jsapi_ticket_ExpiresIn As Integer
    ''' <summary>
    ''' The nonce, signature and timestamp are outputs of GetJsSdkSign, which returns Nothing, so
    ''' callers read them here after the call. Module fields are shared by every caller in the
    ''' process.
    ''' </summary>
    Public jsapi_noncestr As String
    Public jsapi_signature As String
    Public jsapi_timestamp As Integer
    '数据库
    Public m_Connection As Win.EasyDBConnection

    ''' <summary>
    ''' Counts whole seconds from the Unix epoch converted to local time. For example, 1970-01-01
    ''' 00:01:30 local time gives 90. CInt rounds any fractional second and throws on values outside
    ''' the Int32 range.
    ''' </summary>
    Public Function ConvertDateTimeInt(ByVal time As DateTime) As Int32
        Dim start As DateTime = TimeZone.CurrentTimeZone.ToLocalTime(New DateTime(1970, 1, 1))
        Return CInt((time - start).TotalSeconds)
    End Function
    ''' <summary>
    ''' This is the inverse of ConvertDateTimeInt: 90 gives 1970-01-01 00:01:30 in local time.
    ''' </summary>
    Public Function ConvertIntDateTime(ByVal unixtime As Int32) As DateTime
        Dim start As DateTime = TimeZone.CurrentTimeZone.ToLocalTime(New DateTime(1970, 1, 1))
        Return start.AddSeconds(unixtime)
    End Function

    ''' <summary>
    ''' Works in two stages: first refresh the cache from the database, then call the API only if
    ''' the cached token is still empty or stale. Every media and JS-SDK method calls this first, so
    ''' they can rely on AccessToken being current when the API succeeds.
    ''' </summary>
    Public Sub GetAccessToken()
        ' AndAlso binds tighter than OrElse, so this reads as: the connection exists and (the
        ' token is empty, or a time has been set and has passed). Year > 1 means the time was
        ' assigned, since an unset Date is year 1. Reading the stored row lets processes share one
        ' token.
        If (AccessToken = "" OrElse AccessToken_Time.Year > 1 AndAlso _
            AccessToken_Time.AddSeconds(ExpiresIn - 10) <= Now()) AndAlso Not m_Connection Is Nothing Then
            ' The table choice here must match the one in the Update below, or a token fetched for
            ' one key would be written under another.
            If m_AgentID = 0 Then
                AccessToken = m_Connection.GetSingleValue("Select isnull(FAccessToken,'') from t_weixin where FAppID='" & SQLEncode(m_AppId) & "'")
                AccessToken_Time = IsNull(m_Connection.GetSingleValue("Select FAccessToken_Time from t_weixin where FAppID='" & SQLEncode(m_AppId) & "'"), Nothing, "", False)
                ExpiresIn = m_Connection.GetSingleValue("Select isnull(FExpiresIn,0) from t_weixin where FAppID='" & SQLEncode(m_AppId) & "'")
            Else
                AccessToken = m_Connection.GetSingleValue("Select isnull(FAccessToken,'') from t_weixin_agent where FAppID='" & SQLEncode(m_AppId) & "' And FAgentID=" & m_AgentID)
                AccessToken_Time = IsNull(m_Connection.GetSingleValue("Select FAccessToken_Time from t_weixin_agent where FAppID='" & SQLEncode(m_AppId) & "' And FAgentID=" & m_AgentID), Nothing, "", False)
                ExpiresIn = m_Connection.GetSingleValue("Select isnull(FExpiresIn,0) from t_weixin_agent where FAppID='" & SQLEncode(m_AppId) & "' And FAgentID=" & m_AgentID)
            End If
        End If

        ' This is stage two, checked against whatever stage one loaded. With ExpiresIn 7200 and a
        ' token fetched at 10:00:00, this fires from 11:59:50 onward.
        If AccessToken = "" OrElse AccessToken_Time.AddSeconds(ExpiresIn - 10) <= Now() Then
            ' Corp credentials go in the query string of a GET request, and the JSON reply is read
            ' as one string before it is parsed.
            Dim url As String = ApiBase & "/cgi-bin/gettoken?corpid=" & m_AppId & "&corpsecret=" & m_AppSecret
            Dim request As HttpWebRequest = WebRequest.Create(url)
            request.Method = "get"
            Dim response As HttpWebResponse = request.GetResponse()
            Dim reader As StreamReader = New StreamReader(response.GetResponseStream(), Encoding.Default)
            Dim result As String = reader.ReadToEnd()
            reader.Close() : reader = Nothing

            '反序列化
            Dim token As Tocken = JsonConvert.DeserializeObject(result, GetType(Tocken))
            ' A nonzero errcode leaves all three cache fields as they were. The caller then builds
            ' its request with the old or empty token, and the next call tries again.
            If token.errcode = 0 Then
                AccessToken = token.access_token
                ' The fetch time is the local clock. It is stored to whole seconds, so a value
                ' reloaded from the database may be up to a second earlier than the one held in
                ' memory.
                AccessToken_Time = Now()
                ExpiresIn = token.expires_in
                ' Writing back lets later processes, and this one after a restart, reuse the token
                ' instead of requesting another. Without a connection the token lives only in
                ' memory.
                If Not m_Connection Is Nothing Then
                    If m_AgentID = 0 Then
                        m_Connection.Execute("Update t_weixin set FAccessToken='" & SQLEncode(AccessToken) _
                                & "',FAccessToken_Time='" & Format(AccessToken_Time, "yyyy-MM-dd HH:mm:ss") _
                                & "',FExpiresIn=" & ExpiresIn & " Where FAppID='" & SQLEncode(m_AppId) & "'")
                    Else
                        m_Connection.Execute("Update t_weixin_agent set FAccessToken='" & SQLEncode(AccessToken) _
                                & "',FAccessToken_Time='" & Format(AccessToken_Time, "yyyy-MM-dd HH:mm:ss") _
                                & "',FExpiresIn=" & ExpiresIn & " Where FAppID='" & SQLEncode(m_AppId) & "' And FAgentID=" & m_AgentID)
                    End If
                End If
            End If
            token = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Produces the JS-SDK signature for one page URL and leaves it in the jsapi_ fields. The
    ''' ticket goes through the same database-then-API cache as the access token.
    ''' </summary>
    Public Function GetJsSdkSign(ByVal url As String) As String
        ' The ticket endpoint is called with AccessToken, so the access token must be refreshed
        ' first.
        GetAccessToken()
        If (jsapi_ticket = "" OrElse jsapi_ticket_Time.Year > 1 AndAlso _
            jsapi_ticket_Time.AddSeconds(jsapi_ticket_ExpiresIn - 10) <= Now()) AndAlso Not m_Connection Is Nothing Then
            ' Tickets are always read from and written to t_weixin_agent using m_AgentID, even
            ' when that ID is zero.
            jsapi_ticket = m_Connection.GetSingleValue("Select isnull(Fjsapi_ticket,'') from t_weixin_agent where FAppID='" & SQLEncode(m_AppId) & "' And FAgentID=" & m_AgentID)
            jsapi_ticket_Time = IsNull(m_Connection.GetSingleValue("Select Fjsapi_Time from t_weixin_agent where FAppID='" & SQLEncode(m_AppId) & "' And FAgentID=" & m_AgentID), Nothing, "", False)
            jsapi_ticket_ExpiresIn = m_Connection.GetSingleValue("Select isnull(Fjsapi_ExpiresIn,0) from t_weixin_agent where FAppID='" & SQLEncode(m_AppId) & "' And FAgentID=" & m_AgentID)
        End If

        ' Same staleness test as the access token. For example, a 7200-second ticket fetched at
        ' 09:00:00 is refetched from 10:59:50.
        If jsapi_ticket = "" OrElse jsapi_ticket_Time.AddSeconds(jsapi_ticket_ExpiresIn - 10) <= Now() Then
            Dim tUrl As String = ApiBase & "/cgi-bin/get_jsapi_ticket?access_token=" & AccessToken & "&type=jsapi"
            Dim tRequest As HttpWebRequest = WebRequest.Create(tUrl)
            tRequest.Method = "get"
            Dim tResponse As HttpWebResponse = tRequest.GetResponse()
            Dim tReader As StreamReader = New StreamReader(tResponse.GetResponseStream(), Encoding.Default)
            Dim tResult As String = tReader.ReadToEnd()
            tReader.Close() : tReader = Nothing

            '反序列化
            Dim ticket As jsapi_ticket = JsonConvert.DeserializeObject(tResult, GetType(jsapi_ticket))
            ' A failed ticket call keeps the previous ticket, so the signature below may be built
            ' from an empty or expired value.
            If ticket.errcode = 0 Then
                jsapi_ticket = ticket.ticket
                jsapi_ticket_ExpiresIn = ticket.expires_in
                jsapi_ticket_Time = Now()
                If Not m_Connection Is Nothing Then
                    m_Connection.Execute("Update t_weixin_agent set Fjsapi_ticket='" & SQLEncode(jsapi_ticket) _
                                & "',Fjsapi_Time='" & Format(jsapi_ticket_Time, "yyyy-MM-dd HH:mm:ss") _
                                & "',Fjsapi_ExpiresIn=" & jsapi_ticket_ExpiresIn & " Where FAppID='" & SQLEncode(m_AppId) & "' And FAgentID=" & m_AgentID)
                End If
            End If
        End If
        ' Takes the first 16 characters of a hyphenated GUID string, so the nonce holds hex digits
        ' and two hyphens.
        jsapi_noncestr = System.Guid.NewGuid.ToString.Substring(0, 16) '随机串
        ' The timestamp is in seconds, matching the value placed in the signed string.
        jsapi_timestamp = ConvertDateTimeInt(Now()) '时间戳（秒）
        ' The keys appear in alphabetical order. The URL is appended exactly as passed, so the
        ' caller must supply it in the form the page will report.
        Dim tSignString As String = "jsapi_ticket=" & jsapi_ticket & "&noncestr=" & jsapi_noncestr & "&timestamp=" & jsapi_timestamp & "&url=" & url
        ' This produces a 40-character upper-case hex SHA1 of the joined string.
        jsapi_signature = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(tSignString, "SHA1") '生成签名
        Return Nothing
    End Function
    ''' <summary>
    ''' Accepts a local path or an http/https URL. A URL is first downloaded to a temporary file,
    ''' which is then uploaded under the given media type and deleted afterwards. Returns the
    ''' media_id from the reply.
    ''' </summary>
    Public Function UploadMedia(ByVal FileName As String, ByVal Type As String) As String
        GetAccessToken()
        Dim Cli As New System.Net.WebClient
        Dim TempFile As String = "" '远程网址的媒体文件下载到的临时文件，用后删除
        '上传媒体文件
        If Left(FileName, 7).ToLower = "http://" OrElse Left(FileName, 8).ToLower = "https://" Then
            '--远程网址
            If System.Web.HttpContext.Current Is Nothing Then
                ' Outside a web request, the temporary file goes in the process's current
                ' directory under a GUID name. The .jpg extension is used whatever the media type.
                TempFile = Environment.CurrentDirectory & "\" & System.Guid.NewGuid.ToString & ".jpg"
            Else
                ' Inside a web request, Server.MapPath(".") puts the temporary file in the
                ' physical folder of the current request path.
                TempFile = System.Web.HttpContext.Current.Server.MapPath(".") & "\" & System.Guid.NewGuid.ToString & ".jpg"
            End If
            Try
                Cli.DownloadFile(FileName, TempFile)
            Catch ex As Exception
                ' The partial temporary file is removed, and the client is disposed here because
                ' the Finally below is never reached on this path.
                Cli.Dispose() : System.IO.File.Delete(TempFile)
                Throw New Exception("上传的远程媒体文件" & FileName & "不存在！")
            End Try
            ' From here on only the local path is used, so both branches meet at the same upload
            ' code.
            FileName = TempFile
        Else
            '--本地文件
            If Not System.IO.File.Exists(FileName) Then Throw New Exception("上传的本地媒体文件" & FileName & "不存在！")
        End If

        Dim url As String = ApiBase & "/cgi-bin/media/upload?access_token=" & AccessToken & "&type=" & Type
        Try
            ' UploadFile posts the file as a multipart form. The reply bytes are decoded with the
            ' system default encoding before JSON parsing.
            Dim ReturnData() As Byte = Cli.UploadFile(url, FileName)
            Dim reply As String = System.Text.Encoding.Default.GetString(ReturnData)
            UploadMedia = Linq.JObject.Parse(reply).Value(Of String)("media_id") '出错的返回没有 media_id，得 Nothing
        Finally
            ' Runs whether the upload or parsing succeeds or throws, so the temporary download
            ' never outlives the call.
            Cli.Dispose() : Cli = Nothing
            If TempFile <> "" Then System.IO.File.Delete(TempFile)
        End Try
    End Function
    ''' <summary>下载保存媒体资源</summary>
    Public Sub DownloadMedia(ByVal MediaID As String, ByVal SaveFileName As String)
        ' The token must be current because it is embedded in the download URL below.
        GetAccessToken()
        Dim url As String = ApiBase & "/cgi-bin/media/get?access_token=" & AccessToken & "&media_id=" & MediaID
        Dim Cli As New System.Net.WebClient
        ' Writes the response body to SaveFileName, replacing any existing file at that path.
        Cli.DownloadFile(url, SaveFileName)
        Cli.Dispose() : Cli = Nothing
    End Sub
    ''' <summary>下载保存媒体资源</summary>
    Public Function DownloadMedia(ByVal MediaID As String) As Byte()
        GetAccessToken()
        Dim url As String = ApiBase & "/cgi-bin/media/get?access_token=" & AccessToken & "&media_id=" & MediaID
        Dim Cli As New System.Net.WebClient
        ' Returns the whole response body in memory instead of writing it to disk.
        DownloadMedia = Cli.DownloadData(url)
        Cli.Dispose() : Cli = Nothing
    End Function

    Public DirectSend As Boolean = False
    Public SenderAgent As String
    <ThreadStatic()> Public Cur_MessageID As String '每个线程各自一份
    ''' <summary>
    ''' A non-empty Cur_MediaID tells the message builders to reuse that media ID and skip
    ''' uploading. A non-empty Cur_MessageID tells them to save a fresh upload back to that message
    ''' row. The "message" case sets at most one of the two.
    ''' </summary>
    <ThreadStatic()> Public Cur_MediaID As String
    ''' <summary>生成需要发送的消息</summary>
    Public Function BuildSendMsg(ByVal SendMsg As String, ByVal UserID As String, ByVal Para As String) As SendBaseMessage
        ' Any unknown kind, or a media kind whose upload gave no media ID, ends with this Nothing.
        BuildSendMsg = Nothing

        ' Messages take the form kind:rest. A string with no colon makes Substring(0, -1) throw.
        Dim colon As Integer = SendMsg.IndexOf(":")
        Select Case SendMsg.Substring(0, colon)
            Case "message"
                ' Loads a stored message row by ID. A missing row leaves the result as Nothing.
                Dim MsgRow As DataRow = m_Connection.GetSingleRow("Select FMsgID,FMediaID,FMsgContent,FUploadDate from t_weixin_messages where FMsgID='" & SQLEncode(SendMsg.Substring(colon + 1)) & "'")
                If Not MsgRow Is Nothing Then
                    ' A row never uploaded either reuses an FMediaID already present or marks the
                    ' row to receive the upload. A row with an upload date reuses the media ID
                    ' only while it is fresh.
                    If IsDBNull(MsgRow("FUploadDate")) Then
                        If MsgRow("FMediaID") = "" Then
                            Cur_MessageID = MsgRow("FMsgID")
                            Cur_MediaID = ""
                        Else
                            Cur_MessageID = ""
                            Cur_MediaID = MsgRow("FMediaID")
                        End If
                    Else
                        ' 3 * 24 * 60 * 60 is 259200 seconds. A media ID uploaded 2 days ago is
                        ' reused; one uploaded 4 days ago is uploaded again and the row updated.
                        If MsgRow("FMediaID") <> "" AndAlso DateDiff(DateInterval.Second, CDate(MsgRow("FUploadDate")), Now()) < 3 * 24 * 60 * 60 Then
                            Cur_MessageID = ""
                            Cur_MediaID = MsgRow("FMediaID")
                        Else
                            Cur_MessageID = MsgRow("FMsgID")
                            Cur_MediaID = ""
                        End If
                    End If
                    Try
                        ' The stored content is itself a kind:rest string and is built by
                        ' recursion. It may even be another "message:" reference, in which case
                        ' the inner call resets the thread fields.
                        BuildSendMsg = BuildSendMsg(MsgRow("FMsgContent"), UserID, Para)
                    Catch ex As Exception
                        ' Any failure becomes a plain text message carrying the exception text.
                        ' UserID and Para are empty here, so placeholders in that text turn blank.
                        BuildSendMsg = BuildSendMsg("text:text:" & ex.Message, "", "")
                    End Try
                    ' The fields are cleared so later builds on this thread do not reuse this
                    ' row's media or write to it.
                    Cur_MessageID = ""
                    Cur_MediaID = ""
                End If
            ' Text has a second level, kind:rest, with "text" for literal content, "fc" for a
            ' scalar SQL function and "sp" for a stored procedure.
            Case "text"
                BuildSendMsg = New SendTextMessage
                SendMsg = SendMsg.Substring(colon + 1)
                colon = SendMsg.IndexOf(":")
                Select Case SendMsg.Substring(0, colon)
                    Case "text"
                        DirectCast(BuildSendMsg, SendTextMessage).text.content = SetContent(SendMsg.Substring(colon + 1), UserID, Para)
                    Case "fc"
                        Dim FuncName As String = SendMsg.Substring(colon + 1)
                        ' An unqualified name gets the dbo schema. For example, "GetBalance"
                        ' becomes Select dbo.GetBalance('user','para').
                        If FuncName.IndexOf(".") = -1 Then
                            FuncName = "dbo." & FuncName
                        End If
                        Dim result As String = ""
                        Try
                            result = m_Connection.GetSingleValue("Select " & FuncName & "('" & SQLEncode(UserID) & "','" & SQLEncode(Para) & "')")
                        Catch ex As Exception
                            ' Errors are not thrown. The error text becomes the message body
                            ' instead.
                            result = ex.Message
                        End Try
                        DirectCast(BuildSendMsg, SendTextMessage).text.content = result
                    Case "sp"
                        Dim ProcName As String = SendMsg.Substring(colon + 1)
                        Try
                            Dim sCmd As Common.DbCommand = m_Connection.NewCommand(ProcName)
                            sCmd.Connection = m_Connection.Connection
                            sCmd.CommandType = CommandType.StoredProcedure
                            ' Fills the parameter list from the procedure's metadata on the
                            ' server, so callers don't need to know the signature.
                            m_Connection.DeriveParameters(sCmd)
                            Dim inputCount As Integer = 0
                            For i As Integer = 0 To sCmd.Parameters.Count - 1
                                ' The first input or input/output parameter gets UserID and every
                                ' later one gets Para. For a procedure with inputs @a, @b and @c,
                                ' that gives @a = UserID, @b = Para, @c = Para. Return-value and
                                ' output parameters are skipped.
                                If sCmd.Parameters(i).Direction = ParameterDirection.Input Or sCmd.Parameters(i).Direction = ParameterDirection.InputOutput Then
                                    If inputCount = 0 Then
                                        sCmd.Parameters(i).Value = UserID
                                    Else
                                        sCmd.Parameters(i).Value = Para
                                    End If
                                    inputCount = inputCount + 1
                                End If
                            Next
                            Dim table As New DataTable
                            Dim adapter As Common.DbDataAdapter = m_Connection.NewDataAdapter(sCmd)
                            ' The timeout is set before Fill runs, allowing the procedure up to
                            ' 600 seconds.
                            sCmd.CommandTimeout = 600
                            adapter.Fill(table)
                            ' Only the first column of the first row is used. An empty result
                            ' leaves the content as the new message left it.
                            If table.Rows.Count > 0 Then
                                DirectCast(BuildSendMsg, SendTextMessage).text.content = table.Rows(0)(0)
                            End If
                            sCmd.Dispose() : sCmd = Nothing
                            adapter.Dispose() : adapter = Nothing
                            table.Dispose() : table = Nothing
                        Catch ex As Exception
                            ' Procedure errors become the message text, like the fc case, rather
                            ' than propagating.
                            DirectCast(BuildSendMsg, SendTextMessage).text.content = ex.Message
                        End Try
                End Select
            Case "image"
                Dim mediaID As String
                ' Image sources go straight to UploadMedia, so a remote URL works here, unlike the
                ' voice, video and file cases.
                If Cur_MediaID = "" Then
                    mediaID = UploadMedia(SendMsg.Substring(colon + 1), "image")
                    ' The upload is saved to the message row only when the row was marked in the
                    ' "message" case and the upload returned an ID.
                    If Cur_MessageID <> "" AndAlso mediaID <> "" Then m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(mediaID) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                Else
                    mediaID = Cur_MediaID
                End If
                ' When the upload reply has no media_id, no image message is built and the result
                ' stays Nothing.
                If mediaID <> "" Then
                    BuildSendMsg = New SendImageMessage
                    DirectCast(BuildSendMsg, SendImageMessage).image.media_id = mediaID
                End If
            Case "news"
                SendMsg = SendMsg.Substring(colon + 1)
                ' Articles are separated by Tab, space, Tab. The count sizes the array, and
                ' GetSubString is called with 1-based positions.
                Dim articleCount As Integer = GetSubStringN(SendMsg, vbTab & " " & vbTab)
                Dim articles(articleCount - 1) As News
                For i As Integer = 1 To articleCount
                    Dim row As String = GetSubString(SendMsg, vbTab & " " & vbTab, i)
                    ' Each article's fields are split on Tab, in the order title, description,
                    ' picture URL, link. A row with fewer than four fields makes fields(3) throw.
                    Dim fields As String() = Split(row, vbTab)
                    Dim article As New News
                    With article
                        .title = SetContent(fields(0), UserID, Para)
                        .description = SetContent(fields(1), UserID, Para)
                        .picurl = SetContent(fields(2), UserID, Para)
                        .url = SetContent(fields(3), UserID, Para)
                    End With
                    articles(i - 1) = article
                Next
                BuildSendMsg = New SendNewsMessage
                DirectCast(BuildSendMsg, SendNewsMessage).news.articles = articles
            Case "voice"
                Dim fileName As String = SendMsg.Substring(colon + 1)
                ' The file must exist locally. A URL fails File.Exists, so no message is built for
                ' it.
                If fileName <> "" AndAlso System.IO.File.Exists(fileName) Then
                    Dim mediaID As String
                    If Cur_MediaID = "" Then
                        mediaID = UploadMedia(fileName, "voice")
                        If Cur_MessageID <> "" AndAlso mediaID <> "" Then m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(mediaID) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                    Else
                        mediaID = Cur_MediaID
                    End If
                    If mediaID <> "" Then
                        BuildSendMsg = New SendVoiceMessage
                        DirectCast(BuildSendMsg, SendVoiceMessage).voice.media_id = mediaID
                    End If
                End If
            Case "video"
                SendMsg = SendMsg.Substring(colon + 1)
                ' The rest of a video message is Tab-separated, with title first, description
                ' second and the local file third.
                Dim fileName As String = GetSubString(SendMsg, vbTab, 3)
                If fileName <> "" AndAlso System.IO.File.Exists(fileName) Then
                    Dim mediaID As String
                    If Cur_MediaID = "" Then
                        mediaID = UploadMedia(fileName, "video")
                        If Cur_MessageID <> "" AndAlso mediaID <> "" Then m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(mediaID) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                    Else
                        mediaID = Cur_MediaID
                    End If
                    If mediaID <> "" Then
                        BuildSendMsg = New SendVideoMessage
                        With DirectCast(BuildSendMsg, SendVideoMessage).video
                            .media_id = mediaID
                            ' The title and description get placeholder substitution, but the file
                            ' name does not.
                            .title = SetContent(GetSubString(SendMsg, vbTab, 1), UserID, Para)
                            .description = SetContent(GetSubString(SendMsg, vbTab, 2), UserID, Para)
                        End With
                    End If
                End If
            Case "file"
                Dim fileName As String = SendMsg.Substring(colon + 1)
                ' Same rule as voice: only an existing local file is uploaded or reused.
                If fileName <> "" AndAlso System.IO.File.Exists(fileName) Then
                    Dim mediaID As String = ""
                    If Cur_MediaID = "" Then
                        mediaID = UploadMedia(fileName, "file")
                        If Cur_MessageID <> "" AndAlso mediaID <> "" Then m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(mediaID) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                    Else
                        mediaID = Cur_MediaID
                    End If
                    If mediaID <> "" Then
                        BuildSendMsg = New SendFileMessage
                        DirectCast(BuildSendMsg, SendFileMessage).file.media_id = mediaID
                    End If
                End If
            ' Articles use the same separator as news, with seven Tab fields each: title, cover
            ' image source, show_cover_pic, digest, author, source URL, content.
            Case "mpnews"
                BuildSendMsg = New SendMpNewsMessage
                SendMsg = SendMsg.Substring(colon + 1)
                Dim articleCount As Integer = GetSubStringN(SendMsg, vbTab & " " & vbTab)
                Dim articles(articleCount - 1) As mpNews
                For i As Integer = 1 To articleCount
                    Dim row As String = GetSubString(SendMsg, vbTab & " " & vbTab, i)
                    Dim fields As String() = Split(row, vbTab)
                    Dim article As New mpNews
                    With article
                        .title = SetContent(fields(0), UserID, Para)
                        Dim mediaID As String = ""
                        ' Because of i > 1, a cached media ID can only stand in for the first
                        ' article's cover. Every later article uploads its own cover each time.
                        If Cur_MediaID = "" OrElse i > 1 Then '消息行只存第一篇的封面
                            mediaID = UploadMedia(fields(1), "image")
                            ' Only the first article's upload is written back, matching the single
                            ' FMediaID column.
                            If Cur_MessageID <> "" AndAlso mediaID <> "" AndAlso i = 1 Then m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(mediaID) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                        Else
                            mediaID = Cur_MediaID
                        End If
                        .thumb_media_id = mediaID
                        ' The show-cover flag, digest, author and content are copied as written.
                        ' Only the title and source URL get placeholder substitution.
                        .show_cover_pic = fields(2)
                        .digest = fields(3)
                        .author = fields(4)
                        .content_source_url = SetContent(fields(5), UserID, Para)
                        .content = fields(6)
                    End With
                    articles(i - 1) = article
                Next
                With DirectCast(BuildSendMsg, SendMpNewsMessage).mpnews
                    .articles = articles
                End With
        End Select
    End Function

    ''' <summary>生成需要回复的消息</summary>
    Public Function BuildRespMsg(ByVal RespMsg As String, ByVal UserID As String, ByVal Para As String) As ResponseBaseMessage
        ' Uses the same kind:rest format and media caching as BuildSendMsg, but builds reply
        ' types. It has no "file" kind, so "file:" input gives Nothing.
        BuildRespMsg = Nothing

        Dim colon As Integer = RespMsg.IndexOf(":")
        Select Case RespMsg.Substring(0, colon)
            Case "message"
                ' The cache decision and thread-field reset follow BuildSendMsg's "message" case
                ' exactly.
                Dim MsgRow As DataRow = m_Connection.GetSingleRow("Select FMsgID,FMediaID,FMsgContent,FUploadDate from t_weixin_messages where FMsgID='" & SQLEncode(RespMsg.Substring(colon + 1)) & "'")
                If Not MsgRow Is Nothing Then
                    If IsDBNull(MsgRow("FUploadDate")) Then
                        If MsgRow("FMediaID") = "" Then
                            Cur_MessageID = MsgRow("FMsgID")
                            Cur_MediaID = ""
                        Else
                            Cur_MessageID = ""
                            Cur_MediaID = MsgRow("FMediaID")
                        End If
                    Else
                        If MsgRow("FMediaID") <> "" AndAlso DateDiff(DateInterval.Second, CDate(MsgRow("FUploadDate")), Now()) < 3 * 24 * 60 * 60 Then
                            Cur_MessageID = ""
                            Cur_MediaID = MsgRow("FMediaID")
                        Else
                            Cur_MessageID = MsgRow("FMsgID")
                            Cur_MediaID = ""
                        End If
                    End If
                    Try
                        BuildRespMsg = BuildRespMsg(MsgRow("FMsgContent"), UserID, Para)
                    Catch ex As Exception
                        ' As in BuildSendMsg, the error text is returned as a text reply with
                        ' blank placeholders.
                        BuildRespMsg = BuildRespMsg("text:text:" & ex.Message, "", "")
                    End Try
                    Cur_MessageID = ""
                    Cur_MediaID = ""
                End If
            Case "text"
                BuildRespMsg = New ResponseTextMessage
                RespMsg = RespMsg.Substring(colon + 1)
                colon = RespMsg.IndexOf(":")
                Select Case RespMsg.Substring(0, colon)
                    Case "text"
                        DirectCast(BuildRespMsg, ResponseTextMessage).Content = SetContent(RespMsg.Substring(colon + 1), UserID, Para)
                    Case "fc"
                        Dim FuncName As String = RespMsg.Substring(colon + 1)
                        If FuncName.IndexOf(".") = -1 Then
                            FuncName = "dbo." & FuncName
                        End If
                        Dim result As String = ""
                        Try
                            ' The unqualified-name prefix and the two string arguments work as in
                            ' BuildSendMsg.
                            result = m_Connection.GetSingleValue("Select " & FuncName & "('" & SQLEncode(UserID) & "','" & SQLEncode(Para) & "')")
                        Catch ex As Exception
                            result = ex.Message
                        End Try
                        DirectCast(BuildRespMsg, ResponseTextMessage).Content = result
                    Case "sp"
                        Dim ProcName As String = RespMsg.Substring(colon + 1)
                        Try
                            Dim sCmd As Common.DbCommand = m_Connection.NewCommand(ProcName)
                            sCmd.Connection = m_Connection.Connection
                            sCmd.CommandType = CommandType.StoredProcedure
                            m_Connection.DeriveParameters(sCmd)
                            Dim inputCount As Integer = 0
                            For i As Integer = 0 To sCmd.Parameters.Count - 1
                                If sCmd.Parameters(i).Direction = ParameterDirection.Input Or sCmd.Parameters(i).Direction = ParameterDirection.InputOutput Then
                                    If inputCount = 0 Then
                                        ' The mapping is the same: the first input parameter gets
                                        ' UserID and all later inputs get Para.
                                        sCmd.Parameters(i).Value = UserID
                                    Else
                                        sCmd.Parameters(i).Value = Para
                                    End If
                                    inputCount = inputCount + 1
                                End If
                            Next
                            Dim table As New DataTable
                            Dim adapter As Common.DbDataAdapter = m_Connection.NewDataAdapter(sCmd)
                            sCmd.CommandTimeout = 600
                            adapter.Fill(table)
                            If table.Rows.Count > 0 Then
                                DirectCast(BuildRespMsg, ResponseTextMessage).Content = table.Rows(0)(0)
                            End If
                            sCmd.Dispose() : sCmd = Nothing
                            adapter.Dispose() : adapter = Nothing
                            table.Dispose() : table = Nothing
                        Catch ex As Exception
                            DirectCast(BuildRespMsg, ResponseTextMessage).Content = ex.Message
                        End Try
                End Select
            Case "image"
                Dim mediaID As String
                If Cur_MediaID = "" Then
                    mediaID = UploadMedia(RespMsg.Substring(colon + 1), "image")
                    If Cur_MessageID <> "" AndAlso mediaID <> "" Then m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(mediaID) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                Else
                    mediaID = Cur_MediaID
                End If
                If mediaID <> "" Then
                    BuildRespMsg = New ResponseImageMessage
                    DirectCast(BuildRespMsg, ResponseImageMessage).MediaId = mediaID
                End If
            Case "news"
                RespMsg = RespMsg.Substring(colon + 1)
                Dim articleCount As Integer = GetSubStringN(RespMsg, vbTab & " " & vbTab)
                Dim articles(articleCount - 1) As News
                ' A zero-based loop paired with i + 1 for GetSubString reaches the same segments
                ' as the one-based loops elsewhere.
                For i As Integer = 0 To articleCount - 1
                    Dim row As String = GetSubString(RespMsg, vbTab & " " & vbTab, i + 1)
                    Dim fields As String() = Split(row, vbTab)
                    articles(i) = New News
                    articles(i).title = SetContent(fields(0), UserID, Para)
                    articles(i).description = SetContent(fields(1), UserID, Para)
                    articles(i).picurl = SetContent(fields(2), UserID, Para)
                    articles(i).url = SetContent(fields(3), UserID, Para)
                Next
                BuildRespMsg = New ResponseNewsMessage
                DirectCast(BuildRespMsg, ResponseNewsMessage).articles = articles
            Case "voice"
                Dim fileName As String = RespMsg.Substring(colon + 1)
                If fileName <> "" AndAlso System.IO.File.Exists(fileName) Then
                    Dim mediaID As String
                    If Cur_MediaID = "" Then
                        mediaID = UploadMedia(fileName, "voice")
                        If Cur_MessageID <> "" AndAlso mediaID <> "" Then m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(mediaID) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                    Else
                        mediaID = Cur_MediaID
                    End If
                    If mediaID <> "" Then
                        BuildRespMsg = New ResponseVoiceMessage
                        DirectCast(BuildRespMsg, ResponseVoiceMessage).MediaId = mediaID
                    End If
                End If
            Case "video"
                RespMsg = RespMsg.Substring(colon + 1)
                Dim fileName As String = GetSubString(RespMsg, vbTab, 3)
                If fileName <> "" AndAlso System.IO.File.Exists(fileName) Then
                    Dim mediaID As String
                    If Cur_MediaID = "" Then
                        mediaID = UploadMedia(fileName, "video")
                        If Cur_MessageID <> "" AndAlso mediaID <> "" Then m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(mediaID) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                    Else
                        mediaID = Cur_MediaID
                    End If
                    If mediaID <> "" Then
                        BuildRespMsg = New ResponseVideoMessage
                        With DirectCast(BuildRespMsg, ResponseVideoMessage)
                            .MediaId = mediaID
                            .Title = SetContent(GetSubString(RespMsg, vbTab, 1), UserID, Para)
                            .Description = SetContent(GetSubString(RespMsg, vbTab, 2), UserID, Para)
                            ' Replies accept an optional fourth Tab field, a local thumbnail file.
                            fileName = GetSubString(RespMsg, vbTab, 4)
                            If fileName <> "" AndAlso System.IO.File.Exists(fileName) Then
                                ' The thumbnail is uploaded as type "thumb" on every call, and its
                                ' ID is never cached in the message row.
                                .ThumbMediaId = UploadMedia(fileName, "thumb")
                            End If
                        End With
                    End If
                End If
            Case "mpnews"
                BuildRespMsg = New ResponseMpNewsMessage
                RespMsg = RespMsg.Substring(colon + 1)
                Dim articleCount As Integer = GetSubStringN(RespMsg, vbTab & " " & vbTab)
                Dim articles(articleCount - 1) As mpNews
                For i As Integer = 1 To articleCount
                    Dim row As String = GetSubString(RespMsg, vbTab & " " & vbTab, i)
                    Dim fields As String() = Split(row, vbTab)
                    Dim article As New mpNews
                    With article
                        .title = SetContent(fields(0), UserID, Para)
                        Dim mediaID As String = ""
                        ' As in BuildSendMsg, only the first article may reuse the cached cover.
                        ' Later ones always upload.
                        If Cur_MediaID = "" OrElse i > 1 Then '消息行只存第一篇的封面
                            mediaID = UploadMedia(fields(1), "image")
                            If Cur_MessageID <> "" AndAlso mediaID <> "" AndAlso i = 1 Then m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(mediaID) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                        Else
                            mediaID = Cur_MediaID
                        End If
                        .thumb_media_id = mediaID
                        .show_cover_pic = fields(2)
                        .digest = fields(3)
                        .author = fields(4)
                        .content_source_url = SetContent(fields(5), UserID, Para)
                        .content = fields(6)
                    End With
                    articles(i - 1) = article
                Next
                With DirectCast(BuildRespMsg, ResponseMpNewsMessage).mpnews
                    .articles = articles
                End With
        End Select
    End Function

    ''' <summary>
    ''' Replaces each [name] in Content: [userid] becomes UserID and [para] becomes Para,
    ''' case-insensitively. Any other bracketed name becomes an empty string. Brackets are not
    ''' nested.
    ''' </summary>
    Private Function SetContent(ByVal Content As String, ByVal UserID As String, ByVal Para As String) As String
        Dim openPos As Integer = Content.IndexOf("[")
        Do While openPos >= 0
            Dim closePos As Integer = Content.IndexOf("]", openPos + 1)
            Dim value As String = ""
            ' An opening bracket with no closing one ends the scan, leaving that bracket and
            ' everything after it unchanged.
            If closePos > openPos Then
                Dim name As String = Content.Substring(openPos + 1, closePos - openPos - 1)
                Select Case LCase(name)
                    Case "userid"
                        value = UserID
                    Case "para"
                        value = Para
                End Select
                ' The whole bracketed token, brackets included, is swapped for its value.
                Content = Content.Substring(0, openPos) & value & Content.Substring(closePos + 1)
            Else
                Exit Do
            End If
            ' The search resumes just past the inserted value, so brackets inside UserID or Para
            ' are never expanded. For example, "Hi [UserID] [x]" with UserID "bob" becomes "Hi bob
            ' ".
            openPos = Content.IndexOf("[", openPos + Len(value))
        Loop
        Return Content
    End Function
End Module

' Builds message objects, from compact type:payload strings, that are either sent out or returned
' as replies through the enterprise WeChat API endpoints this code calls. A payload may name a
' stored message row, a SQL scalar function or a stored procedure. GetAccessToken keeps one access
' token for the process and shares it through the t_weixin table when m_Connection is set;
' UploadMedia and both DownloadMedia overloads call it first. Inside a message: lookup, the
' thread-static Cur_MessageID and Cur_MediaID let the media branches either reuse a cached media
' id or write a newly uploaded one back to the row. SetContent fills [userid] and [para]
' placeholders in text fields.
Imports Easy.Win
Imports Newtonsoft.Json
''' <summary>
''' All fields are module-level, so every caller in the process shares the token and its timing.
''' The current message and media ids are kept per thread.
''' </summary>
Module ModWeiXin
    Public m_Token As String
    ''' <summary>
    ''' Sent as corpid when a token is requested, and also used as the key of the t_weixin row that
    ''' caches the token.
    ''' </summary>
    Public m_AppId As String
    Public m_AppSecret As String
    ''' <summary>
    ''' Cached token. In the = tests below, VB treats Nothing and "" alike, so a token that was
    ''' never set counts as empty.
    ''' </summary>
    Public AccessToken As String
    ''' <summary>
    ''' Lifetime in seconds of AccessToken, as returned by the token request or read from t_weixin.
    ''' </summary>
    Public ExpiresIn As Integer
    ''' <summary>
    ''' Moment the token was fetched. A Date starts at 1/1/0001, so Year &lt;= 1 means it was never
    ''' set.
    ''' </summary>
    Public AccessToken_Time As Date
    ''' <summary>
    ''' May be Nothing, in which case the token lives only in memory. The message lookup, fc and sp
    ''' paths use it without a check.
    ''' </summary>
    Public m_Connection As EasyDBConnection
    Public SenderAgent As String
    ''' <summary>
    ''' Set only by the message branch of BuildSendMsg and BuildRespMsg. A message id here means
    ''' media uploaded by the nested call is written back to that row. A media id here is reused
    ''' instead of uploading. Both are reset to "" once the nested call returns.
    ''' </summary>
    <ThreadStatic()> Public Cur_MessageID As String
    <ThreadStatic()> Public Cur_MediaID As String
    Public DirectSend As Boolean = False
    ''' <summary>
    ''' Counts seconds from the Unix epoch converted to local time. The Double TotalSeconds is
    ''' rounded when converted to Integer, and a span beyond Integer's range throws
    ''' OverflowException. For example, a time 90 seconds after that local start gives 90.
    ''' </summary>
    Public Function ConvertDateTimeInt(ByVal time As DateTime) As Integer
        Dim startTime As DateTime = TimeZone.CurrentTimeZone.ToLocalTime(New DateTime(1970, 1, 1))
        Return (time - startTime).TotalSeconds
    End Function
    ''' <summary>
    ''' Adds seconds to the same local start as ConvertDateTimeInt, so it gives back that
    ''' function's input.
    ''' </summary>
    Public Function ConvertIntDateTime(ByVal unixtime As Integer) As DateTime
        Dim StartTime As DateTime = TimeZone.CurrentTimeZone.ToLocalTime(New DateTime(1970, 1, 1))
        Return StartTime.AddSeconds(unixtime)
    End Function

    ''' <summary>
    ''' Makes AccessToken usable for the next request by trying memory, then the t_weixin row, then
    ''' the token service. A token counts as valid until 10 seconds before AccessToken_Time plus
    ''' ExpiresIn: with ExpiresIn 7200 and a fetch at 10:00:00, it is renewed from 11:59:50 on.
    ''' Callers read the module field afterwards; there is no return value.
    ''' </summary>
    Public Sub GetAccessToken()
        ' With a connection and no token in memory yet, go straight to the database row. Otherwise
        ' the database is skipped when there is no connection, the fetch time was never set, or
        ' the memory token is still valid. Only an expired memory token with a connection falls
        ' through to re-read the row, which another user of the table may have refreshed.
        If Not (AccessToken = "" AndAlso Not m_Connection Is Nothing) Then
            If m_Connection Is Nothing OrElse AccessToken_Time.Year <= 1 OrElse AccessToken_Time.AddSeconds(ExpiresIn - 10) > Now Then
                GoTo GoOnGet
            End If
        End If
        ' The row may itself hold an empty or expired token; the check after GoOnGet then decides
        ' whether to request a new one.
        AccessToken = m_Connection.GetSingleValue("Select isnull(FAccessToken,'') from t_weixin where FAppID='" & SQLEncode(m_AppId) & "'")
        AccessToken_Time = IsNull(m_Connection.GetSingleValue("Select FAccessToken_Time from t_weixin where FAppID='" & SQLEncode(m_AppId) & "'"), Nothing, "", False)
        ExpiresIn = m_Connection.GetSingleValue("Select isnull(FExpiresIn,0) from t_weixin where FAppID='" & SQLEncode(m_AppId) & "'")
GoOnGet:
        ' Reached with either a memory token or a database token. An empty token, or one inside
        ' the last 10 seconds of its life, triggers a request to the token endpoint.
        If AccessToken = "" OrElse AccessToken_Time.AddSeconds(ExpiresIn - 10) <= Now Then
            Dim strUrl As String = "https://qyapi.weixin.qq.com/cgi-bin/gettoken?corpid=" & m_AppId & "&corpsecret=" & m_AppSecret
            Dim getHttpWebRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(strUrl)
            getHttpWebRequest.Method = "get"
            Dim getHttpWebResponse As System.Net.HttpWebResponse = getHttpWebRequest.GetResponse()
            Dim getStreamReader As New System.IO.StreamReader(getHttpWebResponse.GetResponseStream(), System.Text.Encoding.Default)
            Dim strResult As String = getStreamReader.ReadToEnd()
            getStreamReader.Close()
            getStreamReader = Nothing
            ' Parsing goes by position, not by key. It takes the first comma-separated piece of
            ' the reply, then that piece's second colon-separated part, then Substring(1, Length -
            ' 2) drops the surrounding quotes, so a piece "k":"abc" yields abc. The result depends
            ' on the reply keeping the token in its first field and the lifetime in its second. A
            ' part shorter than two characters throws.
            AccessToken = GetSubString(GetSubString(strResult, ",", 1), ":", 2)
            AccessToken = AccessToken.Substring(1, AccessToken.Length - 2)
            AccessToken_Time = Now
            ' Val reads the leading number, so "7200}" gives 7200, and it gives 0 when there is no
            ' number. A lifetime of 0 makes the token count as expired on the next call.
            ExpiresIn = Val(GetSubString(GetSubString(strResult, ",", 2), ":", 2))
            If Not m_Connection Is Nothing Then
                ' Writes the new token back so other users of the same t_weixin row can skip the
                ' request. The time is stored as yyyy-MM-dd HH:mm:ss text.
                m_Connection.Execute("Update t_weixin set FAccessToken='" & SQLEncode(AccessToken) & "',FAccessToken_Time='" & Format(AccessToken_Time, "yyyy-MM-dd HH:mm:ss") & "',FExpiresIn=" & ExpiresIn & " Where FAppID='" & SQLEncode(m_AppId) & "'")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uploads a local file, or a file fetched from an http or https URL, as the given media type.
    ''' It returns the service's media_id, or Nothing when the reply carries none. Callers test the
    ''' result with &lt;&gt; "", which VB evaluates as false for Nothing.
    ''' </summary>
    Public Function UploadMedia(ByVal FileName As String, ByVal Type As String) As String
        GetAccessToken()
        Dim WC As New System.Net.WebClient
        Dim bytRet() As Byte
        Dim strRef As String
        Dim strReturn, MediaID As String
        Dim TmpFile As String = ""
        ' The scheme test is case-insensitive; anything else is treated as a local path.
        If Left(FileName, 7).ToLower = "http://" OrElse Left(FileName, 8).ToLower = "https://" Then
            If System.Web.HttpContext.Current Is Nothing Then
                ' A remote file lands in a GUID-named .jpg whatever its real type. The file goes
                ' in the current directory, or in the folder of the current web request when
                ' running under ASP.NET.
                TmpFile = System.Environment.CurrentDirectory & "\" & Guid.NewGuid.ToString & ".jpg"
            Else
                TmpFile = System.Web.HttpContext.Current.Server.MapPath(".") & "\" & Guid.NewGuid.ToString & ".jpg"
            End If
            Try
                WC.DownloadFile(FileName, TmpFile)
            Catch ex As Exception
                WC.Dispose()
                IO.File.Delete(TmpFile)
                Throw New Exception("上传的远程媒体文件" & FileName & "不存在！")
            End Try
            FileName = TmpFile
        Else
            If Not IO.File.Exists(FileName) Then Throw New Exception("上传的本地媒体文件" & FileName & "不存在！")
        End If
        strRef = "https://qyapi.weixin.qq.com/cgi-bin/media/upload?access_token=" & AccessToken & "&type=" & Type
        ' The temp copy is deleted whether or not the upload and parse succeed. A reply that is
        ' not JSON makes JObject.Parse throw after that cleanup.
        Try
            bytRet = WC.UploadFile(strRef, FileName)
            strReturn = System.Text.Encoding.Default.GetString(bytRet)
            ' The media id is read from the reply; an error reply has none, which gives Nothing.
            MediaID = Linq.JObject.Parse(strReturn).Value(Of String)("media_id")
        Finally
            WC.Dispose()
            WC = Nothing
            If TmpFile <> "" Then
                IO.File.Delete(TmpFile)
            End If
        End Try
        UploadMedia = MediaID
    End Function
    ''' <summary>
    ''' Saves the media item straight to SaveFileName. The overload below fetches the same URL into
    ''' memory instead.
    ''' </summary>
    Public Sub DownloadMedia(ByVal MediaID As String, ByVal SaveFileName As String)
        GetAccessToken()
        Dim strUrl As String = "https://qyapi.weixin.qq.com/cgi-bin/media/get?access_token=" & AccessToken & "&media_id=" & MediaID
        Dim WC As New System.Net.WebClient
        WC.DownloadFile(strUrl, SaveFileName)
        WC.Dispose()
        WC = Nothing
    End Sub
    Public Function DownloadMedia(ByVal MediaID As String) As Byte()
        GetAccessToken()
        Dim strUrl As String = "https://qyapi.weixin.qq.com/cgi-bin/media/get?access_token=" & AccessToken & "&media_id=" & MediaID
        Dim WC As New System.Net.WebClient
        Dim ret As Byte()
        ret = WC.DownloadData(strUrl)
        WC.Dispose()
        WC = Nothing
        Return ret
    End Function
    ''' <summary>
    ''' Turns a type:payload string into an outgoing message, for example text:text:Hello [userid],
    ''' image:&lt;path or URL&gt;, or message:&lt;FMsgID&gt; for a stored definition. It returns
    ''' Nothing for an unknown type, a missing row, or a media message with no file or no uploaded
    ''' id. A string with no colon throws, since IndexOf gives -1 and Substring(0, -1) is out of
    ''' range.
    ''' </summary>
    Public Function BuildSendMsg(ByVal SendMsg As String, ByVal UserID As String, ByVal Para As String) As SendBaseMessage
        Dim ret As SendBaseMessage = Nothing
        Dim pos As Integer = SendMsg.IndexOf(":")
        Dim MsgType As String = SendMsg.Substring(0, pos)
        Select Case MsgType
            Case "message"
                ' FMsgContent is itself a type:payload string, handled by the recursive call
                ' below. The branches here only decide whether its media may come from the row.
                Dim dr As DataRow = m_Connection.GetSingleRow("Select FMsgID,FMediaID,FMsgContent,FUploadDate from t_weixin_messages where FMsgID='" & SQLEncode(SendMsg.Substring(pos + 1)) & "'")
                If dr IsNot Nothing Then
                    ' An undated row with a media id reuses that id with no time limit. An undated
                    ' row with no media id records the id uploaded next.
                    If IsDBNull(dr("FUploadDate")) Then
                        If dr("FMediaID") = "" Then
                            Cur_MessageID = dr("FMsgID")
                            Cur_MediaID = ""
                        Else
                            Cur_MessageID = ""
                            Cur_MediaID = dr("FMediaID")
                        End If
                    Else
                        ' A dated media id is reused for 259200 seconds (72 hours) after
                        ' FUploadDate. After that, or with no id, the message id is set so the
                        ' fresh upload replaces FMediaID and FUploadDate.
                        If dr("FMediaID") <> "" AndAlso DateDiff(DateInterval.Second, dr("FUploadDate"), Now) < 259200 Then
                            Cur_MessageID = ""
                            Cur_MediaID = dr("FMediaID")
                        Else
                            Cur_MessageID = dr("FMsgID")
                            Cur_MediaID = ""
                        End If
                    End If
                    ' Any failure while building the stored content becomes a plain text message
                    ' carrying the error text, built without user id or parameter.
                    Try
                        ret = BuildSendMsg(dr("FMsgContent"), UserID, Para)
                    Catch ex As Exception
                        ret = BuildSendMsg("text:text:" & ex.Message, "", "")
                    End Try
                    ' Cleared so that later calls on this thread neither reuse nor overwrite this
                    ' row's media.
                    Cur_MessageID = ""
                    Cur_MediaID = ""
                End If
            Case "text"
                ret = New SendTextMessage
                ' The payload has a second type:value level: text, fc or sp. Any other subtype
                ' returns a text message with no content set.
                SendMsg = SendMsg.Substring(pos + 1)
                pos = SendMsg.IndexOf(":")
                MsgType = SendMsg.Substring(0, pos)
                Select Case MsgType
                    Case "text"
                        CType(ret, SendTextMessage).text.content = SetContent(SendMsg.Substring(pos + 1), UserID, Para)
                    Case "fc"
                        ' Runs Select fn('UserID','Para'). A name with no dot gets the dbo schema,
                        ' so text:fc:GetGreeting calls dbo.GetGreeting. Any error text becomes the
                        ' content.
                        Dim FcName As String = SendMsg.Substring(pos + 1)
                        If FcName.IndexOf(".") = -1 Then
                            FcName = "dbo." & FcName
                        End If
                        Dim Content As String = ""
                        Try
                            Content = m_Connection.GetSingleValue("Select " & FcName & "('" & SQLEncode(UserID) & "','" & SQLEncode(Para) & "')")
                        Catch ex As Exception
                            Content = ex.Message
                        End Try
                        CType(ret, SendTextMessage).text.content = Content
                    Case "sp"
                        Dim SPName As String = SendMsg.Substring(pos + 1)
                        Try
                            ' DeriveParameters asks the server for the procedure's parameter list.
                            ' Only Input and InputOutput parameters are filled, which leaves out
                            ' the return value.
                            Dim cmd As System.Data.SqlClient.SqlCommand = m_Connection.NewCommand(SPName)
                            cmd.Connection = m_Connection.Connection
                            cmd.CommandType = CommandType.StoredProcedure
                            System.Data.SqlClient.SqlCommandBuilder.DeriveParameters(cmd)
                            Dim i As Integer = 0
                            For j As Integer = 0 To cmd.Parameters.Count - 1
                                If cmd.Parameters(j).Direction = ParameterDirection.Input Or cmd.Parameters(j).Direction = ParameterDirection.InputOutput Then
                                    ' The first input parameter gets UserID and every later one
                                    ' gets Para. For example, with @RETURN_VALUE, @a in, @b out,
                                    ' @c in and @d in, that gives @a = UserID, @c = Para and @d =
                                    ' Para.
                                    If i = 0 Then
                                        cmd.Parameters(j).Value = UserID
                                    Else
                                        cmd.Parameters(j).Value = Para
                                    End If
                                    i += 1
                                End If
                            Next
                            Dim dt As New DataTable
                            Dim da As System.Data.SqlClient.SqlDataAdapter = m_Connection.NewDataAdapter(cmd)
                            cmd.CommandTimeout = 600
                            da.Fill(dt)
                            ' Only the first column of the first row is used; with no rows the
                            ' content stays unset.
                            If dt.Rows.Count > 0 Then
                                CType(ret, SendTextMessage).text.content = dt.Rows(0).Item(0)
                            End If
                            cmd.Dispose()
                            cmd = Nothing
                            da.Dispose()
                            da = Nothing
                            dt.Dispose()
                            dt = Nothing
                        Catch ex As Exception
                            CType(ret, SendTextMessage).text.content = ex.Message
                        End Try
                End Select
            Case "image"
                Dim MediaID As String
                ' Cur_MediaID is non-empty only inside a message: lookup whose row may reuse its
                ' media. Otherwise the path or URL after the colon is uploaded.
                If Cur_MediaID = "" Then
                    MediaID = UploadMedia(SendMsg.Substring(pos + 1), "image")
                    ' Recording the id needs both a message row being built and a non-empty
                    ' uploaded id.
                    If Cur_MessageID <> "" AndAlso MediaID <> "" Then
                        m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(MediaID) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                    End If
                Else
                    MediaID = Cur_MediaID
                End If
                ' No media id means no message, so the method returns Nothing.
                If MediaID <> "" Then
                    ret = New SendImageMessage
                    CType(ret, SendImageMessage).image.media_id = MediaID
                End If
            Case "news"
                SendMsg = SendMsg.Substring(pos + 1)
                ' Articles are separated by Tab-space-Tab and their fields by Tab, in the order
                ' title, description, picture URL, link; every field takes placeholders. For
                ' example, T1<Tab>D1<Tab>P1<Tab>U1<Tab> <Tab>T2<Tab>D2<Tab>P2<Tab>U2 gives two
                ' articles. An article with fewer than four fields throws
                ' IndexOutOfRangeException.
                Dim Len As Integer = GetSubStringN(SendMsg, vbTab & " " & vbTab)
                Dim article(Len - 1) As News
                Dim aName As String
                For i As Integer = 1 To Len
                    aName = GetSubString(SendMsg, vbTab & " " & vbTab, CShort(i))
                    Dim sa() As String = Split(aName, vbTab)
                    article(i - 1) = New News
                    With article(i - 1)
                        .title = SetContent(sa(0), UserID, Para) '标题
                        .description = SetContent(sa(1), UserID, Para) '描述
                        .picurl = SetContent(sa(2), UserID, Para) '封面小图地址
                        .url = SetContent(sa(3), UserID, Para) '点击后跳转地址
                    End With
                Next
                ret = New SendNewsMessage
                CType(ret, SendNewsMessage).news.articles = article
            Case "voice"
                Dim FileName As String = SendMsg.Substring(pos + 1)
                ' Unlike image, this branch needs an existing local path, so a URL makes
                ' File.Exists false and the result Nothing. The video and file branches follow the
                ' same rule.
                If FileName <> "" AndAlso IO.File.Exists(FileName) Then
                    Dim MediaID As String
                    If Cur_MediaID = "" Then
                        MediaID = UploadMedia(FileName, "voice")
                        If Cur_MessageID <> "" AndAlso MediaID <> "" Then
                            m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(MediaID) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                        End If
                    Else
                        MediaID = Cur_MediaID
                    End If
                    If MediaID <> "" Then
                        ret = New SendVoiceMessage
                        CType(ret, SendVoiceMessage).voice.media_id = MediaID
                    End If
                End If
            Case "video"
                SendMsg = SendMsg.Substring(pos + 1)
                ' Video fields are Tab-separated as title, description, file path. Only the third
                ' field is checked and uploaded; the first two take placeholders.
                Dim FileName As String = GetSubString(SendMsg, vbTab, 3)
                If FileName <> "" AndAlso IO.File.Exists(FileName) Then
                    Dim MediaID As String
                    If Cur_MediaID = "" Then
                        MediaID = UploadMedia(FileName, "video")
                        If Cur_MessageID <> "" AndAlso MediaID <> "" Then
                            m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(MediaID) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                        End If
                    Else
                        MediaID = Cur_MediaID
                    End If
                    If MediaID <> "" Then
                        ret = New SendVideoMessage
                        With CType(ret, SendVideoMessage)
                            .video.media_id = MediaID
                            .video.title = SetContent(GetSubString(SendMsg, vbTab, 1), UserID, Para)
                            .video.description = SetContent(GetSubString(SendMsg, vbTab, 2), UserID, Para)
                        End With
                    End If
                End If
            Case "file"
                Dim FileName As String = SendMsg.Substring(pos + 1)
                If FileName <> "" AndAlso IO.File.Exists(FileName) Then
                    Dim MediaID As String = ""
                    If Cur_MediaID = "" Then
                        MediaID = UploadMedia(FileName, "file")
                        If Cur_MessageID <> "" AndAlso MediaID <> "" Then
                            m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(MediaID) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                        End If
                    Else
                        MediaID = Cur_MediaID
                    End If
                    If MediaID <> "" Then
                        ret = New SendFileMessage
                        CType(ret, SendFileMessage).file.media_id = MediaID
                    End If
                End If
            Case "mpnews"
                ret = New SendMpNewsMessage
                SendMsg = SendMsg.Substring(pos + 1)
                ' Each article has seven Tab-separated fields: title, cover image path or URL,
                ' show_cover_pic, digest, author, source link, content. Only the title and source
                ' link take placeholders.
                Dim Len As Integer = GetSubStringN(SendMsg, vbTab & " " & vbTab)
                Dim article(Len - 1) As mpNews
                Dim aName As String
                For i As Integer = 1 To Len
                    aName = GetSubString(SendMsg, vbTab & " " & vbTab, CShort(i))
                    Dim sa() As String = Split(aName, vbTab)
                    article(i - 1) = New mpNews
                    With article(i - 1)
                        .title = SetContent(sa(0), UserID, Para) '标题
                        Dim thumb_media_id As String = ""
                        ' A message row holds one media id: the first article's cover, which is
                        ' stored and reused. Every later article uploads its own cover each time.
                        If Cur_MediaID = "" OrElse i > 1 Then
                            thumb_media_id = UploadMedia(sa(1), "image")
                            If Cur_MessageID <> "" AndAlso thumb_media_id <> "" AndAlso i = 1 Then
                                m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(thumb_media_id) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                            End If
                        Else
                            thumb_media_id = Cur_MediaID
                        End If
                        .thumb_media_id = thumb_media_id '图文消息的封面图片素材id
                        .show_cover_pic = sa(2) '是否显示封面，0为不显示，1为显示
                        .digest = sa(3) '图文消息的描述，如果本字段为没有指定，则默认抓取正文前64个字
                        .author = sa(4) '图文消息的作者
                        .content_source_url = SetContent(sa(5), UserID, Para) '图文消息点击“阅读原文”之后的页面链接
                        .content = sa(6) '图文消息页面的内容，支持HTML标签
                    End With
                Next
                CType(ret, SendMpNewsMessage).mpnews.articles = article
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' Builds a reply message from the same type:payload strings, with the same message-row caching
    ''' as BuildSendMsg, and returns Nothing in the same cases. It has no file type, and its video
    ''' reply adds an optional thumbnail.
    ''' </summary>
    Public Function BuildRespMsg(ByVal RespMsg As String, ByVal UserID As String, ByVal Para As String) As ResponseBaseMessage
        Dim ret As ResponseBaseMessage = Nothing
        Dim pos As Integer = RespMsg.IndexOf(":")
        Dim MsgType As String = RespMsg.Substring(0, pos)
        Select Case MsgType
            Case "message"
                ' The same reuse rules apply as in BuildSendMsg: 259200 seconds from FUploadDate,
                ' and no limit for an undated id.
                Dim dr As DataRow = m_Connection.GetSingleRow("Select FMsgID,FMediaID,FMsgContent,FUploadDate from t_weixin_messages where FMsgID='" & SQLEncode(RespMsg.Substring(pos + 1)) & "'")
                If dr IsNot Nothing Then
                    If IsDBNull(dr("FUploadDate")) Then
                        If dr("FMediaID") = "" Then
                            Cur_MessageID = dr("FMsgID")
                            Cur_MediaID = ""
                        Else
                            Cur_MessageID = ""
                            Cur_MediaID = dr("FMediaID")
                        End If
                    Else
                        If dr("FMediaID") <> "" AndAlso DateDiff(DateInterval.Second, dr("FUploadDate"), Now) < 259200 Then
                            Cur_MessageID = ""
                            Cur_MediaID = dr("FMediaID")
                        Else
                            Cur_MessageID = dr("FMsgID")
                            Cur_MediaID = ""
                        End If
                    End If
                    Try
                        ret = BuildRespMsg(dr("FMsgContent"), UserID, Para)
                    Catch ex As Exception
                        ret = BuildRespMsg("text:text:" & ex.Message, "", "")
                    End Try
                    Cur_MessageID = ""
                    Cur_MediaID = ""
                End If
            Case "text"
                ret = New ResponseTextMessage
                RespMsg = RespMsg.Substring(pos + 1)
                pos = RespMsg.IndexOf(":")
                MsgType = RespMsg.Substring(0, pos)
                Select Case MsgType
                    Case "text"
                        CType(ret, ResponseTextMessage).Content = SetContent(RespMsg.Substring(pos + 1), UserID, Para)
                    Case "fc"
                        Dim FcName As String = RespMsg.Substring(pos + 1)
                        If FcName.IndexOf(".") = -1 Then
                            FcName = "dbo." & FcName
                        End If
                        Dim Content As String = ""
                        Try
                            ' As on the send path, a name without a dot gets dbo and any error
                            ' text becomes the reply content.
                            Content = m_Connection.GetSingleValue("Select " & FcName & "('" & SQLEncode(UserID) & "','" & SQLEncode(Para) & "')")
                        Catch ex As Exception
                            Content = ex.Message
                        End Try
                        CType(ret, ResponseTextMessage).Content = Content
                    Case "sp"
                        Dim SPName As String = RespMsg.Substring(pos + 1)
                        Try
                            Dim cmd As System.Data.SqlClient.SqlCommand = m_Connection.NewCommand(SPName)
                            cmd.Connection = m_Connection.Connection
                            cmd.CommandType = CommandType.StoredProcedure
                            System.Data.SqlClient.SqlCommandBuilder.DeriveParameters(cmd)
                            Dim i As Integer = 0
                            For j As Integer = 0 To cmd.Parameters.Count - 1
                                ' The return value is skipped here too. The first input parameter
                                ' takes UserID and the rest take Para.
                                If cmd.Parameters(j).Direction = ParameterDirection.Input Or cmd.Parameters(j).Direction = ParameterDirection.InputOutput Then
                                    If i = 0 Then
                                        cmd.Parameters(j).Value = UserID
                                    Else
                                        cmd.Parameters(j).Value = Para
                                    End If
                                    i += 1
                                End If
                            Next
                            Dim dt As New DataTable
                            Dim da As System.Data.SqlClient.SqlDataAdapter = m_Connection.NewDataAdapter(cmd)
                            cmd.CommandTimeout = 600
                            da.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                CType(ret, ResponseTextMessage).Content = dt.Rows(0).Item(0)
                            End If
                            cmd.Dispose()
                            cmd = Nothing
                            da.Dispose()
                            da = Nothing
                            dt.Dispose()
                            dt = Nothing
                        Catch ex As Exception
                            CType(ret, ResponseTextMessage).Content = ex.Message
                        End Try
                End Select
            Case "image"
                Dim MediaID As String
                If Cur_MediaID = "" Then
                    MediaID = UploadMedia(RespMsg.Substring(pos + 1), "image")
                    If Cur_MessageID <> "" AndAlso MediaID <> "" Then
                        m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(MediaID) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                    End If
                Else
                    MediaID = Cur_MediaID
                End If
                If MediaID <> "" Then
                    ret = New ResponseImageMessage
                    CType(ret, ResponseImageMessage).MediaId = MediaID
                End If
            Case "news"
                RespMsg = RespMsg.Substring(pos + 1)
                Dim Len As Integer = GetSubStringN(RespMsg, vbTab & " " & vbTab)
                Dim article(Len - 1) As News
                Dim aName As String
                ' The loop is zero-based here, but it yields the same pieces as in BuildSendMsg
                ' because GetSubString is asked for i + 1.
                For i As Integer = 0 To Len - 1
                    aName = GetSubString(RespMsg, vbTab & " " & vbTab, i + 1)
                    Dim sa() As String = Split(aName, vbTab)
                    article(i) = New News()
                    article(i).title = SetContent(sa(0), UserID, Para) '标题
                    article(i).description = SetContent(sa(1), UserID, Para) '描述
                    article(i).picurl = SetContent(sa(2), UserID, Para) '封面小图地址
                    article(i).url = SetContent(sa(3), UserID, Para) '点击后跳转地址
                Next
                ret = New ResponseNewsMessage
                CType(ret, ResponseNewsMessage).articles = article
            Case "voice"
                Dim FileName As String = RespMsg.Substring(pos + 1)
                If FileName <> "" AndAlso IO.File.Exists(FileName) Then
                    Dim MediaID As String
                    If Cur_MediaID = "" Then
                        MediaID = UploadMedia(FileName, "voice")
                        If Cur_MessageID <> "" AndAlso MediaID <> "" Then
                            m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(MediaID) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                        End If
                    Else
                        MediaID = Cur_MediaID
                    End If
                    If MediaID <> "" Then
                        ret = New ResponseVoiceMessage
                        CType(ret, ResponseVoiceMessage).MediaId = MediaID
                    End If
                End If
            Case "video"
                RespMsg = RespMsg.Substring(pos + 1)
                Dim FileName As String = GetSubString(RespMsg, vbTab, 3)
                If FileName <> "" AndAlso IO.File.Exists(FileName) Then
                    Dim MediaID As String
                    If Cur_MediaID = "" Then
                        MediaID = UploadMedia(FileName, "video")
                        If Cur_MessageID <> "" AndAlso MediaID <> "" Then
                            m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(MediaID) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                        End If
                    Else
                        MediaID = Cur_MediaID
                    End If
                    If MediaID <> "" Then
                        ret = New ResponseVideoMessage
                        With CType(ret, ResponseVideoMessage)
                            .MediaId = MediaID
                            .Title = SetContent(GetSubString(RespMsg, vbTab, 1), UserID, Para)
                            .Description = SetContent(GetSubString(RespMsg, vbTab, 2), UserID, Para)
                            ' The optional fourth field is a thumbnail path. It is uploaded as
                            ' thumb on every call and never cached, since the row keeps only the
                            ' video's id.
                            FileName = GetSubString(RespMsg, vbTab, 4)
                            If FileName <> "" AndAlso IO.File.Exists(FileName) Then
                                .ThumbMediaId = UploadMedia(FileName, "thumb")
                            End If
                        End With
                    End If
                End If
            Case "mpnews"
                ret = New ResponseMpNewsMessage
                RespMsg = RespMsg.Substring(pos + 1)
                Dim Len As Integer = GetSubStringN(RespMsg, vbTab & " " & vbTab)
                Dim article(Len - 1) As mpNews
                Dim aName As String
                For i As Integer = 1 To Len
                    aName = GetSubString(RespMsg, vbTab & " " & vbTab, CShort(i))
                    Dim sa() As String = Split(aName, vbTab)
                    article(i - 1) = New mpNews
                    With article(i - 1)
                        .title = SetContent(sa(0), UserID, Para) '标题
                        Dim thumb_media_id As String = ""
                        ' Same cover rule as in BuildSendMsg: only the first article may reuse or
                        ' record the row's media id.
                        If Cur_MediaID = "" OrElse i > 1 Then
                            thumb_media_id = UploadMedia(sa(1), "image")
                            If Cur_MessageID <> "" AndAlso thumb_media_id <> "" AndAlso i = 1 Then
                                m_Connection.Execute("Update t_weixin_messages set FMediaID='" & SQLEncode(thumb_media_id) & "',FUploadDate=getdate() where FMsgID='" & SQLEncode(Cur_MessageID) & "'")
                            End If
                        Else
                            thumb_media_id = Cur_MediaID
                        End If
                        .thumb_media_id = thumb_media_id  '图文消息的封面图片素材id
                        .show_cover_pic = sa(2)  '是否显示封面，0为不显示，1为显示
                        .digest = sa(3)  '图文消息的描述，如果本字段为没有指定，则默认抓取正文前64个字
                        .author = sa(4)  '图文消息的作者
                        .content_source_url = SetContent(sa(5), UserID, Para) '图文消息点击“阅读原文”之后的页面链接
                        .content = sa(6) '图文消息页面的内容，支持HTML标签
                    End With
                Next
                CType(ret, ResponseMpNewsMessage).mpnews.articles = article
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' Replaces [userid] and [para], in any letter case, with UserID and Para, and removes any
    ''' other bracketed token, [] included. Scanning stops at a [ that has no later ]. The search
    ''' resumes after the inserted text, so brackets inside UserID or Para are left as they are. For
    ''' example, "Hi [UserID], [x]!" with UserID bob becomes "Hi bob, [x]!". The search from index 6
    ''' then finds [x] and gives "Hi bob, !".
    ''' </summary>
    Private Function SetContent(ByVal Content As String, ByVal UserID As String, ByVal Para As String) As String
        Dim pos1 As Integer = Content.IndexOf("[")
        Dim pos2 As Integer
        Dim s As String
        Dim r As String
        While pos1 >= 0
            pos2 = Content.IndexOf("]", pos1 + 1)
            r = ""
            If pos2 > pos1 Then
                s = Content.Substring(pos1 + 1, pos2 - pos1 - 1)
                Select Case Microsoft.VisualBasic.LCase(s)
                    Case "userid"
                        r = UserID
                    Case "para"
                        r = Para
                End Select
                Content = Content.Substring(0, pos1) & r & Content.Substring(pos2 + 1)
            Else
                Exit While
            End If
            pos1 = Content.IndexOf("[", pos1 + Len(r))
        End While
        Return Content
    End Function
End Module

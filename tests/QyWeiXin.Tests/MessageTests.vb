Imports System.IO
Imports System.Threading.Tasks
Imports Easy.QyWeiXin
Imports Newtonsoft.Json.Linq
Imports Xunit

''' <summary>BuildSendMsg templates and SendMessage against the stand-in server.</summary>
Public Class MessageTests

    ''' <summary>
    ''' Writes Text to a fixed name in the temp folder, replacing any earlier file of that name, and
    ''' returns the full path so that a template can refer to it.
    ''' </summary>
    Private Shared Function TempFile(ByVal Name As String, ByVal Text As String) As String
        Dim p As String = Path.Combine(Path.GetTempPath(), Name)
        File.WriteAllText(p, Text)
        Return p
    End Function

    Private Shared Function Send(ByVal u As Util, ByVal m As SendBaseMessage, ByVal Corp As WeiXinServer.Corp) As JObject
        m.touser = "zhangsan"
        m.agentid = "5"
        u.SendMessage(m)
        Return JObject.Parse(Corp.Messages.Last())
    End Function

    <Fact>
    Public Sub Templates_BuildAndSendDirect()
        Dim Corp = Server.AddCorp("wxMsg", "sMsg")
        Dim u = NewUtil("wxMsg", "sMsg")
        ' A template reads type:kind:content. [UserID] takes the second argument and [para] the
        ' third, names are matched without regard to case, and the unknown [x] is dropped, so the
        ' content comes out as zhangsan, the parameter and the fixed text.
        Dim j = Send(u, u.BuildSendMsg("text:text:[UserID]您好，[para]月工资已发放[x]。", "zhangsan", "2026-11"), Corp)
        Assert.Equal("text", CStr(j("msgtype")))
        Assert.Equal("zhangsan您好，2026-11月工资已发放。", CStr(j("text")("content")))

        ' News fields are separated by tabs, four to an article (title, description, picture,
        ' link). A field holding a single space ends one article and starts the next, and empty
        ' fields stay empty, so these nine fields give two articles.
        j = Send(u, u.BuildSendMsg("news:工资单[para]" & vbTab & "致[userid]" & vbTab & "http://127.0.0.1/a.jpg" & vbTab & "http://127.0.0.1/pay?u=[userid]" &
                                   vbTab & " " & vbTab & "考勤" & vbTab & "" & vbTab & "" & vbTab & "http://127.0.0.1/kq", "zhangsan", "11月"), Corp)
        Dim a = j("news")("articles")
        Assert.Equal(2, a.Count)
        Assert.Equal("工资单11月", CStr(a(0)("title")))
        Assert.Equal("致zhangsan", CStr(a(0)("description")))
        Assert.Equal("http://127.0.0.1/pay?u=zhangsan", CStr(a(0)("url")))
        Assert.Equal("http://127.0.0.1/kq", CStr(a(1)("url")))

        ' For image: the rest is a local path. The file is uploaded as media and the message
        ' carries the returned media id, which the server maps back to the uploaded bytes.
        Dim Img As String = TempFile("wx_img.jpg", "JPEG-DATA")
        j = Send(u, u.BuildSendMsg("image:" & Img, "zhangsan", ""), Corp)
        Assert.Equal("JPEG-DATA", Text.Encoding.UTF8.GetString(Corp.Media(CStr(j("image")("media_id")))))

        Dim Doc As String = TempFile("wx_doc.txt", "工资条")
        j = Send(u, u.BuildSendMsg("file:" & Doc, "zhangsan", ""), Corp)
        Assert.Equal("工资条", Text.Encoding.UTF8.GetString(Corp.Media(CStr(j("file")("media_id")))))

        ' For mpnews the second field is a cover path that is uploaded and becomes thumb_media_id.
        ' The sixth and seventh fields become content_source_url and content, and placeholders are
        ' filled in the title and the link.
        j = Send(u, u.BuildSendMsg("mpnews:通知[para]" & vbTab & Img & vbTab & "1" & vbTab & "摘要" & vbTab & "人事部" & vbTab & "http://127.0.0.1/n?u=[userid]" & vbTab & "<p>正文</p>", "zhangsan", "A"), Corp)
        Dim mp = j("mpnews")("articles")(0)
        Assert.Equal("通知A", CStr(mp("title")))
        Assert.Equal("JPEG-DATA", Text.Encoding.UTF8.GetString(Corp.Media(CStr(mp("thumb_media_id")))))
        Assert.Equal("http://127.0.0.1/n?u=zhangsan", CStr(mp("content_source_url")))
        Assert.Equal("<p>正文</p>", CStr(mp("content")))
    End Sub

    <Fact>
    Public Sub Message_FromTableWithMediaReuse()
        Dim Corp = Server.AddCorp("wxTab", "sTab")
        Dim u = NewUtil("wxTab", "sTab")
        Dim Img As String = TempFile("wx_logo.jpg", "LOGO")
        ' Three stored rows: a text template, an image of an existing file, and an image whose
        ' file does not exist.
        For Each r In {({"pay", "text:text:[userid]的[para]工资已发放"}), ({"logo", "image:" & Img}), ({"lost", "image:" & Img & ".missing"})}
            Cnn.Execute("Insert into t_weixin_messages (FMsgID, FMsgContent) values (@p1, @p2)", r(0), r(1))
        Next
        ' message:ID reads FMsgContent of that t_weixin_messages row and builds it as though it
        ' were the template itself, placeholders included.
        Dim j = Send(u, u.BuildSendMsg("message:pay", "zhangsan", "11月"), Corp)
        Assert.Equal("zhangsan的11月工资已发放", CStr(j("text")("content")))
        ' The image is uploaded once; its media id is kept in the row and reused.
        Dim MediaID As String = CStr(Send(u, u.BuildSendMsg("message:logo", "", ""), Corp)("image")("media_id"))
        ' After the first send the row holds the media id and an upload time. The second send must
        ' return the same id, and a Media count of one shows that the file was uploaded only once.
        Dim Saved = Cnn.GetSingleRow("Select FMediaID, FUploadDate from t_weixin_messages where FMsgID=@p1", "logo")
        Assert.Equal(MediaID, CStr(Saved("FMediaID")))
        Assert.False(IsDBNull(Saved("FUploadDate")))
        Assert.Equal(MediaID, CStr(Send(u, u.BuildSendMsg("message:logo", "", ""), Corp)("image")("media_id")))
        Assert.Equal(1, Corp.Media.Count)
        ' A stored mpnews of two articles keeps each article's cover when it is sent again.
        Dim Img2 As String = TempFile("wx_logo2.jpg", "LOGO2")
        ' Two seven-field articles joined by a lone space field. It is built twice, so the second
        ' build runs with whatever the first one stored, and each article must still point at its
        ' own image.
        Cnn.Execute("Insert into t_weixin_messages (FMsgID, FMsgContent) values (@p1, @p2)", "mp",
                    "mpnews:" & String.Join(vbTab, {"甲", Img, "0", "", "", "", "一", " ", "乙", Img2, "0", "", "", "", "二"}))
        For k As Integer = 1 To 2
            Dim a = Send(u, u.BuildSendMsg("message:mp", "", ""), Corp)("mpnews")("articles")
            Assert.Equal({"LOGO", "LOGO2"}, a.Select(Function(x) Text.Encoding.UTF8.GetString(Corp.Media(CStr(x("thumb_media_id"))))).ToArray())
        Next
        ' A failing build is sent as a text with the error; an unknown message gives Nothing.
        Assert.Contains("不存在", DirectCast(u.BuildSendMsg("message:lost", "", ""), SendTextMessage).text.content)
        ' No row has the ID none.
        Assert.Null(u.BuildSendMsg("message:none", "", ""))
    End Sub

    <Fact>
    Public Sub Message_BuiltOnTwoThreadsKeepsItsOwnRow()
        Server.AddCorp("wxThr", "sThr")
        Dim u = NewUtil("wxThr", "sThr")
        Dim Host As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)   ' serves the remote image of thrA
        Host.Start()
        ' The listener accepts no connection yet, so thrA's download cannot finish until this
        ' thread answers it below.
        Cnn.Execute("Insert into t_weixin_messages (FMsgID, FMsgContent) values (@p1, @p2)", "thrA", "image:http://127.0.0.1:" & CType(Host.LocalEndpoint, Net.IPEndPoint).Port & "/a.jpg")
        Cnn.Execute("Insert into t_weixin_messages (FMsgID, FMsgContent) values (@p1, @p2)", "thrB", "text:text:乙")
        ' u is shared between this worker task and the test thread.
        Dim A = Task.Run(Function() u.BuildSendMsg("message:thrA", "", ""))
        Using c = Host.AcceptTcpClient()    ' while thrA waits for its image, thrB is built on this thread
            ' thrB is built while thrA is halfway through its build on the same Util, and it must
            ' still get its own text.
            Assert.Equal("乙", DirectCast(u.BuildSendMsg("message:thrB", "", ""), SendTextMessage).text.content)
            ' Reads and discards the HTTP request, then writes a minimal HTTP/1.0 reply with a
            ' three-byte body, which lets thrA upload its image and finish.
            c.GetStream().Read(New Byte(4095) {}, 0, 4096)
            Dim r() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Length: 3" & vbCrLf & vbCrLf & "IMG")
            c.GetStream().Write(r, 0, r.Length)
        End Using
        Host.Stop()
        ' The media id returned to thrA must be the one saved in thrA's row, so the concurrent
        ' build of thrB did not move the save onto another row.
        Assert.Equal(DirectCast(A.Result, SendImageMessage).image.media_id, CStr(Cnn.GetSingleValue("Select FMediaID from t_weixin_messages where FMsgID=@p1", "thrA")))
    End Sub

    <Fact>
    Public Sub SendMessage_ThroughRelayOfFSenderAgent()
        Dim Corp = Server.AddCorp("wxRelay", "sRe")
        NewUtil("wxRelay", "sRe")
        ' The first NewUtil only creates the row. The relay address is written afterwards, so the
        ' Util that sends is made only after the update.
        Cnn.Execute("Update t_weixin set FSenderAgent=@p1 where FAppID=@p2", Server.BaseAddress & "/relay", "wxRelay")
        Dim u = NewUtil("wxRelay", "sRe")
        Dim m = u.BuildSendMsg("text:text:经中转", "", "")
        m.touser = "zhangsan"
        m.agentid = "5"
        ' With a relay set and DirectSend False, the message reaches the relay and not the send
        ' endpoint.
        u.SendMessage(m)
        Assert.Equal("经中转", CStr(JObject.Parse(Corp.Relayed.Single())("text")("content")))
        Assert.Empty(Corp.Messages)
        ' DirectSend True goes around the relay, so Relayed still holds only the first message.
        u.DirectSend = True
        Dim j = Send(u, u.BuildSendMsg("text:text:直接", "", ""), Corp)
        Assert.Equal("直接", CStr(j("text")("content")))
        Assert.Single(Corp.Relayed)
    End Sub

    <Fact>
    Public Sub Template_StoredProcedureTextPerReceiver_UnknownProcedureGivesTheError()
        Dim Corp = Server.AddCorp("wxSp", "sSp")
        Dim u = NewUtil("wxSp", "sSp")
        Cnn.Execute("CREATE TABLE t_sp_emp (FUserID varchar(50), FName nvarchar(50))")
        Cnn.Execute("Insert into t_sp_emp values ('zhangsan', '张三'); Insert into t_sp_emp values ('lisi', '李四')")
        ' The procedure takes the receiver and the parameter and selects one value. text:sp:name
        ' calls it once for each build, and that value becomes the content.
        Cnn.Execute("CREATE PROCEDURE dbo.wx_pay @UserID varchar(50), @Para varchar(50) AS SELECT FName + '，' + @Para + '工资已发放' FROM t_sp_emp WHERE FUserID = @UserID")
        For Each User As String In {"zhangsan", "lisi"}
            Dim m = u.BuildSendMsg("text:sp:wx_pay", User, "11月")
            m.touser = User
            m.agentid = "5"
            u.SendMessage(m)
        Next
        ' Each receiver gets the name from its own employee row, in the order of sending.
        Assert.Equal({"zhangsan 张三，11月工资已发放", "lisi 李四，11月工资已发放"}, Corp.Messages.Select(Function(x) CStr(JObject.Parse(x)("touser")) & " " & CStr(JObject.Parse(x)("text")("content"))).ToArray())
        ' An unknown procedure does not throw: the SQL Server error text is built into a text
        ' message instead.
        Assert.Contains("找不到存储过程 'no_such'", DirectCast(u.BuildSendMsg("text:sp:no_such", "zhangsan", ""), SendTextMessage).text.content)
    End Sub

    <Fact>
    Public Sub Templates_UnknownTypeLoneBracketNoColon()
        Server.AddCorp("wxTpl", "sT")
        Dim u = NewUtil("wxTpl", "sT")
        ' An unknown type builds Nothing rather than throwing.
        Assert.Null(u.BuildSendMsg("sms:hello", "u", ""))
        ' Running on a task lets a hang fail the test after five seconds instead of blocking the
        ' whole run.
        Dim t = Task.Run(Function() u.BuildSendMsg("text:text:a [userid] b [x", "u1", ""))
        Assert.True(t.Wait(5000), "SetContent hangs on a lone [")
        ' [userid] is still replaced, and the [ with no closing ] stays as plain text.
        Assert.Equal("a u1 b [x", DirectCast(t.Result, SendTextMessage).text.content)
        ' A template with no colon at all throws.
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() u.BuildSendMsg("hello", "u", ""))
    End Sub

    <Fact>
    Public Sub SendMessage_ErrcodeThrowsErrmsg()
        Dim Corp = Server.AddCorp("wxErr", "sE")
        Dim u = NewUtil("wxErr", "sE")
        ' A media id the server never issued makes it answer with a nonzero errcode.
        Dim m As New SendImageMessage
        m.image.media_id = "no-such-media"
        Dim ex = Assert.Throws(Of Exception)(Sub() Send(u, m, Corp))
        ' The exception is a plain Exception whose message is the server's errmsg, and no message
        ' is recorded.
        Assert.Equal("invalid media_id", ex.Message)
        Assert.Empty(Corp.Messages)
        Corp.Busy = True    ' a negative errcode is a failure too
        ex = Assert.Throws(Of Exception)(Sub() Send(u, u.BuildSendMsg("text:text:忙", "", ""), Corp))
        Assert.Equal("system busy", ex.Message)
    End Sub
End Class

Imports System.Security.Cryptography
Imports System.Text
Imports Easy.QyWeiXin
Imports Xunit

''' <summary>Token fetch, caching in t_weixin/t_weixin_agent and expiry; JS-SDK signature.</summary>
Public Class TokenTests

    ''' <summary>
    ''' Reads every column of the row of Table for CorpID; each table holds one row per corp in
    ''' these tests.
    ''' </summary>
    Private Shared Function Row(ByVal Table As String, ByVal CorpID As String) As DataRow
        Return Cnn.GetSingleRow("Select * from " & Table & " where FAppID=@p1", CorpID)
    End Function

    <Fact>
    Public Sub Token_FetchedCachedReusedUntilExpired()
        ' The third argument is the secret the server accepts for agent 5, which is used at the
        ' end of this test.
        Dim Corp = Server.AddCorp("wxTok", "sTok", "sAgent5")
        ' The first fetch stores the token in the corp's row together with its lifetime and the
        ' local time it was fetched.
        Dim T1 As String = NewUtil("wxTok", "sTok").GetAccessToken()
        Assert.NotEqual("", T1)
        Assert.Equal(T1, CStr(Row("t_weixin", "wxTok")("FAccessToken")))
        Assert.Equal(7200, CInt(Row("t_weixin", "wxTok")("FExpiresIn")))
        Assert.InRange(CDate(Row("t_weixin", "wxTok")("FAccessToken_Time")), Now.AddMinutes(-1), Now.AddMinutes(1))
        ' Another start reuses the stored token.
        Assert.Equal(T1, NewUtil("wxTok", "sTok").GetAccessToken())
        ' TokenRequests counts fetches on the server. A count of one means the second Util took
        ' the token from the row.
        Assert.Equal(1, Corp.TokenRequests)
        ' Stored long enough ago, it has expired: a new one is fetched and stored.
        Cnn.Execute("Update t_weixin set FAccessToken_Time=@p1 where FAppID=@p2", Now.AddSeconds(-7195), "wxTok")
        Dim T2 As String = NewUtil("wxTok", "sTok").GetAccessToken()
        Assert.NotEqual(T1, T2)
        Assert.Equal(2, Corp.TokenRequests)
        Assert.Equal(T2, CStr(Row("t_weixin", "wxTok")("FAccessToken")))
        ' An agent with its own secret, as Easy.Win.QyWeiXin makes it: its token goes to t_weixin_agent.
        Cnn.Execute("Insert into t_weixin_agent (FAppID, FAgentID, FAppSecret) values (@p1, 5, @p2)", "wxTok", "sAgent5")
        ' Made directly from the corp and the agent, with no call to NewUtil.
        Dim a As New Util("wxTok", 5)
        a.Connection = Cnn
        Dim T3 As String = a.GetAccessToken()
        Assert.NotEqual(T2, T3)
        Assert.Equal(T3, CStr(Row("t_weixin_agent", "wxTok")("FAccessToken")))
        ' The agent's token leaves the corp's own token in t_weixin unchanged.
        Assert.Equal(T2, CStr(Row("t_weixin", "wxTok")("FAccessToken")))
    End Sub

    <Fact>
    Public Sub Token_WrongSecretLeavesItEmptyAndCallsFail()
        Server.AddCorp("wxBad", "right")
        Dim u = NewUtil("wxBad", "wrong")
        ' A rejected secret gives an empty token and stores nothing, with no exception.
        Assert.Equal("", u.GetAccessToken())
        Assert.Equal("", CStr(Row("t_weixin", "wxBad")("FAccessToken")))
        Dim Shown As String = Nothing
        ' With no token, DeleteUser returns False and reports the error in a message box, whose
        ' text CloseMsgBox captures.
        Assert.False(CloseMsgBox(Function() u.DeleteUser("x"), Shown))
        Assert.Equal("access_token missing", Shown)
    End Sub

    <Fact>
    Public Sub JsSdk_SignatureFromTicket()
        Server.AddCorp("wxJs", "sJs")
        ' AgentID 8 makes NewUtil create the t_weixin_agent row in which the ticket is stored.
        Dim u = NewUtil("wxJs", "sJs", 8)
        Dim Url As String = "http://127.0.0.1/hr/pay.aspx?id=1"
        u.GetJsSdkSign(Url)
        Dim Ticket As String = CStr(Row("t_weixin_agent", "wxJs")("Fjsapi_ticket"))
        Assert.NotEqual("", Ticket)
        Assert.Equal(16, u.jsapi_noncestr.Length)
        Dim Secs As Long = DateTimeOffset.UtcNow.ToUnixTimeSeconds()    ' the timestamp is seconds since 1970 UTC
        Assert.InRange(CLng(u.jsapi_timestamp), Secs - 60, Secs + 60)
        ' The expected signature is SHA-1 over jsapi_ticket, noncestr, timestamp and url, in that
        ' order as key=value pairs joined by &, written as uppercase hex.
        Dim Hash() As Byte = SHA1.Create().ComputeHash(Encoding.UTF8.GetBytes("jsapi_ticket=" & Ticket & "&noncestr=" & u.jsapi_noncestr & "&timestamp=" & u.jsapi_timestamp & "&url=" & Url))
        Assert.Equal(String.Concat(Hash.Select(Function(b) b.ToString("X2"))), u.jsapi_signature)
    End Sub
End Class

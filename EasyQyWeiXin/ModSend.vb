Imports Easy.Win.DB
Imports Easy.Win.EasyFC
Imports Easy.QyWeiXin.ModWeiXin
Imports Easy.QyWeiXin.ModUtil
Imports System.Web.HttpUtility

Imports Newtonsoft.Json
''' <summary>
''' Turns outgoing message objects into JSON and delivers them through one shared path. Each typed
''' Send method serializes its argument and passes the text to Send, and SendMessage picks the typed
''' method from the runtime type. Send either posts to the message API with a fresh access token or,
''' when a sender agent is configured and DirectSend is off, forwards the same JSON there.
''' </summary>
Module ModSend
    Private Sub Send(ByVal json_data As String)
        ' The forwarding branch appends the app id as corpid and does not read the reply.
        If DirectSend OrElse SenderAgent = "" Then
            GetAccessToken()
            Dim rdata As String
            Dim url As String
            url = ApiBase & "/cgi-bin/message/send?access_token=" & AccessToken
            rdata = PostJsonData(url, json_data)
            Dim Result As Result
            Result = JsonConvert.DeserializeObject(rdata, GetType(Result))
            ' Any errcode other than zero throws, a negative one (system busy) as well.
            If Result.errcode <> 0 Then
                Throw New Exception(Result.errmsg)
            End If
        Else
            PostJsonData(SenderAgent & "?corpid=" & m_AppId, json_data)
        End If
    End Sub
    Private Function Serialize(ByVal obj As Object) As String
        Dim s As String
        s = JsonConvert.SerializeObject(obj)
        s = Replace(s, "\u003c", "<")
        s = Replace(s, "\u003e", ">")
        s = Replace(s, "\u0026nbsp;", Chr(32))
        s = Replace(s, "\u0026gt;", ">")
        Return s
    End Function
    Public Sub SendText(ByVal SendMsg As SendTextMessage)
        Dim json_data As String
        json_data = Serialize(SendMsg)
        Send(json_data)
    End Sub
    Public Sub SendImage(ByVal SendMsg As SendImageMessage)
        Dim json_data As String
        json_data = Serialize(SendMsg)
        Send(json_data)
    End Sub
    Public Sub SendVoice(ByVal SendMsg As SendVoiceMessage)
        Dim json_data As String
        json_data = Serialize(SendMsg)
        Send(json_data)
    End Sub
    Public Sub SendVideo(ByVal SendMsg As SendVideoMessage)
        Dim json_data As String
        json_data = Serialize(SendMsg)
        Send(json_data)
    End Sub
    Public Sub SendFile(ByVal SendMsg As SendFileMessage)
        Dim json_data As String
        json_data = Serialize(SendMsg)
        Send(json_data)
    End Sub
    Public Sub SendNews(ByVal SendMsg As SendNewsMessage)
        Dim json_data As String
        json_data = Serialize(SendMsg)

        Send(json_data)
    End Sub
    Public Sub SendMpNews(ByVal SendMsg As SendMpNewsMessage)
        Dim json_data As String
        json_data = Serialize(SendMsg)
        Send(json_data)
    End Sub
    Public Sub SendMessage(ByVal SendMsg As SendBaseMessage)
        ' Each message class derives directly from SendBaseMessage, so at most one case matches. A
        ' bare SendBaseMessage, or any other subclass, matches none and nothing is sent. The typed
        ' calls rely on implicit narrowing of the argument.
        Select Case True
            Case TypeOf (SendMsg) Is SendTextMessage
                SendText(SendMsg)
            Case TypeOf (SendMsg) Is SendNewsMessage
                SendNews(SendMsg)
            Case TypeOf (SendMsg) Is SendImageMessage
                SendImage(SendMsg)
            Case TypeOf (SendMsg) Is SendVoiceMessage
                SendVoice(SendMsg)
            Case TypeOf (SendMsg) Is SendVideoMessage
                SendVideo(SendMsg)
            Case TypeOf (SendMsg) Is SendFileMessage
                SendFile(SendMsg)
            Case TypeOf (SendMsg) Is SendMpNewsMessage
                SendMpNews(SendMsg)
        End Select
    End Sub
End Module
''' <summary>
''' Holds the errcode and errmsg status fields read from API replies; the private reply classes in
''' ModUtil extend it.
''' </summary>
Class Result
    Public errcode As Integer
    Public errmsg As String
End Class

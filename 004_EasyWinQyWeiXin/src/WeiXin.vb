' The public front of this library for the other parts: 002's pay screen sends each employee's pay notice through
' SendWeiXinText with its own connection (the module's send code queues it or sends it at once).
Public Class WeiXin
    Public Shared Sub SendWeiXinText(ByVal Cnn As Easy.Win.EasyDBConnection, ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserID As String, ByVal Content As String)
        ModWeiXin.Cnn = Cnn
        ModWeiXin.SendWeiXinText(AppID, AgentID, ToWXUserID, "", "", Content)
    End Sub
End Class

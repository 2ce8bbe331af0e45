' The public front of this library for the other parts: EasyRSGZ's pay screen sends each employee's pay notice through
' SendWeiXinText with its own connection (the module's send code queues it or sends it at once), and hands on its
' connection and signed-in user, which the module's bill and OA event handlers use (setting them also joins them).
Public Class WeiXin
    Public Shared Sub SendWeiXinText(ByVal Cnn As Easy.Win.EasyDBConnection, ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserID As String, ByVal Content As String)
        ModWeiXin.Cnn = Cnn
        ModWeiXin.SendWeiXinText(AppID, AgentID, ToWXUserID, "", "", Content)
    End Sub

    Public Shared Property Connection() As Easy.Win.EasyDBConnection
        Get
            Return ModWeiXin.Cnn
        End Get
        Set(ByVal Value As Easy.Win.EasyDBConnection)
            ModWeiXin.Cnn = Value
            ModWeiXin.EasyWhere.Connection = Value
        End Set
    End Property

    Public Shared Property UserID() As Integer
        Get
            Return ModWeiXin.UserID
        End Get
        Set(ByVal Value As Integer)
            ModWeiXin.UserID = Value
        End Set
    End Property
End Class

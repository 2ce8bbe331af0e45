' Data classes that Json.NET serializes into outgoing message bodies, so their field names, lower
' case ones included, are the JSON keys. Each Send class extends SendBaseMessage with one nested
' payload object and fixes msgtype in its constructor. SendMessage in ModSend dispatches them.
Imports System.Web
Public Class News
    Public title As String
    Public description As String
    Public url As String
    Public picurl As String
End Class
Public Class mpNews
    Public title As String
    Public thumb_media_id As String
    Public author As String
    Public content_source_url As String
    Public content As String
    Public digest As String
    Public show_cover_pic As String

End Class
''' <summary>
''' Any field left unset is written as null under Json.NET defaults.
''' </summary>
Public Class SendBaseMessage
    Public touser As String
    Public toparty As String
    Public totag As String
    Public msgtype As String
    Public agentid As String
  
End Class
Public Class SendTextMessage : Inherits SendBaseMessage
    Class textmsg
        Public content As String
    End Class
    Public text As New textmsg
    ''' <summary>
    ''' safe is a string defaulting to "0", so it serializes as "0" rather than 0.
    ''' </summary>
    Public safe As String = "0"
    Sub New()
        MyBase.New()
        msgtype = "text"
    End Sub
End Class
Public Class SendImageMessage : Inherits SendBaseMessage
    Class imagemsg
        Public media_id As String
    End Class
    Public image As New imagemsg
    Public safe As String = "0"
    Sub New()
        MyBase.New()
        msgtype = "image"
    End Sub
End Class
Public Class SendVoiceMessage : Inherits SendBaseMessage
    Class voicemsg
        Public media_id As String
    End Class
    Public voice As New voicemsg
    Public safe As String = "0"
    Sub New()
        MyBase.New()
        msgtype = "voice"
    End Sub
End Class

Public Class SendVideoMessage : Inherits SendBaseMessage
    Class VideoMsg
        Public media_id As String
        Public title As String
        Public description As String
    End Class
    Public video As New VideoMsg
    Public safe As String = "0"
    Sub New()
        MyBase.New()
        msgtype = "video"
    End Sub
End Class
Public Class SendFileMessage : Inherits SendBaseMessage
    Class FileMsg
        Public media_id As String
    End Class
    Public file As New FileMsg
    Public safe As String = "0"
    Sub New()
        MyBase.New()
        msgtype = "file"
    End Sub
End Class


Public Class SendNewsMessage : Inherits SendBaseMessage
    Class newmsg
        Public articles As News()
    End Class
    ''' <summary>
    ''' Serializes as "news":{"articles":[...]}, and this class has no safe field.
    ''' </summary>
    Public news As New newmsg
  
    Sub New()
        MyBase.New()
        msgtype = "news"
    End Sub
End Class

Public Class SendMpNewsMessage : Inherits SendBaseMessage
    Class newmsg
        Public articles As mpNews()
    End Class
    Public mpnews As New newmsg
    ''' <summary>
    ''' Unlike the other message types, safe has no default here and goes out as null unless it is
    ''' set.
    ''' </summary>
    Public safe As String
    Sub New()
        MyBase.New()
        msgtype = "mpnews"
    End Sub
End Class

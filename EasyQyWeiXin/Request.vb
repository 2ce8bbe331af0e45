''' <summary>
''' Carries the fields that every incoming message kind shares: the two user names, creation time,
''' message id, agent id and MsgType. Each subclass adds the fields of one kind and sets MsgType in
''' its constructor, so holders of a base reference can branch on MsgType and cast to the matching
''' subclass. MsgType stays publicly settable, so the constructor's value can be overwritten.
''' CreateTime is kept as raw text rather than a date.
''' </summary>
Public Class RequestBaseMessage

    Private m_ToUserName As String
    Private m_FromUserName As String
    Private m_CreateTime As String
    Private m_MsgType As RequestMsgTypeEnum
    Private m_MsgId As String
    ''' <summary>
    ''' AgentID is an Integer, so it reads 0 until set.
    ''' </summary>
    Private m_AgentID As Integer
    Public Property ToUserName() As String
        Get
            Return m_ToUserName
        End Get
        Set(ByVal value As String)
            m_ToUserName = value
        End Set
    End Property
    Public Property FromUserName() As String
        Get
            Return m_FromUserName
        End Get
        Set(ByVal value As String)
            m_FromUserName = value
        End Set
    End Property
    Public Property CreateTime() As String
        Get
            Return m_CreateTime
        End Get
        Set(ByVal value As String)
            m_CreateTime = value
        End Set
    End Property
    Public Property MsgType() As RequestMsgTypeEnum
        Get
            Return m_MsgType
        End Get
        Set(ByVal value As RequestMsgTypeEnum)
            m_MsgType = value
        End Set
    End Property
    Public Property MsgId() As String
        Get
            Return m_MsgId
        End Get
        Set(ByVal value As String)
            m_MsgId = value
        End Set
    End Property

    Public Property AgentID() As Integer
        Get
            Return m_AgentID
        End Get
        Set(value As Integer)
            m_AgentID = value
        End Set
    End Property
End Class

''' <summary>
''' Event notification: Event names the event, EventKey and Ticket carry its extra data, and MsgType
''' is preset to event.
''' </summary>
Public Class RequestEventMessage
    Inherits RequestBaseMessage
    Public Sub New()
        Me.MsgType = RequestMsgTypeEnum.[event]
    End Sub
    Private m_Event As EventEnum
    Public Property [Event]() As EventEnum
        Get
            Return m_Event
        End Get
        Set(ByVal value As EventEnum)
            m_Event = value
        End Set
    End Property
    Private m_EventKey As String
    Public Property EventKey() As String
        Get
            Return m_EventKey
        End Get
        Set(ByVal value As String)
            m_EventKey = value
        End Set
    End Property
    Private m_Ticket As String
    Public Property Ticket() As String
        Get
            Return m_Ticket
        End Get
        Set(ByVal value As String)
            m_Ticket = value
        End Set
    End Property
End Class


''' <summary>
''' Plain text message whose Content holds the text; MsgType is preset to text.
''' </summary>
Public Class RequestTextMessage
    Inherits RequestBaseMessage

    Public Sub New()
        Me.MsgType = RequestMsgTypeEnum.text
    End Sub
    Private m_Content As String
    Public Property Content() As String
        Get
            Return m_Content
        End Get
        Set(ByVal value As String)
            m_Content = value
        End Set
    End Property
End Class

''' <summary>
''' Image message carrying both PicUrl and MediaId, with MsgType preset to image.
''' </summary>
Public Class RequestImageMessage
    Inherits RequestBaseMessage
    Public Sub New()
        Me.MsgType = RequestMsgTypeEnum.image
    End Sub
    Private m_PicUrl As String
    Private m_MediaId As String
    Public Property PicUrl() As String
        Get
            Return m_PicUrl
        End Get
        Set(ByVal value As String)
            m_PicUrl = value
        End Set
    End Property
    Public Property MediaId() As String
        Get
            Return m_MediaId
        End Get
        Set(value As String)
            m_MediaId = value
        End Set
    End Property
End Class

''' <summary>
''' Link message with Title, Description and its own Url, unrelated to Menu.Url; MsgType is preset
''' to link.
''' </summary>
Public Class RequestLinkMessage
    Inherits RequestBaseMessage
    Public Sub New()
        Me.MsgType = RequestMsgTypeEnum.link
    End Sub
    Private m_Title As String
    Public Property Title() As String
        Get
            Return m_Title
        End Get
        Set(ByVal value As String)
            m_Title = value
        End Set
    End Property
    Private m_Description As String
    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal value As String)
            m_Description = value
        End Set
    End Property
    Private m_Url As String
    Public Property Url() As String
        Get
            Return m_Url
        End Get
        Set(ByVal value As String)
            m_Url = value
        End Set
    End Property

End Class

''' <summary>
''' Voice message: MediaId plus Format, which is kept as text rather than an enum.
''' </summary>
Public Class RequestVoiceMessage
    Inherits RequestBaseMessage
    Public Sub New()
        Me.MsgType = RequestMsgTypeEnum.voice
    End Sub

    Private m_MediaId As String
    Public Property MediaId() As String
        Get
            Return m_MediaId
        End Get
        Set(ByVal value As String)
            m_MediaId = value
        End Set
    End Property

    Private m_Format As String
    Public Property Format() As String
        Get
            Return m_Format
        End Get
        Set(ByVal value As String)
            m_Format = value
        End Set
    End Property

End Class

''' <summary>
''' Video message: MediaId for the clip and ThumbMediaId for its thumbnail, with MsgType preset to
''' video.
''' </summary>
Public Class RequestVideoMessage
    Inherits RequestBaseMessage
    Public Sub New()
        Me.MsgType = RequestMsgTypeEnum.video
    End Sub
    Private m_MediaId As String
    Public Property MediaId() As String
        Get
            Return m_MediaId
        End Get
        Set(ByVal value As String)
            m_MediaId = value
        End Set
    End Property

    Private m_ThumbMediaId As String
    Public Property ThumbMediaId() As String
        Get
            Return m_ThumbMediaId
        End Get
        Set(ByVal value As String)
            m_ThumbMediaId = value
        End Set
    End Property
End Class

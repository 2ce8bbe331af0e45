''' <summary>
''' Outgoing reply messages. The base holds the recipient, the sender and MsgType, and each subclass
''' presets MsgType in its constructor and adds the payload for one reply kind. Image, voice and
''' video replies refer to their content by MediaId. The news replies hold arrays of News or mpNews
''' items that start as Nothing and must be assigned before use.
''' </summary>
Public Class ResponseBaseMessage

    Private m_ToUserName As String
    Private m_FromUserName As String

    Private m_MsgType As ResponseMsgTypeEnum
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
    Public Property MsgType() As ResponseMsgTypeEnum
        Get
            Return m_MsgType
        End Get
        Set(ByVal value As ResponseMsgTypeEnum)
            m_MsgType = value
        End Set
    End Property

End Class

''' <summary>
''' Text reply whose Content is the text sent back.
''' </summary>
Public Class ResponseTextMessage
    Inherits ResponseBaseMessage

    Public Sub New()
        Me.MsgType = ResponseMsgTypeEnum.text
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

Public Class ResponseImageMessage
    Inherits ResponseBaseMessage
    Public Sub New()
        Me.MsgType = ResponseMsgTypeEnum.image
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

    Public safe As String
End Class


Public Class ResponseVoiceMessage
    Inherits ResponseBaseMessage
    Public Sub New()
        Me.MsgType = ResponseMsgTypeEnum.voice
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

    Public safe As String
End Class

Public Class ResponseVideoMessage
    Inherits ResponseBaseMessage

    Public Sub New()
        Me.MsgType = ResponseMsgTypeEnum.video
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

    ''' <summary>
    ''' ThumbMediaId starts as an empty string instead of Nothing, so it reads "" when never set;
    ''' the other string fields in these classes start as Nothing.
    ''' </summary>
    Private m_ThumbMediaId As String = ""
    Public Property ThumbMediaId() As String
        Get
            Return m_ThumbMediaId
        End Get
        Set(ByVal value As String)
            m_ThumbMediaId = value
        End Set
    End Property

    Public safe As String
End Class

Public Class ResponseNewsMessage
    Inherits ResponseBaseMessage

    ''' <summary>
    ''' Starts as Nothing; a whole News array must be assigned before any element can be set.
    ''' </summary>
    Public articles() As News

    Public Sub New()
        Me.MsgType = ResponseMsgTypeEnum.news
    End Sub

End Class

Public Class ResponseMpNewsMessage
    Inherits ResponseBaseMessage


    ''' <summary>
    ''' The mpnews wrapper is created with the message, so callers only assign mpnews.articles, and
    ''' that array itself starts as Nothing.
    ''' </summary>
    Public mpnews As New newmsg
    Public Class newmsg
        Public articles() As mpNews
    End Class

    Public safe As String

    Public Sub New()
        Me.MsgType = ResponseMsgTypeEnum.mpnews
    End Sub

End Class

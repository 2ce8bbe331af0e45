''' <summary>
''' Member record used by GetUserInfo, CreateUser and UpdateUser in ModUtil. JsonConvert fills it
''' from replies and writes it for requests, using the lowercase property names and the status field
''' as JSON keys. Integer and Short members read 0 when a reply omits them, and department stays
''' Nothing until set.
''' </summary>
Public Class UserInfo
    Private m_userid As String
    Public Property userid() As String
        Get
            Return m_userid
        End Get
        Set(ByVal value As String)
            m_userid = value
        End Set
    End Property
    Private m_name As String
    Public Property name() As String
        Get
            Return m_name
        End Get
        Set(ByVal value As String)
            m_name = value
        End Set
    End Property
    ''' <summary>
    ''' Holds department ids as an array, e.g. {1, 3}, and serializes as null while it is Nothing.
    ''' </summary>
    Private m_department As Integer()
    Public Property department() As Integer()
        Get
            Return m_department
        End Get
        Set(ByVal value As Integer())
            m_department = value
        End Set
    End Property
    Private m_position As String
    Public Property position() As String
        Get
            Return m_position
        End Get
        Set(ByVal value As String)
            m_position = value
        End Set
    End Property
    Private m_mobile As String
    Public Property mobile() As String
        Get
            Return m_mobile
        End Get
        Set(ByVal value As String)
            m_mobile = value
        End Set
    End Property
    Private m_gender As Integer
    Public Property gender() As Integer
        Get
            Return m_gender
        End Get
        Set(ByVal value As Integer)
            m_gender = value
        End Set
    End Property
    Private m_tel As String
    Public Property tel() As String
        Get
            Return m_tel
        End Get
        Set(ByVal value As String)
            m_tel = value
        End Set
    End Property
    Private m_email As String
    Public Property email() As String
        Get
            Return m_email
        End Get
        Set(ByVal value As String)
            m_email = value
        End Set
    End Property
    Private m_weixinid As String
    Public Property weixinid() As String
        Get
            Return m_weixinid
        End Get
        Set(ByVal value As String)
            m_weixinid = value
        End Set
    End Property

    ''' <summary>
    ''' status is a public field rather than a property, but JsonConvert reads and writes public
    ''' fields too, so it appears in the JSON.
    ''' </summary>
    Public status As Short

End Class

''' <summary>
''' Tag entry returned in GetTags' taglist; TagID stays 0 and TagName stays Nothing when the reply
''' has no matching keys.
''' </summary>
Public Class TagInfo
    Private m_tagid As Integer
    Public Property TagID() As Integer
        Get
            Return m_tagid
        End Get
        Set(ByVal value As Integer)
            m_tagid = value
        End Set
    End Property
    Private m_TagName As String
    Public Property TagName() As String
        Get
            Return m_TagName
        End Get
        Set(ByVal value As String)
            m_TagName = value
        End Set
    End Property

End Class

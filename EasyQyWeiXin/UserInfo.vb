' Carries one user's record as read-write properties, each backed by a private field with no
' validation or conversion, plus a public status field. Nothing ties the members together, so they
' may be set in any order, and unset strings stay Nothing while numbers stay 0.
Imports Newtonsoft.Json

Public Class UserInfo
    Private m_userid As String
    Private m_name As String
    ''' <summary>
    ''' Holds several department numbers; the property returns and stores this same array, so a
    ''' caller changing the returned array's elements changes this record too.
    ''' </summary>
    Private m_department As Integer()
    Private m_position As String
    Private m_mobile As String
    Private m_gender As Integer
    Private m_tel As String
    Private m_email As String
    Private m_weixinid As String
    ''' <summary>
    ''' Unlike the other members, status is a bare field; Json.NET's default settings include public
    ''' fields as well as properties, so under them it is written and read like the rest.
    ''' </summary>
    Public status As Short

    Public Property userid() As String
        Get
            Return m_userid
        End Get
        Set(value As String)
            m_userid = value
        End Set
    End Property

    Public Property name() As String
        Get
            Return m_name
        End Get
        Set(value As String)
            m_name = value
        End Set
    End Property

    Public Property department() As Integer()
        Get
            Return m_department
        End Get
        Set(value As Integer())
            m_department = value
        End Set
    End Property

    Public Property position() As String
        Get
            Return m_position
        End Get
        Set(value As String)
            m_position = value
        End Set
    End Property

    Public Property mobile() As String
        Get
            Return m_mobile
        End Get
        Set(value As String)
            m_mobile = value
        End Set
    End Property

    Public Property gender() As Integer
        Get
            Return m_gender
        End Get
        Set(value As Integer)
            m_gender = value
        End Set
    End Property

    Public Property tel() As String
        Get
            Return m_tel
        End Get
        Set(value As String)
            m_tel = value
        End Set
    End Property

    Public Property email() As String
        Get
            Return m_email
        End Get
        Set(value As String)
            m_email = value
        End Set
    End Property

    Public Property weixinid() As String
        Get
            Return m_weixinid
        End Get
        Set(value As String)
            m_weixinid = value
        End Set
    End Property
End Class

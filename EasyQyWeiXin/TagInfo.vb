''' <summary>
''' Holds a tag's integer ID and name as two plain read-write properties without validation; unset
''' values stay 0 and Nothing.
''' </summary>
Public Class TagInfo
    Private m_tagid As Integer
    Private m_TagName As String

    Public Property TagID() As Integer
        Get
            Return m_tagid
        End Get
        Set(value As Integer)
            m_tagid = value
        End Set
    End Property

    Public Property TagName() As String
        Get
            Return m_TagName
        End Get
        Set(value As String)
            m_TagName = value
        End Set
    End Property
End Class

''' <summary>
''' A menu entry that is either a click item carrying a key or a view item carrying a URL, with its
''' own MenuCollection of child entries. CreateMenu in ModUtil walks a collection of these two
''' levels deep and turns it into the JSON body it posts. MenuCollection is a typed list built on
''' CollectionBase.
''' </summary>
Public Class Menu
    Public Sub New()

    End Sub
    Public Sub New(ByVal Text As String)
        m_Text = Text
    End Sub
    ''' <summary>
    ''' An omitted or empty Key on a Click item falls back to Text, so New Menu(Click, "Help") gets
    ''' Key "Help". A View item with no Url gets a fixed default address. Only the field that
    ''' matches Type is set; the other stays Nothing.
    ''' </summary>
    Public Sub New(ByVal Type As MenuTypeEnum, ByVal Text As String, Optional ByVal Key As String = Nothing, Optional ByVal Url As String = Nothing)
        m_Type = Type
        m_Text = Text
        If Type = MenuTypeEnum.Click Then
            If Key = "" Then
                Key = Text
            End If
            m_Key = Key
        Else
            If Url = "" Then
                Url = "http://www.vendor.example"
            End If
            m_Url = Url
        End If
    End Sub
    Private m_Text As String
    Public Enum MenuTypeEnum
        [Click]
        [View]
    End Enum

    Private m_Type As MenuTypeEnum
    Private m_Key As String
    Private m_Url As String
    ''' <summary>
    ''' Created once per instance and never replaced, so children are added through SubMenu.Add.
    ''' </summary>
    Private m_SubMenu As New MenuCollection

    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal Value As String)
            m_Text = Value
        End Set
    End Property


    Public Property Type() As MenuTypeEnum
        Get
            Return m_Type
        End Get
        Set(ByVal Value As MenuTypeEnum)
            m_Type = Value
        End Set
    End Property
    Public Property Key() As String
        Get
            Return m_Key
        End Get
        Set(ByVal Value As String)
            m_Key = Value
        End Set
    End Property
    Public Property Url() As String
        Get
            Return m_Url
        End Get
        Set(ByVal Value As String)
            m_Url = Value
        End Set
    End Property
    Public ReadOnly Property SubMenu() As MenuCollection
        Get
            Return m_SubMenu
        End Get
    End Property

End Class
Public Class MenuCollection
    Inherits CollectionBase

    Public Sub Add()
        List.Add(New Menu)
    End Sub

    Public Sub Add(ByVal Menu As Menu)
        List.Add(Menu)
    End Sub

    ''' <summary>
    ''' An index outside 0 to Count-1 is ignored without error.
    ''' </summary>
    Public Sub Remove(ByVal index As Integer)
        If index > Count - 1 Or index < 0 Then
        Else
            List.RemoveAt(index)
        End If
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As Menu
        Get
            Return CType(List.Item(index), Menu)
        End Get
    End Property
End Class

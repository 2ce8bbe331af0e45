' Wraps the enterprise WeChat HTTP API for menus, members, departments, tags and OAuth login,
' along with the Menu tree that CreateMenu turns into JSON. The API methods call GetAccessToken
' before building a URL that carries AccessToken. They send it through GetJsonData or PostJsonData
' and read the reply into Result or a subclass that adds payload fields. Success means errcode 0.
' Several failure paths show errmsg in a message box and return False, -1 or an empty value, while
' errors thrown by the HTTP request itself propagate to the caller. GetUsers combines a local
' database query with one HTTP call per department and one per member.
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Net
Imports System.IO
Imports Newtonsoft.Json
Imports Easy.Win


''' <summary>
''' Common reply shape: every API answer is deserialized into this class or a subclass, so errcode
''' can be tested and errmsg shown. Because errcode is an Integer, a reply that lacks the field
''' reads as 0 and counts as success.
''' </summary>
Friend Class Result
    Public errcode As Integer
    Public errmsg As String

End Class

Module ModUtil

#Region "手动菜单"

    ''' <summary>
    ''' Sends json_data as a UTF-8 POST body and returns the reply body, decoded as UTF-8 and
    ''' trimmed of surrounding whitespace.
    ''' </summary>
    Public Function PostJsonData(ByVal url As String, ByVal json_data As String) As String

        Dim request As HttpWebRequest = HttpWebRequest.Create(url)
        request.Method = "post"

        Dim postData As Byte() = System.Text.Encoding.UTF8.GetBytes(json_data)
        ' ContentLength must be the byte count, not the character count. For example, 菜单 is 2
        ' characters but 6 UTF-8 bytes, so json_data.Length would not match the bytes written.
        request.ContentLength = postData.Length

        Dim postReqestStream As IO.Stream = request.GetRequestStream()
        postReqestStream.Write(postData, 0, postData.Length)

        ' GetResponse throws WebException for an error HTTP status or a network failure, and
        ' nothing here catches it, so it reaches the caller of the API method.
        Dim responseResult As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)

        Dim postResponse As System.Net.WebResponse = request.GetResponse
        Dim postReader As New StreamReader(postResponse.GetResponseStream, System.Text.Encoding.UTF8)
        Dim Htmlword As String = postReader.ReadToEnd
        Htmlword = Htmlword.Trim

        postReader.Close()
        postReqestStream.Close()

        request = Nothing

        Return Htmlword

    End Function

    ''' <summary>
    ''' Issues a GET and returns the reply body decoded as UTF-8; unlike PostJsonData, the text is
    ''' not trimmed.
    ''' </summary>
    Public Function GetJsonData(ByVal url As String) As String

        Dim request As HttpWebRequest = HttpWebRequest.Create(url)
        request.Method = "get"

        Dim responseResult As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)

        Dim postReader As New StreamReader(responseResult.GetResponseStream, System.Text.Encoding.UTF8)
        Dim Htmlword As String = postReader.ReadToEnd

        postReader.Close()
        postReader = Nothing
    
        Return Htmlword
    End Function


    ''' <summary>
    ''' 创建菜单
    ''' </summary>
    ''' <returns></returns>
    Public Function CreateMenu(ByVal Menus As MenuCollection, ByVal AgentID As Integer) As Boolean

        ' An empty collection returns False before any token is fetched or any request is sent.
        If Menus.Count = 0 Then

            Return False

        End If

        GetAccessToken()

        Dim url As String = ""

        url = "https://qyapi.weixin.qq.com/cgi-bin/menu/create?access_token=" & AccessToken & "&agentid=" & AgentID

        ' The body is built by hand, with one object per top-level menu separated by commas. For
        ' example, a Click item "A" with key "k" followed by "B" with one View child "C" pointing
        ' to "u" gives
        ' {"button":[{"type":"click","name":"A","key":"k"},{"name":"B","sub_button":[{"type":"view","name":"C","url":"u"}]}]}.
        ' JsonConvert.ToString quotes and escapes each text value.
        Dim json_data As String = "{""button"":["

        For i As Integer = 0 To Menus.Count - 1

            If i > 0 Then
                json_data = json_data & ","
            End If

            Dim Menu As Menu = Menus(i)

            ' A menu with children is written with only name and sub_button, so its own Type, Key
            ' and Url are not sent. The children's own SubMenu collections are not read, so the
            ' output stops at two levels.
            If Menu.SubMenu.Count > 0 Then '带有子菜单的菜单

                json_data = json_data & "{""name"":" & JsonConvert.ToString(Menu.Text) & _
                    ",""sub_button"":["

                For k As Integer = 0 To Menu.SubMenu.Count - 1

                    Dim SubMenu As Menu = Menu.SubMenu(k)

                    If k > 0 Then
                        json_data = json_data & ","
                    End If

                    Select Case SubMenu.Type
                        Case Menu.MenuTypeEnum.Click
                            json_data = json_data & "{""type"":""click"",""name"":" & JsonConvert.ToString(SubMenu.Text) & _
                                ",""key"":" & JsonConvert.ToString(SubMenu.Key) & "}"
                        Case Menu.MenuTypeEnum.View
                            json_data = json_data & "{""type"":""view"",""name"":" & JsonConvert.ToString(SubMenu.Text) & _
                                ",""url"":" & JsonConvert.ToString(SubMenu.Url) & "}"
                    End Select


                Next

                json_data = json_data & "]}"

            Else '不带有子菜单的菜单
              
                Select Case Menu.Type

                    Case Menu.MenuTypeEnum.Click
                        json_data = json_data & "{""type"":""click"",""name"":" & JsonConvert.ToString(Menu.Text) & _
                            ",""key"":" & JsonConvert.ToString(Menu.Key) & "}"

                    Case Menu.MenuTypeEnum.View
                        json_data = json_data & "{""type"":""view"",""name"":" & JsonConvert.ToString(Menu.Text) & _
                            ",""url"":" & JsonConvert.ToString(Menu.Url) & "}"

                End Select


            End If

        Next

        json_data = json_data & "]}"

      
        Dim Result As String

        Result = PostJsonData(url, json_data)
        ' An empty reply returns False without a message. Otherwise the reply text is parsed with
        ' GetSubString and Val: a result of 0 means success, and any other value shows the whole
        ' reply in a message box.
        If Result <> "" Then


            If Val(GetSubString(GetSubString(Result, ",", 1), ":", 2)) = 0 Then
                Return True
            Else
                MsgBox(Result)
            End If


        End If


        Return False


    End Function


#End Region

#Region "用户管理"

    ''' <summary>
    ''' Fetches one member's details by user id. If deserialization throws, the error only goes to
    ''' debug output and the blank UserInfo created beforehand is returned, so callers get an object
    ''' with empty fields instead of an exception.
    ''' </summary>
    Public Function GetUserInfo(ByVal UserID As String) As UserInfo
        GetAccessToken()
        Dim url As String = ""

        ' UserID goes into the query string without URL encoding, so it must already be URL-safe.
        url = "https://qyapi.weixin.qq.com/cgi-bin/user/get?access_token=" & AccessToken & _
            "&userid=" & UserID

        Dim Result As String

        Result = GetJsonData(url)

        Dim UserInfo As New UserInfo

        Try

            UserInfo = JsonConvert.DeserializeObject(Result, GetType(UserInfo))

        Catch ex As Exception
            Debug.Print(ex.Message)
        End Try

        Return UserInfo

    End Function


    ''' <summary>
    ''' 创建用户
    ''' </summary>
    ''' <returns></returns>
    Public Function CreateUser(ByVal UserInfo As UserInfo) As Boolean
        GetAccessToken()

        Dim user As String

        ' JsonConvert uses UserInfo's property names as the JSON keys, so those names must match
        ' the API's field names.
        user = JsonConvert.SerializeObject(UserInfo)

        Dim url As String

        url = "https://qyapi.weixin.qq.com/cgi-bin/user/create?access_token=" & AccessToken

        Dim Result As String = PostJsonData(url, user)

        ' A reply that is not valid JSON makes DeserializeObject throw, and with no Try here the
        ' exception propagates, unlike in GetUserInfo.
        Dim Result2 As Result = JsonConvert.DeserializeObject(Result, GetType(Result))

        If Result2.errcode = 0 Then
            Return True
        Else
            MsgBox(Result2.errmsg)
            Return False
        End If

    End Function


    ''' <summary>
    ''' 删除用户
    ''' </summary>
    ''' <param name="UserID"></param>
    ''' <returns></returns>
    Public Function DeleteUser(ByVal UserID As String) As Boolean
        GetAccessToken()

        Dim url As String

        url = "https://qyapi.weixin.qq.com/cgi-bin/user/delete?access_token=" & AccessToken & _
            "&userid=" & UserID

        ' Deletion is a GET with the user id in the query string, not a POST body.
        Dim Result As String = GetJsonData(url)

        Dim Result2 As Result = JsonConvert.DeserializeObject(Result, GetType(Result))

        If Result2.errcode = 0 Then
            Return True
        Else
            MsgBox(Result2.errmsg)
            Return False
        End If


    End Function


    ''' <summary>
    ''' 修改用户
    ''' </summary>
    ''' <param name="UserInfo"></param>
    ''' <returns></returns>
    Public Function UpdateUser(ByVal UserInfo As UserInfo) As Boolean

        GetAccessToken()

        Dim url As String

        url = "https://qyapi.weixin.qq.com/cgi-bin/user/update?access_token=" & AccessToken

        Dim user As String

        ' Sends the same shape as CreateUser. With default serializer settings, properties left as
        ' Nothing are still written, as null.
        user = JsonConvert.SerializeObject(UserInfo)

        Dim Result As String = PostJsonData(url, user)

        Dim Result2 As Result = JsonConvert.DeserializeObject(Result, GetType(Result))

        If Result2.errcode = 0 Then
            Return True
        Else
            MsgBox(Result2.errmsg)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Reply of the simple member list: errcode and errmsg inherited from Result, plus userlist
    ''' entries that carry only userid and name.
    ''' </summary>
    Private Class GroupUsers
        Inherits Result
        Public userlist() As userlist

    End Class

    Private Class userlist
        Public userid As String
        Public name As String
    End Class

    ''' <summary>
    ''' Collects full details for the members under the app's top-level departments. The department
    ''' ids come from rows of t_weixin_usergroup for m_AppId with FParentID 0. Each id drives one
    ''' simplelist request, with fetch_child=1 so child departments are included.
    ''' </summary>
    Public Function GetUsers() As UserInfo()

        GetAccessToken()

        Dim UserInfos() As UserInfo = Nothing
       
        ' Single quotes in m_AppId are doubled so the value stays inside the SQL string literal.
        Dim dt As DataTable = m_Connection.GetDataTable("Select FGroupID from t_weixin_usergroup where FAppID='" & Replace(m_AppId, "'", "''") & "'" & _
            " And FParentID=0")

        For Each dr As DataRow In dt.Rows

            Dim url As String = "https://qyapi.weixin.qq.com/cgi-bin/user/simplelist?access_token=" & AccessToken & _
                 "&department_id=" & dr("FGroupID") & "&fetch_child=1&status=0"

            Dim Result As String

            Result = GetJsonData(url)

            Dim GroupUsers As GroupUsers = JsonConvert.DeserializeObject(Result, GetType(GroupUsers))

            ' A department whose reply has a nonzero errcode is skipped without a message. If no
            ' department succeeds, or the query returns no rows, the result is Nothing rather than
            ' an empty array.
            If GroupUsers.errcode = 0 Then 

                Dim m As Integer
                If UserInfos Is Nothing Then
                    m = 0
                Else
                    m = UserInfos.Length
                End If

                ' Grows the array while keeping earlier entries. With 3 members already collected
                ' (m = 3) and 2 new ones, ReDim gives indices 0 to 4 and the loop fills 3 and 4. A
                ' member listed under two top-level departments is added twice, since nothing
                ' removes repeats.
                ReDim Preserve UserInfos(GroupUsers.userlist.Length - 1 + m)

                For i As Integer = 0 To GroupUsers.userlist.Length - 1
                    ' Each listed member triggers its own GetUserInfo request, so the total call
                    ' count is one per department plus one per member.
                    UserInfos(m + i) = GetUserInfo(GroupUsers.userlist(i).userid)
                Next

 
            End If
            
        Next

        dt.Dispose()
        dt = Nothing

        Return UserInfos
    End Function

#End Region


#Region "组织管理"

    ''' <summary>
    ''' Reply of the department list; JsonConvert fills the GroupInfo array directly from the
    ''' department field.
    ''' </summary>
    Private Class Groups
        Inherits Result
        Public department() As GroupInfo
    End Class

    ''' <summary>
    ''' Returns the department array without checking errcode, so a failed call yields Nothing.
    ''' </summary>
    Public Function GetUserGroup() As GroupInfo()

        GetAccessToken()

        Dim url As String = ""
        url = "https://qyapi.weixin.qq.com/cgi-bin/department/list?access_token=" & AccessToken

        Dim Result As String

        Result = GetJsonData(url)

        Dim Groups As Groups = JsonConvert.DeserializeObject(Result, GetType(Groups))

        Return Groups.department

    End Function

    ''' <summary>
    ''' The create reply adds the new department's id to errcode and errmsg.
    ''' </summary>
    Private Class GroupCreated
        Inherits Result
        Public id As Integer
    End Class

    ''' <summary>
    ''' 创建用户组
    ''' </summary>
    ''' <param name="GroupName"></param>
    ''' <param name="ParentID"></param>
    ''' <returns></returns>
    Public Function CreateUserGroup(ByVal ParentID As Integer, ByVal GroupName As String, ByVal Order As Integer) As Integer

        GetAccessToken()

        Dim Url As String = "https://qyapi.weixin.qq.com/cgi-bin/department/create?access_token=" & AccessToken

        ' ParentID and Order are written as quoted JSON strings: ParentID 1 and Order 5 give
        ' "parentid":"1","order":"5". Only the name goes through JsonConvert.ToString for
        ' escaping.
        Dim Postdata As String = "{""name"":" & JsonConvert.ToString(GroupName) & ",""parentid"":""" & ParentID & """" & _
            ",""order"":""" & Order & """}"

        Dim Result As String = PostJsonData(Url, Postdata)

        Dim GroupCreated As GroupCreated = JsonConvert.DeserializeObject(Result, GetType(GroupCreated))

        ' Returns the new id on success, or -1 after showing errmsg, so callers must test for -1.
        If GroupCreated.errcode = 0 Then
            Return GroupCreated.id
        Else
            MsgBox(GroupCreated.errmsg)
            Return -1
        End If


    End Function

    ''' <summary>
    ''' 修改用户组
    ''' </summary>
    ''' <param name="GroupID"></param>
    ''' <param name="NewName"></param>
    ''' <param name="ParentID"></param>
    ''' <param name="Order"></param>
    ''' <returns></returns>
    Public Function ChangeGroupName(ByVal GroupID As Integer, ByVal NewName As String, ByVal ParentID As Integer, ByVal Order As Integer) As Boolean

        GetAccessToken()

        Dim Url As String = "https://qyapi.weixin.qq.com/cgi-bin/department/update?access_token=" & AccessToken

        ' Here id is an unquoted number while parentid and order stay quoted, e.g.
        ' {"id":7,"name":"Sales","parentid":"1","order":"2"}.
        Dim Postdata As String = "{""id"":" & GroupID & ",""name"":" & JsonConvert.ToString(NewName) & ",""parentid"":""" & ParentID & """" & _
            ",""order"":""" & Order & """}"

        Dim Result As String = PostJsonData(Url, Postdata)

        Dim Result2 As Result = JsonConvert.DeserializeObject(Result, GetType(Result))

        If Result2.errcode = 0 Then
            Return True
        Else
            MsgBox(Result2.errmsg)
            Return False
        End If

    End Function

    ''' <summary>
    ''' 删除用户组
    ''' </summary>
    ''' <param name="GroupID"></param>
    ''' <returns></returns>
    Public Function DeleteUserGroup(ByVal GroupID As Integer) As Boolean
        GetAccessToken()

        ' As with DeleteUser, removal is a GET with the id in the query string.
        Dim Url As String = "https://qyapi.weixin.qq.com/cgi-bin/department/delete?access_token=" & AccessToken & "&id=" & GroupID

        Dim Result As String

        Result = GetJsonData(Url)

        Dim Result2 As Result = JsonConvert.DeserializeObject(Result, GetType(Result))

        If Result2.errcode = 0 Then
            Return True
        Else
            MsgBox(Result2.errmsg)
            Return False
        End If

    End Function

#End Region

#Region "标签管理"

    Private Class Tags
        Inherits Result
        Public taglist() As TagInfo
    End Class

    ''' <summary>
    ''' As in GetUserGroup, errcode is not checked, so a failed call returns a taglist of Nothing.
    ''' </summary>
    Public Function GetTags() As TagInfo()
        GetAccessToken()

        Dim url As String

        url = "https://qyapi.weixin.qq.com/cgi-bin/tag/list?access_token=" & AccessToken

        Dim Result As String

        Result = GetJsonData(url)

        Dim Tags As Tags = JsonConvert.DeserializeObject(Result, GetType(Tags))

        Return Tags.taglist
    End Function

#End Region


#Region "获取用户登录"

    ''' <summary>
    ''' Sends the browser to the OAuth authorize page. The service then redirects back to
    ''' redirect_uri with a code, which GetUserIDByCode exchanges for a user id.
    ''' </summary>
    Public Sub SetUrlWithCode(ByVal redirect_uri As String, ByVal state As String)

        GetAccessToken()

        Dim url As String

        ' Only redirect_uri is URL-encoded; state is appended as given, so it must be URL-safe.
        url = "https://open.weixin.qq.com/connect/oauth2/authorize?appid=" & m_AppId & "&redirect_uri=" & _
            System.Web.HttpUtility.UrlEncode(redirect_uri) & "&response_type=code&scope=snsapi_base&state=" & state & "#wechat_redirect"

        ' 授权页面由用户的浏览器打开：把当前网页请求转到该地址
        System.Web.HttpContext.Current.Response.Redirect(url)

    End Sub


    ''' <summary>
    ''' Reply of the code exchange. DeviceId is read but never returned; only UserId leaves the
    ''' module.
    ''' </summary>
    Private Class userinfoByCode
        Inherits Result
        Public UserId As String
        Public DeviceId As String
    End Class

    ''' <summary>
    ''' 通过code获取用户
    ''' </summary>
    ''' <param name="code"></param>
    ''' <returns></returns>
    Public Function GetUserIDByCode(ByVal code As String) As String
        GetAccessToken()

        Dim url As String

        ' The code is placed in the query string unencoded, and agentid is fixed at 0 for this
        ' request.
        url = "https://qyapi.weixin.qq.com/cgi-bin/user/getuserinfo?access_token=" & AccessToken & "&code=" & code & "&agentid=0"

        Dim Result As String

        Result = GetJsonData(url)

        Dim Result2 As userinfoByCode = JsonConvert.DeserializeObject(Result, GetType(userinfoByCode))

        ' Returns UserId when errcode is 0, otherwise an empty string (no user).
        If Result2.errcode = 0 Then
            
            Return Result2.UserId

        Else

            Return ""

        End If

    End Function

    ''' <summary>
    ''' The return value is the reverse of the Boolean methods: an empty string means success, and
    ''' any other string is the API's errmsg.
    ''' </summary>
    Public Function AuthSucc(ByVal userid As String) As String
        GetAccessToken()

        Dim url As String

        url = "https://qyapi.weixin.qq.com/cgi-bin/user/authsucc?access_token=" & AccessToken & "&userid=" & userid

        Dim Result As String

        Result = GetJsonData(url)

        Dim Result2 As Result = JsonConvert.DeserializeObject(Result, GetType(Result))

        If Result2.errcode = 0 Then

            Return ""

        Else

            Return Result2.errmsg

        End If

    End Function

#End Region

End Module

''' <summary>
''' Menu node read by CreateMenu: Text becomes name, Key is sent for Click items, Url for View
''' items, and SubMenu holds the children. SubMenu is created with the object and is read-only, so
''' children are added to it rather than assigned.
''' </summary>
Public Class Menu

    Public Enum MenuTypeEnum
        [Click]
        View
    End Enum

    ''' <summary>
    ''' Leaves Type at its default, Click, with Text, Key and Url all Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Leaves Type at Click and Key as Nothing; CreateMenu ignores both once SubMenu has items.
    ''' </summary>
    Public Sub New(ByVal Text As String)
        m_Text = Text
    End Sub

    ''' <summary>
    ''' For a Click menu, an empty or Nothing Key falls back to Text, so New
    ''' Menu(MenuTypeEnum.Click, "Help") gets Key "Help". For a View menu, an empty Url is replaced
    ''' by a fixed default address. Only the field matching Type is set, and the other stays
    ''' Nothing; VB's = "" test is also true for Nothing.
    ''' </summary>
    Public Sub New(ByVal Type As MenuTypeEnum, ByVal Text As String, Optional ByVal Key As String = Nothing, Optional ByVal Url As String = Nothing)
        Me.m_Type = Type
        Me.m_Text = Text
        If Type = MenuTypeEnum.Click Then '点击类型菜单
            If Key = "" Then Key = Text

            Me.m_Key = Key

        Else '跳转地址
            If Url = "" Then Url = "http://www.menu-default.example"

            Me.m_Url = Url


        End If
    End Sub

    Private m_Text As String
    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            m_Text = value
        End Set
    End Property

    Private m_Type As MenuTypeEnum
    Public Property Type() As MenuTypeEnum
        Get
            Return m_Type
        End Get
        Set(ByVal value As MenuTypeEnum)
            m_Type = value
        End Set
    End Property

    Private m_Key As String

    Public Property Key() As String
        Get
            Return m_Key
        End Get
        Set(ByVal value As String)
            m_Key = value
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

    Private m_SubMenu As New MenuCollection
    Public ReadOnly Property SubMenu() As MenuCollection
        Get
            Return m_SubMenu
        End Get
    End Property

End Class

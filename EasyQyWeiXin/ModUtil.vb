Imports Newtonsoft.Json
Imports Easy.QyWeiXin.ModWeiXin
Imports System.Net
Imports System.Text
Imports System.IO
Imports Easy.Win.DB
Imports Easy.Win.EasyFC

''' <summary>
''' Wraps the enterprise account HTTP API for menus, users, departments, tags and OAuth login. Each
''' API method calls GetAccessToken, builds a URL from ApiBase and the shared AccessToken, sends it
''' through GetJsonData or PostJsonData, and maps the JSON reply onto Result or one of the private
''' reply classes below. Most writers report failure by showing errmsg in a message box and
''' returning False or -1. The list readers return whatever the reply deserialized to. GetUsers also
''' reads department ids from a database table through the shared connection.
''' </summary>
Module ModUtil
    ''' <summary>
    ''' Private reply shapes. Each extends Result so errcode and errmsg come along, and their field
    ''' names match the JSON keys Json.NET maps them from.
    ''' </summary>
    Private Class GroupUsers : Inherits Result
        Public userlist As userlist()
    End Class
    Private Class userlist
        Public userid As String
        Public name As String
    End Class
    Private Class Groups : Inherits Result
        Public department As GroupInfo()
    End Class
    Private Class GroupCreated : Inherits Result
        Public id As Integer
    End Class
    Private Class Tags : Inherits Result
        Public taglist As TagInfo()
    End Class
    Private Class userinfoByCode : Inherits Result
        Public UserId As String
        Public DeviceId As String
    End Class

    ''' <summary>
    ''' Posts the UTF-8 bytes of json_data and returns the reply body, read as UTF-8 and trimmed of
    ''' surrounding whitespace. ContentLength must be set before GetRequestStream is called. HTTP
    ''' error statuses surface as a WebException from GetResponse.
    ''' </summary>
    Public Function PostJsonData(ByVal url As String, ByVal json_data As String) As String
        Dim reply As String
        Dim request As HttpWebRequest, response As WebResponse
        request = WebRequest.Create(url)
        request.Method = "post"
        Dim byteValue As Byte() = Encoding.UTF8.GetBytes(json_data)
        request.ContentLength = byteValue.Length
        Dim writer As Stream = request.GetRequestStream()
        writer.Write(byteValue, 0, byteValue.Length)
        response = request.GetResponse()
        Dim readstream As StreamReader
        readstream = New StreamReader(response.GetResponseStream(), Encoding.UTF8)
        reply = readstream.ReadToEnd().Trim()
        readstream.Close()
        writer.Close()
        request = Nothing
        Return reply
    End Function
    ''' <summary>
    ''' GET counterpart of PostJsonData; unlike it, the reply is returned untrimmed.
    ''' </summary>
    Public Function GetJsonData(ByVal url As String) As String
        Dim reply As String
        Dim request As HttpWebRequest
        request = WebRequest.Create(url)
        request.Method = "get"
        Dim httpwebresponse = CType(request.GetResponse(), HttpWebResponse)
        Dim readstream As StreamReader
        readstream = New StreamReader(httpwebresponse.GetResponseStream(), Encoding.UTF8)
        reply = readstream.ReadToEnd()
        readstream.Close()
        readstream = Nothing
        Return reply
    End Function


#Region "菜单操作"
    ''' <summary>
    ''' Builds the menu JSON by hand and posts it for one agent, returning False at once, with no
    ''' network call, for an empty collection. Only two levels are emitted. A top entry with
    ''' children becomes {"name":...,"sub_button":[...]} and its own Type, Key and Url are dropped,
    ''' and the children's own SubMenu lists are ignored. A single click entry "A" with key "a"
    ''' yields {"button":[{"type":"click","name":"A","key":"a"}]}.
    ''' </summary>
    Public Function CreateMenu(ByVal Menus As MenuCollection, ByVal AgentID As Integer) As Boolean
        If Menus.Count = 0 Then
            Return False
        End If
        GetAccessToken()
        Dim rdata As String, json_data As String
        Dim url As String
        url = ApiBase & "/cgi-bin/menu/create?access_token=" & AccessToken & "&agentid=" & AgentID

        json_data = "{""button"":["
        For i = 0 To Menus.Count - 1
            If i > 0 Then json_data = json_data & ","
            Dim Menu As Menu = Menus(i)
            If Menu.SubMenu.Count > 0 Then
                ' JsonConvert.ToString adds the quotes and escapes the text, so names and keys may
                ' contain quotes or backslashes.
                json_data = json_data & "{""name"":" & JsonConvert.ToString(Menu.Text) & ",""sub_button"":["
                For j = 0 To Menu.SubMenu.Count - 1
                    Dim SubMenu As Menu = Menu.SubMenu(j)
                    If j > 0 Then json_data = json_data & ","
                    Select Case SubMenu.Type
                        Case Menu.MenuTypeEnum.Click
                            json_data = json_data & "{""type"":""click"",""name"":" & JsonConvert.ToString(SubMenu.Text) & ",""key"":" & JsonConvert.ToString(SubMenu.Key) & "}"
                        Case Menu.MenuTypeEnum.View
                            json_data = json_data & "{""type"":""view"",""name"":" & JsonConvert.ToString(SubMenu.Text) & ",""url"":" & JsonConvert.ToString(SubMenu.Url) & "}"
                    End Select
                Next
                json_data = json_data & "]}"
            Else
                Select Case Menu.Type
                    Case Menu.MenuTypeEnum.Click
                        json_data = json_data & "{""type"":""click"",""name"":" & JsonConvert.ToString(Menu.Text) & ",""key"":" & JsonConvert.ToString(Menu.Key) & "}"
                    Case Menu.MenuTypeEnum.View
                        json_data = json_data & "{""type"":""view"",""name"":" & JsonConvert.ToString(Menu.Text) & ",""url"":" & JsonConvert.ToString(Menu.Url) & "}"
                End Select
            End If
        Next
        json_data = json_data & "]}"

        rdata = PostJsonData(url, json_data)
        ' An empty reply counts as failure and shows no message. Otherwise the status is pulled
        ' from the reply text with GetSubString on "," and ":" and read with Val. Zero means
        ' success; any other value shows the raw reply.
        If rdata <> "" Then
            If Val(GetSubString(GetSubString(rdata, ",", 1), ":", 2)) = 0 Then
                Return True
            Else
                MsgBox(rdata)
            End If
        End If
        Return False
    End Function

#End Region
#Region "用户操作"
    ''' <summary>
    ''' Fetches one member's details. If deserialization throws, the message goes to the debug
    ''' output and an empty UserInfo is returned. An error reply that does parse is returned as it
    ''' deserialized.
    ''' </summary>
    Public Function GetUserInfo(ByVal UserID As String) As UserInfo
        GetAccessToken()
        Dim url As String
        url = ApiBase & "/cgi-bin/user/get?access_token=" & AccessToken & "&userid=" & UserID
        Dim rdata As String
        rdata = GetJsonData(url)
        Dim UserInfo As New UserInfo
        Try
            UserInfo = JsonConvert.DeserializeObject(rdata, GetType(UserInfo))
        Catch ex As Exception
            Debug.Print(ex.Message)
        End Try
        Return UserInfo
    End Function
    ''' <summary>
    ''' The whole UserInfo is serialized with Json.NET defaults, so unset reference fields go out as
    ''' null.
    ''' </summary>
    Public Function CreateUser(ByVal UserInfo As UserInfo) As Boolean
        GetAccessToken()
        Dim json_data As String
        json_data = JsonConvert.SerializeObject(UserInfo)
        Dim url As String
        url = ApiBase & "/cgi-bin/user/create?access_token=" & AccessToken
        Dim rdata As String
        rdata = PostJsonData(url, json_data)
        Dim Result As Result
        Result = JsonConvert.DeserializeObject(rdata, GetType(Result))
        If Result.errcode = 0 Then
            Return True
        Else
            MsgBox(Result.errmsg)
        End If
        Return False
    End Function
    ''' <summary>
    ''' Deletion is a GET with userid in the query, not a POST.
    ''' </summary>
    Public Function DeleteUser(ByVal UserID As String) As Boolean
        GetAccessToken()
        Dim url As String
        url = ApiBase & "/cgi-bin/user/delete?access_token=" & AccessToken & "&userid=" & UserID
        Dim rdata As String
        rdata = GetJsonData(url)
        Dim Result As Result
        Result = JsonConvert.DeserializeObject(rdata, GetType(Result))
        If Result.errcode = 0 Then
            Return True
        Else
            MsgBox(Result.errmsg)
        End If
        Return False
    End Function
    Public Function UpdateUser(ByVal UserInfo As UserInfo) As Boolean
        GetAccessToken()
        Dim json_data As String
        Dim url As String
        url = ApiBase & "/cgi-bin/user/update?access_token=" & AccessToken
        json_data = JsonConvert.SerializeObject(UserInfo)
        Dim rdata As String
        rdata = PostJsonData(url, json_data)
        Dim Result As Result
        Result = JsonConvert.DeserializeObject(rdata, GetType(Result))
        If Result.errcode = 0 Then
            Return True
        Else
            MsgBox(Result.errmsg)
        End If
        Return False
    End Function
    ''' <summary>
    ''' Collects full details for every member under each top-level department recorded for this
    ''' app. Returns Nothing when no row exists or no request succeeds, and departments whose reply
    ''' has a nonzero errcode are skipped silently.
    ''' </summary>
    Public Function GetUsers() As UserInfo()
        GetAccessToken()
        Dim Users As UserInfo() = Nothing
        Dim dtgroup As DataTable
        ' Single quotes in the app id are doubled so the value stays inside the SQL string
        ' literal.
        dtgroup = m_Connection.GetDataTable("Select FGroupID from t_weixin_usergroup where FAppID='" & Replace(m_AppId, "'", "''") & "' And FParentID=0")
        Dim url As String
        Dim rData As String
        Dim UsersOfGroup As GroupUsers
        For Each drgroup As DataRow In dtgroup.Rows
            ' fetch_child=1 also pulls members of sub-departments. Nothing removes duplicates, so
            ' a member found under two queried roots appears twice.
            url = ApiBase & "/cgi-bin/user/simplelist?access_token=" & AccessToken & "&department_id=" & drgroup("FGroupID") & "&fetch_child=1&status=0"
            rData = GetJsonData(url)
            UsersOfGroup = JsonConvert.DeserializeObject(rData, GetType(GroupUsers))
            If UsersOfGroup.errcode = 0 Then
                Dim last As Integer

                If Users Is Nothing Then
                    last = 0
                Else
                    last = Users.Length
                End If
                ' Grows the array to hold this batch after what is already there. With 3 users
                ' collected and 2 returned, last is 3 and the new upper bound is 2-1+3 = 4, so
                ' slots 3 and 4 are filled.
                ReDim Preserve Users(UsersOfGroup.userlist.Length - 1 + last)

                For i = 0 To UsersOfGroup.userlist.Length - 1
                    ' Makes one further GET per member, each through GetUserInfo.
                    Users(last + i) = GetUserInfo(UsersOfGroup.userlist(i).userid)
                Next
            End If
        Next
        dtgroup.Dispose() : dtgroup = Nothing
        Return Users
    End Function
#End Region
#Region "群组操作"
    Public Function GetUserGroup() As GroupInfo()
        GetAccessToken()
        Dim url As String
        url = ApiBase & "/cgi-bin/department/list?access_token=" & AccessToken
        Dim rdata As String
        rdata = GetJsonData(url)
        Dim Groups As Groups
        Groups = JsonConvert.DeserializeObject(rdata, GetType(Groups))
        ' A reply without a department list leaves this field, and so the result, Nothing.
        Return Groups.department
    End Function
    Public Function CreateUserGroup(ByVal ParentID As Integer, ByVal GroupName As String, ByVal Order As Integer) As Integer
        GetAccessToken()
        Dim json_data As String
        Dim url As String
        url = ApiBase & "/cgi-bin/department/create?access_token=" & AccessToken
        ' parentid and order are sent as quoted JSON strings; only the name goes through
        ' JsonConvert.ToString. Returns the new department id, or -1 after showing errmsg.
        json_data = "{""name"":" & JsonConvert.ToString(GroupName) & ",""parentid"":""" & ParentID & """,""order"":""" & Order & """}"
        Dim rdata As String
        rdata = PostJsonData(url, json_data)
        Dim GroupCreated As GroupCreated
        GroupCreated = JsonConvert.DeserializeObject(rdata, GetType(GroupCreated))
        If GroupCreated.errcode = 0 Then
            Return GroupCreated.id
        Else
            MsgBox(GroupCreated.errmsg)
        End If
        Return -1
    End Function
    Public Function ChangeGroupName(ByVal GroupID As Integer, ByVal NewName As String, ByVal ParentID As Integer, ByVal Order As Integer) As Boolean
        GetAccessToken()
        Dim json_data As String
        Dim url As String
        url = ApiBase & "/cgi-bin/department/update?access_token=" & AccessToken
        ' Same body as CreateUserGroup plus a numeric id, so an update also resends the parent and
        ' order.
        json_data = "{""id"":" & GroupID & ",""name"":" & JsonConvert.ToString(NewName) & ",""parentid"":""" & ParentID & """,""order"":""" & Order & """}"
        Dim rdata As String
        rdata = PostJsonData(url, json_data)
        Dim Result As Result
        Result = JsonConvert.DeserializeObject(rdata, GetType(Result))
        If Result.errcode = 0 Then
            Return True
        Else
            MsgBox(Result.errmsg)
        End If
        Return False
    End Function
    ''' <summary>
    ''' Deletion is again a GET, with the department id in the query.
    ''' </summary>
    Public Function DeleteUserGroup(ByVal GroupID As Integer) As Boolean
        GetAccessToken()
        Dim url As String
        url = ApiBase & "/cgi-bin/department/delete?access_token=" & AccessToken & "&id=" & GroupID
        Dim rdata As String
        rdata = GetJsonData(url)
        Dim Result As Result
        Result = JsonConvert.DeserializeObject(rdata, GetType(Result))
        If Result.errcode = 0 Then
            Return True
        Else
            MsgBox(Result.errmsg)
        End If
        Return False
    End Function

#End Region
#Region "标签操作"
    ''' <summary>
    ''' Returns Nothing when the reply carries no taglist.
    ''' </summary>
    Public Function GetTags() As TagInfo()
        GetAccessToken()
        Dim url As String
        url = ApiBase & "/cgi-bin/tag/list?access_token=" & AccessToken
        Dim rdata As String
        rdata = GetJsonData(url)
        Dim Tags As Tags
        Tags = JsonConvert.DeserializeObject(rdata, GetType(Tags))
        Return Tags.taglist
    End Function

#End Region
#Region "微信OAuth2.0"
    ''' <summary>
    ''' Builds the OAuth authorize address with scope snsapi_base and redirects the current ASP.NET
    ''' response there, so it needs a live HttpContext. redirect_uri is URL-encoded so that its own
    ''' query characters stay inside one parameter.
    ''' </summary>
    Public Sub SetUrlWithCode(ByVal redirect_uri As String, ByVal state As String)
        GetAccessToken()
        Dim url As String
        url = "https://open.weixin.qq.com/connect/oauth2/authorize?appid=" & m_AppId & "&redirect_uri=" & System.Web.HttpUtility.UrlEncode(redirect_uri) & "&response_type=code&scope=snsapi_base&state=" & state & "#wechat_redirect"
        ' 授权页面由用户的浏览器打开：把当前网页请求转到该地址
        System.Web.HttpContext.Current.Response.Redirect(url)
    End Sub
    ''' <summary>
    ''' agentid is fixed at 0. On failure (e.g. an invalid or expired code) no user id, an empty
    ''' string, is returned.
    ''' </summary>
    Public Function GetUserIDByCode(ByVal code As String) As String
        GetAccessToken()
        Dim rdata As String
        Dim url As String
        url = ApiBase & "/cgi-bin/user/getuserinfo?access_token=" & AccessToken & "&code=" & code & "&agentid=0"
        rdata = GetJsonData(url)
        Dim userinfoByCode As userinfoByCode
        userinfoByCode = JsonConvert.DeserializeObject(rdata, GetType(userinfoByCode))
        If userinfoByCode.errcode = 0 Then
            Return userinfoByCode.UserId
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Reports its result inverted relative to the other writers: an empty string means success,
    ''' otherwise errmsg is returned.
    ''' </summary>
    Public Function AuthSucc(ByVal userid As String) As String
        GetAccessToken()
        Dim rdata As String
        Dim url As String
        url = ApiBase & "/cgi-bin/user/authsucc?access_token=" & AccessToken & "&userid=" & userid
        rdata = GetJsonData(url)
        Dim Result As Result
        Result = JsonConvert.DeserializeObject(rdata, GetType(Result))
        If Result.errcode = 0 Then
            Return ""
        Else
            Return Result.errmsg
        End If
    End Function
#End Region
End Module

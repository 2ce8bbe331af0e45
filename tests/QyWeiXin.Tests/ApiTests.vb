Imports System.IO
Imports Easy.QyWeiXin
Imports Newtonsoft.Json.Linq
Imports Xunit

''' <summary>Users, departments, tags, menu, media and OAuth through Easy.QyWeiXin.Util against the stand-in server.</summary>
Public Class ApiTests

    <Fact>
    Public Sub Users_CreateUpdateGetDelete()
        ' AddCorp registers the corp id with its secret, and NewUtil is given the same pair.
        Dim Corp = Server.AddCorp("wxUsers", "sU")
        Dim u = NewUtil("wxUsers", "sU")
        Dim Info As New UserInfo With {.userid = "zhangsan", .name = "张三", .department = {1}, .mobile = "13800000000"}
        Assert.True(u.CreateUser(Info))
        ' Only the position changes, so the reread user must keep its name and department.
        Info.position = "会计"
        Assert.True(u.UpdateUser(Info))
        Dim Got As UserInfo = u.GetUserInfo("zhangsan")
        Assert.Equal("张三", Got.name)
        Assert.Equal("会计", Got.position)
        Assert.Equal({1}, Got.department)
        ' GetUsers lists the top groups of t_weixin_usergroup with their sub-departments.
        Dim Sub2 As Integer = u.CreateUserGroup(1, "车间", 1)
        Dim Sub3 As Integer = u.CreateUserGroup(Sub2, "一班", 1)
        Assert.True(u.CreateUser(New UserInfo With {.userid = "lisi", .name = "李四", .department = {Sub3}}))
        ' Sub2 becomes this app's only top group (FParentID 0), so GetUsers walks Sub2 and Sub3.
        ' It finds lisi but not zhangsan, who is in department 1.
        Cnn.Execute("Insert into t_weixin_usergroup (FAppID, FGroupID, FParentID) values (@p1, @p2, 0)", "wxUsers", Sub2)
        Assert.Equal({"lisi"}, u.GetUsers().Select(Function(x) x.userid).ToArray())
        Assert.True(u.DeleteUser("zhangsan"))
        ' The corp's Users table shows that the delete reached the server.
        Assert.False(Corp.Users.ContainsKey("zhangsan"))
    End Sub

    <Fact>
    Public Sub DepartmentsAndTags()
        Dim Corp = Server.AddCorp("wxDept", "sD")
        Corp.AddTag("经理")
        Dim u = NewUtil("wxDept", "sD")
        Dim id As Integer = u.CreateUserGroup(1, "财务部", 2)
        ' The root department is 1, so a new id must be above it.
        Assert.True(id > 1)
        Assert.True(u.ChangeGroupName(id, "财务中心", 1, 3))
        Dim g As GroupInfo = u.GetUserGroup().Single(Function(x) x.id = id)
        Assert.Equal("财务中心", g.name)
        Assert.Equal(1, g.parentid)
        Assert.True(u.DeleteUserGroup(id))
        ' After the delete, only the root department 1 is left.
        Assert.Equal({1}, u.GetUserGroup().Select(Function(x) x.id).ToArray())
        Dim t As TagInfo = u.GetTags().Single()
        Assert.Equal("经理", t.TagName)
        ' The one tag added to the corp gets id 1.
        Assert.Equal(1, t.TagID)
    End Sub

    <Fact>
    Public Sub RefusedCalls_ShowErrmsgAndReturnFailure()
        Server.AddCorp("wxRefuse", "sR")
        Dim u = NewUtil("wxRefuse", "sR")
        ' CloseMsgBox closes the message box the call shows and passes its text out through Shown.
        Dim Shown As String = Nothing
        Assert.True(u.CreateUser(New UserInfo With {.userid = "lisi", .name = "李四", .department = {1}}))
        ' Creating the same userid a second time is refused, and the call returns False.
        Assert.False(CloseMsgBox(Function() u.CreateUser(New UserInfo With {.userid = "lisi", .name = "李四", .department = {1}}), Shown))
        Assert.Equal("userid existed", Shown)
        Assert.False(CloseMsgBox(Function() u.UpdateUser(New UserInfo With {.userid = "nobody", .name = "x"}), Shown))
        Assert.Equal("userid not found", Shown)
        ' A failed department create returns -1 instead of an id.
        Assert.Equal(-1, CloseMsgBox(Function() u.CreateUserGroup(99, "无上级", 1), Shown))
        Assert.Equal("parent department not found", Shown)
        Assert.False(CloseMsgBox(Function() u.DeleteUserGroup(1), Shown))   ' root still holds lisi
        Assert.Equal("department contains user", Shown)
        ' A menu the server refuses: the raw reply is shown.
        Dim Menus As New MenuCollection
        ' The server refuses a click menu with an empty name. The whole reply, which holds code
        ' 40018, is shown.
        Menus.Add(New Menu(Menu.MenuTypeEnum.Click, ""))
        Assert.False(CloseMsgBox(Function() Util.CreateMenu(Menus, 1), Shown))
        Assert.Contains("40018", Shown)
    End Sub

    <Fact>
    Public Sub Menu_PostsButtonsWithSubMenus()
        Dim Corp = Server.AddCorp("wxMenu", "sM")
        NewUtil("wxMenu", "sM")
        ' An empty collection returns False.
        Assert.False(Util.CreateMenu(New MenuCollection, 7))
        Dim Menus As New MenuCollection
        Menus.Add(New Menu(Menu.MenuTypeEnum.Click, "考勤"))
        Dim Salary As New Menu("工资")
        Salary.SubMenu.Add(New Menu(Menu.MenuTypeEnum.Click, "本月工资", "pay_this"))
        ' A View menu skips the key argument and takes the url as its fourth argument.
        Salary.SubMenu.Add(New Menu(Menu.MenuTypeEnum.View, "工资查询", , "http://127.0.0.1/pay"))
        Menus.Add(Salary)
        Assert.True(Util.CreateMenu(Menus, 7))
        ' A top-level click menu with no key takes its name as the key. A menu with sub-menus has
        ' a name and sub_button but no type.
        Assert.Equal("{""button"":[{""type"":""click"",""name"":""考勤"",""key"":""考勤""}," &
                     "{""name"":""工资"",""sub_button"":[{""type"":""click"",""name"":""本月工资"",""key"":""pay_this""}," &
                     "{""type"":""view"",""name"":""工资查询"",""url"":""http://127.0.0.1/pay""}]}]}", Corp.Menus(7))
    End Sub

    <Fact>
    Public Sub Media_UploadAndDownloadByteForByte()
        Server.AddCorp("wxMedia", "sMe")
        Dim u = NewUtil("wxMedia", "sMe")
        Dim Bytes(4095) As Byte
        For i As Integer = 0 To Bytes.Length - 1
            ' The i \ 256 term shifts each 256-byte block, so the 4096 bytes are not repeats of
            ' one block, and a truncated or reordered download would differ.
            Bytes(i) = CByte((i * 7 + i \ 256) Mod 256)
        Next
        Dim Src As String = Path.Combine(Path.GetTempPath(), "wx_media_src.bin")
        Dim Dst As String = Path.Combine(Path.GetTempPath(), "wx_media_dst.bin")
        File.WriteAllBytes(Src, Bytes)
        Dim MediaID As String = u.UploadMedia(Src, "file")
        Assert.StartsWith("M", MediaID)
        Assert.Null(u.UploadMedia(Src, "bad"))    ' an error reply gives no media id
        Assert.Equal(Bytes, u.DownloadMedia(MediaID))
        ' This overload writes the download to Dst instead of returning the bytes.
        u.DownloadMedia(MediaID, Dst)
        Assert.Equal(Bytes, File.ReadAllBytes(Dst))
        ' A missing source file throws with 不存在 in its message rather than returning Nothing.
        Dim ex = Assert.Throws(Of Exception)(Function() u.UploadMedia(Src & ".missing", "file"))
        Assert.Contains("不存在", ex.Message)
    End Sub

    <Fact>
    Public Sub OAuth_UserIDByCodeAndAuthSucc()
        Dim Corp = Server.AddCorp("wxOAuth", "sO")
        Dim u = NewUtil("wxOAuth", "sO")
        Assert.True(u.CreateUser(New UserInfo With {.userid = "wangwu", .name = "王五", .department = {1}}))
        ' IssueCode gives a code that signs in wangwu once.
        Dim Code As String = Corp.IssueCode("wangwu")
        Assert.Equal("wangwu", u.GetUserIDByCode(Code))
        Assert.Equal("", u.GetUserIDByCode(Code))    ' a used code gives no user, not the error text
        ' AuthSucc returns an empty string on success, sets the user's status to 1, and returns
        ' the errmsg on failure.
        Assert.Equal("", u.AuthSucc("wangwu"))
        Assert.Equal(1, CInt(Corp.Users("wangwu")("status")))
        Assert.Equal("userid not found", u.AuthSucc("nobody"))
    End Sub
End Class

Imports Xunit

' One test per job of the main program, each run through ModMain.Main and frmMain as a user runs them.
Public Class MainProgramTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each Fact, so every test begins with
    ''' FreshMachine: a new server folder, no User.ini, and no installed database files in DataDir.
    ''' Each test therefore runs as a first start.
    ''' </summary>
    Public Sub New()
        FreshMachine()
    End Sub

    ''' <summary>
    ''' Shutdown runs first so the program thread has ended before LeaveMachine closes the
    ''' connection and deletes files. RegisterAttachKey is reset because the ModMain EasyUser object
    ''' outlives each run in this process, and EditionKeys_HideLayers_AndLimitReports sets it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Shutdown()
        EasyUser.RegisterAttachKey = ""
        LeaveMachine()
    End Sub

    ''' <summary>
    ''' Member reads a property first and falls back to a field, so this reaches the Friend frmNvg
    ''' member of the main window.
    ''' </summary>
    Private Shared Function Nvg(ByVal Main As Form) As Form
        Return CType(Member(Main, "frmNvg"), Form)
    End Function

    ''' <summary>
    ''' The navigation panel sits inside the navigation form. Tests read its ActiveLayerID and the
    ''' button names in Commands through it.
    ''' </summary>
    Private Shared Function Panel(ByVal Main As Form) As Easy.Win.MainMenu.NavigationPanel
        Return CType(Member(Nvg(Main), "NavigationPanel1"), Easy.Win.MainMenu.NavigationPanel)
    End Function

    ' Opens a window by a command, checks it shows, closes it.
    Private Shared Function Opens(ByVal Main As Form, ByVal Command As String, ByVal WindowName As String) As Form
        ' The click is posted rather than waited on, because the command may show a modal window
        ' that would block Invoke. Window then polls for a visible form with that name for up to
        ' 30 seconds.
        Click(Main, Command, False)
        Dim w As Form = Window(WindowName)
        Return w
    End Function

    Private Shared Sub CloseWindow(ByVal w As Form)
        ' Close has to run on the program thread that owns the form, so it goes through Invoke.
        OnUi(w, Sub() w.Close())
    End Sub

    <Fact>
    Public Sub FirstStart_InstallsDatabase_SignsIn_NavigationIsTab0()
        Dim Main As Form = StartToMainWindow()
        ' FreshMachine deleted EasyRsGz.mdf from DataDir, so finding it there after sign-in shows
        ' that the first start set up the database.
        Assert.True(IO.File.Exists(IO.Path.Combine(DataDir, "EasyRsGz.mdf")))
        Dim Tabs As Easy.Win.MdiTabControl.TabControl = CType(Member(Main, "TabControl1"), Easy.Win.MdiTabControl.TabControl)
        ' Tab 0 holds the very same navigation form and is Fixed.
        Assert.Same(Nvg(Main), Tabs.TabPages(0).Form)
        Assert.True(Tabs.TabPages(0).Fixed)
        Assert.Equal("操作员:系统管理员", GetText(Main, "stbUserName"))
        ExitProgram(Main)
    End Sub

    <Fact>
    Public Sub WrongPassword_IsRefused()
        Start()
        ' A wrong password leaves frmLogin open with its message. Cancel must then end the program
        ' thread, and Ended rethrows any exception that ModMain.Main raised.
        SignIn("Admin", "wrong")
        Dim f As Form = Window("frmLogin")
        Assert.Equal("操作员或密码不正确！", GetText(f, "lblMessage"))
        Click(f, "btnCancel")
        Assert.True(Ended())
        Assert.False(IsOpen("frmMain"))
    End Sub

    <Fact>
    Public Sub TrialOver_SignInIsRefused()
        ' The trial start is saved as a local value dated 30 days before today, in yyyy-MM-dd
        ' form, before the program reads it.
        EasyUser.SaveLocalValue("EasyUser-TryStart-人事工资", Format(Today.AddDays(-30), "yyyy-MM-dd"))
        Start()
        SignIn("Admin", "")
        Dim f As Form = Window("frmLogin")
        Assert.Contains("试用期已过", GetText(f, "lblMessage"))
        Click(f, "btnCancel")
        Assert.True(Ended())
        Assert.False(IsOpen("frmMain"))
    End Sub

    <Fact>
    Public Sub DatabaseMissing_AndInstallFails_SignInIsRefused()
        ' FreshMachine already removed the .mdf and .ldf files; removing the Data\EasyRsGz source
        ' too leaves nothing to install from.
        InstallSource(False)
        Start()
        SignIn("Admin", "")
        Dim f As Form = Window("frmLogin")
        Assert.StartsWith("数据库连接失败", GetText(f, "lblMessage"))
        Click(f, "btnCancel")
        Assert.True(Ended())
        ' ServerDir is the folder passed in EASY_SQLSERVER_DIR. No .mdf there means the failed
        ' install copied nothing.
        Assert.False(IO.File.Exists(IO.Path.Combine(ServerDir, "EasyRsGz.mdf")))
    End Sub

    <Fact>
    Public Sub Register_AlwaysRefuses()
        Dim Main As Form = StartToMainWindow()
        Dim f As Form = Opens(Main, "cmdSN", "frmRegister")
        SetText(f, "txtClientName", "测试单位")
        SetText(f, "txtSN", "1234-5678")
        Click(f, "btnOK")
        Assert.Equal("注册码无效，注册失败！", GetText(f, "lblMessage"))
        Click(f, "btnCancel")
        Assert.Equal("", EasyUser.ClientName)
        Assert.Equal("", EasyUser.RegisterAttachKey)
        ExitProgram(Main)
    End Sub

    <Fact>
    Public Sub StartAndExitScripts_Run_WithTheNineGlobals()
        ' The first run installs the database so that t_Script exists. The scripts are added
        ' between runs, so only the second start meets them.
        ExitProgram(StartToMainWindow())
        Using c As Easy.Win.EasyDBConnection = Db()
            ' Each script writes its own log text, so the counts below can tell the start script
            ' from the exit script. One uses the Cnn global and the other uses EasyUser.
            c.Execute("Insert Into t_Script(FScriptName,FScript) Values('ApplicationStart',@p1)", "Cnn.Execute ""Insert Into t_OperateLog(FDescript) Values('start script')""")
            c.Execute("Insert Into t_Script(FScriptName,FScript) Values('ApplicationExit',@p1)", "EasyUser.WriteOperateLog ""exit script"", 0")
        End Using
        Dim Engines As New List(Of Easy.Win.EasyUser.VBAEngine)
        ' The event lives on the shared EasyUser, so the handler is removed in Finally to keep
        ' later runs from adding engines to this list.
        Dim h As New Easy.Win.EasyUser.EventHandler.OnBeforeVBAEngineCompileEventHandler(Sub(s, e) Engines.Add(e.Engine))
        AddHandler EasyUser.EventHandler.OnBeforeVBAEngineCompile, h
        Try
            ExitProgram(StartToMainWindow())
        Finally
            RemoveHandler EasyUser.EventHandler.OnBeforeVBAEngineCompile, h
        End Try
        ' Two engines are expected, matching the two script rows added above.
        Assert.Equal(2, Engines.Count)
        ' Assert.Equal compares the arrays in order, so the nine globals must be registered in
        ' exactly this order.
        Assert.Equal({"Cnn", "EasyBase", "EasyUser", "EasyFc", "EasyBill", "EasyReport", "EasyWhere", "EasyPrint", "EasyRSGZ"}, Engines(0).GlobalObjects.Keys.ToArray())
        ' Assert.Same checks identity: the engine holds ModMain's own EasyUser object.
        Assert.Same(EasyUser, Engines(0).GlobalObjects("EasyUser"))
        Using c As Easy.Win.EasyDBConnection = Db()
            Assert.Equal(1, CInt(c.GetSingleValue("Select count(*) from t_OperateLog Where FDescript='start script'")))
            Assert.Equal(1, CInt(c.GetSingleValue("Select count(*) from t_OperateLog Where FDescript='exit script'")))
        End Using
    End Sub

    <Fact>
    Public Sub NavigationLayers_SwitchByToolbar_LayerKeptForNextStart()
        Dim Main As Form = StartToMainWindow()
        Dim p As Easy.Win.MainMenu.NavigationPanel = Panel(Main)
        ' The first entry is the expected ActiveLayerID. The rest are the command button names in
        ' the panel's control order.
        Dim Expected As New Dictionary(Of String, String()) From {
            {"cmdPersonalMgr", {"人事管理", "SignIn", "SignOut", "ReadCard"}},
            {"cmdCheckOnWorkMgr", {"考勤管理", "WorkSchemeMgr", "WorkCardDataMgr", "WorkCalculateMgr", "WorkCountMgr", "WorkDataClearUp", "DeviceMgr"}},
            {"cmdSystemMgr", {"系统管理", "DBBackup", "DBInitialize"}},
            {"cmdPayMgr", {"工资管理", "PayProjectMgr", "ProjectDistribute", "StandardPayMgr", "MonthPayMgr"}}}
        For Each k As String In Expected.Keys
            Click(Main, k)
            Assert.Equal(Expected(k)(0), OnUi(Main, Function() p.ActiveLayerID))
            Assert.Equal(Expected(k).Skip(1).ToArray(), OnUi(Main, Function() p.Commands.Controls.Cast(Of Control).Select(Function(b) b.Name).ToArray()))
        Next
        ' The layer left active at exit must come back as the active layer on the next start.
        Click(Main, "cmdCheckOnWorkMgr")
        ExitProgram(Main)
        Main = StartToMainWindow()
        Assert.Equal("考勤管理", OnUi(Main, Function() Panel(Main).ActiveLayerID))
        ExitProgram(Main)
    End Sub

    <Fact>
    Public Sub EveryNavigationCommand_ReachesItsCall()
        Dim Main As Form = StartToMainWindow()
        Dim p As Easy.Win.MainMenu.NavigationPanel = Panel(Main)
        Dim Opened As New List(Of String)
        For Each Layer As String In {"cmdPersonalMgr", "cmdCheckOnWorkMgr", "cmdPayMgr", "cmdSystemMgr"}
            Click(Main, Layer)
            For Each Name As String In OnUi(Main, Function() p.Commands.Controls.Cast(Of Control).Select(Function(b) b.Name).ToArray())
                ' The snapshot lets NewWindow pick out whatever the command showed, message boxes
                ' included, rather than a window that was already open.
                Dim Before As List(Of Form) = Shown()
                ClickNavigation(Main, p, Name)
                Dim w As Form = NewWindow(Before)
                Assert.True(w IsNot Nothing, Name & " opened no window")
                Opened.Add(Name & ":" & OnUi(w, Function() w.Text))
                CloseWindow(w)
                ' A closed form may still be listed by OpenForms while hidden, so gone, disposed
                ' or hidden all count as closed.
                Assert.True(Gone(w.Name) OrElse w.IsDisposed OrElse Not OnUi(w, Function() w.Visible))
            Next
        Next
        ' 15 is the total of the layer button counts in the Expected table of the test above: 3 +
        ' 6 + 4 + 2.
        Assert.Equal(15, Opened.Count)
        ExitProgram(Main)
    End Sub

    <Fact>
    Public Sub MenuAndToolbarCommands_OpenTheirWindows()
        Dim Main As Form = StartToMainWindow()
        ' Each entry holds a command name and a window name, separated by a space.
        For Each c As String In {"cmdBaseMgr frmBaseMgr", "cmdUserMgr frmUserMgr", "cmdReports frmReportList", "cmdCheckCenter frmBillMgrCenter",
                                 "cmdOperaterLog frmOperateLog", "cmdCodeFormatMgr frmCodeFormat", "cmdUpdateModeSet frmUpdateModeSet",
                                 "cmdNvgOption frmNvgOption", "cmdAbout frmAbout"}
            CloseWindow(Opens(Main, c.Split(" "c)(0), c.Split(" "c)(1)))
        Next
        ' 在线升级 starts the updater Start.exe beside the program (none beside the test runner: a message says so)
        Dim Shown1 As List(Of Form) = Shown()
        ' With no Start.exe beside the test runner, the command shows a message box whose title is
        ' the program name.
        Click(Main, "cmdUpdateOnLine", False)
        Dim m As Form = NewWindow(Shown1)
        Assert.Equal(EasyUser.ProgramName, OnUi(m, Function() m.Text))
        CloseWindow(m)
        ' 系统挂起: only the operator's password unlocks
        Dim f As Form = Opens(Main, "cmdLockSystem", "frmLockSystem")
        ' A wrong password must keep the lock window open. Admin's empty password then unlocks it.
        SetText(f, "txtPassword", "x")
        Click(f, "btnOK")
        Assert.True(IsOpen("frmLockSystem"))
        SetText(f, "txtPassword", "")
        Click(f, "btnOK")
        ' 数据备份 writes the backup file
        Dim Backup As String = IO.Path.Combine(ServerDir, "menu.bak")
        f = Opens(Main, "cmdDBBackup", "frmDBBackup")
        ' The backup goes into ServerDir, so LeaveMachine removes it together with the folder.
        SetText(f, "txtFile", Backup)
        Click(f, "btnOK")
        Assert.True(IO.File.Exists(Backup))
        ' 刷新导航图 shows a command added to the database since
        Using c As Easy.Win.EasyDBConnection = Db()
            c.Execute("Insert Into t_menu_nvg_command(FLayerID,FCommandName,FText,FIndex) Values('系统管理','NewCmd','新命令',9)")
        End Using
        ' The 系统管理 layer is made active first, because the new command is added to that layer.
        Click(Main, "cmdSystemMgr")
        Click(Main, "cmdRefreshNvgMenu")
        Assert.NotNull(OnUi(Main, Function() Panel(Main).Commands.Controls("NewCmd")))
        ' 更换操作员 signs in again and hands the new connection to every module, EasyOA included
        Dim Old As Object = EasyUser.Connection
        ' The click is posted because changing operator shows frmLogin modally, and SignIn waits
        ' for that window.
        Click(Main, "cmdChangeUser", False)
        SignIn("Admin", "")
        Dim Oa As Easy.Win.OA.EasyOA = CType(ModMainField("EasyOA"), Easy.Win.OA.EasyOA)
        Dim Until As Date = Now.AddSeconds(10)
        ' The new connection reaches EasyOA on the program thread after sign-in, so the test polls
        ' for up to 10 seconds.
        While (EasyUser.Connection Is Old OrElse Oa.Connection IsNot EasyUser.Connection) AndAlso Now < Until
            Threading.Thread.Sleep(100)
        End While
        Assert.NotSame(Old, EasyUser.Connection)
        Assert.Same(EasyUser.Connection, Oa.Connection)
        ' 显示logo栏 / 显示消息面板 toggle and are kept for the next start
        Click(Main, "cmdShowLogoPanel")
        Click(Main, "cmdShowMessagePanel")
        ' The logo toggle hides Panel1, and the message-panel toggle collapses Panel2 of
        ' SplitContainer1. Both states must survive a restart.
        Assert.False(OnUi(Main, Function() CType(Member(Main, "Panel1"), Control).Visible))
        ExitProgram(Main)
        Main = StartToMainWindow()
        Assert.False(OnUi(Main, Function() CType(Member(Main, "Panel1"), Control).Visible))
        Assert.True(OnUi(Main, Function() CType(Member(Main, "SplitContainer1"), SplitContainer).Panel2Collapsed))
        ExitProgram(Main)
    End Sub

    <Fact>
    Public Sub Help_LeavesOneMainWindow_NavigationCommandsRunOnce()
        Dim Main As Form = StartToMainWindow()
        Dim Before As List(Of Form) = Shown()
        Click(Main, "cmdHelp", False)
        CloseWindow(NewWindow(Before))
        Click(Main, "cmdSystemMgr")
        ClickNavigation(Main, Panel(Main), "DBInitialize")
        CloseWindow(Window("frmSysInitialize"))
        Assert.True(Gone("frmSysInitialize"))
        ' After waiting 1.5 seconds, the window must still be closed; a command run twice would
        ' have shown it again.
        Threading.Thread.Sleep(1500)
        Assert.False(IsOpen("frmSysInitialize"))
        ExitProgram(Main)
    End Sub

    <Fact>
    Public Sub EditionKeys_HideLayers_AndLimitReports()
        ' The key is set before start. 人事工资 hides the attendance layer and keeps pay; 人事 below
        ' also hides pay, in both the main and navigation toolbars.
        EasyUser.RegisterAttachKey = "人事工资"
        Dim Main As Form = StartToMainWindow()
        Assert.False(OnUi(Main, Function() Item(Main, "cmdCheckOnWorkMgr").Available))
        Assert.True(OnUi(Main, Function() Item(Main, "cmdPayMgr").Available))
        ExitProgram(Main)
        EasyUser.RegisterAttachKey = "人事"
        Main = StartToMainWindow()
        Assert.False(OnUi(Main, Function() Item(Main, "cmdCheckOnWorkMgr").Available))
        Assert.False(OnUi(Main, Function() Item(Main, "cmdPayMgr").Available))
        Assert.False(OnUi(Main, Function() Item(Nvg(Main), "cmdPayMgr").Available))
        Dim f As Easy.Win.FrameworkForm = CType(Opens(Main, "cmdReports", "frmReportList"), Easy.Win.FrameworkForm)
        ' The Rows.Count > 0 check is needed because All on an empty table would pass without
        ' showing any limit.
        Assert.True(OnUi(f, Function() f.Table.Rows.Count > 0 AndAlso f.Table.Rows.Cast(Of DataRow).All(Function(r) CStr(r("FCode")).StartsWith("01"))))
        CloseWindow(f)
        ExitProgram(Main)
    End Sub
    <Fact>
    Public Sub SignInSwitchesAutoSignIn_NextStartPunchesOnce()
        Dim Main As Form = StartToMainWindow()
        Using c As Easy.Win.EasyDBConnection = Db()
            ' Employee E001 carries card C100 and parent 1, and Admin is linked to employee 1 so
            ' the sign-in window has someone to show.
            c.Execute("Insert Into t_Employee(FCode,FName,FParentID,FWorkCardID) Values('E001','张三',1,'C100')")
            c.Execute("Update t_User Set FEmpID=1 Where FName='Admin'")
        End Using
        ' 签到 window: 启动程序时自动签到 ticked, no punch now
        Click(Main, "cmdPersonalMgr")
        ClickNavigation(Main, Panel(Main), "SignIn")
        Dim f As Form = Window("frmSignIn")
        Assert.Equal("E001 张三", GetText(f, "lblEmp"))
        ' Ticking automatic sign-in and cancelling must save the setting without a punch now. The
        ' next start must add exactly one.
        OnUi(f, Sub() CType(Find(f, "chkAutoSignIn"), CheckBox).Checked = True)
        Click(f, "btnCancel")
        ExitProgram(Main)
        Main = StartToMainWindow()
        Using c As Easy.Win.EasyDBConnection = Db()
            ' The query joins the count, the card and the department with '|'. "1|C100|1" means
            ' one row with card C100 and the employee's parent 1.
            Assert.Equal("1|C100|1", CStr(c.GetSingleValue("Select count(*) || '|' || max(FCardID) || '|' || max(FDeptID) from chk_Emp_WorkCard_Data Where FEmpID=1")))
        End Using
        ExitProgram(Main)
    End Sub
End Class

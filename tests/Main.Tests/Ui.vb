Imports System.Reflection
Imports System.Threading

' Runs the main program (its entry point ModMain.Main) on its own thread, as a user starts it, and drives its
' windows from the test thread: finds them among the open forms, fills fields, clicks buttons and commands.
Public Module Ui
    Public ReadOnly Program As Assembly = Assembly.Load("通用人事工资管理系统")
    Public ServerDir As String
    Private m_Thread As Thread
    Private m_Error As Exception
    Private ReadOnly Seen As New List(Of Form)

    ' A fresh, empty server folder and no local values (first start); Data\EasyRsGz beside the running program.
    Public Sub FreshMachine()
        ' The connection of the previous run (the process of a real run would have ended with it).
        If EasyUser.Connection IsNot Nothing Then EasyUser.Connection.Close()
        ServerDir = IO.Path.Combine(IO.Path.GetTempPath(), "easyrsgz-srv-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(ServerDir)
        Environment.SetEnvironmentVariable("EASY_SQLSERVER_DIR", ServerDir)
        Dim Local As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Easy.Win.EasyFC).Assembly.Location), "User.ini")
        If IO.File.Exists(Local) Then IO.File.Delete(Local)
        InstallSource(True)
        For Each f As String In {"EasyRsGz.mdf", "EasyRsGz.ldf"}
            If IO.File.Exists(IO.Path.Combine(DataDir, f)) Then IO.File.Delete(IO.Path.Combine(DataDir, f))
        Next
    End Sub

    ' Takes away what the test put beside the runner and the server folder.
    Public Sub LeaveMachine()
        If EasyUser.Connection IsNot Nothing Then EasyUser.Connection.Close()
        For Each f As String In {"EasyRsGz", "EasyRsGz.mdf", "EasyRsGz.ldf"}
            If IO.File.Exists(IO.Path.Combine(DataDir, f)) Then IO.File.Delete(IO.Path.Combine(DataDir, f))
        Next
        If IO.Directory.Exists(DataDir) AndAlso IO.Directory.GetFileSystemEntries(DataDir).Length = 0 Then IO.Directory.Delete(DataDir)
        Try
            IO.Directory.Delete(ServerDir, True)
        Catch ex As IO.IOException
        End Try
    End Sub

    ' Application.StartupPath\Data, where ModMain's ConnectDBError handler looks for the database to install.
    Public ReadOnly Property DataDir As String
        Get
            Return IO.Path.Combine(Application.StartupPath, "Data")
        End Get
    End Property

    Public Sub InstallSource(ByVal Present As Boolean)
        Dim Target As String = IO.Path.Combine(DataDir, "EasyRsGz")
        If Present Then
            IO.Directory.CreateDirectory(DataDir)
            IO.File.Copy(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Ui).Assembly.Location), "Data", "EasyRsGz"), Target, True)
        ElseIf IO.File.Exists(Target) Then
            IO.File.Delete(Target)
        End If
    End Sub

    Public Function ModMainField(ByVal Name As String) As Object
        Return Program.GetType("通用人事工资管理系统.ModMain").GetField(Name, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
    End Function

    Public ReadOnly Property EasyUser As Easy.Win.EasyUser.EasyUser
        Get
            Return CType(ModMainField("EasyUser"), Easy.Win.EasyUser.EasyUser)
        End Get
    End Property

    ' Starts the program (ModMain.Main).
    Public Sub Start()
        m_Error = Nothing
        m_Thread = New Thread(Sub()
                                  Try
                                      Program.EntryPoint.Invoke(Nothing, Nothing)
                                  Catch ex As Exception
                                      m_Error = ex
                                  End Try
                                  ' The process of a real run ends here; this one goes on, so the run's windows are
                                  ' disposed on their own thread (not later by the finalizer).
                                  For Each f As Form In Seen.ToArray()
                                      Try
                                          If Not f.IsDisposed Then f.Dispose()
                                      Catch
                                      End Try
                                  Next
                                  Seen.Clear()
                              End Sub)
        m_Thread.SetApartmentState(ApartmentState.STA)
        m_Thread.IsBackground = True
        m_Thread.Start()
    End Sub

    ' Waits for the program to end; True when it did.
    Public Function Ended(Optional ByVal Seconds As Integer = 20) As Boolean
        Dim ok As Boolean = m_Thread.Join(Seconds * 1000)
        If m_Error IsNot Nothing Then Throw New Exception("程序出错", m_Error)
        Return ok
    End Function

    Private Function OpenForms() As List(Of Form)
        Dim r As New List(Of Form)
        Try
            For Each f As Form In Application.OpenForms
                r.Add(f)
            Next
        Catch ex As InvalidOperationException
        End Try
        Return r
    End Function

    ' The shown window named Name (waits for it).
    Public Function Window(ByVal Name As String, Optional ByVal Seconds As Integer = 30) As Form
        Dim Until As Date = Now.AddSeconds(Seconds)
        Do
            For Each f As Form In OpenForms()
                If f.Name = Name AndAlso f.Visible AndAlso Not f.IsDisposed Then
                    If Not Seen.Contains(f) Then Seen.Add(f)
                    Return f
                End If
            Next
            If m_Error IsNot Nothing Then Throw New Exception("程序出错", m_Error)
            Thread.Sleep(100)
        Loop While Now < Until
        Throw New TimeoutException("窗口没有出现：" & Name & "（打开的：" & String.Join(",", OpenForms().Select(Function(f) f.Name & If(f.Enabled, "", "-disabled") & If(f.Controls("lblMessage") IsNot Nothing, ":" & f.Controls("lblMessage").Text, "")).ToArray()) & "）")
    End Function

    ' The window that shows next besides Before (a dialog of any kind, message boxes included).
    Public Function NewWindow(ByVal Before As List(Of Form), Optional ByVal Seconds As Integer = 20) As Form
        Dim Until As Date = Now.AddSeconds(Seconds)
        Do
            For Each f As Form In OpenForms()
                If f.Visible AndAlso Not f.IsDisposed AndAlso Not Before.Contains(f) Then Return f
            Next
            Thread.Sleep(100)
        Loop While Now < Until
        Return Nothing
    End Function

    Public Function Shown() As List(Of Form)
        Return OpenForms().FindAll(Function(f) f.Visible)
    End Function

    ' Waits until no window named Name shows; True when it went.
    Public Function Gone(ByVal Name As String, Optional ByVal Seconds As Integer = 10) As Boolean
        Dim Until As Date = Now.AddSeconds(Seconds)
        While IsOpen(Name) AndAlso Now < Until
            Thread.Sleep(100)
        End While
        Return Not IsOpen(Name)
    End Function

    Public Function IsOpen(ByVal Name As String) As Boolean
        Return OpenForms().Exists(Function(f) f.Name = Name AndAlso f.Visible AndAlso Not f.IsDisposed)
    End Function

    ' Runs Action on the window's thread and waits for it.
    Public Function OnUi(Of T)(ByVal f As Form, ByVal Action As Func(Of T)) As T
        Return CType(f.Invoke(Action), T)
    End Function
    Public Sub OnUi(ByVal f As Form, ByVal Action As Action)
        f.Invoke(Action)
    End Sub

    ' Starts Action on the window's thread without waiting (for clicks that open a dialog).
    Public Sub Post(ByVal f As Form, ByVal Action As Action)
        f.BeginInvoke(Action)
    End Sub

    Public Function Find(ByVal Parent As Control, ByVal Name As String) As Control
        Dim c() As Control = Parent.Controls.Find(Name, True)
        If c.Length = 0 Then Return Nothing
        Return c(0)
    End Function

    Public Sub SetText(ByVal f As Form, ByVal Name As String, ByVal Text As String)
        OnUi(f, Sub() Find(f, Name).Text = Text)
    End Sub

    Public Function GetText(ByVal f As Form, ByVal Name As String) As String
        Return OnUi(f, Function() If(Find(f, Name) IsNot Nothing, Find(f, Name).Text, Item(f, Name).Text))
    End Function

    ' Clicks a button (or tool button) of the window; Wait:=False when the click opens a dialog.
    Public Sub Click(ByVal f As Form, ByVal Name As String, Optional ByVal Wait As Boolean = True)
        Ready(f, Function() f.Enabled AndAlso (Find(f, Name) Is Nothing OrElse Find(f, Name).CanSelect))
        Dim a As Action = Sub()
                              Dim c As Control = Find(f, Name)
                              If TypeOf c Is Button Then
                                  CType(c, Button).PerformClick()
                              Else
                                  Dim it As ToolStripItem = Item(f, Name)
                                  If it Is Nothing Then Throw New ArgumentException("没有找到：" & Name)
                                  it.PerformClick()
                              End If
                          End Sub
        If Wait Then OnUi(f, a) Else Post(f, a)
    End Sub

    ' Waits until the window's state allows a user's click (Mono re-enables windows after a dialog a little later).
    Public Sub Ready(ByVal f As Form, ByVal Condition As Func(Of Boolean))
        Dim Until As Date = Now.AddSeconds(10)
        While Not OnUi(f, Condition) AndAlso Now < Until
            Thread.Sleep(100)
        End While
    End Sub

    ' Clicks a button of the navigation panel.
    Public Sub ClickNavigation(ByVal Main As Form, ByVal p As Control, ByVal Name As String)
        Ready(Main, Function() Main.Enabled AndAlso p.Controls.Find(Name, True)(0).CanSelect)
        Post(Main, Sub() CType(p.Controls.Find(Name, True)(0), Button).PerformClick())
    End Sub

    ' Closes whatever the program still shows (after a failed test) and waits for it to end.
    Public Sub Shutdown()
        If m_Thread Is Nothing OrElse Not m_Thread.IsAlive Then Exit Sub
        Dim Main As Form = OpenForms().Find(Function(x) x.Name = "frmMain")
        Dim Until As Date = Now.AddSeconds(20)
        While m_Thread.IsAlive AndAlso Now < Until
            Dim Forms As List(Of Form) = OpenForms().FindAll(Function(x) x.Visible AndAlso x.TopLevel)
            If Forms.Count > 0 Then
                Dim Last As Form = Forms(Forms.Count - 1)
                Try
                    Last.BeginInvoke(New Action(Sub()
                                                    Last.DialogResult = DialogResult.Cancel
                                                    Last.Close()
                                                End Sub))
                Catch
                End Try
            End If
            m_Thread.Join(500)
        End While
        If Main IsNot Nothing Then Detach(Main)
    End Sub

    ' The menu or tool-bar item named Name anywhere in the window's menus and tool bars.
    Public Function Item(ByVal f As Control, ByVal Name As String) As ToolStripItem
        For Each c As Control In f.Controls
            If TypeOf c Is ToolStrip Then
                Dim it As ToolStripItem = InItems(CType(c, ToolStrip).Items, Name)
                If it IsNot Nothing Then Return it
            End If
            Dim r As ToolStripItem = Item(c, Name)
            If r IsNot Nothing Then Return r
        Next
        Return Nothing
    End Function

    Private Function InItems(ByVal Items As ToolStripItemCollection, ByVal Name As String) As ToolStripItem
        For Each it As ToolStripItem In Items
            If it.Name = Name Then Return it
            If TypeOf it Is ToolStripDropDownItem Then
                Dim r As ToolStripItem = InItems(CType(it, ToolStripDropDownItem).DropDownItems, Name)
                If r IsNot Nothing Then Return r
            End If
        Next
        Return Nothing
    End Function

    ' Signs in through the sign-in window that is showing.
    Public Sub SignIn(ByVal User As String, ByVal Password As String)
        Dim f As Form = Window("frmLogin")
        SetText(f, "txtUserName", User)
        SetText(f, "txtPassword", Password)
        Click(f, "btnOK")
    End Sub

    ' A member of a form (its controls and fields are Friend).
    Public Function Member(ByVal f As Object, ByVal Name As String) As Object
        Dim t As Type = f.GetType()
        Dim p As PropertyInfo = t.GetProperty(Name, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
        If p IsNot Nothing Then Return p.GetValue(f, Nothing)
        Return t.GetField(Name, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    ' A first start up to the main window: sign-in of the administrator.
    Public Function StartToMainWindow() As Form
        Start()
        SignIn("Admin", "")
        Return Window("frmMain")
    End Function

    ' Closes the main window through 退出 and waits for the program to end.
    Public Sub ExitProgram(ByVal Main As Form)
        Click(Main, "cmdExit", False)
        If Not Ended() Then Throw New TimeoutException("程序没有结束")
        Detach(Main)
    End Sub

    ' A program run once per process never meets its earlier main window again; the runs of one test process do, as the
    ' framework objects of ModMain live on: an ended run's windows let go of their framework events.
    Public Sub Detach(ByVal Main As Form)
        For Each f As Object In {Main, Member(Main, "frmNvg")}
            For Each p As PropertyInfo In f.GetType().GetProperties(BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                If p.PropertyType.Name = "EventHandler" AndAlso p.CanWrite Then p.SetValue(f, Nothing, Nothing)
            Next
        Next
    End Sub

    ' Runs SQL on the installed database.
    Public Function Db() As Easy.Win.EasyDBConnection
        Dim c As New Easy.Win.EasyDBConnection("data source=.;initial catalog=EasyRsGz;integrated security=SSPI")
        c.Open()
        Return c
    End Function
End Module

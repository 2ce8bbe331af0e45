Imports System.IO
Imports Easy.ClientDBMgr
Imports Easy.Win
Imports Xunit

' The jobs of 数据库维护及配置工具 (EasyClientDBMgr), run through ModMain.main and its forms as a user runs them, on a server
' folder of its own (EASY_SQLSERVER_DIR); results are read back through a second connection.
Public Class DBMgrTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets a folder named by a fresh GUID under the temp path, so databases,
    ''' backups and the copied program folder of one test never meet another's.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "dbmgr-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' The folder must exist before MakeDB writes its script into it and before RunChild copies
        ' the program under it.
        Directory.CreateDirectory(Dir)
        ' The server folder is a subfolder of the test folder, so Dispose removes it along with
        ' everything else. The path is joined with "/", unlike the backslash paths used in the SQL
        ' text below.
        Environment.SetEnvironmentVariable("EASY_SQLSERVER_DIR", Dir & "/srv")
        ' The stubs/bin folder is three levels up from the test assembly's folder. When it exists
        ' it is put first on PATH with a ":" separator, so programs started by name are looked up
        ' there before anywhere else.
        Dim Stubs As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(DBMgrTests).Assembly.Location), "../../../stubs/bin"))
        If Directory.Exists(Stubs) Then Environment.SetEnvironmentVariable("PATH", Stubs & ":" & Environment.GetEnvironmentVariable("PATH"))
        ' Resets the login values to server ".", user "sa", an empty password, connect type 0 and
        ' no database name. Without this, a value set by an earlier test in the same process could
        ' carry over, such as m_DBName = "Sales" in the attach test.
        m_DBServer = "." : m_DBUser = "sa" : m_DBPWD = "" : m_ConnectType = 0 : m_DBName = ""
        ' Closes any CnnMaster left open by an earlier test, so this test's run starts without it.
        CnnMaster.Close()
    End Sub

    ''' <summary>
    ''' Closing CnnMaster comes first. Deletion errors are swallowed, so a file still held open
    ''' cannot turn a passed test into a failed one.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CnnMaster.Close()
        Try
            Directory.Delete(Dir, True)
        Catch
        End Try
    End Sub

    ' ---- helpers: databases made and read through the stand-in, the way SQL Server tools would ----
    Friend Shared Function Connect(ByVal DB As String) As EasyDBConnection
        ' Uses integrated security against the local server ".", with no user or password,
        ' independent of the login the program under test uses.
        Dim C As New EasyDBConnection("data source=.;initial catalog=" & DB & ";integrated security=SSPI")
        C.Open()
        Return C
    End Function

    ''' <summary>
    ''' Opens its own connection for every query and disposes it afterwards. This keeps reads
    ''' separate from the program's connection and holds no database open between asserts.
    ''' </summary>
    Friend Shared Function Value(ByVal DB As String, ByVal Sql As String) As Object
        Using C As EasyDBConnection = Connect(DB)
            Return C.GetSingleValue(Sql)
        End Using
    End Function

    ' A database restored from a T-SQL script: t_Emp with two rows; its files are <Folder>/<Name>.mdf/.ldf.
    Friend Shared Sub MakeDB(ByVal Folder As String, ByVal Name As String)
        ' The script is left beside the database files as <Name>.sql; the restore tests later use
        ' Sales.sql itself as a backup file.
        Dim Script As String = Path.Combine(Folder, Name & ".sql")
        ' Lines are joined with vbLf and split into batches by GO. The two INSERTs give the rows
        ' FID 1 and 2, which is why the tests below expect a count of 2.
        File.WriteAllText(Script, "CREATE TABLE t_Emp(FID int IDENTITY(1,1) NOT NULL, FName nvarchar(50) NULL)" & vbLf & "GO" & vbLf &
                          "INSERT INTO t_Emp(FName) VALUES (N'张三');" & vbLf & "INSERT INTO t_Emp(FName) VALUES (N'李四')" & vbLf & "GO" & vbLf)
        Using C As EasyDBConnection = Connect("master")
            ' The file paths are built with a backslash whatever the platform, and the logical
            ' names 'a' and 'b' are moved to <Folder>\<Name>.mdf and .ldf.
            C.Execute("RESTORE DATABASE [" & Name & "] FROM DISK='" & Script & "' WITH MOVE 'a' TO '" & Folder & "\" & Name & ".mdf', MOVE 'b' TO '" & Folder & "\" & Name & ".ldf'")
        End Using
    End Sub

    ''' <summary>
    ''' Sets only the operator password and presses OK. The server, user and connect-type fields
    ''' keep whatever the form was filled with.
    ''' </summary>
    Private Shared Function Login(ByVal Pwd As String) As UI.UIStep
        Return UI.At(Of frmLoginMaster)(Sub(f)
                                             f.txtUserPWD.Text = Pwd
                                             f.btnOk.PerformClick()
                                         End Sub)
    End Function

    ''' <summary>
    ''' Starts the program with no command-line arguments and passes the given steps through
    ''' unchanged.
    ''' </summary>
    Private Shared Function Main(ByVal ParamArray Steps() As UI.UIStep) As UI
        Return UI.Run(Sub() ModMain.main(New String() {}), Steps)
    End Function

    ''' <summary>
    ''' Ends a run by pressing Close on frmMain.
    ''' </summary>
    Private Shared Function CloseMain() As UI.UIStep
        Return UI.At(Of frmMain)(Sub(f) f.btnClose.PerformClick())
    End Function

    ' ---- Sign-in ----
    <Fact>
    Public Sub Login_WrongOperatorPassword_StaysThenRightOneOpensMain_AndCreatesEasyDBMgr()
        ' Stays False unless the frmMain step is reached.
        Dim Opened As Boolean
        ' The first Login uses a wrong password and the second the empty one. Both target
        ' frmLoginMaster, so the login form has to be shown again after the failed attempt.
        Dim U As UI = Main(Login("bad"), Login(""), UI.At(Of frmMain)(Sub(f)
                                                                            Opened = True
                                                                            f.btnClose.PerformClick()
                                                                        End Sub))
        ' Only the wrong password produces a message; the correct sign-in and the close are
        ' silent.
        Assert.Equal({"操作员密码不正确！"}, U.Messages.ToArray())
        Assert.True(Opened)
        ' After the first sign-in, master holds an EasyDBMgr table whose Admin row has an empty
        ' FPWD. This is why Login("") works in every test.
        Assert.Equal("", Value("master", "Select FPWD from EasyDBMgr Where FUserName='Admin'"))
    End Sub

    <Fact>
    Public Sub Login_UnknownServer_Fails()
        ' "nohost" replaces the server name; the rest of the login fields stay as prefilled.
        Dim U As UI = Main(UI.At(Of frmLoginMaster)(Sub(f)
                                                          f.TxtDBServer.Text = "nohost"
                                                          f.btnOk.PerformClick()
                                                      End Sub),
                           UI.At(Of frmLoginMaster)(Sub(f) f.btnCancel.PerformClick()))
        ' Exactly one message is expected, the connection failure with its reason appended. The
        ' second step then cancels the same login form, which ends the run without frmMain.
        Assert.Single(U.Messages)
        Assert.StartsWith("数据库服务器连接失败！原因：", U.Messages(0))
    End Sub

    ' ---- The list of user databases and the selected one's files ----
    <Fact>
    Public Sub Main_ListsUserDatabases_AndShowsTheSelectedFiles()
        ' Beta is made before Alpha, so the expected order Alpha, Beta in the assertion below
        ' cannot come from creation order.
        MakeDB(Dir, "Beta")
        MakeDB(Dir, "Alpha")
        Dim Items As New List(Of String), Mdf As String = "", Ldf As String = ""
        Main(Login(""), UI.At(Of frmMain)(Sub(f)
                                                For Each I As Object In f.cmbDBName.Items
                                                    Items.Add(CStr(I))
                                                Next
                                                ' Index 1 is Beta in the sorted list. Its file paths
                                                ' are read right after the selection changes.
                                                f.cmbDBName.SelectedIndex = 1
                                                Mdf = f.txtMDFFile.Text
                                                Ldf = f.txtLDFFile.Text
                                                f.btnClose.PerformClick()
                                            End Sub))
        Assert.Equal({"Alpha", "Beta"}, Items.ToArray())
        ' The database was created with the path Dir & "\Beta.mdf", yet the form is expected to
        ' show Path.Combine(Dir, "Beta.mdf").
        Assert.Equal(Path.Combine(Dir, "Beta.mdf"), Mdf)
        Assert.Equal(Path.Combine(Dir, "Beta.ldf"), Ldf)
    End Sub

    ' ---- Backup, again into the same file (WITH INIT), and into a folder that is not there ----
    <Fact>
    Public Sub Backup_WritesTheFile_SecondBackupReplacesIt_MissingFolderFails()
        MakeDB(Dir, "Sales")
        Dim DefaultName As String = ""
        ' Builds a backup-dialog step for a given folder. Only the first dialog's suggested file
        ' name is kept, before the name is overwritten with "s.bak".
        Dim BackTo = Function(Folder As String) UI.At(Of frmDBBackFile)(Sub(f)
                                                                              If DefaultName = "" Then DefaultName = f.txtFile.Text
                                                                              f.txtPath.Text = Folder
                                                                              f.txtFile.Text = "s.bak"
                                                                              f.btnOK.PerformClick()
                                                                          End Sub)
        ' Three backups run in turn: into Dir, into Dir with a trailing backslash (the same file
        ' s.bak), and into a folder that does not exist. Between the first and second, a third row
        ' is inserted through a separate connection.
        Dim U As UI = Main(Login(""),
                           UI.At(Of frmMain)(Sub(f) f.btnBackup.PerformClick()), BackTo(Dir),
                           UI.At(Of frmMain)(Sub(f)
                                                   Using C As EasyDBConnection = Connect("Sales")
                                                       C.Execute("Insert Into t_Emp(FName) Values('王五')")
                                                   End Using
                                                   f.btnBackup.PerformClick()
                                               End Sub), BackTo(Dir & "\"),
                           UI.At(Of frmMain)(Sub(f) f.btnBackup.PerformClick()), BackTo(Dir & "\nofolder"),
                           CloseMain())
        ' The suggested name is the database name, exactly 14 digits, then ".BAK" in upper case.
        Assert.Matches("^Sales\d{14}\.BAK$", DefaultName)
        ' Three messages are expected: two successes, then the failure for the missing folder. The
        ' final close adds none.
        Assert.Equal(3, U.Messages.Count)
        Assert.Equal("备份成功！", U.Messages(0))
        Assert.Equal("备份成功！", U.Messages(1))
        Assert.StartsWith("数据备份失败！", U.Messages(2))
        ' The file holds the second backup: restored, it has the third row.
        Using C As EasyDBConnection = Connect("master")
            ' Restores the file under a new name, Check, moving the logical files Sales_Data and
            ' Sales_Log into Dir. Sales itself is left untouched by this check.
            C.Execute("RESTORE DATABASE [Check] FROM DISK='" & Dir & "\s.bak' WITH MOVE 'Sales_Data' TO '" & Dir & "\Check.mdf', MOVE 'Sales_Log' TO '" & Dir & "\Check.ldf'")
        End Using
        ' A count of 3 is only possible if the second backup replaced the first. The first backup
        ' was taken when t_Emp had two rows.
        Assert.Equal(3L, Value("Check", "Select count(*) from t_Emp"))
        ' 王五 was the third row inserted, so its identity value is 3. Values come back as Long,
        ' hence 3L.
        Assert.Equal(3L, Value("Check", "Select FID from t_Emp Where FName='王五'"))
    End Sub

    ' ---- Restore under a new name into a chosen folder (the backup picked from the server folder's files), then
    ' over an existing database ----
    <Fact>
    Public Sub Restore_NewNameIntoChosenFolder_AndOverExistingAfterAsking()
        ' Sales has two rows. The two backups below are identical copies, giving the file list two
        ' .bak entries to choose from.
        MakeDB(Dir, "Sales")
        ' The target folder for the first restore must exist beforehand.
        Directory.CreateDirectory(Path.Combine(Dir, "new"))
        Using C As EasyDBConnection = Connect("master")
            C.Execute("BACKUP DATABASE [Sales] TO DISK='" & Dir & "\s.bak' WITH INIT")
            C.Execute("BACKUP DATABASE [Sales] TO DISK='" & Dir & "\t.bak' WITH INIT")
        End Using
        ' Only the first restore uses this step; the second is started from inside the later
        ' frmMain step.
        Dim Restore As UI.UIStep = UI.At(Of frmMain)(Sub(f) f.btnResore.PerformClick())
        Dim Listed As Boolean
        Dim Backups() As String = Nothing
        Dim U As UI = Main(Login(""), Restore,
                           UI.At(Of frmDBRestore)(Sub(f)
                                                        f.txtDBName.Text = "Copy"
                                                        f.btnGetBackFile.PerformClick()
                                                    End Sub),
                           UI.At(Of frmDBBackFile)(Sub(f)
                                                         f.txtPath.Text = Dir
                                                         ' Only .bak names are kept, because Dir also holds
                                                         ' the .mdf, .ldf and .sql files. s.bak must sort
                                                         ' before t.bak.
                                                         Backups = f.lstFile.Items.Cast(Of String)().Where(Function(n) n.EndsWith(".bak")).ToArray()
                                                         ' Selecting s.bak and pressing OK is expected to
                                                         ' fill the restore form's backup-file field, since
                                                         ' the backup path is never typed for this restore.
                                                         f.lstFile.SelectedItem = "s.bak"
                                                         f.btnOK.PerformClick()
                                                     End Sub),
                           UI.At(Of frmDBRestore)(Sub(f) f.btnGetDBPath.PerformClick()),
                           UI.At(Of frmDBServerDir)(Sub(f)
                                                          f.txtPath.Text = Dir & "\new"
                                                          f.btnOK.PerformClick()
                                                      End Sub),
                           UI.At(Of frmDBRestore)(Sub(f) f.btnOK.PerformClick()),
                           UI.At(Of frmMain)(Sub(f)
                                                   ' The list in frmMain is expected to include Copy
                                                   ' right after the restore, without reopening the
                                                   ' program.
                                                   Listed = f.cmbDBName.Items.Contains("Copy")
                                                   Using C As EasyDBConnection = Connect("Sales")
                                                       ' Emptying Sales makes the second restore visible:
                                                       ' only an overwrite from s.bak brings its count back
                                                       ' to 2.
                                                       C.Execute("Delete from t_Emp")
                                                   End Using
                                                   f.btnResore.PerformClick()
                                               End Sub),
                           UI.At(Of frmDBRestore)(Sub(f)
                                                        f.txtDBName.Text = "Sales"
                                                        ' The backup path is typed straight in here rather
                                                        ' than picked through the file dialog.
                                                        f.txtDBBackFile.Text = Dir & "\s.bak"
                                                        f.btnOK.PerformClick()
                                                    End Sub),
                           UI.Answer(DialogResult.Yes),
                           CloseMain())
        ' The overwrite question sits between the two successes. It is answered Yes by the step
        ' after the restore form.
        Assert.Equal({"还原成功！", "你所指定的数据库名称已经存在，是否覆盖？", "还原成功！"}, U.Messages.ToArray())
        Assert.Equal({"s.bak", "t.bak"}, Backups)
        Assert.True(Listed)
        ' In master's catalog, fileid 1 is the primary data file. Its path must be the chosen
        ' folder "new" and not Dir, where Sales lives.
        Assert.Equal(Path.Combine(Dir, "new", "Copy.mdf"), Value("master", "Select f.filename from sysaltfiles f inner join sysdatabases d on d.dbid=f.dbid Where d.name='Copy' And f.fileid=1"))
        Assert.Equal(2L, Value("Copy", "Select count(*) from t_Emp"))
        Assert.Equal(2L, Value("Sales", "Select count(*) from t_Emp"))
    End Sub

    <Fact>
    Public Sub Restore_MissingBackupFileOrFolder_IsRefused()
        MakeDB(Dir, "Sales")
        Dim Try1 = Function(Name As String, Bak As String, Folder As String) UI.At(Of frmDBRestore)(Sub(f)
                                                                                                         f.txtDBName.Text = Name
                                                                                                         f.txtDBBackFile.Text = Bak
                                                                                                         f.txtDBPath.Text = Folder
                                                                                                         f.btnOK.PerformClick()
                                                                                                     End Sub)
        ' First a missing folder, then a missing backup file, then both valid. The third attempt
        ' uses the MakeDB script Sales.sql as the backup file and Dir & "\" as the folder.
        Dim U As UI = Main(Login(""), UI.At(Of frmMain)(Sub(f) f.btnResore.PerformClick()),
                           Try1("New1", Dir & "\Sales.sql", Dir & "\nofolder\"),
                           Try1("New1", Dir & "\none.bak", Dir & "\"),
                           Try1("New1", Dir & "\Sales.sql", Dir & "\"),
                           CloseMain())
        ' The two refusals each produce their own message, and the valid third attempt produces
        ' the only success.
        Assert.Equal({"指定的数据库路径不存在！", "指定的备份文件不存在！", "还原成功！"}, U.Messages.ToArray())
        ' New1 exists only if the third attempt restored it, and it has the script's two rows.
        Assert.Equal(2L, Value("New1", "Select count(*) from t_Emp"))
    End Sub

    ' ---- Detach, attach back under a new name (an existing name is refused) ----
    <Fact>
    Public Sub Detach_LeavesTheFile_AttachBringsItBack_ExistingNameRefused()
        MakeDB(Dir, "A")
        MakeDB(Dir, "B")
        ' FileKept tells whether B.mdf survives the detach; Selected records the database shown
        ' after the final attach.
        Dim AfterDetach As New List(Of String), FileKept As Boolean, Selected As String = ""
        ' Builds an attach step that sets the new database name and presses OK.
        Dim AttachAs = Function(Name As String) UI.At(Of frmAttachDB)(Sub(f)
                                                                            f.txtDBName.Text = Name
                                                                            f.btnOK.PerformClick()
                                                                        End Sub)
        Dim U As UI = Main(Login(""),
                           UI.At(Of frmMain)(Sub(f)
                                                   ' B is chosen by typing its name into the combo's
                                                   ' text rather than by selecting an index.
                                                   f.cmbDBName.Text = "B"
                                                   f.btnDetachDB.PerformClick()
                                               End Sub),
                           UI.Answer(DialogResult.Yes),
                           UI.At(Of frmMain)(Sub(f)
                                                   For Each I As Object In f.cmbDBName.Items
                                                       AfterDetach.Add(CStr(I))
                                                   Next
                                                   ' Detaching must leave the data file on disk, or the
                                                   ' attach below would have nothing to pick.
                                                   FileKept = File.Exists(Path.Combine(Dir, "B.mdf"))
                                                   f.btnAttachDB.PerformClick()
                                               End Sub),
                           UI.At(Of frmAttachDB)(Sub(f) f.btnGetMdfFile.PerformClick()),
                           UI.At(Of frmAttachDBFile)(Sub(f)
                                                           ' The path is typed in the file dialog as Dir &
                                                           ' "\B.mdf".
                                                           f.txtFile.Text = Dir & "\B.mdf"
                                                           f.btnOK.PerformClick()
                                                       End Sub),
                           AttachAs("A"), AttachAs(" B2 "),
                           UI.At(Of frmMain)(Sub(f)
                                                   Selected = f.cmbDBName.Text
                                                   f.btnClose.PerformClick()
                                               End Sub))
        ' The detach warning comes first and is answered Yes. The refused name comes before the
        ' successful attach.
        Assert.Equal({"分离数据库将导致应用程序无法运行，是否继续？", "分离数据库成功！", "指定的数据库名称已经存在！", "数据库附加成功！"}, U.Messages.ToArray())
        ' After the detach only A is listed, so the list is expected to refresh without reopening.
        Assert.Equal({"A"}, AfterDetach.ToArray())
        Assert.True(FileKept)
        Assert.Equal("B2", Selected)
        Assert.Equal(2L, Value("B2", "Select count(*) from t_Emp"))
    End Sub

    <Fact>
    Public Sub Attach_WithPresetName_AttachesTheFileUnderIt()
        MakeDB(Dir, "Sales")
        Using C As EasyDBConnection = Connect("master")
            ' The second argument 'true' skips UPDATE STATISTICS on detach. Sales.mdf stays on
            ' disk for the attach.
            C.Execute("sp_detach_db 'Sales', 'true'")
        End Using
        ' With a database name preset, no frmAttachDB step is given. The run goes from the file
        ' dialog straight to the success message and frmMain.
        m_DBName = "Sales"
        ' Starts as "x" so that an empty text box could not pass the assertion by chance.
        Dim Mdf As String = "x"
        Dim U As UI = Main(Login(""),
                           UI.At(Of frmMain)(Sub(f) f.btnAttachDB.PerformClick()),
                           UI.At(Of frmAttachDBFile)(Sub(f)
                                                           f.txtFile.Text = Dir & "\Sales.mdf"
                                                           f.btnOK.PerformClick()
                                                       End Sub),
                           UI.At(Of frmMain)(Sub(f)
                                                   Mdf = f.txtMDFFile.Text
                                                   f.btnClose.PerformClick()
                                               End Sub))
        Assert.Equal({"数据库附加成功！"}, U.Messages.ToArray())
        Assert.Equal(Path.Combine(Dir, "Sales.mdf"), Mdf)
        Assert.Equal(2L, Value("Sales", "Select count(*) from t_Emp"))
    End Sub

    ' ---- The operator password ----
    <Fact>
    Public Sub ChangePassword_TheNewOneIsNeededNextTime()
        ' Builds a change-password step from the old password and the new one typed twice.
        Dim ChgPwd = Function(Old As String, New1 As String, New2 As String) UI.At(Of FrmChgPWD)(Sub(f)
                                                                                                      f.txtOldPWD.Text = Old
                                                                                                      f.txtNewPWD.Text = New1
                                                                                                      f.txtConfirmPWD.Text = New2
                                                                                                      f.btnOK.PerformClick()
                                                                                                  End Sub)
        ' Three attempts: a wrong old password, then mismatched new passwords, then a valid change
        ' from the empty password to "n1".
        Dim U As UI = Main(Login(""), UI.At(Of frmMain)(Sub(f) f.btnChgUserPWD.PerformClick()),
                           ChgPwd("x", "n1", "n1"), ChgPwd("", "n1", "n2"), ChgPwd("", "n1", "n1"), CloseMain())
        Assert.Equal({"原密码不正确！", "两次输入的新密码不一致！", "密码修改成功！"}, U.Messages.ToArray())
        ' FPWD must equal Cryptogram("n1"), the same function the LogInfo test uses for dbpwd.
        Assert.Equal(Cryptogram("n1"), Value("master", "Select FPWD from EasyDBMgr Where FUserName='Admin'"))
        ' Closed before the second run, so that run starts without the connection left by the
        ' first.
        CnnMaster.Close()
        ' The empty password is now refused, with one message, and "n1" is accepted.
        U = Main(Login(""), Login("n1"), CloseMain())
        Assert.Equal({"操作员密码不正确！"}, U.Messages.ToArray())
    End Sub

    ' ---- installmsde with the server running; and when no server is there ----
    <Fact>
    Public Sub InstallMSDE_EndsQuietlyWhenTheServerRuns_OffersSetupWhenNot()
        ' With EASY_SQLSERVER_DIR set, installmsde is expected to finish without any message.
        Dim U As UI = UI.Run(Sub() ModMain.main(New String() {"installmsde"}))
        Assert.Empty(U.Messages)
        CnnMaster.Close()
        ' With the variable cleared, the program is expected to find no server. Its offer is
        ' answered No, which leaves exactly one message.
        Environment.SetEnvironmentVariable("EASY_SQLSERVER_DIR", Nothing)
        U = UI.Run(Sub() ModMain.main(New String() {"installmsde"}), UI.Answer(DialogResult.No))
        Assert.Single(U.Messages)
        Assert.StartsWith("安装程序检测到当前计算机还未安装SQL Server数据库服务", U.Messages(0))
    End Sub

    ' ---- jobs that read Application.StartupPath run in a copy of the program folder (see Child) ----
    Private Function RunChild(ByVal ParamArray Args() As String) As String()
        ' Everything in the test assembly's folder except .xml files is copied into Dir/app,
        ' overwriting older copies. LogInfo.ini or Data written there earlier is left beside the
        ' copied files.
        Dim App As String = Path.Combine(Dir, "app")
        Directory.CreateDirectory(App)
        For Each F As String In Directory.GetFiles(Path.GetDirectoryName(GetType(DBMgrTests).Assembly.Location))
            If Not F.EndsWith(".xml") Then File.Copy(F, Path.Combine(App, Path.GetFileName(F)), True)
        Next
        ' The child runs the copied DLL under mono. The arguments are joined with single spaces
        ' and no quoting, so each one must be free of spaces.
        Dim P As New ProcessStartInfo("mono", """" & Path.Combine(App, "DBMgr.Tests.dll") & """ " & String.Join(" ", Args))
        P.UseShellExecute = False
        P.RedirectStandardOutput = True
        Using Pr As Process = Process.Start(P)
            ' Reading all of the output before WaitForExit keeps the child from blocking on a full
            ' output pipe.
            Dim Out As String = Pr.StandardOutput.ReadToEnd()
            Pr.WaitForExit()
            ' Drops carriage returns and splits on line feeds, discarding empty entries. A child
            ' that prints nothing yields an empty array.
            Return Out.Replace(vbCr, "").Split(New Char() {vbLf(0)}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    ' Sep: the line break between settings; a blank line or one without "=" is passed over.
    <Theory>
    <InlineData(vbCrLf)>
    <InlineData(vbCrLf & vbCrLf & "[LogInfo]" & vbCrLf)>
    Public Sub LogInfoFillsTheLogin_AndAPresetDatabaseIsTheOnlyOneShown(ByVal Sep As String)
        ' Two user databases exist, so seeing only one in the list below shows that dbname limits
        ' it.
        MakeDB(Dir, "Sales")
        MakeDB(Dir, "Other")
        Directory.CreateDirectory(Path.Combine(Dir, "app"))
        ' The password is written as Cryptogram("pw"). dbconnecttype=1 is expected to tick
        ' rdoCnnectType2, and dbname selects Sales.
        File.WriteAllText(Path.Combine(Dir, "app", "LogInfo.ini"), "dbserver=." & Sep & "dbuser=sa" & Sep & "dbpwd=" & Cryptogram("pw") & Sep & "dbconnecttype=1" & Sep & "dbname=Sales" & vbCrLf)
        ' The child prints "login" followed by server, user, password and the second radio's
        ' state, then "main" followed by item count, selected name, whether the combo is enabled,
        ' and the MDF path.
        Assert.Equal({"login . sa pw True", "main 1 Sales False " & Path.Combine(Dir, "Sales.mdf")}, RunChild("preset"))
    End Sub

    <Fact>
    Public Sub InstallDB_RestoresAMissingDatabase_AndLeavesAnExistingOne()
        ' The Data folder is created beforehand and is where installdb is expected to put the
        ' restored files.
        Directory.CreateDirectory(Path.Combine(Dir, "app", "Data"))
        MakeDB(Dir, "Seed")
        ' The seed script is copied into the program folder under the bare name "Init", with no
        ' extension. installdb restores from this file.
        File.Copy(Path.Combine(Dir, "Seed.sql"), Path.Combine(Dir, "app", "Init"))
        Dim App As String = Path.Combine(Dir, "app")
        ' installdb Shop Init is expected to open frmDBRestore filled with Shop, <app>\Init and
        ' <app>\Data\, which the child prints before pressing OK.
        Assert.Equal({"restore Shop " & App & "\Init " & App & "\Data\", "还原成功！"}, RunChild("restore", "installdb", "Shop", "Init"))
        Assert.Equal(Path.Combine(App, "Data", "Shop.mdf"), Value("master", "Select f.filename from sysaltfiles f inner join sysdatabases d on d.dbid=f.dbid Where d.name='Shop' And f.fileid=1"))
        Assert.Equal(2L, Value("Shop", "Select count(*) from t_Emp"))
        ' Shop now exists, so a second installdb run is expected to show no form and no message,
        ' and the child prints nothing.
        Assert.Empty(RunChild("none", "installdb", "Shop", "Init"))
    End Sub
End Class

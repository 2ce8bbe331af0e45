Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

' Serves <temp>/pkg by Debian's pyftpdlib on a free loopback port for the whole class.
Public Class FtpServerFixture
    Implements IDisposable
    ''' <summary>
    ''' A GUID-named folder keeps each fixture's server root separate, and pyftpdlib serves the
    ''' whole folder, so tests can add sibling folders beside pkg.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "startftp" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Port As Integer = FreePort()
    Private ReadOnly Server As Process

    ''' <summary>
    ''' The pkg folder gets an Update.ini for version 2.0 and five files, each with the text "server
    ''' &lt;name&gt;". Start.ini and LogInfo.ini are in the package too, so the tests can check that
    ''' they are never copied over local files.
    ''' </summary>
    Public Sub New()
        Dim pkg As String = Path.Combine(Root, "pkg")
        Directory.CreateDirectory(Path.Combine(pkg, "sub", "deep"))
        File.WriteAllText(Path.Combine(pkg, "Update.ini"), "Version=2.0" & vbCrLf & "UpdateFailureStart=0" & vbCrLf)
        For Each f As String In {"App.dll", "sub/a.txt", "sub/deep/b.txt", "Start.ini", "LogInfo.ini"}
            File.WriteAllText(Path.Combine(pkg, f), "server " & f)
            ' A fixed timestamp lets a test give a local file the same time and check that it is
            ' skipped, and lets other tests check that downloaded files keep the server's time.
            File.SetLastWriteTimeUtc(Path.Combine(pkg, f), New DateTime(2026, 1, 2, 3, 4, 0, DateTimeKind.Utc))
        Next
        ' The login given with -u and -P matches what StartIni writes. The server is bound to
        ' loopback on the port picked above.
        Server = Process.Start(New ProcessStartInfo(If(File.Exists("/usr/bin/python3"), "/usr/bin/python3", "python3"),
            $"-m pyftpdlib -i 127.0.0.1 -p {Port} -d {Root} -u user -P secret") With {.UseShellExecute = False, .RedirectStandardError = True})
        ' Connection attempts repeat every 200 ms. Once the 15 seconds have passed, the When
        ' filter no longer matches, so the SocketException escapes and the fixture fails instead
        ' of looping forever.
        Dim deadline As DateTime = DateTime.Now.AddSeconds(15)
        Do
            Try
                Using c As New TcpClient("127.0.0.1", Port) : End Using
                Exit Do
            Catch ex As SocketException When DateTime.Now < deadline
                Threading.Thread.Sleep(200)
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Binding port 0 lets the system choose a free port, and the listener is stopped at once. The
    ''' tests also use this to get a port where nothing is listening.
    ''' </summary>
    Public Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start() : FreePort = CType(l.LocalEndpoint, IPEndPoint).Port : l.Stop()
    End Function

    ''' <summary>
    ''' The server is stopped first, because it holds the root folder it serves and the folder is
    ''' deleted only after that.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill() : Server.WaitForExit()
        Directory.Delete(Root, True)
    End Sub
End Class

' Each test lays out a program folder (Start.exe, FtpSupport.dll, Start.ini, Version.ini) and runs Start's
' ModMain.Main there through StartDriver.exe, which answers the dialogs and is also the launched program.
Public Class StartTests
    Implements IClassFixture(Of FtpServerFixture), IDisposable
    Private ReadOnly Ftp As FtpServerFixture
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own empty program folder.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "startprog" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Here As String = Path.GetDirectoryName(GetType(StartTests).Assembly.Location)
    Private Shared ReadOnly Bin As String = Path.GetFullPath(Path.Combine(Here, "..", "..", "..", "bin"))

    Public Sub New(ByVal ftp As FtpServerFixture)
        Me.Ftp = ftp
        Directory.CreateDirectory(Dir)
        ' Only the FTP support, FluentFTP and System assemblies are copied with Start.exe and
        ' StartDriver.exe, so the program folder holds no App.dll or other files a test could
        ' confuse with downloads.
        For Each f As String In Directory.GetFiles(Bin, "*.dll").Where(Function(x) x.EndsWith("FtpSupport.dll") OrElse Path.GetFileName(x).StartsWith("FluentFTP") OrElse Path.GetFileName(x).StartsWith("System.")).Concat({Path.Combine(Bin, "Start.exe"), Path.Combine(Here, "..", "StartDriver", "StartDriver.exe")})
            File.Copy(f, Path.Combine(Dir, Path.GetFileName(f)))
        Next
        ' The executable bit lets Start run StartDriver.exe directly when it is the StartFileName.
        Process.Start("chmod", "+x " & Path.Combine(Dir, "StartDriver.exe")).WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Dir, True)
    End Sub

    ''' <summary>
    ''' The defaults give remote mode, the fixture's port and FtpFailureStart=1. The text is
    ''' returned as well as written, so tests can compare Start.ini after a run.
    ''' </summary>
    Private Function StartIni(Optional ByVal mode As String = "remote", Optional ByVal port As Integer = 0, Optional ByVal failureStart As String = "1") As String
        ' The password is encrypted with Start's own Encrypt, so Start can only log in if its
        ' Decrypt reverses it.
        Dim lines As String = $"UpdateMode={mode}{vbCrLf}FtpServer=127.0.0.1{vbCrLf}FtpPort={If(port = 0, Ftp.Port, port)}{vbCrLf}FtpDir=pkg{vbCrLf}FtpLoginUser=user{vbCrLf}" &
            $"FtpLoginPwd={Crypt("Encrypt", "secret")}{vbCrLf}FtpFailureStart={failureStart}{vbCrLf}StartFileName=StartDriver.exe launched{vbCrLf}"
        File.WriteAllText(P("Start.ini"), lines)
        Return lines
    End Function

    ' Start.ini's password format, by the code's own ModMain.Encrypt/Decrypt.
    Private Function Crypt(ByVal fn As String, ByVal s As String) As String
        ' Encrypt and Decrypt take the text plus two fixed key strings, and the same keys are used
        ' in both directions.
        Return Reflection.Assembly.LoadFrom(P("Start.exe")).GetType("Start.ModMain").GetMethod(fn).Invoke(Nothing, {s, "sdfxcvdg", "9tgcv8wf"})
    End Function

    Private Function P(ByVal name As String) As String
        Return Path.Combine(Dir, name)
    End Function

    ''' <summary>
    ''' The answers go in as one quoted argument separated by semicolons. MONO_IOMAP=all lets Mono
    ''' resolve the program's paths regardless of case and of backslash separators.
    ''' </summary>
    Private Function Run(ByVal answers As String, ParamArray args() As String) As String
        Dim psi As New ProcessStartInfo("mono", "StartDriver.exe """ & answers & """ " & String.Join(" ", args)) With {
            .WorkingDirectory = Dir, .UseShellExecute = False, .RedirectStandardOutput = True}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using pr As Process = Process.Start(psi)
            ' Reading all the output before waiting stops the child from blocking on a full pipe.
            Dim output As String = pr.StandardOutput.ReadToEnd()
            Assert.True(pr.WaitForExit(60000), "Start hung")
            ' The driver prints END only after Start's Main returns, so a missing END means Main
            ' threw or the process died.
            Assert.Contains("END", output)
            Return output
        End Using
    End Function

    ' True once StartFileName has run (it writes launched.txt); waits a little for the launched process.
    Private Function Launched() As Boolean
        ' 30 tries of 100 ms give the launched process up to three seconds to write its file.
        For i As Integer = 1 To 30
            If File.Exists(P("launched.txt")) Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    Private Function Version() As String
        Return File.ReadAllLines(P("Version.ini"))(0)
    End Function

    <Fact>
    Public Sub RemoteUpdate_NewerVersion_OK_DownloadsChangedFilesAndLaunches()
        ' Local version 1.0 against the server's 2.0 makes frmUpdate ask; the single "ok" answers
        ' it.
        StartIni() : File.WriteAllText(P("Version.ini"), "1.0")
        File.WriteAllText(P("App.dll"), "unchanged") ' same time as the server's copy: not downloaded
        File.SetLastWriteTimeUtc(P("App.dll"), New DateTime(2026, 1, 2, 3, 4, 0, DateTimeKind.Utc))
        Dim output As String = Run("ok")
        Assert.Contains("frmUpdate|Label1=    检测到了最新的应用程序版本，点击【确定】升级到最新的版本。|lblServerVersion=最新版本：2.0|lblClientVersion=本地版本：1.0", output)
        Assert.Contains("MSG|升级成功|", output)
        ' App.dll keeps its local text because its time matches the server copy.
        Assert.Equal("unchanged", File.ReadAllText(P("App.dll")))
        ' Files two folders deep are downloaded and keep the server's modification time.
        For Each f As String In {"sub/a.txt", "sub/deep/b.txt"}
            Assert.Equal("server " & f, File.ReadAllText(P(f)))
            Assert.Equal(New DateTime(2026, 1, 2, 3, 4, 0, DateTimeKind.Utc), File.GetLastWriteTimeUtc(P(f)))
        Next
        ' LogInfo.ini is never fetched, and the local Start.ini keeps its own content instead of
        ' the server's.
        Assert.False(File.Exists(P("LogInfo.ini")))
        Assert.DoesNotContain("server", File.ReadAllText(P("Start.ini")))
        Assert.Equal("2.0", Version())
        Assert.True(Launched())
    End Sub

    ''' <summary>
    ''' 10.0 against 2.0 checks that versions are compared as numbers; compared as text, "10.0"
    ''' would sort before "2.0".
    ''' </summary>
    <Theory>
    <InlineData("2.0")>
    <InlineData("10.0")>
    Public Sub RemoteUpdate_SameOrLaterVersion_LaunchesWithoutDownload(ByVal local As String)
        StartIni() : File.WriteAllText(P("Version.ini"), local)
        Assert.DoesNotContain("frmUpdate", Run("ok"))
        Assert.False(File.Exists(P("App.dll")))
        Assert.True(Launched())
    End Sub

    <Fact>
    Public Sub StartIni_BlankAndSectionLines_ArePassedOver()
        ' StartIni writes the file first and returns its lines, then the file is overwritten with
        ' a section header and a blank line in front of those same lines.
        File.WriteAllText(P("Start.ini"), "[Start]" & vbCrLf & vbCrLf & StartIni()) : File.WriteAllText(P("Version.ini"), "2.0")
        ' No message box at all means neither extra line caused a complaint.
        Assert.DoesNotContain("MSG|", Run("ok"))
        Assert.True(Launched())
    End Sub

    <Fact>
    Public Sub RemoteUpdate_Cancel_DownloadsAndLaunchesNothing()
        StartIni() : File.WriteAllText(P("Version.ini"), "1.0")
        Assert.Contains("frmUpdate|", Run("cancel"))
        Assert.False(File.Exists(P("App.dll")))
        Assert.Equal("1.0", Version())
        Assert.False(Launched())
    End Sub

    <Fact>
    Public Sub RemoteUpdate_SubfolderCannotBeListed_FailsAndKeepsTheVersion()
        ' The nolist package offers version 2.0, so Start starts an update and then meets the
        ' folder it cannot enter.
        Dim d As String = Path.Combine(Ftp.Root, "nolist")
        Directory.CreateDirectory(d)
        File.WriteAllText(Path.Combine(d, "Update.ini"), "Version=2.0")
        ' A link to a folder outside the server's root: listed as a folder, but the server refuses to enter it.
        Process.Start("ln", "-s " & Dir & " " & Path.Combine(d, "sub")).WaitForExit()
        File.WriteAllText(P("Start.ini"), StartIni().Replace("FtpDir=pkg", "FtpDir=nolist")) : File.WriteAllText(P("Version.ini"), "1.0")
        ' A failed download leaves Version.ini at 1.0, and nothing is launched.
        Assert.Contains("MSG|升级失败|应用程序升级失败！", Run("ok"))
        Assert.Equal("1.0", Version())
        Assert.False(Launched())
    End Sub

    <Fact>
    Public Sub FtpUnreachable_CorrectedLogin_RewritesStartIniAndUpdates()
        ' Nothing listens on this port, so the first connection fails.
        Dim deadPort As Integer = FtpServerFixture.FreePort()
        StartIni(port:=deadPort) : File.WriteAllText(P("Version.ini"), "1.0")
        ' The first answer fills frmFTPLogin with the live port and confirms it; "ok" then answers
        ' frmUpdate.
        Dim output As String = Run($"login=127.0.0.1,{Ftp.Port},user,secret;ok")
        Assert.Contains("MSG|提示|指定的服务器资源不存在或无法访问", output)
        ' The login form opens with the Start.ini values, including the decrypted password and the
        ' dead port.
        Assert.Contains($"frmFTPLogin|txtFtpServer=127.0.0.1|txtFtpPort={deadPort}|txtUser=user|txtPWD=secret", output)
        Dim ini() As String = File.ReadAllLines(P("Start.ini"))
        ' In the rewritten file the first four lines are FtpServer to FtpLoginUser, with the
        ' corrected port; the UpdateMode line no longer comes first.
        Assert.Equal({"FtpServer=127.0.0.1", $"FtpPort={Ftp.Port}", "FtpDir=pkg", "FtpLoginUser=user"}, ini.Take(4))
        ' The password line is stored encrypted again and decrypts back to the typed password.
        Assert.Equal("secret", Crypt("Decrypt", ini(4).Substring("FtpLoginPwd=".Length)))
        Assert.Equal({"FtpFailureStart=1", "StartFileName=StartDriver.exe launched"}, ini.Skip(5))
        Assert.True(File.Exists(P("sub/deep/b.txt")))
        Assert.Equal("2.0", Version())
        Assert.True(Launched())
    End Sub

    <Theory>
    <InlineData("1", True)>
    <InlineData("0", False)>
    Public Sub FtpUnreachable_LoginCancelled_LaunchesOnlyWithFtpFailureStart(ByVal failureStart As String, ByVal launches As Boolean)
        ' After a cancelled login, FtpFailureStart alone decides whether the program is still
        ' launched, and Start.ini must stay exactly as written.
        Dim ini As String = StartIni(port:=FtpServerFixture.FreePort(), failureStart:=failureStart)
        Assert.Contains("frmFTPLogin|", Run("cancel"))
        Assert.Equal(ini, File.ReadAllText(P("Start.ini")))
        Assert.Equal(launches, Launched())
    End Sub

    <Fact>
    Public Sub ServerArgs_DownloadPackageIntoUpdateTemp_WithoutLaunching()
        StartIni() : File.WriteAllText(P("Version.ini"), "1.0")
        ' The arguments after "Server" give the host, user, password and folder.
        Dim output As String = Run("ok", "Server", "127.0.0.1", "user", "secret", "pkg")
        Assert.Contains("Label1=    检测到了最新的应用程序版本，点击【确定】下载最新的版本。|lblServerVersion=最新版本：2.0|lblClientVersion=本地版本：", output)
        Assert.Contains("MSG|提示|下载升级包成功", output)
        ' The package goes into UpdateTemp, nested folders included, and the program folder itself
        ' is left alone.
        Assert.Equal("server sub/deep/b.txt", File.ReadAllText(P("UpdateTemp/sub/deep/b.txt")))
        ' UpdateTemp also gets a Version.ini holding the package version beside the copied
        ' Update.ini.
        Assert.Equal({"2.0"}, File.ReadAllLines(P("UpdateTemp/Version.ini")))
        Assert.Equal({"Version=2.0"}, File.ReadAllLines(P("UpdateTemp/Update.ini")))
        Assert.False(File.Exists(P("App.dll")))
        Assert.Equal("1.0", Version())
        Assert.False(Launched())
    End Sub

    <Theory>
    <InlineData("1.0", "2.0")>
    <InlineData("1.9", "1.10")>
    Public Sub PushMode_NewerUpdateTemp_CopiesFilesAndLaunches(ByVal local As String, ByVal newer As String)
        StartIni(mode:="push") : File.WriteAllText(P("Version.ini"), local)
        Directory.CreateDirectory(P("UpdateTemp/sub"))
        File.WriteAllText(P("UpdateTemp/Update.ini"), "Version=" & newer)
        For Each f As String In {"App.dll", "sub/a.txt", "LogInfo.ini"}
            File.WriteAllText(P("UpdateTemp/" & f), "pushed " & f)
            File.SetLastWriteTimeUtc(P("UpdateTemp/" & f), New DateTime(2026, 1, 2, 3, 4, 5, DateTimeKind.Utc))
        Next
        ' No answers are given, because push mode shows no dialog; any dialog that did appear
        ' would get the driver's default of cancel.
        Run("")
        Assert.Equal("pushed sub/a.txt", File.ReadAllText(P("sub/a.txt")))
        ' Copying from UpdateTemp keeps each file's modification time.
        Assert.Equal(New DateTime(2026, 1, 2, 3, 4, 5, DateTimeKind.Utc), File.GetLastWriteTimeUtc(P("App.dll")))
        Assert.False(File.Exists(P("LogInfo.ini")))
        Assert.Equal(newer, Version())
        Assert.True(Launched())
    End Sub

    <Fact>
    Public Sub DeleteArg_DeletesVersionIniOnly()
        StartIni() : File.WriteAllText(P("Version.ini"), "1.0")
        ' The output is only END: Delete shows no dialog or message and launches nothing.
        Assert.Equal("END" & vbLf, Run("", "Delete"))
        Assert.False(File.Exists(P("Version.ini")))
        Assert.False(Launched())
    End Sub

    <Fact>
    Public Sub NoStartIni_ComplainsAndDoesNothingElse()
        File.WriteAllText(P("Version.ini"), "1.0")
        ' The exact output shows that a missing Start.ini produces one message box and then Main
        ' returns.
        Assert.Equal("MSG|提示|缺少配置文件Start.ini！" & vbLf & "END" & vbLf, Run(""))
        Assert.False(Launched())
    End Sub
End Class

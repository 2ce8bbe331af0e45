Imports System.IO
Imports System.Security.Cryptography

Module ModMain

    ''' <summary>
    ''' One server file queued for download: its name, its folder relative to FtpDir written with
    ''' forward slashes ("/" for the top level, "/bin" for a subfolder), and its server write time
    ''' after the eight-hour shift applied in GetServerUpdateFiles.
    ''' </summary>
    Public Structure FtpFile
        Dim FileName As String
        Dim Path As String
        Dim LastWriteTime As DateTime
    End Structure
    ''' <summary>
    ''' Stays Nothing until GetServerUpdateFiles adds its first file, grows by one element per file,
    ''' and is then read by Main's download loop; an empty server folder leaves it Nothing, so the
    ''' loop is skipped.
    ''' </summary>
    Private ServerUpdateFiles() As FtpFile

    ''' <summary>
    ''' Argument forms handled: a single "Delete" removes Version.ini and stops; "Server host user
    ''' pwd dir" connects with those values and stages the download in UpdateTemp; any other call
    ''' reads Start.ini, then updates from FTP (remote mode) or from a staged UpdateTemp folder
    ''' (push mode), and finally launches StartFileName.
    ''' </summary>
    Public Sub Main(ByVal arg() As String)
        Dim Version, NewVersion As String
        Dim FtpPort, FtpDir As String
        Dim FtpLoginPwd, StartFileName, FtpServer, FtpLoginUser As String
        Dim FtpFailureStart As Boolean
        Dim UpdateFailureStart As Boolean
        Dim ConfigFile As FileInfo, UpdateFilePath As String
        ' With Version.ini gone, the next run leaves Version as Nothing, which IsNewerVersion
        ' compares as empty text, so any non-empty server version counts as newer.
        If arg.Length = 1 AndAlso arg(0) = "Delete" Then
            UpdateFilePath = Application.StartupPath + "\Version.ini"
            ConfigFile = New FileInfo(UpdateFilePath)
            If ConfigFile.Exists Then ConfigFile.Delete()
            ConfigFile = Nothing
        Else
            ' UpMode stays "remote" unless Start.ini has an UpdateMode line; any other value
            ' selects the push branch further down.
            Dim UpMode As String = "remote", line As String, r As Integer, Config As StreamReader
            ' read values
            UpdateFilePath = Application.StartupPath + "\Start.ini"
            ConfigFile = New FileInfo(UpdateFilePath)
            If ConfigFile.Exists Then
                Try
                    ' Setting Normal clears attributes such as read-only before the file is
                    ' opened.
                    ConfigFile.Attributes = FileAttributes.Normal
                    Config = New StreamReader(UpdateFilePath, System.Text.Encoding.Default)
                    line = Config.ReadLine

                    While Not (line Is Nothing)
                        r = InStr(line, "=")
                        ' Each line is split at its first "=": for "FtpPort=2121", r is 8, the key
                        ' is "ftpport" and the value is "2121". A line with no "=" gives r = 0, so
                        ' Math.Max yields an empty key that matches no case. Keys are matched
                        ' case-insensitively; only UpdateMode's value is trimmed.
                        Select Case LCase(Left$(line, Math.Max(r - 1, 0)))
                            Case "updatemode"
                                UpMode = LCase(Trim$(Mid$(line, r + 1)))
                            Case "ftpserver", "server"
                                FtpServer = Mid$(line, r + 1)
                            Case "ftpport"
                                FtpPort = Mid$(line, r + 1)
                            Case "ftpdir"
                                FtpDir = Mid$(line, r + 1)
                            Case "ftploginuser"
                                FtpLoginUser = Mid$(line, r + 1)
                            Case "ftploginpwd"
                                Try
                                    ' A value that is not valid Base64 or does not decrypt is
                                    ' ignored, and FtpLoginPwd stays Nothing.
                                    FtpLoginPwd = Decrypt(Mid$(line, r + 1), "sdfxcvdg", "9tgcv8wf")
                                Catch ex As Exception

                                End Try
                            Case "ftpfailurestart"
                                ' Only the exact text "1" turns this on; "true", " 1" or an empty
                                ' value all leave it False.
                                FtpFailureStart = IIf(Mid$(line, r + 1) = "1", True, False)
                            Case "startfilename"
                                StartFileName = Mid$(line, r + 1)
                        End Select
                        line = Config.ReadLine
                    End While
                    Config.Close()
                    Config = Nothing
                Catch ex As Exception
                    MsgBox("配置文件Start.ini无效！", MsgBoxStyle.Exclamation, "提示")
                    Exit Sub
                End Try
            Else
                MsgBox("缺少配置文件Start.ini！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
            ConfigFile = Nothing

            Dim UpdateFilePathTemp As String = Application.StartupPath
            ' Server mode needs at least five arguments before the files go to UpdateTemp; the
            ' four values after "Server" replace server, user, password and folder, while the port
            ' still comes from Start.ini. With fewer arguments, "Server" still forces remote mode,
            ' but it uses Start.ini values and the startup folder.
            If arg.Length > 4 AndAlso arg(0) = "Server" Then
                UpdateFilePathTemp = Application.StartupPath + "\UpdateTemp"
                If Not Directory.Exists(UpdateFilePathTemp) Then
                    Directory.CreateDirectory(UpdateFilePathTemp)
                End If
                FtpServer = arg(1)
                FtpLoginUser = arg(2)
                FtpLoginPwd = arg(3)
                FtpDir = arg(4)
            End If
            UpdateFilePath = UpdateFilePathTemp + "\Version.ini"
            ConfigFile = New FileInfo(UpdateFilePath)
            If ConfigFile.Exists Then
                ConfigFile.Attributes = FileAttributes.Normal
                Dim ConfigStream As New StreamReader(UpdateFilePath, System.Text.Encoding.Default)
                ' Only the first line of Version.ini is read as the local version; if the file is
                ' missing, Version stays Nothing.
                Version = ConfigStream.ReadLine
                ConfigStream.Close()
                ConfigStream = Nothing
            End If
            ConfigFile = Nothing

            ' 远程安装模式，从FTP下载更新
            If UpMode = "remote" Or (arg.Length > 0 AndAlso arg(0) = "Server") Then : Dim frmSp As New frmSplash()
                frmSp.Show() : frmSp.Refresh()
                Dim Ftp As Easy.FtpSupport.FtpConnection
                Try
                    ' Both kinds of start connect the same way: the default-port constructor is
                    ' used when FtpPort is empty, otherwise Val(FtpPort) is passed as the port.
                    If arg.Length > 0 AndAlso arg(0) = "Server" Then
                        If FtpPort = "" Then ' 连接服务器
                            Ftp = New Easy.FtpSupport.FtpConnection(FtpServer, FtpLoginUser, FtpLoginPwd)
                        Else
                            Ftp = New Easy.FtpSupport.FtpConnection(FtpServer, Val(FtpPort), FtpLoginUser, FtpLoginPwd)
                        End If
                    Else
                        If FtpPort = "" Then ' 连接服务器
                            Ftp = New Easy.FtpSupport.FtpConnection(FtpServer, FtpLoginUser, FtpLoginPwd)
                        Else
                            Ftp = New Easy.FtpSupport.FtpConnection(FtpServer, Val(FtpPort), FtpLoginUser, FtpLoginPwd)
                        End If
                    End If
                Catch
                    ' After a failed connection, a Server run only reports the failure and stops.
                    ' An ordinary run offers a login dialog filled with the current values,
                    ' showing 21 when no port is configured.
                    frmSp.Close()
                    frmSp.Dispose()
                    frmSp = Nothing
                    If arg.Length > 0 AndAlso arg(0) = "Server" Then
                        MsgBox("无法连接远程升级服务器，请正确配置远程升级服务器或者从开发商网站下载最新补丁，谢谢！", MsgBoxStyle.Information, "提示")
                        Exit Sub
                    Else
                        MsgBox("指定的服务器资源不存在或无法访问，这将导致无法检测最新的应用程序版本，请检查服务器设置或网络！", MsgBoxStyle.Information, "提示")
                        Dim LoginDlg As New frmFTPLogin
                        LoginDlg.txtFtpServer.Text = FtpServer
                        If FtpPort = "" Then
                            LoginDlg.txtFtpPort.Text = 21
                        Else
                            LoginDlg.txtFtpPort.Text = FtpPort
                        End If
                        LoginDlg.txtUser.Text = FtpLoginUser
                        LoginDlg.txtPWD.Text = FtpLoginPwd
                        If LoginDlg.ShowDialog() = DialogResult.OK Then
                            FtpServer = LoginDlg.txtFtpServer.Text
                            ' A port of "21" is stored back as empty, so the default-port
                            ' constructor is used and no FtpPort line is written.
                            If LoginDlg.txtFtpPort.Text <> "21" Then
                                FtpPort = Trim(LoginDlg.txtFtpPort.Text)
                            Else
                                FtpPort = ""
                            End If
                            FtpLoginUser = LoginDlg.txtUser.Text
                            FtpLoginPwd = LoginDlg.txtPWD.Text
                            Try
                                frmSp = New frmSplash()
                                frmSp.Show() : frmSp.Refresh()
                                If FtpPort = "" Then ' 连接服务器
                                    Ftp = New Easy.FtpSupport.FtpConnection(FtpServer, FtpLoginUser, FtpLoginPwd)
                                Else
                                    Ftp = New Easy.FtpSupport.FtpConnection(FtpServer, Val(FtpPort), FtpLoginUser, FtpLoginPwd)
                                End If
                                ' This is reached only in a non-Server run, where
                                ' UpdateFilePathTemp is the startup folder, so the working values
                                ' overwrite Start.ini itself. No UpdateMode line is written, so
                                ' later runs fall back to the default "remote".
                                Dim ConfigWriter As New StreamWriter(UpdateFilePathTemp + "\Start.ini", False, System.Text.Encoding.Default)

                                ConfigWriter.WriteLine("FtpServer=" + FtpServer)
                                If FtpPort <> "" Then ConfigWriter.WriteLine("FtpPort=" + FtpPort)
                                ConfigWriter.WriteLine("FtpDir=" + FtpDir)
                                ConfigWriter.WriteLine("FtpLoginUser=" + FtpLoginUser)
                                ' The password is stored with the same key and IV strings that
                                ' Decrypt uses when Start.ini is read, so the next start can
                                ' recover it.
                                ConfigWriter.WriteLine("FtpLoginPwd=" + Encrypt(FtpLoginPwd, "sdfxcvdg", "9tgcv8wf"))
                                ConfigWriter.WriteLine("FtpFailureStart=" & IIf(FtpFailureStart, "1", "0"))
                                ConfigWriter.WriteLine("StartFileName=" + StartFileName)
                                ConfigWriter.Close()
                                ConfigWriter = Nothing
                            Catch ex As Exception
                                frmSp.Close()
                                frmSp.Dispose()
                                frmSp = Nothing
                                MsgBox("指定的服务器资源不存在或无法访问，这将导致无法检测最新的应用程序版本，请检查服务器设置或网络！", MsgBoxStyle.Information, "提示")
                                ' FtpFailureStart decides whether the application is still
                                ' launched when the update server cannot be reached.
                                If FtpFailureStart Then
                                    Try
                                        Shell(StartFileName, AppWinStyle.NormalFocus)
                                    Catch ex2 As Exception
                                        MsgBox("未找到文件：" + StartFileName + "。", MsgBoxStyle.Exclamation, "提示")
                                    End Try
                                End If
                                Exit Sub
                            End Try
                        Else
                            ' Cancelling the login dialog ends the run, launching the application
                            ' only when FtpFailureStart is set.
                            If FtpFailureStart Then
                                Try
                                    Shell(StartFileName, AppWinStyle.NormalFocus)
                                Catch ex As Exception
                                    MsgBox("未找到文件：" + StartFileName + "。", MsgBoxStyle.Exclamation, "提示")
                                End Try
                            End If
                            Exit Sub
                        End If
                    End If
                End Try

                ' 设置ftp文件夹为当前文件夹
                If FtpDir <> "" Then
                    Try
                        Ftp.SetCurrentDirectory(FtpDir)
                    Catch ex As Exception
                        Ftp.Close()
                        If arg.Length > 0 AndAlso arg(0) = "Server" Then
                            Exit Sub
                        End If
                        MsgBox("无效的Ftp文件夹！", MsgBoxStyle.Exclamation, "提示")
                        If FtpFailureStart Then
                            Try
                                Shell(StartFileName, AppWinStyle.NormalFocus)
                            Catch ex2 As Exception
                                MsgBox("未找到文件：" + StartFileName + "。", MsgBoxStyle.Exclamation, "提示")
                            End Try
                        End If
                        Exit Sub
                    End Try
                End If

                ' 读取服务器的文件夹内的配置文件，检查是否需要更新
                If Ftp.FileExist("Update.ini") Then
                    Try
                        ' The whole file is read one byte at a time, and Chr turns each byte into
                        ' one character of UpdateText.
                        Dim Update = Ftp.OpenFile("Update.ini", &H80000000, Easy.FtpSupport.FtpTransferType.ftAscii) ' &H80000000 = GENERIC_READ
                        Dim c As Integer = Update.ReadByte
                        Dim UpdateText As String
                        Do Until c = -1
                            UpdateText += Chr(c)
                            c = Update.ReadByte
                        Loop
                        Update.Close()
                        Update = Nothing

                        ' Splitting on LF leaves a trailing CR on files with CRLF line ends; for
                        ' the two recognised keys the loop below strips every trailing CR, so
                        ' "Version=2.1" followed by CR gives NewVersion "2.1".
                        Dim lines() As String = Split(UpdateText, vbLf)
                        For i As Integer = 0 To lines.Length - 1
                            r = InStr(lines(i), "=")
                            If r > 0 Then
                                Select Case LCase(Left$(lines(i), r - 1))
                                    Case "version"
                                        Do Until Right(lines(i), 1) <> vbCr
                                            lines(i) = Left$(lines(i), Len(lines(i)) - 1)
                                        Loop
                                        NewVersion = Mid$(lines(i), r + 1)
                                    Case "updatefailurestart"
                                        Do Until Right(lines(i), 1) <> vbCr
                                            lines(i) = Left$(lines(i), Len(lines(i)) - 1)
                                        Loop
                                        UpdateFailureStart = IIf(Mid$(lines(i), r + 1) = "1", True, False)
                                End Select
                            End If
                        Next
                    Catch ex As Exception
                        Ftp.Close()
                        MsgBox("读取服务器配置文件时出错，信息：" + ex.Message, MsgBoxStyle.Exclamation, "升级失败")
                        Exit Sub
                    End Try
                    ' The splash closes only after Update.ini has been parsed without error.
                    frmSp.Close()
                    frmSp.Dispose()
                    frmSp = Nothing

                    ' 读取服务器内的文件
                    If IsNewerVersion(Version, NewVersion) Then
                        Dim UpgradeDlg As New frmUpdate()
                        If arg.Length > 0 AndAlso arg(0) = "Server" Then
                            UpgradeDlg.Label1.Text = "    检测到了最新的应用程序版本，点击【确定】下载最新的版本。"
                        End If
                        UpgradeDlg.lblServerVersion.Text = "最新版本：" + NewVersion
                        UpgradeDlg.lblClientVersion.Text = "本地版本：" + Version
                        ' Cancelling the prompt closes the FTP session and ends the run without
                        ' launching the application.
                        If UpgradeDlg.ShowDialog = DialogResult.Cancel Then
                            Ftp.Close()
                            Exit Sub
                        End If
                        UpgradeDlg.Dispose()
                        UpgradeDlg = Nothing

                        ' 更新文件
                        '
                        ' 先建立“下载中”窗口
                        Dim ProgressDlg As New frmProgress()
                        ProgressDlg.Show()
                        ProgressDlg.Refresh()

                        ' 再下载文件
                        Try
                            ' The listing starts at the top of FtpDir ("/") and recurses into
                            ' subfolders, filling ServerUpdateFiles before any download starts.
                            GetServerUpdateFiles(Ftp, FtpDir, "/")
                            If Not ServerUpdateFiles Is Nothing Then
                                ' The bar advances once per listed file, whether or not that file
                                ' is downloaded, so it ends exactly at Maximum.
                                ProgressDlg.ProgressBar1.Maximum = ServerUpdateFiles.Length
                                For i As Integer = 0 To ServerUpdateFiles.Length - 1 : Dim LocalFile As FileInfo
                                    If ServerUpdateFiles(i).Path <> "/" Then
                                        ' Path uses forward slashes, for example "/bin", and .NET
                                        ' accepts "/" as a directory separator, so the local
                                        ' subfolder is created under UpdateFilePathTemp.
                                        Dim TmpPath As New DirectoryInfo(UpdateFilePathTemp + ServerUpdateFiles(i).Path)
                                        If Not TmpPath.Exists Then TmpPath.Create()
                                        TmpPath = Nothing
                                    End If
                                    ' For UpdateFilePathTemp "C:\App", Path "/bin" and FileName
                                    ' "a.dll", the local target is "C:\App/bin\a.dll"; for Path
                                    ' "/" it is "C:\App\a.dll".
                                    UpdateFilePath = UpdateFilePathTemp & IIf(ServerUpdateFiles(i).Path = "/", "", ServerUpdateFiles(i).Path) & "\" & ServerUpdateFiles(i).FileName
                                    LocalFile = New FileInfo(UpdateFilePath)
                                    ' The file is skipped only when it already exists locally and
                                    ' its write time equals the server time to the minute.
                                    ' Differences in seconds are ignored.
                                    If LocalFile.Exists AndAlso (Not LocalFile.Exists OrElse Format$(LocalFile.LastWriteTime, "yyyy-MM-dd HH:mm") = Format$(ServerUpdateFiles(i).LastWriteTime, "yyyy-MM-dd HH:mm")) Then
                                    Else
                                        Dim DownNewFile As Boolean = False
                                        ' Start.exe and FtpSupport.dll never appear in the list,
                                        ' because GetServerUpdateFiles filters them out. Their
                                        ' ".update" counterparts are fetched only when the server
                                        ' time differs from that of the local exe or dll, not from
                                        ' that of any local .update file.
                                        Select Case LCase(ServerUpdateFiles(i).FileName)
                                            Case "start.update" ' 启动更新服务
                                                If Format$(File.GetLastWriteTime(UpdateFilePathTemp + "\Start.exe"), "yyyy-MM-dd HH:mm") <> Format$(ServerUpdateFiles(i).LastWriteTime, "yyyy-MM-dd HH:mm") Then
                                                    DownNewFile = True
                                                End If
                                            Case "ftpsupport.update"
                                                If Format$(File.GetLastWriteTime(UpdateFilePathTemp + "\FtpSupport.dll"), "yyyy-MM-dd HH:mm") <> Format$(ServerUpdateFiles(i).LastWriteTime, "yyyy-MM-dd HH:mm") Then
                                                    DownNewFile = True
                                                End If
                                            Case Else
                                                DownNewFile = True
                                        End Select
                                        If DownNewFile Then
                                            ProgressDlg.lblCopyMsg.Text = "正在下载" & IIf(ServerUpdateFiles(i).Path = "/", "", ServerUpdateFiles(i).Path + "/") & ServerUpdateFiles(i).FileName & "..."
                                            ProgressDlg.Refresh()
                                            ' The remote path is rebuilt from the root: FtpDir
                                            ' "upd" with Path "/bin" and FileName "a.dll" gives
                                            ' "/upd/bin/a.dll".
                                            Ftp.GetFile("/" + FtpDir + ServerUpdateFiles(i).Path + "/" + ServerUpdateFiles(i).FileName, UpdateFilePath, False, FileAttributes.Normal, Easy.FtpSupport.FtpTransferType.ftBinary)
                                            ' Copying the server time onto the new local file
                                            ' makes the minute-level comparison match on the next
                                            ' run, so unchanged files are not fetched again.
                                            LocalFile.LastWriteTime = ServerUpdateFiles(i).LastWriteTime
                                        End If
                                    End If
                                    LocalFile = Nothing
                                    ProgressDlg.ProgressBar1.Value += 1
                                Next : ProgressDlg.Dispose()
                            End If

                            Ftp.Close()

                            ' 设置版本号
                            Dim VersionWriter As New StreamWriter(UpdateFilePathTemp + "\Version.ini", False, System.Text.Encoding.Default)
                            VersionWriter.WriteLine(NewVersion)
                            VersionWriter.Close()
                            VersionWriter = Nothing

                            ' A Server run also leaves an Update.ini holding "Version=" plus the
                            ' new version in UpdateFilePathTemp. A later push-mode run reads the
                            ' first line of UpdateTemp\Update.ini to decide whether to copy the
                            ' staged files.
                            If arg.Length > 0 AndAlso arg(0) = "Server" Then
                                VersionWriter = New StreamWriter(UpdateFilePathTemp + "\Update.ini", False, System.Text.Encoding.Default)
                                VersionWriter.WriteLine("Version=" + NewVersion)
                                VersionWriter.Close()
                                VersionWriter = Nothing
                                MsgBox("下载升级包成功，请重新启动应用程序以使用最新更新！", MsgBoxStyle.Information, "提示")
                                Exit Sub
                            End If

                            MsgBox("升级成功，欢迎您使用最新的应用程序，点击【确定】后将启动最新的应用程序！", MsgBoxStyle.Information, "升级成功")

                        Catch ex As Exception
                            Ftp.Close()
                            ProgressDlg.Dispose()
                            MsgBox("应用程序升级失败！请查看您是否正在使用本应用程序，若是，则请将其关闭后重试！错误信息：" + ex.Message, MsgBoxStyle.Exclamation, "升级失败")
                            If UpdateFailureStart Then
                                If arg.Length > 0 AndAlso arg(0) = "Server" Then
                                    Exit Sub
                                End If
                            Else
                                Exit Sub
                            End If
                        End Try
                    Else
                        Ftp.Close()
                        Ftp = Nothing
                        If arg.Length > 0 AndAlso arg(0) = "Server" Then
                            MsgBox("当前应用程序已经是最新版本！", MsgBoxStyle.Information, "提示")
                            Exit Sub
                        End If
                    End If
                Else
                    ' Without Update.ini on the server, a Server run stops silently. An ordinary
                    ' run warns, then launches the application only when FtpFailureStart is set.
                    Ftp.Close()
                    If arg.Length > 0 AndAlso arg(0) = "Server" Then
                        Exit Sub
                    End If
                    MsgBox("服务器缺少配置文件，这将导致无法检测最新的应用程序版本，请检查服务器设置！", MsgBoxStyle.Information, "提示")
                    If Not FtpFailureStart Then
                        Exit Sub
                    End If
                End If
            Else
                ' 服务器推模式
                UpdateFilePath = Application.StartupPath + "\UpdateTemp\Update.ini"
                ConfigFile = New FileInfo(UpdateFilePath)
                If ConfigFile.Exists Then
                    ConfigFile.Attributes = FileAttributes.Normal
                    Dim ConfigStream As New StreamReader(UpdateFilePath, System.Text.Encoding.Default)
                    Dim parameter As String = ConfigStream.ReadLine
                    ' Only the first line is examined. An empty file gives no "=", so NewVersion
                    ' stays Nothing and IsNewerVersion compares it as empty text.
                    Dim j As Integer = InStr(parameter, "=")
                    If j > 0 Then
                        Select Case LCase(Left$(parameter, j - 1))
                            Case "version"
                                NewVersion = Mid$(parameter, j + 1)
                        End Select
                    End If
                    ConfigStream.Close()
                    ConfigStream = Nothing
                Else
                    ' Without a staged Update.ini the versions are equal, so nothing is copied and
                    ' the application is simply launched.
                    NewVersion = Version
                End If
                ConfigFile = Nothing

                ' 更新
                If IsNewerVersion(Version, NewVersion) Then
                    Dim UpgradeDlg As New frmProgress()
                    UpgradeDlg.lblCopyMsg.Text = "正在更新..."
                    UpgradeDlg.Show()
                    UpgradeDlg.Refresh()
                    Try ' 复制文件
                        ' 复制
                        Dim DirFile As New DirectoryInfo(Application.StartupPath + "\UpdateTemp")
                        ' All files under UpdateTemp, in every subfolder, are copied; the bar
                        ' advances once per file, including skipped ones.
                        Dim dirFiles As FileInfo() = DirFile.GetFiles("*.*", SearchOption.AllDirectories)
                        UpgradeDlg.ProgressBar1.Maximum = dirFiles.Length
                        For i As Integer = 0 To dirFiles.Length - 1 : Dim LocalFile As FileInfo
                            ' This is the same name list that GetServerUpdateFiles excludes. Files
                            ' with these names are matched in any subfolder and never copied, so
                            ' the updater and the local settings files are left in place.
                            If LCase(dirFiles(i).Name) <> "start.exe" And _
                                LCase(dirFiles(i).Name) <> "ftpsupport.dll" And _
                                LCase(dirFiles(i).Name) <> "version.ini" And _
                                LCase(dirFiles(i).Name) <> "update.ini" And _
                                LCase(dirFiles(i).Name) <> "start.ini" And _
                                LCase(dirFiles(i).Name) <> "loginfo.ini" And _
                                LCase(dirFiles(i).Name) <> "user.ini" And _
                                LCase(dirFiles(i).Name) <> "easyconfig.inf" Then
                                ' The missing backslash in "UpdateTemp\" offsets the leading one.
                                ' For StartupPath "C:\App", DirectoryName "C:\App\UpdateTemp\sub"
                                ' yields "\sub" and maps to "C:\App\sub"; a file at the top of
                                ' UpdateTemp yields "" and maps to the startup folder.
                                If Not Directory.Exists(Application.StartupPath + Mid$(dirFiles(i).DirectoryName, Len(Application.StartupPath + "UpdateTemp\") + 1)) Then
                                    Directory.CreateDirectory(Application.StartupPath + Mid$(dirFiles(i).DirectoryName, Len(Application.StartupPath + "UpdateTemp\") + 1))
                                End If
                                If Right(dirFiles(i).DirectoryName, 1) = "\" Then
                                    Dim TmpPath As New DirectoryInfo(Application.StartupPath + Mid$(dirFiles(i).FullName, Len(Application.StartupPath + "UpdateTemp\") + 1))
                                    If Not TmpPath.Exists Then TmpPath.Create()
                                    TmpPath = Nothing
                                End If
                                UpdateFilePath = Application.StartupPath + Mid$(dirFiles(i).FullName, Len(Application.StartupPath + "UpdateTemp\") + 1)
                                LocalFile = New FileInfo(UpdateFilePath)
                                ' Here the write times must be exactly equal for a file to be
                                ' skipped, unlike the minute-level check in remote mode.
                                If LocalFile.Exists AndAlso (Not LocalFile.Exists OrElse LocalFile.LastWriteTime = dirFiles(i).LastWriteTime) Then
                                Else
                                    Dim DownNewFile As Boolean = False
                                    Select Case LCase(dirFiles(i).Name)
                                        Case "start.update" ' 启动更新服务
                                            ' UpdateFilePathTemp is the startup folder in push
                                            ' mode, because a "Server" argument always selects
                                            ' remote mode, so the installed Start.exe is the file
                                            ' compared.
                                            If Format$(File.GetLastWriteTime(UpdateFilePathTemp + "\Start.exe"), "yyyy-MM-dd HH:mm") <> Format$(dirFiles(i).LastWriteTime, "yyyy-MM-dd HH:mm") Then
                                                DownNewFile = True
                                            End If
                                        Case "ftpsupport.update"
                                            If Format$(File.GetLastWriteTime(UpdateFilePathTemp + "\FtpSupport.dll"), "yyyy-MM-dd HH:mm") <> Format$(dirFiles(i).LastWriteTime, "yyyy-MM-dd HH:mm") Then
                                                DownNewFile = True
                                            End If
                                        Case Else
                                            DownNewFile = True
                                    End Select
                                    If DownNewFile Then
                                        UpgradeDlg.lblCopyMsg.Text = "正在更新" + UpdateFilePath + "..."
                                        UpgradeDlg.Refresh()
                                        ' The copy overwrites the existing file, and the staged
                                        ' file's write time is then copied onto it so that both
                                        ' times match on the next run.
                                        dirFiles(i).CopyTo(UpdateFilePath, True)
                                        LocalFile.LastWriteTime = dirFiles(i).LastWriteTime
                                    End If
                                End If
                                LocalFile = Nothing
                            End If
                            UpgradeDlg.ProgressBar1.Value += 1
                        Next
                    Catch ex As Exception
                        UpgradeDlg.Dispose()
                        MsgBox("应用程序升级失败！请查看您是否正在使用本应用程序，若是，则请将其关闭后重试！错误信息：" + ex.Message, MsgBoxStyle.Exclamation, "升级失败")
                        If UpdateFailureStart Then
                        Else
                            Exit Sub
                        End If
                    End Try
                    ' 设置版本号
                    Dim VersionWriter As New StreamWriter(Application.StartupPath + "\Version.ini", False, System.Text.Encoding.Default)
                    VersionWriter.WriteLine(NewVersion)
                    VersionWriter.Close()
                    VersionWriter = Nothing
                    UpgradeDlg.Dispose()
                End If
            End If

            Try
                ' Both modes end here unless they exited earlier; a missing or unstartable
                ' StartFileName only produces a message.
                Shell(StartFileName, AppWinStyle.NormalFocus)
            Catch ex2 As Exception
                MsgBox("未找到文件：" + StartFileName + "。", MsgBoxStyle.Exclamation, "提示")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Lists one FTP folder, with Path relative to FtpDir, and recurses into its subfolders,
    ''' appending each remaining file to ServerUpdateFiles. Entries whose names start with "." are
    ''' skipped, and an entry counts as a folder only when its attributes equal Directory exactly.
    ''' Any FTP error is rethrown to the caller.
    ''' </summary>
    Private Sub GetServerUpdateFiles(ByVal ftp As Easy.FtpSupport.FtpConnection, ByVal FtpDir As String, ByVal Path As String)
        Dim ServerFile As Easy.FtpSupport.Win32FindData
        Try ' 设置ftp文件夹为当前文件夹
            ftp.SetCurrentDirectory("/" + FtpDir + Path)
            Dim ServerFiles() As Easy.FtpSupport.Win32FindData = ftp.FindFiles()
            For i As Integer = 0 To ServerFiles.Length - 1
                ServerFile = ServerFiles(i)
                If Left(ServerFile.FileName, 1) <> "." Then
                    If ServerFile.FileAttributes = IO.FileAttributes.Directory Then
                        ' Paths are built as "/bin" from the top level and "/bin/x" one level
                        ' deeper, so "/" appears only for the top level.
                        GetServerUpdateFiles(ftp, FtpDir, IIf(Path = "/", "", Path) & "/" & ServerFile.FileName)
                        ' The recursive call moved the FTP current directory, so it is set back to
                        ' this level before the loop continues.
                        ftp.SetCurrentDirectory("/" + FtpDir + Path)
                    Else
                        If LCase(ServerFile.FileName) <> "start.exe" And _
                        LCase(ServerFile.FileName) <> "ftpsupport.dll" And _
                        LCase(ServerFile.FileName) <> "version.ini" And _
                        LCase(ServerFile.FileName) <> "update.ini" And _
                        LCase(ServerFile.FileName) <> "start.ini" And _
                        LCase(ServerFile.FileName) <> "loginfo.ini" And _
                        LCase(ServerFile.FileName) <> "user.ini" And _
                        LCase(ServerFile.FileName) <> "easyconfig.inf" Then
                            If ServerUpdateFiles Is Nothing Then
                                ReDim Preserve ServerUpdateFiles(0)
                            Else
                                ReDim Preserve ServerUpdateFiles(ServerUpdateFiles.Length)
                            End If
                            Dim NewNodeIndex As Integer = ServerUpdateFiles.Length - 1
                            ServerUpdateFiles(NewNodeIndex).FileName = ServerFile.FileName
                            ServerUpdateFiles(NewNodeIndex).Path = Path
                            ' The server time is shifted back eight hours before storing. Both the
                            ' skip comparison and the time stamped onto downloaded files use this
                            ' shifted value.
                            ServerUpdateFiles(NewNodeIndex).LastWriteTime = ServerFile.LastWriteTime.AddHours(-8)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ' True when NewVersion is later than Version: dotted numbers compare part by part (1.10 is later than 1.9),
    ' other versions as text.
    Private Function IsNewerVersion(ByVal Version As String, ByVal NewVersion As String) As Boolean
        Dim Local, Server As System.Version
        If System.Version.TryParse(Version, Local) AndAlso System.Version.TryParse(NewVersion, Server) Then Return Local < Server
        ' Used when either value is not a dotted number; Nothing counts as empty text, so a
        ' missing local version is older than any non-empty one, and "2.0beta" vs "2.1" compares
        ' character by character.
        Return Version < NewVersion
    End Function

    ''' <summary>
    ''' DES needs an 8-byte key and IV, so rgbKey and rgbIV must encode to exactly eight bytes in
    ''' the system code page, or CreateEncryptor throws. The ciphertext is returned as Base64 so it
    ''' can be stored on one line of Start.ini.
    ''' </summary>
    Public Function Encrypt(ByVal StrInput As String, ByVal rgbKey As String, ByVal rgbIV As String) As String
        Dim byKey() As Byte = System.Text.Encoding.Default.GetBytes(rgbKey)
        Dim byIV() As Byte = System.Text.Encoding.Default.GetBytes(rgbIV)
        Dim inputByteArray() As Byte = System.Text.Encoding.Default.GetBytes(StrInput)
        Dim mStream As New System.IO.MemoryStream
        Dim cStream As CryptoStream
        Dim des As New DESCryptoServiceProvider
        cStream = New CryptoStream(mStream, des.CreateEncryptor(byKey, byIV), CryptoStreamMode.Write)
        cStream.Write(inputByteArray, 0, inputByteArray.Length)
        ' FlushFinalBlock writes the last padded block; reading mStream before it would lose the
        ' end of the ciphertext.
        cStream.FlushFinalBlock()
        Return Convert.ToBase64String(mStream.ToArray)
    End Function
    ''' <summary>
    ''' This reverses Encrypt with the same key and IV strings: Base64 is decoded, the bytes are
    ''' decrypted, and they are turned back into text with the default code page. Bad Base64 or a
    ''' wrong key throws.
    ''' </summary>
    Public Function Decrypt(ByVal StrInput As String, ByVal rgbKey As String, ByVal rgbIV As String) As String
        Dim byKey() As Byte = System.Text.Encoding.Default.GetBytes(rgbKey)
        Dim byIV() As Byte = System.Text.Encoding.Default.GetBytes(rgbIV)
        Dim inputByteArray() As Byte
        inputByteArray = Convert.FromBase64String(StrInput)
        Dim ms As New System.IO.MemoryStream
        Dim cs As CryptoStream
        Dim des As New DESCryptoServiceProvider
        cs = New CryptoStream(ms, des.CreateDecryptor(byKey, byIV), CryptoStreamMode.Write)
        cs.Write(inputByteArray, 0, inputByteArray.Length)
        cs.FlushFinalBlock()
        Return System.Text.Encoding.Default.GetString(ms.ToArray)
    End Function

End Module

Imports System
Imports System.Data.SqlClient
Imports System.Math
Imports System.IO

Module ModMain

    ''' <summary>
    ''' Gives a nonzero handle while a top-level window with the given title is open; the wait loops
    ''' treat nonzero as True and stop at zero.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer

    Public m_DBServer As String = "."
    Public m_DBUser As String = "sa"
    Public m_DBPWD As String
    Public m_ConnectType As Short
    ''' <summary>
    ''' When not empty, frmMain shows only this database and locks its selector; empty lets it list
    ''' every user database.
    ''' </summary>
    Public m_DBName As String

    ''' <summary>
    ''' Opened and closed by each step that needs it; the setup paths point it at master on the
    ''' local server with Windows authentication.
    ''' </summary>
    Public CnnMaster As New Win.EasyDBConnection
    Public ConnectionString As String

    Private tread_WaitInstallMSDE As Threading.Thread

    '------------------等待MSDE安装完后安装数据库[开始]------------------------------
    Private Sub WaitRestoreDB()
        ' Polls every 10 ms until the setup window closes, so the service is started only after
        ' setup has finished.
        While FindWindow(Nothing, "Microsoft SQL Server Desktop Engine")
            Threading.Thread.Sleep(10)
        End While
        ' The True argument waits for net start to return, so the Open below does not race the
        ' service start-up.
        Shell("net start mssqlserver", AppWinStyle.Hide, True)

        Try
            CnnMaster.Open()
        Catch ex As Exception
            MsgBox("数据库服务器连接失败，无法还原数据库！原因：" & ex.Message, MsgBoxStyle.Exclamation)
            Exit Sub
        End Try

        ' An existing database of that name skips the restore, so a rerun does not restore over
        ' it.
        If CnnMaster.GetSingleValue("Select Count(*) From sysdatabases Where name='" & SQLEncode(m_DBName) & "'") > 0 Then
            CnnMaster.Close()
            Exit Sub
        End If

        Dim frmDBRestore As New frmDBRestore
        frmDBRestore.ShowInTaskbar = True
        ' BackFile is read here on the worker thread; main assigns it before starting the thread.
        frmDBRestore.txtDBBackFile.Text = Application.StartupPath & "\" & BackFile
        frmDBRestore.txtDBPath.Text = Application.StartupPath & "\" & "Data\"
        frmDBRestore.ShowDialog()

        CnnMaster.Close()
    End Sub

    Private BackFile As String

    Private Sub StartMSSQLServer()
        While FindWindow(Nothing, "Microsoft SQL Server Desktop Engine")
            Threading.Thread.Sleep(10)
        End While
        ' Unlike WaitRestoreDB this does not wait for net start, since nothing follows it.
        Shell("net start mssqlserver", AppWinStyle.Hide)
    End Sub

    '------------------等待MSDE安装完后安装数据库[结束]------------------------------

    Public Sub main(ByVal arg() As String)
        ' Slash forms only relaunch the tool with the bare keyword and the same extra arguments,
        ' then return; the bare forms do the work.
        If arg.Length > 0 Then
            Select Case LCase(arg(0))
                Case "/installmsde"
                    If arg.Length = 1 Then
                        Process.Start(Application.StartupPath & "\数据库维护及配置工具.EXE", "installmsde")
                    Else
                        Process.Start(Application.StartupPath & "\数据库维护及配置工具.EXE", "installmsde " & arg(1))
                    End If
                    Exit Sub

                Case "installmsde"
                    Dim frm As New frmSplash
                    frm.Label1.Text = "安装程序正在检测SQL Server数据库服务..."
                    frm.Show()
                    frm.Refresh()

                    ' The 5-second connect timeout makes a missing server fail fast, which is what
                    ' sends control to the install prompt.
                    CnnMaster.ConnectionString = "workstation id=.;packet size=4096;integrated security=SSPI;data source=.;persist security info=False;initial catalog=master;Connect Timeout=5"
                    Try
                        Shell("net start mssqlserver", AppWinStyle.Hide)
                        CnnMaster.Open()
                        CnnMaster.Close()
                        frm.Close()
                    Catch ex As Exception
                        frm.Close()
                        If MsgBoxResult.Yes = _
                         MsgBox("安装程序检测到当前计算机还未安装SQL Server数据库服务，是否现在安装SQL Server桌面版？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) _
                         Then
                            If Dir(Application.StartupPath & "\MSDE\Setup.exe") <> "" Then
                                If arg.Length = 1 Then
                                    Process.Start(Application.StartupPath & "\MSDE\Setup.exe")
                                Else
                                    Process.Start(Application.StartupPath & "\MSDE\Setup.exe", arg(1))
                                End If
                                ' The 10-second pause gives Setup.exe time to open its window;
                                ' polling any earlier could find no window and end at once.
                                Threading.Thread.Sleep(10000)
                                tread_WaitInstallMSDE = New Threading.Thread(AddressOf StartMSSQLServer)
                                ' A new Thread is foreground by default, so the process stays
                                ' alive after main returns until the thread ends.
                                tread_WaitInstallMSDE.Start()
                            End If
                        End If
                    End Try
                    ' Jumps past the config file and login, so this mode only checks or installs
                    ' the server.
                    GoTo LabelExit

                Case "/installdb"
                    ' Needs a database name in arg(1) and a backup file name, relative to the
                    ' program folder, in arg(2).
                    Process.Start(Application.StartupPath & "\数据库维护及配置工具.EXE", "installdb " & arg(1) & " " & arg(2))
                    Exit Sub

                Case "installdb"
                    Dim frm As New frmSplash
                    frm.Label1.Text = "安装程序正在检测SQL Server数据库服务..."
                    frm.Show()
                    frm.Refresh()

                    ' Set first because WaitRestoreDB, if started below, looks up this name.
                    m_DBName = arg(1)
                    CnnMaster.ConnectionString = "workstation id=.;packet size=4096;integrated security=SSPI;data source=.;persist security info=False;initial catalog=master;Connect Timeout=5"
                    Try
                        Shell("net start mssqlserver", AppWinStyle.Hide)
                        CnnMaster.Open()
                        frm.Close()
                    Catch ex As Exception
                        frm.Close()
                        If MsgBoxResult.Yes = _
                         MsgBox("安装程序检测到当前计算机还未安装SQL Server数据库服务，是否现在安装SQL Server桌面版？【如果您当前安装的是客户端则不必再安装数据库服务！】", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) _
                         Then
                            If Dir(Application.StartupPath & "\MSDE\Setup.exe") <> "" Then
                                Process.Start(Application.StartupPath & "\MSDE\Setup.exe", "/norestart")
                                Threading.Thread.Sleep(10000)
                                tread_WaitInstallMSDE = New Threading.Thread(AddressOf WaitRestoreDB)

                                ' Must be assigned before Start, as the thread reads it; main then
                                ' returns and the thread carries the restore.
                                BackFile = arg(2)
                                tread_WaitInstallMSDE.Start()
                                Exit Sub
                            Else
                                Exit Sub
                            End If
                        Else
                            Exit Sub
                        End If
                    End Try

                    ' Reached only with an open connection; an existing database ends here without
                    ' restoring.
                    If CnnMaster.GetSingleValue("Select Count(*) From sysdatabases Where name='" & SQLEncode(arg(1)) & "'") > 0 Then
                        frm.Close()
                        CnnMaster.Close()
                        Exit Sub
                    End If

                    Dim frmDBRestore As New frmDBRestore
                    frmDBRestore.ShowInTaskbar = True
                    frmDBRestore.TopMost = True
                    frmDBRestore.txtDBBackFile.Text = Application.StartupPath & "\" & arg(2)
                    frmDBRestore.txtDBPath.Text = Application.StartupPath & "\" & "Data\"
                    frmDBRestore.ShowDialog()

                    CnnMaster.Close()

                    Exit Sub
            End Select
        End If

        ' Each line is key=value; keys are matched without regard to case and unknown keys are
        ' ignored.
        Dim FileName As String = Application.StartupPath & "\LogInfo.ini"
        Try
            Dim f As New FileInfo(FileName)
            If f.Exists Then

                f.Attributes = FileAttributes.Normal

                Using sr As New StreamReader(FileName, System.Text.Encoding.Default)
                    Dim strLine As String = sr.ReadLine
                    While (Not (strLine Is Nothing))
                        ' For DBServer=SRV01, p is 9, the key is Left 8 = DBServer and the value
                        ' is Mid from 10 = SRV01; a line with no = gives p 0 and an empty key,
                        ' which matches nothing.
                        Dim p As Integer = InStr(strLine, "=")
                        Select Case LCase(Left(strLine, Max(p - 1, 0)))
                            Case "dbserver"
                                m_DBServer = Mid(strLine, p + 1)
                            Case "dbuser"
                                m_DBUser = Mid(strLine, p + 1)
                            Case "dbpwd"
                                ' The file holds the password in Cryptogram form; applying
                                ' Cryptogram again restores the plain text, since XOR with 7 and
                                ' reversal each undo themselves.
                                m_DBPWD = Cryptogram(Mid(strLine, p + 1))
                            Case "dbconnecttype"
                                m_ConnectType = Val(Mid(strLine, p + 1))
                            Case "dbname"
                                m_DBName = Mid(strLine, p + 1)
                        End Select
                        strLine = sr.ReadLine
                    End While
                End Using
            End If
            f = Nothing
        Catch ex As Exception
            ' Startup continues with the values read so far and the defaults.
            MsgBox("读取配置文件LogInfo.ini出错：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try

        Dim frmLogin As New frmLoginMaster
        Dim frmMain As frmMain
        If frmLogin.ShowDialog = DialogResult.OK Then
            frmMain = New frmMain
            frmMain.ShowDialog()
        End If
LabelExit:
    End Sub

    ''' <summary>
    ''' Each character's code is XORed with 7 and prepended, so the result is reversed: "ab" gives
    ''' "f" then "ef". Empty input returns Nothing.
    ''' </summary>
    Public Function Cryptogram(ByVal strCode As String) As String
        Dim i As Integer
        For i = 1 To Len(strCode)
            cryptogram = Chr(Asc(Mid(strCode, i, 1)) Xor 7) & cryptogram
        Next i
    End Function

    Public Function SQLEncode(ByVal mString As String) As String
        Dim i As Integer

        ' Each straight quote becomes two: "a'b" gives i 2, then "a" & "''" & "b" = "a''b", and
        ' the search resumes at i+2 = 4, past the pair.
        If InStr(1, mstring, "'") <> 0 Then
            i = InStr(1, mstring, "'")
            Do Until i = 0
                Mid(mstring, i, 1) = "’"
                mstring = Left(mstring, i - 1) & "''" & Mid(mstring, i + 1)
                i = InStr(i + 2, mstring, "'")
            Loop
        End If
        SQLEncode = mstring
    End Function


End Module

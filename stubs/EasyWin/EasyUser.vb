' Stand-in for the maker's framework Easy.Win (not available): Easy.Win.EasyUser -- sign-in and trial licence,
' operators and rights, local and public values, application scripts, database install/backup and the user
' screens, with the members EasyRSGZ, Easy.Win.QyWeiXin and the main program call. Operators are rows of t_User, rights rows of t_UserRight,
' public values rows of t_r_syspara, scripts rows of t_Script, the operation log t_OperateLog (Data\EasyRsGz).
' The trial's first start is a local value; once it is there, a value that is not a date, or a date after today,
' counts as a trial that is over.
Namespace Easy.Win.EasyUser

    Public Enum Operate2Enum
        Operate2_Visible = 1
        Operate2_Modify = 2
    End Enum

    Public Class EasyUser
        Public ProgramName As String = ""
        Public LoginFormText As String = ""
        Public ProgramVersion As String = ""
        Public ClientNameShow As Boolean
        Public DBName As String = ""
        Public TryDays As Integer
        Public TryAdvancePromptDays As Integer
        Public SoftKey As String = ""
        Public UKey As String = ""
        Public RegisterAttachKeyShow As Boolean
        Public RegisterDateShow As Boolean
        Public StandAloneBySN As Boolean
        Public ScriptEnable As Boolean
        Public PowerClass2Text As String = ""
        ' The edition key of a registered copy. Register() never succeeds, so it stays empty unless a test sets it. (The copy's registration, so the same for every EasyUser of the process: the main program's, EasyRSGZ's.)
        Public Shared RegisterAttachKey As String = ""
        ' A registered copy's holder; none here.
        Public ClientName As String = ""
        ' The maker's contact data: not known here, so empty.
        Public Designer As String = ""
        Public DesignerTel As String = ""
        Public DesignerQQ As String = ""
        Public DesignerWebSit As String = ""
        Public BuyOnLine As String = ""
        Public ReadOnly Skin As New Skin

        ' The signed-in session is the process's: every EasyUser (the main program's, EasyRSGZ's, Easy.Win.QyWeiXin's) sees the same connection and operator.
        Private Shared m_Connection As Easy.Win.EasyDBConnection
        Private Shared m_LoginUserID As Integer
        Private m_Event As New EventHandler

        Public ReadOnly Property EventHandler As EventHandler
            Get
                Return m_Event
            End Get
        End Property
        Public ReadOnly Property Connection As Easy.Win.EasyDBConnection
            Get
                Return m_Connection
            End Get
        End Property
        Public ReadOnly Property LoginUserID As Integer
            Get
                Return m_LoginUserID
            End Get
        End Property

#Region "sign-in and licence"
        Private ReadOnly Property TryStartKey As String
            Get
                Return "EasyUser-TryStart-" & SoftKey
            End Get
        End Property

        ' Days of the trial used so far; the first start (no value yet) is recorded. A value that is not a date, or a
        ' date after today, counts as a trial that is over.
        Public Function TryDaysUsed() As Integer
            Dim s As String = LocalStore.Read(TryStartKey, "")
            If s = "" Then
                s = Format(Today, "yyyy-MM-dd")
                LocalStore.Save(TryStartKey, s)
            End If
            If Not IsDate(s) OrElse CDate(s) > Today Then Return TryDays
            Return CInt(DateDiff(DateInterval.Day, CDate(s), Today))
        End Function

        ' Shows the sign-in window: server, operator and password. True when an operator signed in.
        Public Function Login() As Boolean
            Dim Used As Integer = TryDaysUsed()
            Dim f As New FieldsForm(IIf(LoginFormText <> "", LoginFormText, ProgramName) & " - 登录")
            f.Name = "frmLogin"
            f.AddField("txtServer", "服务器:", LocalStore.Read("EasyUser-DBServer", "."))
            f.AddField("txtUserName", "操作员:", LocalStore.Read("EasyUser-LastUser", ""))
            f.AddField("txtPassword", "密码:", "", True)
            Dim lblTry As Label = f.AddLabel("lblTry", "")
            Dim TrialOver As Boolean = Used >= TryDays
            If TrialOver Then
                lblTry.Text = "试用期（" & TryDays & "天）已过，请注册后使用！"
            ElseIf TryDays - Used <= TryAdvancePromptDays Then
                lblTry.Text = "试用版，剩余试用天数：" & (TryDays - Used)
            End If
            Dim NewCnn As Easy.Win.EasyDBConnection = Nothing
            Dim NewUserID As Integer
            AddHandler f.Accept, Sub(s As Object, e As System.ComponentModel.CancelEventArgs)
                                     e.Cancel = True
                                     If TrialOver Then
                                         f.lblMessage.Text = "试用期已过，不能登录！"
                                         Exit Sub
                                     End If
                                     Dim Server As String = f.Field("txtServer").Text.Trim()
                                     Dim c As Easy.Win.EasyDBConnection = OpenDB(Server, DBName, f.lblMessage)
                                     If c Is Nothing Then Exit Sub
                                     Dim r As DataRow
                                     Try
                                         r = c.GetSingleRow("Select FID,IsNull(FPwd,'') as FPwd,FDisabled from t_User Where FName=@p1", f.Field("txtUserName").Text.Trim())
                                     Catch ex As Exception
                                         f.lblMessage.Text = "读取操作员失败：" & ex.Message
                                         Exit Sub
                                     End Try
                                     If r Is Nothing OrElse CStr(r("FPwd")) <> f.Field("txtPassword").Text OrElse Val(Easy.Win.EasyFC.IsNull(r("FDisabled"), 0)) <> 0 Then
                                         f.lblMessage.Text = "操作员或密码不正确！"
                                         f.Field("txtPassword").Text = ""
                                         Exit Sub
                                     End If
                                     NewCnn = c
                                     NewUserID = CInt(r("FID"))
                                     LocalStore.Save("EasyUser-DBServer", Server)
                                     LocalStore.Save("EasyUser-LastUser", f.Field("txtUserName").Text.Trim())
                                     e.Cancel = False
                                 End Sub
            If f.ShowDialog() = DialogResult.OK AndAlso NewCnn IsNot Nothing Then
                m_Connection = NewCnn
                m_LoginUserID = NewUserID
                f.Dispose()
                WriteOperateLog("登录系统", 0)
                Return True
            End If
            f.Dispose()
            Return False
        End Function

        Private Shared Function ConnectionString(ByVal Server As String, ByVal Catalog As String) As String
            Return "workstation id=.;packet size=4096;integrated security=SSPI;data source=" & Server & ";persist security info=False;initial catalog=" & Catalog & ";Connect Timeout=5"
        End Function

        ' Opens the database; when that fails the ConnectDBError event may install it, then it is tried once more.
        Private Function OpenDB(ByVal Server As String, ByVal Catalog As String, ByVal Message As Label) As Easy.Win.EasyDBConnection
            Dim c As New Easy.Win.EasyDBConnection
            c.ConnectionString = ConnectionString(Server, Catalog)
            Try
                c.Open()
                Return c
            Catch ex As Exception
                Dim e As New EventHandler.ConnectDBErrorEventArgs(Server, ex)
                LastError = ""
                m_Event.RaiseConnectDBError(Me, e)
                If e.Handled Then
                    Try
                        c.Open()
                        Return c
                    Catch ex2 As Exception
                        ex = ex2
                    End Try
                End If
                Message.Text = "数据库连接失败：" & ex.Message & If(LastError <> "", vbCrLf & "安装数据库失败：" & LastError, "")
                Return Nothing
            End Try
        End Function

        ' Registration: no key is made or accepted here, so it always refuses.
        Public Sub Register()
            Dim f As New FieldsForm("使用单位身份认证")
            f.Name = "frmRegister"
            f.AddField("txtClientName", "使用单位:", "")
            f.AddField("txtSN", "注册码:", "")
            AddHandler f.Accept, Sub(s As Object, e As System.ComponentModel.CancelEventArgs)
                                     e.Cancel = True
                                     f.lblMessage.Text = "注册码无效，注册失败！"
                                 End Sub
            f.ShowDialog()
            f.Dispose()
        End Sub

        ' True when the named server (a folder of the SQL Server stand-in) can be reached.
        Public Function IsDBServer(ByVal ServerName As String) As Boolean
            Dim c As New Easy.Win.EasyDBConnection
            c.ConnectionString = ConnectionString(ServerName, "master")
            Try
                c.Open()
                c.Close()
                Return True
            Catch
                Return False
            End Try
        End Function

        Private m_InstallServer As String = "."
        ' Restores the database DBName from the backup file SourceFile, its files going into DataPath.
        Public Function InstallDB(ByVal DBName As String, ByVal SourceFile As String, ByVal DataPath As String) As Boolean
            Dim c As New Easy.Win.EasyDBConnection
            c.ConnectionString = ConnectionString(LocalStore.Read("EasyUser-DBServer", "."), "master")
            Try
                c.Open()
                c.CommandTimeout = 0
                Dim Files As DataTable = c.GetDataTable("RESTORE FILELISTONLY FROM DISK=" & Q(SourceFile))
                If Not DataPath.EndsWith("\") Then DataPath &= "\"
                c.Execute("RESTORE DATABASE [" & DBName & "] FROM DISK=" & Q(SourceFile) & " WITH MOVE " & Q(Files.Rows(0)(0)) & " TO " & Q(DataPath & DBName & ".mdf") & ",MOVE " & Q(Files.Rows(1)(0)) & " TO " & Q(DataPath & DBName & ".ldf"))
                c.Close()
                Return True
            Catch ex As Exception
                LastError = ex.Message
                Return False
            End Try
        End Function
        Public LastError As String = ""
#End Region

#Region "operator and rights"
        Private Function UserValue(ByVal Field As String) As Object
            If m_Connection Is Nothing Then Return Nothing
            Return m_Connection.GetSingleValue("Select " & Field & " from t_User Where FID=" & m_LoginUserID)
        End Function

        Public Function GetLoginUserRealName() As String
            Return CStr(Easy.Win.EasyFC.IsNull(UserValue("FRealName"), ""))
        End Function

        Public Function GetLoginEmployeeID() As Integer
            Return CInt(Val(Easy.Win.EasyFC.IsNull(UserValue("FEmpID"), 0)))
        End Function

        Public Function GetServerDate() As Date
            Return CDate(m_Connection.GetSingleValue("Select getdate()"))
        End Function

        Public Function CheckIsAdministrator(Optional ByVal UserID As Integer = 0, Optional ByVal ShowMessage As Boolean = True) As Boolean
            If UserID = 0 Then UserID = m_LoginUserID
            Dim ok As Boolean = m_Connection IsNot Nothing AndAlso Val(Easy.Win.EasyFC.IsNull(m_Connection.GetSingleValue("Select FIsAdmin from t_User Where FID=" & UserID), 0)) <> 0
            If Not ok AndAlso ShowMessage Then MsgBox("对不起，只有系统管理员才能执行此操作！", MsgBoxStyle.Exclamation, ProgramName)
            Return ok
        End Function

        ' An administrator holds every right; others the rights listed for them in t_UserRight.
        Private Function HasRight(ByVal Code As String, ByVal ShowMessage As Boolean) As Boolean
            If CheckIsAdministrator(0, False) Then Return True
            Dim ok As Boolean = Val(m_Connection.GetSingleValue("Select count(*) from t_UserRight Where FUserID=@p1 And FRightCode=@p2", m_LoginUserID, Code)) > 0
            If Not ok AndAlso ShowMessage Then MsgBox("对不起，您没有此操作权限！", MsgBoxStyle.Exclamation, ProgramName)
            Return ok
        End Function

        Public Function CheckEnabledExtend(ByVal Code As String, Optional ByVal ShowMessage As Boolean = True, Optional ByVal UserID As Integer = 0) As Boolean
            Return HasRight(Code, ShowMessage)
        End Function

        Public Function CheckEnabledBillView(ByVal BillID As String, Optional ByVal ShowMessage As Boolean = True) As Boolean
            Return HasRight(BillID & ".View", ShowMessage)
        End Function

        Public Function CheckEnabledBillCommand(ByVal BillID As String, ByVal CommandName As String, Optional ByVal ShowMessage As Boolean = True, Optional ByVal DataWindow As Object = Nothing, Optional ByVal Level As Integer = 0) As Boolean
            Return HasRight(BillID & "." & CommandName, ShowMessage)
        End Function

        Public Function CheckEnabledBillDetailField(ByVal BillID As String, ByVal DetailIndex As Integer, ByVal FieldName As String, ByVal Operate As Operate2Enum) As Boolean
            Return HasRight(BillID & "." & DetailIndex & "." & FieldName & "." & Operate.ToString(), False)
        End Function
#End Region

#Region "values"
        Public Function ReadLocalValue(ByVal Key As String, Optional ByVal DefaultValue As Object = Nothing) As String
            Return LocalStore.Read(Key, DefaultValue)
        End Function

        Public Sub SaveLocalValue(ByVal Key As String, ByVal Value As Object)
            LocalStore.Save(Key, Value)
        End Sub

        ' A value shared by every client: t_r_syspara(FKey,FValue) of the database.
        Public Function ReadPublicValue(ByVal Key As String, Optional ByVal DefaultValue As Object = Nothing) As Object
            Dim v As Object = Nothing
            If m_Connection IsNot Nothing Then v = m_Connection.GetSingleValue("Select FValue from t_r_syspara Where FKey=@p1", Key)
            If v Is Nothing OrElse IsDBNull(v) Then Return DefaultValue
            Return v
        End Function

        Public Sub SavePublicValue(ByVal Key As String, ByVal Value As Object)
            m_Connection.Execute("Delete from t_r_syspara Where FKey=@p1", Key)
            m_Connection.Execute("Insert Into t_r_syspara(FKey,FValue) Values(@p1,@p2)", Key, CStr(Value))
        End Sub
#End Region

#Region "scripts"
        ' Runs the script named ScriptName of t_Script: the engine is handed to OnBeforeVBAEngineCompile for its
        ' global objects, then each statement "Object.Member arg, ..." is called on them.
        Private Sub RunScript(ByVal ScriptName As String)
            If Not ScriptEnable OrElse m_Connection Is Nothing Then Exit Sub
            Dim Text As Object = m_Connection.GetSingleValue("Select FScript from t_Script Where FScriptName=@p1", ScriptName)
            If Text Is Nothing OrElse IsDBNull(Text) OrElse CStr(Text).Trim() = "" Then Exit Sub
            Dim Engine As New VBAEngine
            m_Event.RaiseOnBeforeVBAEngineCompile(Me, New EventHandler.OnBeforeVBAEngineCompileEventArgs(Engine))
            Try
                Engine.Run(CStr(Text))
            Catch ex As Exception
                MsgBox("脚本" & ScriptName & "运行错误：" & ex.Message, MsgBoxStyle.Exclamation, ProgramName)
            End Try
        End Sub

        Public Sub RunApplicationStartScript()
            RunScript("ApplicationStart")
        End Sub

        Public Sub RunApplicationExitScript()
            RunScript("ApplicationExit")
        End Sub
#End Region

#Region "screens"
        Public Sub ShowUser(Optional ByVal Owner As Form = Nothing)
            Dim f As New FrameworkForm("操作用户及权限管理")
            f.Name = "frmUserMgr"
            f.ShowTable(m_Connection.GetDataTable("Select FID,FName,FRealName,FEmpID,FIsAdmin,FDisabled from t_User"))
            f.AddButton("cmdHelp", "帮助", Sub() RaiseHelp(f))
            f.AddButton("cmdAbout", "关于", Sub() RaiseAbout(f))
            f.ShowDialog(Owner)
            f.Dispose()
        End Sub

        Friend Sub RaiseHelp(ByVal Owner As Form)
            Dim e As New EventHandler.CommandClickEventArgs("cmdHelp")
            m_Event.RaiseOnHelpClick(Me, e)
            If Not e.UnDoDefault Then Help(Owner, ProgramName)
        End Sub

        Friend Sub RaiseAbout(ByVal Owner As Form)
            Dim e As New EventHandler.CommandClickEventArgs("cmdAbout")
            m_Event.RaiseOnAboutClick(Me, e)
            If Not e.UnDoDefault Then MsgBox(ProgramName & " " & ProgramVersion, MsgBoxStyle.Information, "关于")
        End Sub

        Public Sub ShowOperateLog(Optional ByVal Owner As Form = Nothing)
            Dim f As New FrameworkForm("操作日志")
            f.Name = "frmOperateLog"
            f.ShowTable(m_Connection.GetDataTable("Select a.FDate,b.FName,a.FDescript from t_OperateLog a left join t_User b on a.FUserID=b.FID order by a.FID desc"))
            f.ShowDialog(Owner)
            f.Dispose()
        End Sub

        Public Sub WriteOperateLog(ByVal Descript As String, ByVal LogType As Integer)
            m_Connection.Execute("Insert Into t_OperateLog(FUserID,FDate,FDescript,FType) Values(@p1,@p2,@p3,@p4)", m_LoginUserID, Now, Descript, LogType)
        End Sub

        ' Hides the program behind a window that only the signed-in operator's password closes.
        Public Sub LockSystem()
            Dim f As New FieldsForm("系统挂起")
            f.Name = "frmLockSystem"
            f.ControlBox = False
            f.btnCancel.Visible = False
            f.AddLabel("lblUser", "操作员：" & GetLoginUserRealName() & "，请输入密码解除挂起。")
            f.AddField("txtPassword", "密码:", "", True)
            AddHandler f.Accept, Sub(s As Object, e As System.ComponentModel.CancelEventArgs)
                                     If CStr(Easy.Win.EasyFC.IsNull(UserValue("FPwd"), "")) <> f.Field("txtPassword").Text Then
                                         e.Cancel = True
                                         f.lblMessage.Text = "密码不正确！"
                                     End If
                                 End Sub
            AddHandler f.FormClosing, Sub(s As Object, e As FormClosingEventArgs) e.Cancel = f.DialogResult <> DialogResult.OK
            f.ShowDialog()
            f.Dispose()
        End Sub

        ' Writes a backup of the signed-in database into the chosen file (BACKUP DATABASE ... WITH INIT).
        Public Sub DBBackup()
            Dim Dir As String = System.IO.Path.Combine(Application.StartupPath, "Backup")
            Dim f As New FieldsForm("数据备份")
            f.Name = "frmDBBackup"
            f.AddField("txtFile", "备份文件:", System.IO.Path.Combine(Dir, DBName & Format(Now, "yyyyMMddHHmmss") & ".BAK"))
            AddHandler f.Accept, Sub(s As Object, e As System.ComponentModel.CancelEventArgs)
                                     Try
                                         Dim FileName As String = f.Field("txtFile").Text
                                         Dim d As String = System.IO.Path.GetDirectoryName(FileName)
                                         If d <> "" Then System.IO.Directory.CreateDirectory(d)
                                         m_Connection.Execute("BACKUP DATABASE [" & DBName & "] TO DISK=" & Q(FileName) & " WITH INIT")
                                         WriteOperateLog("数据备份：" & FileName, 0)
                                     Catch ex As Exception
                                         e.Cancel = True
                                         f.lblMessage.Text = "数据备份失败！" & ex.Message
                                     End Try
                                 End Sub
            f.ShowDialog()
            f.Dispose()
        End Sub

        ' The code formats of the basic data classes (t_ItemClass.FCodeFormat).
        Public Sub DataCodeFormatSet()
            Dim f As New FrameworkForm("编码格式管理")
            f.Name = "frmCodeFormat"
            f.ShowTable(m_Connection.GetDataTable("Select FItemClassID,FName,FCodeFormat from t_ItemClass"))
            f.Grid.ReadOnly = False
            f.Grid.Columns(0).ReadOnly = True
            f.Grid.Columns(1).ReadOnly = True
            f.AddButton("cmdSave", "保存", Sub()
                                               f.Grid.EndEdit()
                                               For Each r As DataRow In f.Table.Rows
                                                   If r.RowState = DataRowState.Modified Then m_Connection.Execute("Update t_ItemClass Set FCodeFormat=@p1 Where FItemClassID=@p2", r("FCodeFormat"), r("FItemClassID"))
                                               Next
                                               f.Table.AcceptChanges()
                                               f.Status.Text = "已保存。"
                                           End Sub)
            f.ShowDialog()
            f.Dispose()
        End Sub

        ' The update settings of Start.ini, which the launcher Start.exe reads (FtpLoginPwd DES-encrypted as Start.exe does).
        Public Sub UpdateModeSet()
            Dim IniFile As String = System.IO.Path.Combine(Application.StartupPath, "Start.ini")
            Dim v As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            If System.IO.File.Exists(IniFile) Then
                For Each Line As String In System.IO.File.ReadAllLines(IniFile, System.Text.Encoding.Default)
                    Dim p As Integer = Line.IndexOf("=")
                    If p > 0 Then v(Line.Substring(0, p)) = Line.Substring(p + 1)
                Next
            End If
            Dim Get1 = Function(k As String, d As String) If(v.ContainsKey(k), v(k), d)
            Dim f As New FieldsForm("升级模式设置")
            f.Name = "frmUpdateModeSet"
            f.AddField("txtUpdateMode", "升级模式:", Get1("UpdateMode", "remote"))
            f.AddField("txtFtpServer", "FTP服务器:", Get1("FtpServer", "127.0.0.1"))
            f.AddField("txtFtpPort", "端口:", Get1("FtpPort", ""))
            f.AddField("txtFtpDir", "目录:", Get1("FtpDir", ""))
            f.AddField("txtFtpLoginUser", "用户:", Get1("FtpLoginUser", ""))
            f.AddField("txtFtpLoginPwd", "密码:", Decrypt(Get1("FtpLoginPwd", "")), True)
            f.AddField("txtFtpFailureStart", "失败仍启动(1/0):", Get1("FtpFailureStart", "1"))
            f.AddField("txtStartFileName", "启动程序:", Get1("StartFileName", System.IO.Path.GetFileName(Application.ExecutablePath)))
            AddHandler f.Accept, Sub(s As Object, e As System.ComponentModel.CancelEventArgs)
                                     Dim Lines As New List(Of String)
                                     Lines.Add("UpdateMode=" & f.Field("txtUpdateMode").Text)
                                     Lines.Add("FtpServer=" & f.Field("txtFtpServer").Text)
                                     If f.Field("txtFtpPort").Text <> "" Then Lines.Add("FtpPort=" & f.Field("txtFtpPort").Text)
                                     Lines.Add("FtpDir=" & f.Field("txtFtpDir").Text)
                                     Lines.Add("FtpLoginUser=" & f.Field("txtFtpLoginUser").Text)
                                     Lines.Add("FtpLoginPwd=" & Encrypt(f.Field("txtFtpLoginPwd").Text))
                                     Lines.Add("FtpFailureStart=" & f.Field("txtFtpFailureStart").Text)
                                     Lines.Add("StartFileName=" & f.Field("txtStartFileName").Text)
                                     System.IO.File.WriteAllLines(IniFile, Lines.ToArray(), System.Text.Encoding.Default)
                                 End Sub
            f.ShowDialog()
            f.Dispose()
        End Sub

        Private Shared Function Des() As System.Security.Cryptography.DESCryptoServiceProvider
            Dim d As New System.Security.Cryptography.DESCryptoServiceProvider
            d.Key = System.Text.Encoding.Default.GetBytes("sdfxcvdg")
            d.IV = System.Text.Encoding.Default.GetBytes("9tgcv8wf")
            Return d
        End Function
        Private Shared Function Encrypt(ByVal s As String) As String
            Dim b() As Byte = System.Text.Encoding.Default.GetBytes(s)
            Return Convert.ToBase64String(Des().CreateEncryptor().TransformFinalBlock(b, 0, b.Length))
        End Function
        Private Shared Function Decrypt(ByVal s As String) As String
            Try
                Dim b() As Byte = Convert.FromBase64String(s)
                Return System.Text.Encoding.Default.GetString(Des().CreateDecryptor().TransformFinalBlock(b, 0, b.Length))
            Catch
                Return ""
            End Try
        End Function

        ' Starts the updater Start.exe beside the program (it starts the program again) and closes this one.
        Public Sub UpdateOnLine()
            Dim Starter As String = System.IO.Path.Combine(Application.StartupPath, "Start.exe")
            If Not System.IO.File.Exists(Starter) Then
                MsgBox("找不到升级程序Start.exe！", MsgBoxStyle.Exclamation, ProgramName)
                Exit Sub
            End If
            Process.Start(Starter)
            Application.Exit()
        End Sub

        Public Sub Help(ByVal Owner As Object, ByVal Title As String)
            MsgBox("没有找到帮助文件。", MsgBoxStyle.Information, Title & " - 帮助")
        End Sub

        ' Column visibility and widths of a grid, kept as the local value Key.
        Public Sub GridSet(ByVal Grid As Object, ByVal Key As String, Optional ByVal a As Boolean = True, Optional ByVal b As Boolean = True, Optional ByVal c As Boolean = True, Optional ByVal d As Boolean = True)
            Dim f As New FrameworkForm("表格设置")
            f.Name = "frmGridSet"
            Dim t As New DataTable
            t.Columns.Add("FieldName", GetType(String))
            t.Columns.Add("Caption", GetType(String))
            t.Columns.Add("Visible", GetType(Boolean))
            t.Columns.Add("Width", GetType(Integer))
            For i As Integer = 0 To Grid.Cols.Count - 1
                t.Rows.Add(Grid.Cols(i).FieldName, Grid.Cols(i).Caption, Grid.Cols(i).Visible, Grid.Cols(i).Width)
            Next
            f.ShowTable(t)
            f.Grid.ReadOnly = False
            f.AddButton("cmdSave", "保存", Sub()
                                               f.Grid.EndEdit()
                                               Dim s As New List(Of String)
                                               For Each r As DataRow In t.Rows
                                                   s.Add(r("FieldName") & "," & If(CBool(r("Visible")), "1", "0") & "," & r("Width"))
                                               Next
                                               LocalStore.Save(Key, String.Join(";", s.ToArray()))
                                               ReadGridSetting(Grid, Key)
                                               f.Close()
                                           End Sub)
            f.ShowDialog()
            f.Dispose()
        End Sub

        Public Sub ReadGridSetting(ByVal Grid As Object, ByVal Key As String, Optional ByVal a As Boolean = True, Optional ByVal b As Boolean = True, Optional ByVal c As Boolean = True, Optional ByVal d As Boolean = True)
            Dim s As String = LocalStore.Read(Key, "")
            If s = "" Then Exit Sub
            For Each Item As String In s.Split(";"c)
                Dim p() As String = Item.Split(","c)
                If p.Length < 3 Then Continue For
                Dim i As Integer = Grid.Cols.IndexOf(p(0), False)
                If i >= 0 Then
                    Grid.Cols(i).Visible = (p(1) = "1")
                    If Val(p(2)) > 0 Then Grid.Cols(i).Width = CInt(Val(p(2)))
                End If
            Next
        End Sub

        ' The saved layouts of Key for Command's drop-down menu (commands of Category "GridSetting:"). Here a key holds
        ' one layout, which ReadGridSetting already applied, so there is nothing to list; the command's own Click
        ' opens GridSet.
        Public Sub LoadGridSettingMenu(ByVal Command As Object, ByVal Grid As Object, ByVal Key As String, Optional ByVal a As Boolean = True)
        End Sub

        ' No language packs are installed: the menu stays empty and texts stay as designed.
        Public Sub LoadLanguagesMenu(ByVal Menu As Object)
        End Sub
        Public Sub SetFormLanguage(ByVal Key As String, ByVal Form As Form)
        End Sub
        Public Sub SetCommandLanguage(ByVal Key As String, ByVal Holder As Object)
        End Sub

        ' Only the default skin is installed: the menu stays empty and forms keep their designed colours.
        Public Sub LoadSkinsMenu(ByVal Menu As Object)
        End Sub
        Public Sub SetSkin(ByVal Form As Form)
        End Sub
#End Region
    End Class

    ' The colours and images of a skin.
    Public Class Skin
        Public MainForm_TopBarImage As Image
        Public ContainerBackColor As Color = SystemColors.Control
        Public CommandBackColor As Color = SystemColors.Control
        Public CommandLookAndFeel As Object
    End Class

    ' The script engine: named global objects, and statements "Object.Member arg1, arg2" (or "Object.Member(args)",
    ' "Object.Member = value") called on them; string ("..") and numeric arguments; ' starts a comment.
    Public Class VBAEngine
        Public AppName As String = ""
        Public ReadOnly GlobalObjects As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub AddGlobalObject(ByVal Name As String, ByVal Obj As Object, ByVal TypeName As String)
            GlobalObjects(Name) = Obj
        End Sub

        Public Sub Run(ByVal Script As String)
            For Each Raw As String In Script.Replace(vbCr, "").Split(CChar(vbLf))
                Dim Line As String = Raw.Trim()
                If Line = "" OrElse Line.StartsWith("'") Then Continue For
                Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(Line, "^(\w+)\.(\w+)\s*(=)?\s*(.*)$")
                If Not m.Success OrElse Not GlobalObjects.ContainsKey(m.Groups(1).Value) Then Throw New Exception("不能识别的语句：" & Line)
                Dim Target As Object = GlobalObjects(m.Groups(1).Value)
                Dim Args As String = m.Groups(4).Value.Trim()
                If m.Groups(3).Success Then
                    CallByName(Target, m.Groups(2).Value, CallType.Let, ParseArgs(Args)(0))
                Else
                    If Args.StartsWith("(") AndAlso Args.EndsWith(")") Then Args = Args.Substring(1, Args.Length - 2)
                    CallByName(Target, m.Groups(2).Value, CallType.Method, ParseArgs(Args).ToArray())
                End If
            Next
        End Sub

        Private Shared Function ParseArgs(ByVal s As String) As List(Of Object)
            Dim r As New List(Of Object)
            For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(s, "\s*(""(?:[^""]|"""")*""|[^,]+)\s*(,|$)")
                Dim a As String = m.Groups(1).Value.Trim()
                If a = "" Then Continue For
                If a.StartsWith("""") Then
                    r.Add(a.Substring(1, a.Length - 2).Replace("""""", """"))
                ElseIf IsNumeric(a) Then
                    r.Add(Val(a))
                Else
                    r.Add(a)
                End If
            Next
            Return r
        End Function
    End Class

    Public Class EventHandler
        Public Class CommandClickEventArgs
            Inherits System.EventArgs
            Public CommandName As String
            Public UnDoDefault As Boolean
            Public Sub New(ByVal CommandName As String)
                Me.CommandName = CommandName
            End Sub
        End Class
        Public Class OnBeforeVBAEngineCompileEventArgs
            Inherits System.EventArgs
            Public ReadOnly Engine As VBAEngine
            Public Sub New(ByVal Engine As VBAEngine)
                Me.Engine = Engine
            End Sub
        End Class
        Public Class ConnectDBErrorEventArgs
            Inherits System.EventArgs
            Public ReadOnly DBServerName As String
            Public ReadOnly Exception As Exception
            Public Handled As Boolean
            Public Sub New(ByVal DBServerName As String, ByVal Exception As Exception)
                Me.DBServerName = DBServerName
                Me.Exception = Exception
            End Sub
        End Class
        Public Class LanguageChangedEventArgs
            Inherits System.EventArgs
        End Class
        Public Class SkinChangedEventArgs
            Inherits System.EventArgs
            Public NewSkin As Skin
        End Class

        Public Event OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event OnBeforeVBAEngineCompile(ByVal sender As Object, ByVal e As OnBeforeVBAEngineCompileEventArgs)
        Public Event ConnectDBError(ByVal sender As Object, ByVal e As ConnectDBErrorEventArgs)
        Public Event LanguageChanged(ByVal sender As Object, ByVal e As LanguageChangedEventArgs)
        Public Event SkinChanged(ByVal sender As Object, ByVal e As SkinChangedEventArgs)
        Public Event AfterRegisterClient(ByVal sender As Object, ByVal e As System.EventArgs)

        Friend Sub RaiseOnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent OnHelpClick(sender, e)
        End Sub
        Friend Sub RaiseOnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent OnAboutClick(sender, e)
        End Sub
        Friend Sub RaiseOnBeforeVBAEngineCompile(ByVal sender As Object, ByVal e As OnBeforeVBAEngineCompileEventArgs)
            RaiseEvent OnBeforeVBAEngineCompile(sender, e)
        End Sub
        Friend Sub RaiseConnectDBError(ByVal sender As Object, ByVal e As ConnectDBErrorEventArgs)
            RaiseEvent ConnectDBError(sender, e)
        End Sub
    End Class
End Namespace

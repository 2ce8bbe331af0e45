' Starts the personnel and payroll application, wires the shared library components to one
' database connection and user, and handles their events. Main asks the user to log in, hands the
' resulting connection and user ID to each component, optionally records a once-per-day sign-in
' row, and then shows the main window modally between the start and exit scripts. The event
' handlers below route help and about commands to local forms. They also block certain report
' commands, clean up related rows after a record is deleted, and fill in the name-spelling,
' birthday and sex columns after an import or an edit.
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyBase
Imports Easy.Win.DB
Imports Easy.Win.EasyBill
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyPrint
Imports Easy.Win.MainMenu
''' <summary>
''' Module members are global to the project, so every form and handler shares these component
''' instances, the connection and the user ID.
''' </summary>
Module ModMain
    ''' <summary>
    ''' Nothing until Main gets a successful login, so handlers that use it can only run after Main
    ''' has assigned it.
    ''' </summary>
    Public Cnn As Easy.Win.EasyDBConnection
    Public EasyUser As New EasyUser
    Public EasyBase As New EasyBase
    ''' <summary>
    ''' Each WithEvents field holds the event source of its component, which lets the Handles
    ''' clauses below attach to that component's events.
    ''' </summary>
    WithEvents BasicEvent As Easy.Win.EasyBase.EventHandler = EasyBase.EventHandler
    Public EasyBill As New EasyBill
    WithEvents BillEvent As Easy.Win.EasyBill.EventHandler = EasyBill.EventHandler
    Public EasyWhere As New EasyWhere
    WithEvents WhereEvent As Easy.Win.EasyWhere.EventHandler = EasyWhere.EventHandler
    Public EasyReport As New EasyReport
    WithEvents ReportEvent As Easy.Win.EasyReport.EventHandler = EasyReport.EventHandler
    WithEvents UserEvent As Easy.Win.EasyUser.EventHandler = EasyUser.EventHandler
    Public EasyPrint As New EasyPrint
    Public EasyMenu As New EasyMenu
    ''' <summary>
    ''' Copied from the login and pushed into each component in Main.
    ''' </summary>
    Public UserID As Integer
    Public EasyFc As New Easy.Win.EasyFC
    Public EasyRSGZ As New EasyRSGZ.EasyRSGZ
    Public EasyOA As New Easy.Win.OA.EasyOA
    ''' <summary>
    ''' The components are configured only after login succeeds, because they need the connection
    ''' and user ID it produces.
    ''' </summary>
    Sub Main()
        EasyUser.ProgramName = "中易通用人事工资管理系统"
        EasyUser.LoginFormText = "人事工资管理系统"
        EasyUser.ProgramVersion = "1.3.8"
        EasyUser.ClientNameShow = False
        EasyUser.DBName = "EasyRsGz"
        EasyUser.TryDays = 30
        EasyUser.TryAdvancePromptDays = 30
        EasyUser.SoftKey = "人事工资"
        EasyUser.UKey = "YOUR_UKEY"
        EasyUser.RegisterAttachKeyShow = True
        EasyUser.RegisterDateShow = True
        EasyUser.StandAloneBySN = True
        EasyUser.ScriptEnable = True
        ' When login fails or is cancelled, Main returns at once and the application ends without
        ' opening the main window.
        If EasyUser.Login Then
            Cnn = EasyUser.Connection
            UserID = EasyUser.LoginUserID
            EasyMenu.UserID = UserID
            EasyMenu.Connection = Cnn
            ' The form is created before the component setup because EasyBill and EasyReport are
            ' given its status-bar panels.
            Dim MainFrm As frmMain = New frmMain
            EasyBase.Connection = Cnn
            EasyBase.UserID = UserID
            EasyBill.Connection = Cnn
            EasyBill.UserID = UserID
            EasyBill.StatusBarStatePanel = MainFrm.stbState
            EasyBill.StatusBarHelpPanel = MainFrm.stbHelp
            EasyWhere.Connection = Cnn
            EasyWhere.UserID = UserID
            EasyReport.Connection = Cnn
            EasyReport.UserID = UserID
            EasyReport.StatusBarStatePanel = MainFrm.stbState
            EasyReport.StatusBarHelpPanel = MainFrm.stbHelp
            EasyPrint.Connection = Cnn
            EasyPrint.UserID = UserID
            EasyOA.Connection = Cnn
            EasyOA.UserID = UserID
            '启动应用自动签到
            Dim employeeid As Integer = EasyUser.GetLoginEmployeeID
            ' A value of 0 or less means the login has no linked employee, so the auto sign-in is
            ' skipped.
            If employeeid > 0 Then
                ' Both the opt-in flag and the last sign-in date are stored locally under keys
                ' that end with the employee ID, so each employee on the machine is tracked
                ' separately.
                If EasyUser.ReadLocalValue("AutoSignIn-" & employeeid, "") = "1" Then
                    Dim SignDate As String = EasyUser.ReadLocalValue("SignIn-" & employeeid, "")
                    Dim strDate As String
                    ' The server date is used rather than the local clock, and it is compared with
                    ' the stored date, so at most one sign-in row is inserted per day per employee
                    ' on this machine.
                    strDate = Format(EasyUser.GetServerDate, "yyyy-MM-dd")
                    If SignDate <> strDate Then
                        '执行自动签到
                        Dim WorkCardRow As DataRow = Cnn.GetSingleRow("Select IsNull(FWorkCardID,'') as FWorkCardID,FParentID from t_Employee Where FID=" & employeeid)
                        Dim strsql As String
                        strsql = "Insert Into chk_Emp_WorkCard_Data(FDate,FCardID,FEmpID,FDeptID,FDateTime)values(" _
                                & "'" & strDate _
                                & "','" & EasyFc.SQLEncode(WorkCardRow("FWorkCardID")) _
                                & "'," & employeeid _
                                & "," & WorkCardRow("FParentID") _
                                & ",getdate())"
                        ' The date is saved only after Execute returns, so a failed insert leaves
                        ' the stored date unchanged and a later start tries again.
                        Cnn.Execute(strsql)
                        EasyUser.SaveLocalValue("SignIn-" & employeeid, strDate)
                    End If
                End If
            End If
            EasyUser.PowerClass2Text = "人事工资操作权限"
            MainFrm.Text = EasyUser.ProgramName
            ' ShowDialog blocks until the main window closes, so the start script runs before any
            ' user work and the exit script runs after it.
            EasyUser.RunApplicationStartScript()
            MainFrm.ShowDialog()
            EasyUser.RunApplicationExitScript()
        End If

    End Sub
    ''' <summary>
    ''' Prefers a help file in the startup folder, launched through the shell. When that file is
    ''' absent, it falls back to the help built into EasyUser.
    ''' </summary>
    Public Sub OpenHelp()
        If System.IO.File.Exists(Application.StartupPath + "\通用人事工资管理系统帮助.chm") Then
            Call Process.Start(Application.StartupPath + "\通用人事工资管理系统帮助.chm")
        Else
            EasyUser.Help(Form.ActiveForm, EasyUser.ProgramName)
        End If
    End Sub
    ''' <summary>
    ''' For the four listed reports and their named commands, e.UnDoDefault is set before the key
    ''' test, so the default action is suppressed whether or not the message appears. The message
    ''' appears only when RegisterAttachKey is non-empty. All other reports and commands keep their
    ''' default behaviour.
    ''' </summary>
    Private Sub ReportEvent_CommandClick(ByVal sender As Object, ByVal e As Easy.Win.EasyReport.EventHandler.CommandClickEventArgs) Handles ReportEvent.CommandClick
        Dim ReportID As String
        ReportID = e.ReportID
        Select Case ReportID
            Case "chk_Emp_WorkScheme_Data"
                Dim CommandName As String
                CommandName = e.CommandName
                If CommandName = "cmdAddScheme" Then
                    e.UnDoDefault = True
                    If EasyUser.RegisterAttachKey <> "" Then
                        e.UnDoDefault = True
                        MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation)
                    End If
                End If
            Case "chk_Emp_WorkCard_Data"
                Dim CommandName As String
                CommandName = e.CommandName
                If CommandName = "cmdReadData" OrElse CommandName = "cmdAddData" Then
                    e.UnDoDefault = True
                    If EasyUser.RegisterAttachKey <> "" Then
                        e.UnDoDefault = True
                        MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation)
                    End If
                End If
            Case "chk_Emp_Work_Detail"
                Dim CommandName As String
                CommandName = e.CommandName
                If CommandName = "cmdCalData" OrElse CommandName = "cmdAddData" Then
                    e.UnDoDefault = True
                    If EasyUser.RegisterAttachKey <> "" Then
                        e.UnDoDefault = True
                        MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation)
                    End If
                End If
            Case "chk_Emp_Work_Total"
                Dim CommandName As String
                CommandName = e.CommandName
                If CommandName = "cmdCountData" OrElse CommandName = "cmdAddData" Then
                    e.UnDoDefault = True
                    If EasyUser.RegisterAttachKey <> "" Then
                        e.UnDoDefault = True
                        MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation)
                    End If
                End If
        End Select
    End Sub

    Private Sub ReportEvent_OnHelpClick(ByVal sender As Object, ByVal e As Easy.Win.EasyReport.EventHandler.CommandClickEventArgs) Handles ReportEvent.OnHelpClick
        e.UnDoDefault = True
        OpenHelp()
    End Sub

    ''' <summary>
    ''' Runs after a record in class "01" or "03" is deleted and removes rows in other tables that
    ''' share its FID. For class "01", a logical delete keeps those rows.
    ''' </summary>
    Private Sub BasicEvent_BasicAfterDelete(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.BasicDeleteEventArgs) Handles BasicEvent.BasicAfterDelete
        Select Case e.ItemClassID
            Case "01"
                Try
                    If Not e.LogicDelete Then
                        Cnn.Execute("Delete from Emp_ManStory Where FID=" & e.ItemID)
                        Cnn.Execute("Delete from Emp_CommunityConnection Where FID=" & e.ItemID)
                        Cnn.Execute("Delete from Emp_Certificate Where FID=" & e.ItemID)
                    End If
                Catch ex As Exception
                    ' On failure, the handler rolls back Cnn's transaction, sets e.Cancel and
                    ' shows the error, so the delete and the cleanup are abandoned together.
                    Cnn.RollbackTrans()
                    e.Cancel = True
                    MsgBox("删除人员档案出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                End Try
            Case "03"
                Try
                    Cnn.Execute("Delete from Prod_WorkingProcedure Where FID=" & e.ItemID)
                Catch ex As Exception
                    Cnn.RollbackTrans()
                    e.Cancel = True
                    MsgBox("删除产品信息出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' After each imported record, fills columns the import left empty and derives them from the
    ''' values already stored.
    ''' </summary>
    Private Sub BasicEvent_OnImportBasicDataItemComplete(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.OnImportBasicDataItemCompleteEventArgs) Handles BasicEvent.OnImportBasicDataItemComplete
        Select Case e.ItemClassID
            Case "01"
                Dim r As DataRow
                Dim setstring As String
                Dim strBirthday As String
                ' The IsNull wrappers make the text columns compare against "". FBirthDay is read
                ' raw so that IsDBNull can detect a missing date.
                r = Cnn.GetSingleRow("Select FName,IsNull(FName_Spell,'') as FName_Spell,IsNull(FSFZH,'') as FSFZH,FBirthDay,IsNull(FSex,'') as FSex from t_Employee Where FID=" & e.ItemID)
                If Not r Is Nothing Then
                    If r("FName_Spell") = "" Then
                        setstring = "FName_Spell='" & EasyFc.SQLEncode(EasyFc.GetChineseSpell(r("FName"))) & "'"
                    End If
                    If r("FSFZH") <> "" Then
                        If IsDBNull(r("FBirthDay")) Then
                            ' An 18-character FSFZH gives its birthday from characters 7–14, so
                            ' "19900512" there becomes "1990-05-12". Any other length is read as a
                            ' two-digit year from characters 7–8 with "19" in front, so "850312"
                            ' becomes "1985-03-12".
                            strBirthday = IIf(Len(r("FSfzh")) = 18, Mid(r("FSfzh"), 7, 4) & "-" & Mid(r("FSfzh"), 11, 2) & "-" & Mid(r("FSfzh"), 13, 2), "19" & Mid(r("FSfzh"), 7, 2) & "-" & Mid(r("FSfzh"), 9, 2) & "-" & Mid(r("FSfzh"), 11, 2))
                            ' IsDate rejects impossible results, such as month 13, so a malformed
                            ' value leaves FBirthDay null instead of breaking the update.
                            If IsDate(strBirthday) Then
                                setstring = setstring & IIf(setstring <> "", ",", "") & "FBirthDay='" & strBirthday & "'"
                            End If
                        End If
                        If r("FSex") = "" Then
                            ' The digit read is character 15 when the length is 15 and character
                            ' 17 otherwise. An odd digit gives "男" and an even one gives "女". A
                            ' non-digit yields Val 0 and so counts as even.
                            setstring = setstring & IIf(setstring <> "", ",", "") & "FSex='" & IIf(Len(r("FSfzh")) = 15, IIf(Val(Mid(r("FSfzh"), 15, 1)) Mod 2 = 1, "男", "女"), IIf(Val(Mid(r("FSfzh"), 17, 1)) Mod 2 = 1, "男", "女")) & "'"
                        End If
                    End If
                    ' An unassigned setstring compares equal to "" in VB, so no update is issued
                    ' when no column needed filling.
                    If setstring <> "" Then
                        Cnn.Execute("Update t_Employee set " & setstring & " Where FID=" & e.ItemID)
                    End If
                End If
                ' GetSingleRow returns a row whose table this handler disposes once it is done.
                If Not r Is Nothing Then r.Table.Dispose()
                r = Nothing
            Case "ProdBasic"
            Case "Goods"
                ' For "Goods", only FName_Spell is filled, and only when it is blank, from the
                ' spelling of the stored FName.
                If Cnn.GetSingleValue("Select isnull(FName_Spell,'') from Base_gz_Materiel Where FID=" & e.ItemID) = "" Then
                    Cnn.Execute("Update Base_gz_Materiel set FName_Spell='" & EasyFc.SQLEncode(EasyFc.GetChineseSpell(Cnn.GetSingleValue("Select FName from Base_gz_Materiel Where FID=" & e.ItemID))) & "' Where FID=" & e.ItemID)
                End If
        End Select
    End Sub

    Private Sub BasicEvent_OnHelpClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.CommandClickEventArgs) Handles BasicEvent.OnHelpClick
        e.UnDoDefault = True
        OpenHelp()
    End Sub

    ''' <summary>
    ''' Double-clicking a row in any of the twelve alarm reports opens that row's FID as a class
    ''' "01" record for editing, instead of the report's default action.
    ''' </summary>
    Private Sub ReportEvent_GridDoubleClick(ByVal sender As Object, ByVal e As Easy.Win.EasyReport.EventHandler.GridDoubleClickEventArgs) Handles ReportEvent.GridDoubleClick
        Select Case e.ReportID
            Case "Alarm1", "Alarm2", "Alarm3", "Alarm4", "Alarm5", "Alarm6", "Alarm7", "Alarm8", "Alarm9", "Alarm10", "Alarm11", "Alarm12"
                EasyBase.BasicItemEdit("01", e.Grid(Nothing, "FID"), e.Grid)
                e.UnDoDefault = True
        End Select
    End Sub

    ''' <summary>
    ''' Shows the local about form modally, disposes it, and suppresses the component's own about
    ''' box. The same pattern is repeated for each component below.
    ''' </summary>
    Private Sub ReportEvent_OnAboutClick(ByVal sender As Object, ByVal e As Easy.Win.EasyReport.EventHandler.CommandClickEventArgs) Handles ReportEvent.OnAboutClick
        Dim frm As frmAbout
        frm = New frmAbout
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing
        e.UnDoDefault = True
    End Sub

    Private Sub BasicEvent_OnAboutClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.CommandClickEventArgs) Handles BasicEvent.OnAboutClick
        Dim frm As frmAbout
        frm = New frmAbout
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing
        e.UnDoDefault = True
    End Sub

    Private Sub BillEvent_AfterCheck1(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CancelEventArgs) Handles BillEvent.AfterCheck1
        Select Case e.TemplateID

        End Select
    End Sub

    ''' <summary>
    ''' This handler leaves e.UnDoDefault untouched, unlike the help handlers for the other
    ''' components.
    ''' </summary>
    Private Sub BillEvent_OnHelpClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CommandClickEventArgs) Handles BillEvent.OnHelpClick
        OpenHelp()
    End Sub

    Private Sub BillEvent_OnAboutClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CommandClickEventArgs) Handles BillEvent.OnAboutClick
        Dim frm As frmAbout
        frm = New frmAbout
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing
        e.UnDoDefault = True
    End Sub

    Private Sub UserEvent_OnHelpClick(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.CommandClickEventArgs) Handles UserEvent.OnHelpClick
        e.UnDoDefault = True
        OpenHelp()
    End Sub

    Private Sub UserEvent_OnAboutClick(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.CommandClickEventArgs) Handles UserEvent.OnAboutClick
        Dim frm As frmAbout
        frm = New frmAbout
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing
        e.UnDoDefault = True
    End Sub

    ''' <summary>
    ''' Keeps FName_Spell in step with FName while the record is being edited, so the spelling
    ''' updates as soon as the name changes.
    ''' </summary>
    Private Sub BasicEvent_BasicItemPropChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.BasicItemPropChangedEventArgs) Handles BasicEvent.BasicItemPropChanged
        Select Case e.ItemClassID
            Case "01", "Goods"
                If e.FieldName = "FName" Then
                    e.DataEditor.ItemValue("FName_Spell") = EasyFc.GetChineseSpell(e.NewValue)
                End If
            Case "ProdBasic"
        End Select
    End Sub

    ''' <summary>
    ''' Sets the global names that user scripts can use. Cnn is taken from EasyUser.Connection, so
    ''' scripts compiled before Main's assignment still get the live connection. EasyMenu and EasyOA
    ''' are not made available to scripts.
    ''' </summary>
    Private Sub UserEvent_OnBeforeVBAEngineCompile(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.OnBeforeVBAEngineCompileEventArgs) Handles UserEvent.OnBeforeVBAEngineCompile
        With e.Engine
            .AppName = Application.ProductName
            .AddGlobalObject("Cnn", EasyUser.Connection, "object")
            .AddGlobalObject("EasyBase", EasyBase, "object")
            .AddGlobalObject("EasyUser", EasyUser, "object")
            .AddGlobalObject("EasyFc", EasyFc, "object")
            .AddGlobalObject("EasyBill", EasyBill, "object")
            .AddGlobalObject("EasyReport", EasyReport, "object")
            .AddGlobalObject("EasyWhere", EasyWhere, "object")
            .AddGlobalObject("EasyPrint", EasyPrint, "object")
            .AddGlobalObject("EasyRSGZ", EasyRSGZ, "object")
        End With
    End Sub

    ''' <summary>
    ''' When the named server is reachable but the database cannot be opened, it tries to install
    ''' EasyRsGz from the Data folder under the startup path. e.Handled reports whether that install
    ''' succeeded.
    ''' </summary>
    Private Sub UserEvent_ConnectDBError(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.ConnectDBErrorEventArgs) Handles UserEvent.ConnectDBError
        If EasyUser.IsDBServer(e.DBServerName) Then
            e.Handled = EasyUser.InstallDB("EasyRsGz", Application.StartupPath & "\Data\EasyRsGz", Application.StartupPath & "\Data\")
        End If
    End Sub

End Module

''' <summary>
''' Manages SQL Server databases through the shared CnnMaster connection: it backs them up,
''' attaches, detaches, restores and lists them, and shows each one's data and log file paths. When
''' m_DBName is set, the form is locked to that single database. Otherwise it lists the user
''' databases found in sysdatabases. Any selection change in cmbDBName calls ReadDBFileName, which
''' fills the file boxes from sysaltfiles. Each long command sets CommandTimeout to 0 and puts the
''' old value back in a Finally block, while frmSplash shows what is running.
''' </summary>
Public Class frmMain

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub btnBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackup.Click
        If cmbDBName.Text = "" Then Exit Sub
        Dim dlg As New frmDBBackFile
        ' The suggested name is the database name followed by a 14-digit yyyyMMddHHmmss stamp and
        ' .BAK, so database Sales gets Sales plus that stamp plus .BAK.
        dlg.txtFile.Text = cmbDBName.Text & Format(Now, "yyyyMMddHHmmss") & ".BAK"
        If dlg.ShowDialog = DialogResult.OK Then
            Dim dlgSplash As New frmSplash
            dlgSplash.Label1.Text = "正在备份数据库【" & cmbDBName.Text & "】..."
            dlgSplash.Show()
            ' Refresh paints the splash form now, because the UI thread stays blocked until
            ' Execute returns.
            dlgSplash.Refresh()
            Try
                Dim nTimeout As Integer = CnnMaster.CommandTimeout
                ' The previous timeout is kept and restored in the inner Finally, so later queries
                ' on the shared connection get their usual limit even when this command throws.
                CnnMaster.CommandTimeout = 0
                Try
                    ' Closing brackets are doubled inside the bracketed name and quotes inside the
                    ' literal. Path and file text are joined with no separator added. WITH INIT
                    ' overwrites any backup sets already in the file.
                    CnnMaster.Execute("BACKUP DATABASE [" & cmbDBName.Text.Replace("]", "]]") & "] TO DISK ='" & (dlg.txtPath.Text & dlg.txtFile.Text).Replace("'", "''") & "' WITH INIT")
                Finally
                    CnnMaster.CommandTimeout = nTimeout
                End Try
                dlgSplash.Close()
                dlgSplash = Nothing
                MsgBox("备份成功！", MsgBoxStyle.Information)
            Catch ex As Exception
                dlgSplash.Close()
                dlgSplash = Nothing
                MsgBox("数据备份失败！" & ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End If
        ' The dialog is disposed on every path, whether it was cancelled, succeeded or failed.
        dlg.Dispose()
        dlg = Nothing
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub LoadDB()
        Try
            ' System and sample databases are excluded by name, so only user databases appear.
            Dim Tbl As DataTable = CnnMaster.GetDataTable("Select name from sysdatabases Where name not in ('master','model','msdb','pubs','tempdb','Northwind') order by name")
            cmbDBName.Items.Clear()
            For Each Row As DataRow In Tbl.Rows
                cmbDBName.Items.Add(Row.Item("name"))
            Next
            ' A set m_DBName is selected by text. Otherwise setting SelectedIndex to 0 raises
            ' SelectedIndexChanged, which loads the file boxes for the first database.
            If m_DBName <> "" Then
                cmbDBName.Text = m_DBName
            ElseIf Tbl.Rows.Count > 0 Then
                ' With no user databases the list stays blank.
                cmbDBName.SelectedIndex = 0
            End If
        Catch ex As Exception
            MsgBox("读取数据库列表失败！" & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub ReadDBFileName()
        ' There are two lookups. The dbid is found by name (with quotes doubled), and Val turns it
        ' into the number placed in the sysaltfiles query, which is ordered by fileid.
        Dim Tbl As DataTable = CnnMaster.GetDataTable("Select filename from sysaltfiles where dbid=" & Val(CnnMaster.GetSingleValue("select dbid from sysdatabases where name='" & cmbDBName.Text.Replace("'", "''") & "'")) & " order by fileid")
        ' The lowest fileid fills the data-file box. When no rows come back, that box keeps its
        ' previous text.
        If Tbl.Rows.Count > 0 Then
            Me.txtMDFFile.Text = Tbl.Rows(0).Item("filename")
        End If
        ' The log box is filled only when exactly two files exist. One file, or three or more,
        ' leaves it blank.
        If Tbl.Rows.Count = 2 Then
            Me.txtLDFFile.Text = Tbl.Rows(1).Item("filename")
        Else
            Me.txtLDFFile.Text = ""
        End If
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' In locked mode the combo holds only m_DBName, cannot be edited, and its SelectedIndex
        ' assignment still triggers ReadDBFileName.
        If m_DBName = "" Then
            LoadDB()
        Else
            cmbDBName.Items.Add(m_DBName)
            cmbDBName.SelectedIndex = 0
            cmbDBName.DropDownStyle = ComboBoxStyle.Simple
            cmbDBName.Enabled = False
        End If
    End Sub

    Private Sub btnResore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResore.Click
        Dim dlg As New frmDBRestore
        dlg.ShowDialog()
        ' After a restore, only the unlocked list is reloaded, since a locked form always shows
        ' m_DBName.
        If m_DBName = "" Then LoadDB()
        dlg.Dispose()
        dlg = Nothing
    End Sub

    Private Sub btnAttachDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttachDB.Click
        ' Locked mode attaches one chosen data file under m_DBName with sp_attach_db. Unlocked
        ' mode leaves the work to frmAttachDB, then reloads the list and selects the trimmed name
        ' typed there.
        If m_DBName <> "" Then
            Dim fFile As New frmAttachDBFile
            If fFile.ShowDialog = DialogResult.OK Then
                Dim strSQL As String = "sp_attach_db @dbname = '" & m_DBName.Replace("'", "''") & "', @filename1 = '" & fFile.txtFile.Text.Replace("'", "''") & "'"
                Dim dlgSplash As New frmSplash
                dlgSplash.Label1.Text = "正在附加数据库..."
                dlgSplash.Show()
                dlgSplash.Refresh()
                Try
                    Dim nTimeout As Integer = CnnMaster.CommandTimeout
                    CnnMaster.CommandTimeout = 0
                    Try
                        CnnMaster.Execute(strSQL)
                    Finally
                        CnnMaster.CommandTimeout = nTimeout
                    End Try
                    dlgSplash.Close()
                    dlgSplash = Nothing
                    MsgBox("数据库附加成功！", MsgBoxStyle.Information)
                    ' The file boxes are re-read so they show the paths of the newly attached
                    ' files.
                    ReadDBFileName()
                Catch ex As Exception
                    dlgSplash.Close()
                    dlgSplash = Nothing
                    MsgBox("附加数据库错误，信息：" & ex.Message, MsgBoxStyle.Exclamation)
                End Try
            End If
            fFile.Dispose()
            fFile = Nothing
        Else
            Dim fAttach As New frmAttachDB
            If fAttach.ShowDialog = DialogResult.OK Then
                LoadDB()
                cmbDBName.Text = Trim(fAttach.txtDBName.Text)
            End If
            fAttach.Dispose()
            fAttach = Nothing
        End If
    End Sub

    Private Sub btnDetachDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetachDB.Click
        ' DefaultButton2 makes No the default answer to this warning.
        If MsgBox("分离数据库将导致应用程序无法运行，是否继续？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then Exit Sub
        Dim dlgSplash As New frmSplash
        dlgSplash.Label1.Text = "正在分离数据库..."
        dlgSplash.Show()
        dlgSplash.Refresh()
        Try
            Dim nTimeout As Integer = CnnMaster.CommandTimeout
            CnnMaster.CommandTimeout = 0
            Try
                ' Passing 'true' as the second sp_detach_db argument skips the statistics update
                ' before the detach.
                CnnMaster.Execute("sp_detach_db '" & cmbDBName.Text.Replace("'", "''") & "', 'true'")
            Finally
                CnnMaster.CommandTimeout = nTimeout
            End Try
            dlgSplash.Close()
            dlgSplash.Dispose()
            dlgSplash = Nothing
            MsgBox("分离数据库成功！", MsgBoxStyle.Information)
            ' In locked mode the name stays in the combo and only the file paths are cleared. In
            ' unlocked mode the list is rebuilt without the detached database.
            If m_DBName <> "" Then
                txtMDFFile.Text = ""
                txtLDFFile.Text = ""
            Else
                LoadDB()
            End If
        Catch ex As Exception
            dlgSplash.Close()
            dlgSplash.Dispose()
            dlgSplash = Nothing
            MsgBox("分离数据库失败！" & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub cmbDBName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDBName.SelectedIndexChanged
        ReadDBFileName()
    End Sub

    Private Sub btnChgUserPWD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChgUserPWD.Click
        Dim frmPWD As New FrmChgPWD
        frmPWD.ShowDialog()
        frmPWD.Dispose()
        frmPWD = Nothing
    End Sub
End Class

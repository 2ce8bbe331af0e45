' A form that restores a SQL Server database from a backup file through the master connection
' CnnMaster. The two browse buttons fill the backup-file and target-directory boxes from dialog
' forms, and Load pre-fills the database name from m_DBName. The OK handler first validates the
' inputs, checking sysdatabases and running xp_fileexist. It then builds a RESTORE statement and
' runs it while a splash form is shown.
Option Strict Off
Option Explicit On

Public Class frmDBRestore
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set on each OK click before the restore branch reads it, so no value carries over between
    ''' clicks.
    ''' </summary>
    Private DBExists As Boolean


    Private Sub btnGetBackFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetBackFile.Click
        Dim frmBackFile As frmDBBackFile

        frmBackFile = New frmDBBackFile
        frmBackFile.txtFile.ReadOnly = True

        If frmBackFile.ShowDialog() = DialogResult.OK Then
            ' Path and file name are joined with no separator added, so txtPath is expected to end
            ' with one.
            txtDBBackFile.Text = frmBackFile.txtPath.Text & frmBackFile.txtFile.Text
        End If

        frmBackFile.Dispose()
        frmBackFile = Nothing

    End Sub

    Private Sub btnGetDBPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetDBPath.Click
        Dim frmDBSvrDir As frmDBServerDir


        frmDBSvrDir = New frmDBServerDir

        If frmDBSvrDir.ShowDialog() = DialogResult.OK Then
            txtDBPath.Text = frmDBSvrDir.txtPath.Text
        End If

        frmDBSvrDir.Dispose()
        frmDBSvrDir = Nothing

    End Sub


    Private Sub frmDBRestore_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtDBName.Text = m_DBName
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim dt As DataTable

        If Trim(txtDBName.Text) = "" Then
            txtDBName.Focus()
            MsgBox("请指定数据库名称！", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If txtDBBackFile.Text = "" Then
            MsgBox("请指定备份文件！", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' Single quotes are doubled so the name stays inside the SQL string literal.
        If CnnMaster.GetSingleValue("Select Count(*) From sysdatabases Where name='" & Replace(txtDBName.Text, "'", "''") & "'") > 0 Then
            If MsgBox("你所指定的数据库名称已经存在，是否覆盖？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
                Exit Sub
            End If
            ' An existing database is restored in place, so no target directory is needed.
            DBExists = True
        Else
            DBExists = False
            If Trim(txtDBPath.Text) = "" Then
                MsgBox("请指定数据库路径！", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' xp_fileexist returns one row: file exists, is directory, parent exists; column 1
            ' confirms the path is a directory.
            dt = CnnMaster.GetDataTable("xp_fileexist '" & Replace(txtDBPath.Text, "'", "''") & "'")

            If dt.Rows(0)(1) = 0 Then
                MsgBox("指定的数据库路径不存在！", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        End If


        dt = CnnMaster.GetDataTable("xp_fileexist '" & Replace(txtDBBackFile.Text, "'", "''") & "'")

        ' Column 0 is the file-exists flag, so the backup must be an actual file.
        If dt.Rows(0)(0) = 0 Then
            MsgBox("指定的备份文件不存在！", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim frmSplash As New frmSplash

        frmSplash.Label1.Text = "正在从备份文件" & txtDBBackFile.Text & "还原数据库【" & txtDBName.Text & "】..."
        frmSplash.Show()
        frmSplash.Refresh()

        Try

            Dim SQL As String

            If Not DBExists Then

                ' Lists the backup's logical files; row 0 is moved to the .mdf and row 1 to the
                ' .ldf.
                dt = CnnMaster.GetDataTable("RESTORE FILELISTONLY FROM DISK ='" & Replace(txtDBBackFile.Text, "'", "''") & "'")

                ' Files go to txtDBPath plus the name, e.g. D:\Data\ and Sales give
                ' D:\Data\Sales.mdf. "]" is doubled for the bracketed identifier.
                SQL = "RESTORE DATABASE [" & Replace(txtDBName.Text, "]", "]]") & "] From DISK='" & Replace(txtDBBackFile.Text, "'", "''") & "'" & " WITH MOVE '" & dt.Rows(0)(0) & "' TO '" & Replace(txtDBPath.Text, "'", "''") & Replace(txtDBName.Text, "'", "''") & ".mdf'," & "MOVE '" & dt.Rows(1)(0) & "' TO '" & Replace(txtDBPath.Text, "'", "''") & Replace(txtDBName.Text, "'", "''") & ".ldf'"
            Else
                SQL = "RESTORE DATABASE [" & Replace(txtDBName.Text, "]", "]]") & "] From DISK='" & Replace(txtDBBackFile.Text, "'", "''") & "'"
            End If

            Dim CmdTimeout As Integer


            CmdTimeout = CnnMaster.CommandTimeout
            ' Zero removes the command time limit so long restores are not cut off; Finally puts
            ' the old value back even if Execute throws.
            CnnMaster.CommandTimeout = 0
            Try
                CnnMaster.Execute(SQL)
            Finally
                CnnMaster.CommandTimeout = CmdTimeout
            End Try

            frmSplash.Close()
            frmSplash = Nothing

            MsgBox("还原成功！", MsgBoxStyle.Information)

            ' Closes only on success; after a failure the form stays open for another attempt.
            Close()

        Catch ex As Exception
            frmSplash.Close()
            frmSplash = Nothing

            MsgBox("数据还原失败！" & ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub
End Class

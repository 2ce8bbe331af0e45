' Stand-in for SQL Server (not available), used by Easy.Win.EasyDBConnection: a "server" is a folder of this
' machine, set by EASY_SQLSERVER_DIR (environment variable, or the same key in the program's .config
' <appSettings>); the server names ".", "(local)", "localhost", "127.0.0.1" and the machine name point at it,
' any other name is not found. The folder holds master.mdf, the catalog of databases (sysdatabases: name, dbid;
' sysaltfiles: dbid, fileid, filename), and each database is a SQLite file <db>.mdf whose table sysfiles keeps
' its logical file names (data, log). The log file (.ldf) is an empty file kept beside it, as recorded.
' The admin statements are done on the files: BACKUP DATABASE (a SQLite copy), RESTORE FILELISTONLY,
' RESTORE DATABASE [WITH MOVE] (from such a copy, or from a text T-SQL script, batches separated by GO lines
' or ';', which is run to build the database), sp_attach_db, sp_detach_db, xp_fileexist and xp_dirtree (depth 1).
' Paths in SQL may use '\' and a drive letter; they are taken as paths of this machine.
Imports System.IO
Imports System.Text
Imports Mono.Data.Sqlite

Namespace Easy.Win
    Friend Module SqlServerStandIn

        Public Const Setting As String = "EASY_SQLSERVER_DIR"

        Friend Class ConnectionInfo
            Public Server As String = ""
            Public Database As String = "master"
        End Class

        Friend Function ParseConnectionString(ByVal ConnectionString As String) As ConnectionInfo
            Dim Info As New ConnectionInfo
            Dim B As New Common.DbConnectionStringBuilder
            B.ConnectionString = If(ConnectionString, "")
            For Each Key As String In B.Keys
                Dim V As String = CStr(B(Key)).Trim()
                ' Only the server and database keys are read; user id, password and integrated
                ' security are ignored, so no login is ever checked, unlike SQL Server.
                Select Case Key.ToLowerInvariant()
                    Case "data source", "server", "address", "addr", "network address"
                        Info.Server = V
                    Case "initial catalog", "database"
                        If V <> "" Then Info.Database = V
                End Select
            Next
            Return Info
        End Function

        ' The folder the server name is mapped to; throws like SQL Server when it is not mapped.
        Friend Function ServerFolder(ByVal Server As String) As String
            Dim Folder As String = Environment.GetEnvironmentVariable(Setting)
            If String.IsNullOrEmpty(Folder) Then
                Try
                    Folder = Configuration.ConfigurationManager.AppSettings(Setting)
                Catch
                End Try
            End If
            Dim Name As String = If(Server, "").Trim()
            If Name.StartsWith("tcp:", StringComparison.OrdinalIgnoreCase) Then Name = Name.Substring(4)
            If Name.Contains(",") Then Name = Name.Substring(0, Name.IndexOf(","c)).Trim()
            If Name.ToUpperInvariant().EndsWith("\MSSQLSERVER") Then Name = Name.Substring(0, Name.Length - 12)
            ' Only these local names match, after a tcp: prefix, a port and a \MSSQLSERVER suffix
            ' are dropped; a named instance such as .\SQLEXPRESS, or any remote host, throws here,
            ' where SQL Server connects to such a server when it exists.
            Dim Local() As String = {"", ".", "(local)", "localhost", "127.0.0.1", "::1", Environment.MachineName, Net.Dns.GetHostName()}
            Dim IsLocal As Boolean = False
            For Each L As String In Local
                If String.Equals(L, Name, StringComparison.OrdinalIgnoreCase) Then IsLocal = True
            Next
            If Not IsLocal OrElse String.IsNullOrEmpty(Folder) Then
                Throw New Exception("[DBNETLIB][ConnectionOpen (Connect()).]SQL Server 不存在或拒绝访问。")
            End If
            Folder = Path.GetFullPath(Folder.Replace("\", "/"))
            If Not Directory.Exists(Folder) Then Directory.CreateDirectory(Folder)
            Return Folder
        End Function

        ' A path sent in SQL as a path of this machine: '\' becomes '/', a drive letter is dropped, a relative path
        ' is taken from the server folder.
        Friend Function NativePath(ByVal Folder As String, ByVal P As String) As String
            Dim S As String = If(P, "").Trim().Replace("\", "/")
            If S.Length >= 2 AndAlso S(1) = ":"c AndAlso Char.IsLetter(S(0)) Then S = S.Substring(2)
            If S = "" Then Return ""
            If Not S.StartsWith("/") Then S = Path.Combine(Folder, S)
            Return Path.GetFullPath(S)
        End Function

        ' ---------------- the master catalog ----------------
        Friend Function MasterFile(ByVal Folder As String) As String
            Return Path.Combine(Folder, "master.mdf")
        End Function

        Private Function OpenMaster(ByVal Folder As String) As SqliteConnection
            Dim F As String = MasterFile(Folder)
            Dim IsNew As Boolean = Not File.Exists(F)
            Dim Cnn As SqliteConnection = OpenFile(F, IsNew)
            If IsNew Then
                ' A new catalog lists only master, with no tempdb, model or msdb as SQL Server
                ' has, so dbids 2 to 4 stay unused.
                Run(Cnn, "CREATE TABLE sysdatabases(name nvarchar(128) COLLATE NOCASE, dbid smallint);" &
                         "CREATE TABLE sysaltfiles(dbid smallint, fileid smallint, filename nvarchar(260));" &
                         "INSERT INTO sysdatabases VALUES('master',1);" &
                         "INSERT INTO sysaltfiles VALUES(1,1,@p1);INSERT INTO sysaltfiles VALUES(1,2,@p2);", F, Path.Combine(Folder, "mastlog.ldf"))
            End If
            Return Cnn
        End Function

        Friend Function OpenFile(ByVal F As String, Optional ByVal Create As Boolean = False) As SqliteConnection
            SqlServerTSql.RegisterFunctions()
            If Create Then SqliteConnection.CreateFile(F)
            Dim Cnn As New SqliteConnection("Data Source=" & F & ";Version=3;FailIfMissing=True;")
            Cnn.Open()
            Return Cnn
        End Function

        Private Function Run(ByVal Cnn As SqliteConnection, ByVal Sql As String, ByVal ParamArray Values() As Object) As Integer
            Using Cmd As SqliteCommand = Cnn.CreateCommand()
                Cmd.CommandText = Sql
                For i As Integer = 0 To Values.Length - 1
                    Cmd.Parameters.Add(New SqliteParameter("@p" & (i + 1), If(Values(i), DBNull.Value)))
                Next
                Return Cmd.ExecuteNonQuery()
            End Using
        End Function

        Private Function Query(ByVal Cnn As SqliteConnection, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
            Dim T As New DataTable
            Using Cmd As SqliteCommand = Cnn.CreateCommand()
                Cmd.CommandText = Sql
                For i As Integer = 0 To Values.Length - 1
                    Cmd.Parameters.Add(New SqliteParameter("@p" & (i + 1), If(Values(i), DBNull.Value)))
                Next
                Using A As New SqliteDataAdapter(Cmd)
                    A.Fill(T)
                End Using
            End Using
            Return T
        End Function

        ' The catalog's files of a database (fileid order), or Nothing when there is no such database.
        Private Function CatalogFiles(ByVal Folder As String, ByVal DBName As String, ByRef DBID As Integer) As List(Of String)
            Using M As SqliteConnection = OpenMaster(Folder)
                Dim T As DataTable = Query(M, "Select f.dbid, f.filename from sysdatabases d inner join sysaltfiles f on d.dbid=f.dbid Where d.name=@p1 order by f.fileid", DBName)
                If T.Rows.Count = 0 Then Return Nothing
                DBID = CInt(T.Rows(0)(0))
                Dim R As New List(Of String)
                For Each Row As DataRow In T.Rows
                    R.Add(CStr(Row(1)))
                Next
                Return R
            End Using
        End Function

        ' The data file of a database; throws like SQL Server when it does not exist.
        Friend Function DataFileOf(ByVal Folder As String, ByVal DBName As String) As String
            If String.Equals(DBName, "master", StringComparison.OrdinalIgnoreCase) Then
                OpenMaster(Folder).Dispose()
                Return MasterFile(Folder)
            End If
            Dim Files As List(Of String) = CatalogFiles(Folder, DBName, 0)
            If Files Is Nothing Then Throw New Exception("无法打开登录所请求的数据库 '" & DBName & "'。登录失败。")
            If Not File.Exists(Files(0)) Then Throw New Exception("设备激活错误。物理文件名 '" & Files(0) & "' 可能有误。")
            Return Files(0)
        End Function

        ' Which database uses a data or log file ("" when none).
        Private Function DatabaseUsingFile(ByVal M As SqliteConnection, ByVal F As String) As String
            Dim T As DataTable = Query(M, "Select d.name from sysdatabases d inner join sysaltfiles f on d.dbid=f.dbid Where f.filename=@p1", F)
            If T.Rows.Count = 0 Then Return ""
            Return CStr(T.Rows(0)(0))
        End Function

        Private Sub Register(ByVal Folder As String, ByVal DBName As String, ByVal DataFile As String, ByVal LogFile As String)
            Using M As SqliteConnection = OpenMaster(Folder)
                Dim T As DataTable = Query(M, "Select dbid from sysdatabases Where name=@p1", DBName)
                Dim DBID As Integer
                If T.Rows.Count > 0 Then
                    DBID = CInt(T.Rows(0)(0))
                    Run(M, "Delete from sysaltfiles Where dbid=@p1", DBID)
                Else
                    DBID = CInt(Query(M, "Select max(dbid) from sysdatabases").Rows(0)(0))
                    DBID = Math.Max(DBID, 4) + 1
                    Run(M, "Insert Into sysdatabases(name,dbid) Values(@p1,@p2)", DBName, DBID)
                End If
                ' Each database records exactly one data file (fileid 1) and one log file (fileid
                ' 2); SQL Server allows more files and filegroups.
                Run(M, "Insert Into sysaltfiles(dbid,fileid,filename) Values(@p1,1,@p2);Insert Into sysaltfiles(dbid,fileid,filename) Values(@p1,2,@p3)", DBID, DataFile, LogFile)
            End Using
        End Sub

        ' ---------------- connections open in this process ----------------
        Private ReadOnly m_Open As New Dictionary(Of String, Integer)(StringComparer.Ordinal)

        Friend Sub NoteOpen(ByVal F As String, ByVal Delta As Integer)
            SyncLock m_Open
                Dim n As Integer = 0
                m_Open.TryGetValue(F, n)
                m_Open(F) = Math.Max(0, n + Delta)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Only connections opened in this process are counted, so another program using the
        ''' database does not block RESTORE or sp_detach_db, as it would on SQL Server.
        ''' </summary>
        Private Function InUse(ByVal F As String) As Boolean
            SyncLock m_Open
                Dim n As Integer = 0
                m_Open.TryGetValue(F, n)
                Return n > 0
            End SyncLock
        End Function

        ' ---------------- backup files ----------------
        Friend Class BackupFile
            Public LogicalName As String
            Public PhysicalName As String
            Public Type As String
        End Class

        Private Function IsSqliteFile(ByVal F As String) As Boolean
            Dim Head(15) As Byte
            Using S As New FileStream(F, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                If S.Read(Head, 0, 16) < 16 Then Return False
            End Using
            Return Encoding.ASCII.GetString(Head, 0, 15) = "SQLite format 3"
        End Function

        Private Sub CheckBackupDevice(ByVal Disk As String, ByVal F As String, ByVal What As String)
            If F = "" OrElse Not File.Exists(F) Then
                Throw New Exception("无法打开备份设备 '" & Disk & "'。操作系统错误 2(系统找不到指定的文件。)。" & vbCrLf & What & " 正在异常终止。")
            End If
        End Sub

        ' The files a backup holds: data then log.
        Private Function BackupFiles(ByVal Folder As String, ByVal F As String) As List(Of BackupFile)
            Dim R As New List(Of BackupFile)
            If IsSqliteFile(F) Then
                Using Cnn As SqliteConnection = OpenFile(F)
                    If CLng(Query(Cnn, "Select count(*) from sqlite_master Where name='sysfiles'").Rows(0)(0)) > 0 Then
                        For Each Row As DataRow In Query(Cnn, "Select name, filename from sysfiles order by fileid").Rows
                            R.Add(New BackupFile With {.LogicalName = CStr(Row(0)), .PhysicalName = CStr(Row(1)), .Type = If(R.Count = 0, "D", "L")})
                        Next
                    End If
                End Using
            End If
            If R.Count = 0 Then
                ' A T-SQL script (or a file without a file list): named after the backup file.
                Dim Base As String = Path.GetFileNameWithoutExtension(F)
                R.Add(New BackupFile With {.LogicalName = Base & "_Data", .PhysicalName = Path.Combine(Folder, Base & ".mdf"), .Type = "D"})
                R.Add(New BackupFile With {.LogicalName = Base & "_Log", .PhysicalName = Path.Combine(Folder, Base & "_log.ldf"), .Type = "L"})
            End If
            Return R
        End Function

        ' Writes a database file's own list of files (logical names, paths).
        Private Sub WriteSysFiles(ByVal F As String, ByVal LogicalData As String, ByVal LogicalLog As String, ByVal DataFile As String, ByVal LogFile As String)
            Using Cnn As SqliteConnection = OpenFile(F)
                Run(Cnn, "CREATE TABLE IF NOT EXISTS sysfiles(fileid smallint, name nvarchar(128), filename nvarchar(260));" &
                         "Delete from sysfiles;" &
                         "Insert Into sysfiles Values(1,@p1,@p3);Insert Into sysfiles Values(2,@p2,@p4)", LogicalData, LogicalLog, DataFile, LogFile)
            End Using
        End Sub

        ' The logical names a database file records (data, log); defaults from the database name.
        Private Function LogicalNames(ByVal F As String, ByVal DBName As String) As String()
            Dim Names() As String = {DBName & "_Data", DBName & "_Log"}
            Using Cnn As SqliteConnection = OpenFile(F)
                If CLng(Query(Cnn, "Select count(*) from sqlite_master Where name='sysfiles'").Rows(0)(0)) > 0 Then
                    Dim T As DataTable = Query(Cnn, "Select name from sysfiles order by fileid")
                    If T.Rows.Count > 0 Then Names(0) = CStr(T.Rows(0)(0))
                    If T.Rows.Count > 1 Then Names(1) = CStr(T.Rows(1)(0))
                End If
            End Using
            Return Names
        End Function

        ' Runs a T-SQL script (batches separated by GO lines; statements by ';') into a database file.
        Private Sub RunScript(ByVal F As String, ByVal Script As String, ByVal DBName As String)
            Using Cnn As SqliteConnection = OpenFile(F)
                Using Tr As SqliteTransaction = Cnn.BeginTransaction()
                    For Each Batch As String In RegularExpressions.Regex.Split(Script, "^\s*GO\s*;?\s*$", RegularExpressions.RegexOptions.Multiline Or RegularExpressions.RegexOptions.IgnoreCase)
                        Dim Sql As String = SqlServerTSql.ToSqlite(Batch, DBName)
                        If Sql.Trim() = "" Then Continue For
                        Using Cmd As SqliteCommand = Cnn.CreateCommand()
                            Cmd.Transaction = Tr
                            Cmd.CommandText = Sql
                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                Throw New Exception(ex.Message & vbCrLf & Batch.Trim())
                            End Try
                        End Using
                    Next
                    Tr.Commit()
                End Using
            End Using
        End Sub

        ' ---------------- the admin statements ----------------
        Private Function Unquote(ByVal T As SqlServerTSql.Tok) As String
            If T.Kind = SqlServerTSql.TokKind.Str Then Return T.Text.Substring(1, T.Text.Length - 2).Replace("''", "'")
            Return T.Name
        End Function

        ' Does the admin statement in SQL on the connection's server; False when SQL is not one.
        Friend Function TryAdminStatement(ByVal Conn As EasyDBConnection, ByVal Sql As String, ByRef Result As DataTable, Optional ByVal Values() As Object = Nothing) As Boolean
            Dim All As List(Of SqlServerTSql.Tok) = SqlServerTSql.Tokenize(Sql)
            Dim W As New List(Of SqlServerTSql.Tok)
            For Each T As SqlServerTSql.Tok In All
                If T.Kind <> SqlServerTSql.TokKind.Space Then W.Add(T)
            Next
            If W.Count > 0 AndAlso W(W.Count - 1).IsP(";") Then W.RemoveAt(W.Count - 1)
            Dim i As Integer = 0
            If W.Count > 0 AndAlso (W(0).IsWord("EXEC") OrElse W(0).IsWord("EXECUTE")) Then i = 1
            ' master..name / master.dbo.name
            If W.Count > i + 2 AndAlso W(i).IsWord("master") AndAlso W(i + 1).IsP(".") Then
                i += 2
                If W(i).IsP(".") Then
                    i += 1
                ElseIf W(i).IsWord("dbo") AndAlso W.Count > i + 1 AndAlso W(i + 1).IsP(".") Then
                    i += 2
                End If
            End If
            If i >= W.Count Then Return False
            Dim Folder As String = Conn.ServerFolder
            Dim Head As String = W(i).Text.ToLowerInvariant()
            Select Case Head
                Case "xp_fileexist"
                    Result = FileExist(Folder, Unquote(W(i + 1)))
                    Return True
                Case "xp_dirtree"
                    ' The folder: a literal, or a value @pN.
                    Dim A As SqlServerTSql.Tok = W(i + 1)
                    Result = DirTree(Folder, If(A.Text.StartsWith("@p") AndAlso Values IsNot Nothing, CStr(Values(CInt(Val(A.Text.Substring(2))) - 1)), Unquote(A)))
                    Return True
                Case "sp_attach_db", "sp_detach_db"
                    ' Arguments: [@name =] 'value', ...
                    Dim Args As New List(Of String)
                    Dim k As Integer = i + 1
                    While k < W.Count
                        If W(k).Kind = SqlServerTSql.TokKind.Word AndAlso W(k).Text.StartsWith("@") AndAlso k + 1 < W.Count AndAlso W(k + 1).IsP("=") Then k += 2
                        If k < W.Count Then Args.Add(Unquote(W(k)))
                        k += 2
                    End While
                    If Head = "sp_attach_db" Then
                        AttachDB(Folder, Args)
                    Else
                        DetachDB(Folder, Args(0))
                    End If
                    Return True
                Case "backup"
                    ' BACKUP DATABASE name TO DISK = 'file' [WITH ...]
                    If W.Count > i + 6 AndAlso W(i + 1).IsWord("DATABASE") AndAlso W(i + 3).IsWord("TO") AndAlso W(i + 4).IsWord("DISK") Then
                        ' Nothing after the disk name is read, so WITH options such as NOINIT,
                        ' DIFFERENTIAL or COMPRESSION change nothing; BackupDB always overwrites
                        ' the file, where SQL Server by default appends a new backup set to it.
                        BackupDB(Conn, Folder, W(i + 2).Name, Unquote(W(i + 6)))
                        Return True
                    End If
                Case "restore"
                    If W.Count > i + 5 AndAlso W(i + 1).IsWord("FILELISTONLY") AndAlso W(i + 2).IsWord("FROM") AndAlso W(i + 3).IsWord("DISK") Then
                        Result = FileListOnly(Folder, Unquote(W(i + 5)))
                        Return True
                    End If
                    If W.Count > i + 6 AndAlso W(i + 1).IsWord("DATABASE") AndAlso W(i + 3).IsWord("FROM") AndAlso W(i + 4).IsWord("DISK") Then
                        Dim Moves As New List(Of String())
                        For k As Integer = i + 7 To W.Count - 4
                            If W(k).IsWord("MOVE") AndAlso W(k + 2).IsWord("TO") Then Moves.Add(New String() {Unquote(W(k + 1)), Unquote(W(k + 3))})
                        Next
                        ' WITH options other than MOVE are not read, so REPLACE, NORECOVERY and
                        ' the like change nothing here; a restore over an existing database goes
                        ' ahead whenever it is not in use.
                        RestoreDB(Folder, W(i + 2).Name, Unquote(W(i + 6)), Moves)
                        Return True
                    End If
            End Select
            Return False
        End Function

        Private Function FileExist(ByVal Folder As String, ByVal P As String) As DataTable
            Dim T As New DataTable
            T.Columns.Add("File Exists", GetType(Integer))
            T.Columns.Add("File is a Directory", GetType(Integer))
            T.Columns.Add("Parent Directory Exists", GetType(Integer))
            Dim F As String = NativePath(Folder, P)
            Dim Parent As String = If(F = "", Nothing, Path.GetDirectoryName(F.TrimEnd("/"c)))
            T.Rows.Add(If(F <> "" AndAlso File.Exists(F), 1, 0), If(F <> "" AndAlso Directory.Exists(F), 1, 0), If(Parent IsNot Nothing AndAlso Directory.Exists(Parent), 1, 0))
            Return T
        End Function

        ' xp_dirtree 'folder', 1, 1: the folder's subfolders (file 0) and files (file 1).
        Private Function DirTree(ByVal Folder As String, ByVal P As String) As DataTable
            ' The depth and file arguments are not read: one level is listed and files are always
            ' included, whereas SQL Server's xp_dirtree recurses to the given depth and lists
            ' files only when its third argument is nonzero.
            Dim T As New DataTable
            T.Columns.Add("subdirectory", GetType(String))
            T.Columns.Add("depth", GetType(Integer))
            T.Columns.Add("file", GetType(Integer))
            Dim F As String = NativePath(Folder, P)
            If F = "" OrElse Not Directory.Exists(F) Then Return T
            For Each D As String In Directory.GetDirectories(F).OrderBy(Function(x) x)
                T.Rows.Add(Path.GetFileName(D), 1, 0)
            Next
            For Each N As String In Directory.GetFiles(F).OrderBy(Function(x) x)
                T.Rows.Add(Path.GetFileName(N), 1, 1)
            Next
            Return T
        End Function

        Private Sub BackupDB(ByVal Conn As EasyDBConnection, ByVal Folder As String, ByVal DBName As String, ByVal Disk As String)
            Dim Source As String = DataFileOf(Folder, DBName)
            Dim Target As String = NativePath(Folder, Disk)
            If Target = "" OrElse Not Directory.Exists(Path.GetDirectoryName(Target)) OrElse Directory.Exists(Target) Then
                Throw New Exception("无法打开备份设备 '" & Disk & "'。操作系统错误 3(系统找不到指定的路径。)。" & vbCrLf & "BACKUP DATABASE 正在异常终止。")
            End If
            Dim Files As List(Of String) = CatalogFiles(Folder, DBName, 0)
            Dim Names() As String = LogicalNames(Source, DBName)
            ' WITH INIT: the file holds this backup only.
            If File.Exists(Target) Then File.Delete(Target)
            Using Cnn As SqliteConnection = OpenFile(Source)
                Run(Cnn, "VACUUM INTO @p1", Target)
            End Using
            If Files IsNot Nothing Then WriteSysFiles(Target, Names(0), Names(1), Files(0), Files(1))
        End Sub

        Private Function FileListOnly(ByVal Folder As String, ByVal Disk As String) As DataTable
            Dim F As String = NativePath(Folder, Disk)
            CheckBackupDevice(Disk, F, "RESTORE FILELIST")
            Dim T As New DataTable
            ' Only six of the columns SQL Server returns are produced; Size is the backup file's
            ' length on both rows rather than each file's own size, and MaxSize is a fixed figure.
            T.Columns.Add("LogicalName", GetType(String))
            T.Columns.Add("PhysicalName", GetType(String))
            T.Columns.Add("Type", GetType(String))
            T.Columns.Add("FileGroupName", GetType(String))
            T.Columns.Add("Size", GetType(Long))
            T.Columns.Add("MaxSize", GetType(Long))
            For Each B As BackupFile In BackupFiles(Folder, F)
                T.Rows.Add(B.LogicalName, B.PhysicalName, B.Type, If(B.Type = "D", "PRIMARY", Nothing), New FileInfo(F).Length, 35184372080640L)
            Next
            Return T
        End Function

        Private Sub RestoreDB(ByVal Folder As String, ByVal DBName As String, ByVal Disk As String, ByVal Moves As List(Of String()))
            Dim Bak As String = NativePath(Folder, Disk)
            CheckBackupDevice(Disk, Bak, "RESTORE DATABASE")
            ' A file that is not SQLite is taken as a T-SQL script and run to build the database,
            ' where SQL Server's RESTORE would reject it as not a valid backup set.
            Dim IsScript As Boolean = Not IsSqliteFile(Bak)
            Dim Files As List(Of BackupFile) = BackupFiles(Folder, Bak)
            Dim Current As List(Of String) = CatalogFiles(Folder, DBName, 0)
            Dim Target() As String = {Nothing, Nothing}
            For m As Integer = 0 To Moves.Count - 1
                Dim Index As Integer = Files.FindIndex(Function(B) String.Equals(B.LogicalName, Moves(m)(0), StringComparison.OrdinalIgnoreCase))
                If Index < 0 AndAlso IsScript AndAlso m < 2 Then Index = m
                If Index < 0 OrElse Index > 1 Then
                    Throw New Exception("逻辑文件 '" & Moves(m)(0) & "' 不是数据库 '" & DBName & "' 的一部分。请使用 RESTORE FILELISTONLY 来列出逻辑文件名。" & vbCrLf & "RESTORE DATABASE 正在异常终止。")
                End If
                Target(Index) = NativePath(Folder, Moves(m)(1))
            Next
            For k As Integer = 0 To 1
                If Target(k) Is Nothing Then Target(k) = If(Current IsNot Nothing, Current(k), NativePath(Folder, Files(k).PhysicalName))
                If Not Directory.Exists(Path.GetDirectoryName(Target(k))) Then
                    Throw New Exception("目录查找文件 """ & Target(k) & """ 失败，出现操作系统错误 3(系统找不到指定的路径。)。" & vbCrLf & "RESTORE DATABASE 正在异常终止。")
                End If
            Next
            Using M As SqliteConnection = OpenMaster(Folder)
                For k As Integer = 0 To 1
                    Dim Other As String = DatabaseUsingFile(M, Target(k))
                    If Other <> "" AndAlso Not String.Equals(Other, DBName, StringComparison.OrdinalIgnoreCase) Then
                        Throw New Exception("文件 '" & Target(k) & "' 无法覆盖。数据库 '" & Other & "' 正在使用该文件。" & vbCrLf & "RESTORE DATABASE 正在异常终止。")
                    End If
                Next
            End Using
            If Current IsNot Nothing AndAlso InUse(Current(0)) Then
                Throw New Exception("因为数据库正在使用，所以无法获得对数据库的独占访问权。" & vbCrLf & "RESTORE DATABASE 正在异常终止。")
            End If
            Dim Temp As String = Target(0) & ".restoring"
            Try
                If IsScript Then
                    SqliteConnection.CreateFile(Temp)
                    RunScript(Temp, ReadScript(Bak), DBName)
                Else
                    File.Copy(Bak, Temp, True)
                End If
                WriteSysFiles(Temp, Files(0).LogicalName, Files(1).LogicalName, Target(0), Target(1))
                If File.Exists(Target(0)) Then File.Delete(Target(0))
                File.Move(Temp, Target(0))
            Finally
                If File.Exists(Temp) Then File.Delete(Temp)
            End Try
            If Not File.Exists(Target(1)) Then File.WriteAllBytes(Target(1), New Byte() {})
            Register(Folder, DBName, Target(0), Target(1))
        End Sub

        Private Function ReadScript(ByVal F As String) As String
            Return File.ReadAllText(F, Encoding.UTF8)
        End Function

        Private Sub AttachDB(ByVal Folder As String, ByVal Args As List(Of String))
            Dim DBName As String = Args(0)
            If CatalogFiles(Folder, DBName, 0) IsNot Nothing OrElse String.Equals(DBName, "master", StringComparison.OrdinalIgnoreCase) Then
                Throw New Exception("数据库 '" & DBName & "' 已存在。请选择其他数据库名称。")
            End If
            Dim DataFile As String = If(Args.Count > 1, NativePath(Folder, Args(1)), "")
            If DataFile = "" OrElse Not File.Exists(DataFile) Then
                Throw New Exception("设备激活错误。物理文件名 '" & If(Args.Count > 1, Args(1), "") & "' 可能有误。")
            End If
            If Not IsSqliteFile(DataFile) Then Throw New Exception("文件 '" & DataFile & "' 不是主数据库文件。")
            Using M As SqliteConnection = OpenMaster(Folder)
                Dim Other As String = DatabaseUsingFile(M, DataFile)
                If Other <> "" Then Throw New Exception("文件 '" & DataFile & "' 正在被数据库 '" & Other & "' 使用。")
            End Using
            Dim Names() As String = LogicalNames(DataFile, DBName)
            Dim LogFile As String
            If Args.Count > 2 Then
                LogFile = NativePath(Folder, Args(2))
            Else
                ' The log recorded in the data file when it is there, else a new one beside the data file.
                LogFile = Path.Combine(Path.GetDirectoryName(DataFile), Path.GetFileNameWithoutExtension(DataFile) & "_log.ldf")
                Using Cnn As SqliteConnection = OpenFile(DataFile)
                    If CLng(Query(Cnn, "Select count(*) from sqlite_master Where name='sysfiles'").Rows(0)(0)) > 0 Then
                        Dim T As DataTable = Query(Cnn, "Select filename from sysfiles Where fileid=2")
                        If T.Rows.Count > 0 AndAlso File.Exists(CStr(T.Rows(0)(0))) Then LogFile = CStr(T.Rows(0)(0))
                    End If
                End Using
            End If
            If Not File.Exists(LogFile) Then File.WriteAllBytes(LogFile, New Byte() {})
            WriteSysFiles(DataFile, Names(0), Names(1), DataFile, LogFile)
            Register(Folder, DBName, DataFile, LogFile)
        End Sub

        Private Sub DetachDB(ByVal Folder As String, ByVal DBName As String)
            Dim DBID As Integer
            Dim Files As List(Of String) = CatalogFiles(Folder, DBName, DBID)
            If Files Is Nothing Then Throw New Exception("数据库 '" & DBName & "' 不存在。请确保正确地输入了该名称。")
            If DBID <= 4 Then Throw New Exception("无法分离系统数据库 '" & DBName & "'。")
            If InUse(Files(0)) Then Throw New Exception("无法分离数据库 '" & DBName & "'，因为它当前正在使用。")
            Using M As SqliteConnection = OpenMaster(Folder)
                Run(M, "Delete from sysaltfiles Where dbid=@p1;Delete from sysdatabases Where dbid=@p1", DBID)
            End Using
        End Sub

    End Module
End Namespace

' Stand-in for the maker's framework Easy.Win (not available): Easy.Win.EasyDBConnection, the connection class
' through which every part reaches SQL Server. SQL Server can't be had here, so this class works on SQLite files
' (Mono.Data.Sqlite) laid out as a SQL Server "server folder" (see SqlServerStandIn.vb): the server named in the
' connection string is mapped to a folder by the setting EASY_SQLSERVER_DIR, "initial catalog" picks a database
' of that folder's master catalog, and the T-SQL the parts send is rewritten to SQLite (SqlServerTSql.vb).
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Easy.Win
    Public Class EasyDBConnection
        Implements IDisposable

        Private m_ConnectionString As String = ""
        Private m_Cnn As SqliteConnection
        Private m_Trans As SqliteTransaction
        Private m_CommandTimeout As Integer = 30
        Private m_Server As String = ""         ' the mapped server folder while open
        Private m_Database As String = ""       ' the database name while open
        Private m_DataFile As String = ""       ' its data file while open
        Private m_Functions As Dictionary(Of String, String())   ' the database's functions (CREATE FUNCTION)

        Public Sub New()
        End Sub

        Public Sub New(ByVal ConnectionString As String)
            m_ConnectionString = ConnectionString
        End Sub

        ' An ADO.NET SqlClient connection string (data source, initial catalog, user id/password or integrated security).
        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal Value As String)
                m_ConnectionString = Value
            End Set
        End Property

        ' Seconds a statement may take (0 = no limit, as SqlCommand).
        Public Property CommandTimeout() As Integer
            Get
                Return m_CommandTimeout
            End Get
            Set(ByVal Value As Integer)
                m_CommandTimeout = Value
            End Set
        End Property

        Public ReadOnly Property State() As ConnectionState
            Get
                If m_Cnn Is Nothing Then Return ConnectionState.Closed
                Return m_Cnn.State
            End Get
        End Property

        ' The database the connection is open on.
        Public ReadOnly Property Database() As String
            Get
                Return m_Database
            End Get
        End Property

        ' Opens the database named by ConnectionString; throws as SQL Server does when the server is not
        ' mapped or the database does not exist.
        Public Sub Open()
            If m_Cnn IsNot Nothing Then Close()
            Dim Info As SqlServerStandIn.ConnectionInfo = SqlServerStandIn.ParseConnectionString(m_ConnectionString)
            Dim Folder As String = SqlServerStandIn.ServerFolder(Info.Server)
            Dim File As String = SqlServerStandIn.DataFileOf(Folder, Info.Database)
            m_Cnn = SqlServerStandIn.OpenFile(File)
            m_Server = Folder
            m_Database = Info.Database
            m_DataFile = File
            SqlServerStandIn.NoteOpen(File, 1)
            m_Functions = Nothing
        End Sub

        ' The functions the database keeps in sysfunctions (read once, again after CREATE/DROP FUNCTION).
        Private Function Functions() As Dictionary(Of String, String())
            If m_Functions Is Nothing Then
                m_Functions = New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
                If TableExists("sysfunctions") Then
                    Using Cmd As SqliteCommand = NewSqliteCommand("Select name, params, body from sysfunctions", Nothing)
                        Using R As SqliteDataReader = Cmd.ExecuteReader()
                            While R.Read()
                                m_Functions(R.GetString(0)) = New String() {R.GetString(1), R.GetString(2)}
                            End While
                        End Using
                    End Using
                End If
            End If
            Return m_Functions
        End Function

        ' The SQLite text of a T-SQL statement on this database.
        Private Function ToSqlite(ByVal SQL As String) As String
            Dim Text As String = SqlServerTSql.ToSqlite(SQL, m_Database, Functions())
            If SQL.IndexOf("FUNCTION", StringComparison.OrdinalIgnoreCase) >= 0 Then m_Functions = Nothing
            Return Text
        End Function

        ' Closes the connection (also when it was never opened); an open transaction is rolled back.
        Public Sub Close()
            If m_Trans IsNot Nothing Then
                Try
                    m_Trans.Rollback()
                Catch
                End Try
                m_Trans = Nothing
            End If
            If m_Cnn IsNot Nothing Then
                m_Cnn.Close()
                m_Cnn.Dispose()
                m_Cnn = Nothing
                SqlServerStandIn.NoteOpen(m_DataFile, -1)
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Private Sub CheckOpen()
            If m_Cnn Is Nothing Then Throw New InvalidOperationException("ExecuteNonQuery 要求已打开且可用的连接。连接的当前状态为已关闭。")
        End Sub

        Friend ReadOnly Property SqliteConnection() As SqliteConnection
            Get
                Return m_Cnn
            End Get
        End Property

        Friend ReadOnly Property ServerFolder() As String
            Get
                Return m_Server
            End Get
        End Property

        Private Function NewSqliteCommand(ByVal Sql As String, ByVal Values() As Object) As SqliteCommand
            Dim Cmd As SqliteCommand = m_Cnn.CreateCommand()
            Cmd.CommandText = Sql
            ' SQLite's timeout is how long to wait for a locked file; 0 means no limit here, as in SqlCommand.
            Cmd.CommandTimeout = If(m_CommandTimeout <= 0, Integer.MaxValue \ 1000, m_CommandTimeout)
            If m_Trans IsNot Nothing Then Cmd.Transaction = m_Trans
            If Values IsNot Nothing Then
                For i As Integer = 0 To Values.Length - 1
                    Cmd.Parameters.Add(New SqliteParameter("@p" & (i + 1), If(Values(i), DBNull.Value)))
                Next
            End If
            Return Cmd
        End Function

        ' Runs a T-SQL statement (or batch) and returns the number of rows it changed.
        Public Function Execute(ByVal SQL As String) As Integer
            Return Execute(SQL, Nothing)
        End Function

        ' Runs SQL with values bound to @p1, @p2, ... in order.
        Public Function Execute(ByVal SQL As String, ByVal ParamArray Values() As Object) As Integer
            CheckOpen()
            Dim Admin As DataTable = Nothing
            If SqlServerStandIn.TryAdminStatement(Me, SQL, Admin) Then Return 0
            Using Cmd As SqliteCommand = NewSqliteCommand(ToSqlite(SQL), Values)
                Return Cmd.ExecuteNonQuery()
            End Using
        End Function

        ' The rows of a query (also of xp_fileexist, xp_dirtree and RESTORE FILELISTONLY).
        Public Function GetDataTable(ByVal SQL As String) As DataTable
            Return GetDataTable(SQL, Nothing)
        End Function

        Public Function GetDataTable(ByVal SQL As String, ByVal ParamArray Values() As Object) As DataTable
            CheckOpen()
            Dim Table As DataTable = Nothing
            If SqlServerStandIn.TryAdminStatement(Me, SQL, Table, Values) Then
                If Table Is Nothing Then Table = New DataTable
                Return Table
            End If
            Using Cmd As SqliteCommand = NewSqliteCommand(ToSqlite(SQL), Values)
                Using Reader As SqliteDataReader = Cmd.ExecuteReader()
                    Return ReadTable(Reader)
                End Using
            End Using
        End Function

        ' The rows of a reader. A column without a declared type (an expression such as sum(isnull(x,0))) takes
        ' the type of all its values, not of the first row only: whole and decimal numbers together are Decimal.
        Private Shared Function ReadTable(ByVal Reader As SqliteDataReader) As DataTable
            Dim Table As New DataTable
            Dim n As Integer = Reader.FieldCount
            Dim Rows As New List(Of Object())
            While Reader.Read()
                Dim V(n - 1) As Object
                Reader.GetValues(V)
                Rows.Add(V)
            End While
            For i As Integer = 0 To n - 1
                Dim T As Type = Nothing
                For Each V As Object() In Rows
                    If V(i) Is Nothing OrElse IsDBNull(V(i)) Then Continue For
                    Dim VT As Type = V(i).GetType()
                    If T Is Nothing OrElse T Is VT Then
                        T = VT
                    ElseIf IsNumber(T) AndAlso IsNumber(VT) Then
                        T = GetType(Decimal)
                    Else
                        T = GetType(Object)
                    End If
                Next
                If T Is Nothing Then
                    T = Reader.GetFieldType(i)
                    If T Is Nothing Then T = GetType(Object)
                End If
                Dim Name As String = Reader.GetName(i)
                Dim Unique As String = Name
                Dim k As Integer = 0
                While Table.Columns.Contains(Unique)
                    k += 1
                    Unique = Name & k
                End While
                Table.Columns.Add(Unique, T)
            Next
            Table.BeginLoadData()
            For Each V As Object() In Rows
                Table.LoadDataRow(V, True)
            Next
            Table.EndLoadData()
            Return Table
        End Function

        Private Shared Function IsNumber(ByVal T As Type) As Boolean
            Return T Is GetType(Long) OrElse T Is GetType(Integer) OrElse T Is GetType(Short) OrElse T Is GetType(Byte) OrElse T Is GetType(Double) OrElse T Is GetType(Single) OrElse T Is GetType(Decimal)
        End Function

        ' The first row of a query, or Nothing when there is none.
        Public Function GetSingleRow(ByVal SQL As String) As DataRow
            Return GetSingleRow(SQL, Nothing)
        End Function

        Public Function GetSingleRow(ByVal SQL As String, ByVal ParamArray Values() As Object) As DataRow
            Dim Table As DataTable = GetDataTable(SQL, Values)
            If Table.Rows.Count = 0 Then Return Nothing
            Return Table.Rows(0)
        End Function

        ' The first column of the first row of a query (DBNull for NULL), or Nothing when there is no row.
        Public Function GetSingleValue(ByVal SQL As String) As Object
            Return GetSingleValue(SQL, Nothing)
        End Function

        Public Function GetSingleValue(ByVal SQL As String, ByVal ParamArray Values() As Object) As Object
            Dim Row As DataRow = GetSingleRow(SQL, Values)
            If Row Is Nothing OrElse Row.Table.Columns.Count = 0 Then Return Nothing
            Return Row(0)
        End Function

        ' Whether the open database has a table (or view) of that name.
        Public Function TableExists(ByVal TableName As String) As Boolean
            CheckOpen()
            Using Cmd As SqliteCommand = NewSqliteCommand("Select count(*) from sqlite_master Where type in ('table','view') And name=@p1 COLLATE NOCASE", New Object() {TableName})
                Return CLng(Cmd.ExecuteScalar()) > 0
            End Using
        End Function

        Public Sub BeginTrans()
            CheckOpen()
            If m_Trans Is Nothing Then m_Trans = m_Cnn.BeginTransaction()
        End Sub

        Public Sub CommitTrans()
            If m_Trans IsNot Nothing Then
                m_Trans.Commit()
                m_Trans = Nothing
            End If
        End Sub

        Public Sub RollbackTrans()
            If m_Trans IsNot Nothing Then
                m_Trans.Rollback()
                m_Trans = Nothing
            End If
        End Sub

        Public ReadOnly Property TransBegined() As Boolean
            Get
                Return m_Trans IsNot Nothing
            End Get
        End Property

        ' For callers that run stored procedures through ADO.NET (Easy.QyWeiXin): the open database's connection, and commands
        ' and adapters over the database's stored procedures (CREATE PROCEDURE, kept in sysprocedures).
        Public ReadOnly Property Connection() As DbConnection
            Get
                Return m_Cnn
            End Get
        End Property

        ' A command with this command text (a stored procedure's name) and the connection's timeout.
        Public Function NewCommand(ByVal CommandText As String) As DbCommand
            Return New ProcedureCommand(Me) With {.CommandText = CommandText, .CommandTimeout = m_CommandTimeout}
        End Function

        ' A data adapter over that command.
        Public Function NewDataAdapter(ByVal Command As DbCommand) As DbDataAdapter
            Return New ProcedureAdapter With {.SelectCommand = Command}
        End Function

        ' Puts the stored procedure's parameters (all input) into the command, as SqlCommandBuilder.DeriveParameters does.
        Public Sub DeriveParameters(ByVal Command As DbCommand)
            Command.Parameters.Clear()
            For Each Name As String In Procedure(Command.CommandText)(0).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                Dim P As DbParameter = Command.CreateParameter()
                P.ParameterName = Name
                Command.Parameters.Add(P)
            Next
        End Sub

        ' The stored procedure's parameters and body; throws as SQL Server does when there is none of that name.
        Friend Function Procedure(ByVal Name As String) As String()
            CheckOpen()
            If Name.StartsWith("dbo.", StringComparison.OrdinalIgnoreCase) Then Name = Name.Substring(4)
            Dim Row As DataRow = Nothing
            If TableExists("sysprocedures") Then Row = GetSingleRow("Select params, body from sysprocedures Where name=@p1", Name)
            If Row Is Nothing Then Throw New Exception("找不到存储过程 '" & Name & "'。")
            Return New String() {CStr(Row(0)), CStr(Row(1))}
        End Function

        ' A stored procedure's command: runs the procedure's SELECT on the owner with the values of its parameters.
        Private Class ProcedureCommand
            Inherits DbCommand
            Private ReadOnly m_Owner As EasyDBConnection
            Private ReadOnly m_Parameters As SqliteParameterCollection = New SqliteCommand().Parameters

            Public Sub New(ByVal Owner As EasyDBConnection)
                m_Owner = Owner
            End Sub

            Public Overrides Property CommandText As String
            Public Overrides Property CommandTimeout As Integer
            Public Overrides Property CommandType As CommandType
            Public Overrides Property DesignTimeVisible As Boolean
            Public Overrides Property UpdatedRowSource As UpdateRowSource
            Protected Overrides Property DbConnection As DbConnection
            Protected Overrides Property DbTransaction As DbTransaction

            Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
                Get
                    Return m_Parameters
                End Get
            End Property

            Protected Overrides Function CreateDbParameter() As DbParameter
                Return New SqliteParameter()
            End Function

            ' The body with @p1, @p2, ... in place of the procedure's parameters.
            Private Function Run() As DataTable
                Dim P() As String = m_Owner.Procedure(CommandText)
                Dim Names() As String = P(0).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                Dim Values(Names.Length - 1) As Object
                For i As Integer = 0 To Names.Length - 1
                    Dim k As Integer = m_Parameters.IndexOf(Names(i))
                    Values(i) = If(k >= 0, m_Parameters(k).Value, DBNull.Value)
                Next
                Dim Body As New System.Text.StringBuilder
                For Each T As SqlServerTSql.Tok In SqlServerTSql.Tokenize(P(1))
                    Dim k As Integer = Array.FindIndex(Names, Function(n) String.Equals(n, T.Text, StringComparison.OrdinalIgnoreCase))
                    Body.Append(If(T.Kind = SqlServerTSql.TokKind.Word AndAlso k >= 0, "@p" & (k + 1), T.Text))
                Next
                Return m_Owner.GetDataTable(Body.ToString(), Values)
            End Function

            Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
                Return Run().CreateDataReader()
            End Function

            Public Overrides Function ExecuteNonQuery() As Integer
                Run()
                Return -1
            End Function

            Public Overrides Function ExecuteScalar() As Object
                Dim T As DataTable = Run()
                Return If(T.Rows.Count > 0 AndAlso T.Columns.Count > 0, T.Rows(0)(0), Nothing)
            End Function

            Public Overrides Sub Cancel()
            End Sub

            Public Overrides Sub Prepare()
            End Sub
        End Class

        Private Class ProcedureAdapter
            Inherits DbDataAdapter
        End Class

    End Class
End Namespace

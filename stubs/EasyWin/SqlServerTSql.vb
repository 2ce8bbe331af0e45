' Part of the SQL Server stand-in under Easy.Win.EasyDBConnection (SQL Server is not available): rewrites the
' T-SQL constructs that the parts send into SQLite, and registers SQLite functions for the ones that have no
' SQLite form. Only these constructs are handled:
'   N'..'  dbo.  master..  isnull(  getdate()  newid()  datediff(day,..)  left(/right(  len(  select [distinct] top n
'   IDENTITY(s,i) in CREATE TABLE / ALTER TABLE ADD (numbered by triggers and the table sysidentity)
'   ALTER TABLE .. DROP COLUMN of such a column, COLLATE <x>, CLUSTERED/NONCLUSTERED, ON [PRIMARY], (max)
'   SET .. / USE .. statements (ignored); text columns of CREATE TABLE compare case-insensitively, as SQL Server's
'   default collation does. [brackets] are understood by SQLite itself.
'   CREATE FUNCTION [dbo.]f(@a type, ...) RETURNS type AS [BEGIN] RETURN expr [END]: kept in the table sysfunctions
'   of the database; a call f(x, ...) is replaced by (expr) with the arguments in place of the parameters.
'   CREATE PROC[EDURE] [dbo.]p [(]@a type, ...[)] AS SELECT ...: kept in the table sysprocedures of the database;
'   EasyDBConnection's NewCommand runs it as a stored-procedure command, @a, ... taking its parameters' values.
'   charindex( is a registered function; '+' next to a string literal becomes '||'.
Imports System.Text
Imports Mono.Data.Sqlite

Namespace Easy.Win
    ''' <summary>
    ''' Turns a T-SQL batch into SQLite text. ToSqlite tokenizes the batch, splits it at top-level
    ''' semicolons, and turns CREATE FUNCTION and CREATE PROCEDURE into rows of sysfunctions and
    ''' sysprocedures. It passes every other statement through RewriteStatement, which edits tokens
    ''' in place, mostly by blanking their text, and can append extra statements such as the
    ''' sysidentity counter and the insert triggers for IDENTITY columns. The rewritten text calls
    ''' ms_left, ms_right, len, datediff, dateadd, newid and charindex, so RegisterFunctions must
    ''' have run before such a statement executes.
    ''' </summary>
    Friend Module SqlServerTSql

        Friend Enum TokKind
            Space
            Word
            Str
            Ident
            Num
            Punct
        End Enum

        Friend Class Tok
            Public Kind As TokKind
            Public Text As String
            Public Sub New(ByVal Kind As TokKind, ByVal Text As String)
                Me.Kind = Kind
                Me.Text = Text
            End Sub
            Public Function IsWord(ByVal W As String) As Boolean
                Return Kind = TokKind.Word AndAlso String.Equals(Text, W, StringComparison.OrdinalIgnoreCase)
            End Function
            Public Function IsP(ByVal P As String) As Boolean
                Return Kind = TokKind.Punct AndAlso Text = P
            End Function
            ' A name without its brackets/quotes.
            Public ReadOnly Property Name() As String
                Get
                    If Kind = TokKind.Ident Then Return Text.Substring(1, Text.Length - 2).Replace("]]", "]")
                    Return Text
                End Get
            End Property
        End Class

        Friend Function Tokenize(ByVal Sql As String) As List(Of Tok)
            Dim L As New List(Of Tok)
            Dim i As Integer = 0
            Dim n As Integer = Sql.Length
            While i < n
                Dim c As Char = Sql(i)
                Dim j As Integer = i + 1
                If Char.IsWhiteSpace(c) Then
                    While j < n AndAlso Char.IsWhiteSpace(Sql(j)) : j += 1 : End While
                    L.Add(New Tok(TokKind.Space, Sql.Substring(i, j - i)))
                ElseIf c = "-"c AndAlso j < n AndAlso Sql(j) = "-"c Then
                    While j < n AndAlso Sql(j) <> vbLf : j += 1 : End While
                    L.Add(New Tok(TokKind.Space, " "))
                ElseIf c = "/"c AndAlso j < n AndAlso Sql(j) = "*"c Then
                    Dim e As Integer = Sql.IndexOf("*/", j + 1)
                    j = If(e < 0, n, e + 2)
                    L.Add(New Tok(TokKind.Space, " "))
                ElseIf c = "'"c OrElse c = "["c OrElse c = """"c Then
                    Dim Close As Char = If(c = "["c, "]"c, c)
                    While j < n
                        If Sql(j) = Close Then
                            If j + 1 < n AndAlso Sql(j + 1) = Close Then
                                j += 2
                                Continue While
                            End If
                            j += 1
                            Exit While
                        End If
                        j += 1
                    End While
                    L.Add(New Tok(If(c = "'"c, TokKind.Str, TokKind.Ident), Sql.Substring(i, j - i)))
                ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "#"c Then
                    While j < n AndAlso (Char.IsLetterOrDigit(Sql(j)) OrElse Sql(j) = "_"c OrElse Sql(j) = "@"c OrElse Sql(j) = "#"c OrElse Sql(j) = "$"c) : j += 1 : End While
                    L.Add(New Tok(TokKind.Word, Sql.Substring(i, j - i)))
                ElseIf Char.IsDigit(c) Then
                    While j < n AndAlso (Char.IsDigit(Sql(j)) OrElse Sql(j) = "."c) : j += 1 : End While
                    L.Add(New Tok(TokKind.Num, Sql.Substring(i, j - i)))
                Else
                    L.Add(New Tok(TokKind.Punct, c.ToString()))
                End If
                i = j
            End While
            Return L
        End Function

        ' Index of the next token after i that is not space (L.Count when none).
        Private Function NextSig(ByVal L As List(Of Tok), ByVal i As Integer) As Integer
            i += 1
            While i < L.Count AndAlso (L(i).Kind = TokKind.Space OrElse L(i).Text = "") : i += 1 : End While
            Return i
        End Function

        Private Function SigAt(ByVal L As List(Of Tok), ByVal i As Integer) As Tok
            If i < L.Count Then Return L(i)
            Return New Tok(TokKind.Space, "")
        End Function

        Private Function Join(ByVal L As List(Of Tok)) As String
            Dim sb As New StringBuilder
            For Each t As Tok In L
                sb.Append(t.Text)
            Next
            Return sb.ToString()
        End Function

        ' Splits tokens into statements at ';' (outside brackets).
        Private Function SplitStatements(ByVal L As List(Of Tok)) As List(Of List(Of Tok))
            Dim R As New List(Of List(Of Tok))
            Dim Cur As New List(Of Tok)
            Dim Depth As Integer = 0
            Dim Blocks As Integer = 0
            For Each t As Tok In L
                If t.IsP("(") Then Depth += 1
                If t.IsP(")") Then Depth -= 1
                If t.IsWord("BEGIN") OrElse t.IsWord("CASE") Then Blocks += 1
                If t.IsWord("END") Then Blocks -= 1
                If t.IsP(";") AndAlso Depth <= 0 AndAlso Blocks <= 0 Then
                    R.Add(Cur)
                    Cur = New List(Of Tok)
                Else
                    Cur.Add(t)
                End If
            Next
            R.Add(Cur)
            Return R
        End Function

        ' The SQLite text for a T-SQL batch sent on database DBName.
        ' Functions: the database's functions (name -> parameters..., body), or Nothing.
        Friend Function ToSqlite(ByVal Sql As String, ByVal DBName As String, Optional ByVal Functions As Dictionary(Of String, String()) = Nothing) As String
            Dim Out As New StringBuilder
            For Each S As List(Of Tok) In SplitStatements(Tokenize(Sql))
                Dim First As Integer = NextSig(S, -1)
                If First >= S.Count Then Continue For
                ' SET and USE statements are dropped, so USE does not switch databases and options
                ' such as NOCOUNT or IDENTITY_INSERT have no effect, unlike SQL Server, where they
                ' change the session.
                If S(First).IsWord("SET") OrElse S(First).IsWord("USE") Then Continue For
                If (S(First).IsWord("CREATE") OrElse S(First).IsWord("ALTER")) AndAlso SigAt(S, NextSig(S, First)).IsWord("FUNCTION") Then
                    Out.Append(CreateFunction(S, NextSig(S, First)))
                    Continue For
                End If
                If S(First).IsWord("CREATE") AndAlso (SigAt(S, NextSig(S, First)).IsWord("PROCEDURE") OrElse SigAt(S, NextSig(S, First)).IsWord("PROC")) Then
                    Out.Append(CreateProcedure(S, NextSig(S, First)))
                    Continue For
                End If
                If S(First).IsWord("DROP") AndAlso SigAt(S, NextSig(S, First)).IsWord("FUNCTION") Then
                    Dim n As Integer = NextSig(S, NextSig(S, First))
                    If SigAt(S, n).IsWord("dbo") AndAlso SigAt(S, NextSig(S, n)).IsP(".") Then n = NextSig(S, NextSig(S, n))
                    Out.Append("DELETE FROM sysfunctions WHERE name=" & Q(SigAt(S, n).Name) & ";" & vbLf)
                    Continue For
                End If
                Dim Extra As New List(Of String)
                RewriteStatement(S, DBName, Extra, Functions)
                Dim Text As String = Join(S).Trim()
                If Text <> "" Then Out.Append(Text).Append(";" & vbLf)
                For Each E As String In Extra
                    Out.Append(E).Append(";" & vbLf)
                Next
            Next
            Return Out.ToString()
        End Function

        Friend Const FunctionTable As String = "CREATE TABLE IF NOT EXISTS sysfunctions(name varchar(128) COLLATE NOCASE PRIMARY KEY, params text, body text)"

        ' CREATE FUNCTION name(@a type, ...) RETURNS type AS [BEGIN] RETURN expr [END] -> a row of sysfunctions.
        Private Function CreateFunction(ByVal S As List(Of Tok), ByVal FunctionWord As Integer) As String
            Dim n As Integer = NextSig(S, FunctionWord)
            If SigAt(S, n).IsWord("dbo") AndAlso SigAt(S, NextSig(S, n)).IsP(".") Then n = NextSig(S, NextSig(S, n))
            Dim Name As String = SigAt(S, n).Name
            Dim Params As New List(Of String)
            Dim i As Integer = NextSig(S, n)
            Dim Depth As Integer = 0
            While i < S.Count
                If S(i).IsP("(") Then Depth += 1
                If S(i).IsP(")") Then Depth -= 1
                If Depth = 1 AndAlso S(i).Kind = TokKind.Word AndAlso S(i).Text.StartsWith("@") AndAlso (S(PrevSig(S, i)).IsP("(") OrElse S(PrevSig(S, i)).IsP(",")) Then Params.Add(S(i).Text)
                If S(i).IsWord("RETURN") Then Exit While
                i += 1
            End While
            If i >= S.Count Then Throw New Exception("CREATE FUNCTION " & Name & ": 只支持 RETURN 表达式形式的标量函数。")
            Dim Body As New List(Of Tok)
            For k As Integer = i + 1 To S.Count - 1
                Body.Add(S(k))
            Next
            ' Drop the END of BEGIN..END (and a ';' before it).
            Dim Last As Integer = PrevSig(Body, Body.Count)
            If Last >= 0 AndAlso Body(Last).IsWord("END") AndAlso Join(S.GetRange(0, i)).ToUpperInvariant().Contains("BEGIN") Then
                Body(Last).Text = ""
                Last = PrevSig(Body, Last)
                If Last >= 0 AndAlso Body(Last).IsP(";") Then Body(Last).Text = ""
            End If
            Return FunctionTable & ";" & vbLf & "INSERT OR REPLACE INTO sysfunctions(name,params,body) VALUES(" & Q(Name) & "," & Q(String.Join(",", Params)) & "," & Q(Join(Body).Trim()) & ");" & vbLf
        End Function

        ' CREATE PROCEDURE name [(]@a type, ...[)] AS SELECT ... -> a row of sysprocedures.
        Private Function CreateProcedure(ByVal S As List(Of Tok), ByVal ProcedureWord As Integer) As String
            Dim n As Integer = NextSig(S, ProcedureWord)
            If SigAt(S, n).IsWord("dbo") AndAlso SigAt(S, NextSig(S, n)).IsP(".") Then n = NextSig(S, NextSig(S, n))
            Dim Params As New List(Of String)
            Dim i As Integer = NextSig(S, n)
            While i < S.Count AndAlso Not S(i).IsWord("AS")
                If S(i).Kind = TokKind.Word AndAlso S(i).Text.StartsWith("@") AndAlso (PrevSig(S, i) = n OrElse S(PrevSig(S, i)).IsP("(") OrElse S(PrevSig(S, i)).IsP(",")) Then Params.Add(S(i).Text)
                i += 1
            End While
            If i >= S.Count Then Throw New Exception("CREATE PROCEDURE " & SigAt(S, n).Name & ": 只支持 AS SELECT 形式的存储过程。")
            Return "CREATE TABLE IF NOT EXISTS sysprocedures(name varchar(128) COLLATE NOCASE PRIMARY KEY, params text, body text);" & vbLf &
                   "INSERT OR REPLACE INTO sysprocedures(name,params,body) VALUES(" & Q(SigAt(S, n).Name) & "," & Q(String.Join(",", Params)) & "," & Q(Join(S.GetRange(i + 1, S.Count - i - 1)).Trim()) & ");" & vbLf
        End Function

        ' Replaces calls of the database's functions by their bodies.
        Private Sub ExpandFunctions(ByVal S As List(Of Tok), ByVal Functions As Dictionary(Of String, String()))
            Dim Count As Integer = 0
            Dim i As Integer = 0
            While i < S.Count
                Dim F As String() = Nothing
                Dim Open As Integer = NextSig(S, i)
                ' A bare f(...) is expanded, since dbo. was already blanked; SQL Server resolves a
                ' scalar user function only when it is called with its schema, so an unqualified
                ' call that fails there works here.
                If S(i).Kind = TokKind.Word AndAlso SigAt(S, Open).IsP("(") AndAlso Functions.TryGetValue(S(i).Text, F) AndAlso Not (PrevSig(S, i) >= 0 AndAlso S(PrevSig(S, i)).IsP(".")) Then
                    Count += 1
                    If Count > 1000 Then Throw New Exception("函数 " & S(i).Text & " 嵌套过深。")
                    Dim Depth As Integer = 0
                    Dim Close As Integer = Open
                    For Close = Open To S.Count - 1
                        If S(Close).IsP("(") Then Depth += 1
                        If S(Close).IsP(")") Then
                            Depth -= 1
                            If Depth = 0 Then Exit For
                        End If
                    Next
                    Dim Args As New List(Of List(Of Tok))
                    If NextSig(S, Open) < Close Then
                        For Each P As Integer() In Parts(S, Open + 1, Close - 1)
                            Args.Add(S.GetRange(P(0), P(1) - P(0) + 1))
                        Next
                    End If
                    Dim Params As String() = F(0).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim Expanded As New List(Of Tok)
                    Expanded.Add(New Tok(TokKind.Punct, "("))
                    For Each B As Tok In Tokenize(F(1))
                        Dim k As Integer = Array.FindIndex(Params, Function(P) String.Equals(P, B.Text, StringComparison.OrdinalIgnoreCase))
                        If B.Kind = TokKind.Word AndAlso k >= 0 Then
                            Expanded.Add(New Tok(TokKind.Punct, "("))
                            If k < Args.Count Then
                                For Each A As Tok In Args(k)
                                    Expanded.Add(New Tok(A.Kind, A.Text))
                                Next
                            Else
                                ' A missing argument becomes NULL and extra arguments are never
                                ' used, whereas SQL Server rejects a call with too few or too many
                                ' arguments.
                                Expanded.Add(New Tok(TokKind.Word, "NULL"))
                            End If
                            Expanded.Add(New Tok(TokKind.Punct, ")"))
                        Else
                            Expanded.Add(B)
                        End If
                    Next
                    Expanded.Add(New Tok(TokKind.Punct, ")"))
                    S.RemoveRange(i, Close - i + 1)
                    S.InsertRange(i, Expanded)
                    Continue While
                End If
                i += 1
            End While
        End Sub

        Private Sub RewriteStatement(ByVal S As List(Of Tok), ByVal DBName As String, ByVal Extra As List(Of String), Optional ByVal Functions As Dictionary(Of String, String()) = Nothing)
            Dim i As Integer
            ' N'..' strings, dbo. and master.. prefixes, functions.
            For i = 0 To S.Count - 1
                Dim t As Tok = S(i)
                If t.Kind = TokKind.Word AndAlso (t.Text = "N" OrElse t.Text = "n") AndAlso i + 1 < S.Count AndAlso S(i + 1).Kind = TokKind.Str Then
                    t.Text = ""
                ElseIf (t.IsWord("dbo") OrElse (t.Kind = TokKind.Ident AndAlso String.Equals(t.Name, "dbo", StringComparison.OrdinalIgnoreCase))) AndAlso SigAt(S, NextSig(S, i)).IsP(".") Then
                    Dim k As Integer = NextSig(S, i)
                    t.Text = ""
                    S(k).Text = ""
                End If
            Next
            If Functions IsNot Nothing AndAlso Functions.Count > 0 Then ExpandFunctions(S, Functions)
            ' A date written in the client's short form ('2024/5/1', '05/01/2024 00:00:00', as VB's CStr of a Date gives),
            ' which SQL Server reads as a datetime, becomes the stored form 'yyyy-MM-dd[ HH:mm:ss]' so it compares as one.
            For i = 0 To S.Count - 1
                If S(i).Kind = TokKind.Str AndAlso System.Text.RegularExpressions.Regex.IsMatch(S(i).Text, "^'\d{1,4}/\d{1,2}/\d{1,4}( \d{1,2}:\d{2}(:\d{2})?( ?[AaPp][Mm])?)?'$") Then
                    Dim d As Date
                    Dim v As String = S(i).Text.Trim("'"c)
                    If Date.TryParse(v, Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None, d) OrElse Date.TryParse(v, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then
                        S(i).Text = "'" & d.ToString(If(d.TimeOfDay = TimeSpan.Zero, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"), Globalization.CultureInfo.InvariantCulture) & "'"
                    End If
                End If
            Next
            For i = 0 To S.Count - 1
                ' Only a '+' beside a string literal becomes concatenation. col1 + col2 of two
                ' text columns stays SQLite addition and gives a number, where SQL Server
                ' concatenates them. 'a' + 1 concatenates here, while SQL Server tries to convert
                ' 'a' to a number.
                If S(i).IsP("+") AndAlso ((PrevSig(S, i) >= 0 AndAlso S(PrevSig(S, i)).Kind = TokKind.Str) OrElse SigAt(S, NextSig(S, i)).Kind = TokKind.Str) Then S(i).Text = "||"
            Next
            For i = 0 To S.Count - 1
                Dim t As Tok = S(i)
                If t.IsWord("master") AndAlso SigAt(S, NextSig(S, i)).IsP(".") Then
                    ' master..x / master.x: the catalog is in the master database.
                    Dim k As Integer = NextSig(S, i)
                    If String.Equals(DBName, "master", StringComparison.OrdinalIgnoreCase) Then
                        t.Text = ""
                        S(k).Text = ""
                        If SigAt(S, NextSig(S, k)).IsP(".") Then S(NextSig(S, k)).Text = ""
                    ElseIf SigAt(S, NextSig(S, k)).IsP(".") Then
                        S(NextSig(S, k)).Text = ""
                    End If
                End If
                If t.Kind <> TokKind.Word Then Continue For
                If t.IsWord("CLUSTERED") OrElse t.IsWord("NONCLUSTERED") Then t.Text = ""
                Dim Nx As Integer = NextSig(S, i)
                If Not SigAt(S, Nx).IsP("(") Then
                    ' Any collation name becomes NOCASE, so a case-sensitive SQL Server collation
                    ' compares case-insensitively here.
                    If t.IsWord("COLLATE") AndAlso NextSig(S, i) < S.Count Then S(NextSig(S, i)).Text = "NOCASE"
                    Continue For
                End If
                If PrevSig(S, i) >= 0 AndAlso S(PrevSig(S, i)).IsP(".") Then Continue For
                Select Case t.Text.ToLowerInvariant()
                    Case "isnull"
                        t.Text = "ifnull"
                    Case "getdate"
                        Dim c As Integer = NextSig(S, Nx)
                        If SigAt(S, c).IsP(")") Then
                            ' datetime('now','localtime') carries whole seconds only, while SQL
                            ' Server's GETDATE includes fractions of a second.
                            t.Text = "datetime('now','localtime')"
                            For k As Integer = i + 1 To c : S(k).Text = "" : Next
                        End If
                    Case "left"
                        t.Text = "ms_left"
                    Case "right"
                        t.Text = "ms_right"
                    Case "datediff", "dateadd"
                        Dim u As Integer = NextSig(S, Nx)
                        If u < S.Count AndAlso S(u).Kind = TokKind.Word Then S(u) = New Tok(TokKind.Str, "'" & S(u).Text.ToLowerInvariant() & "'")
                End Select
            Next
            ' varchar(max) / nvarchar(max) / varbinary(max)
            For i = 0 To S.Count - 1
                If S(i).IsWord("max") AndAlso PrevSig(S, i) >= 0 AndAlso S(PrevSig(S, i)).IsP("(") AndAlso SigAt(S, NextSig(S, i)).IsP(")") Then
                    Dim p As Integer = PrevSig(S, PrevSig(S, i))
                    If p >= 0 AndAlso S(p).Kind = TokKind.Word AndAlso S(p).Text.ToLowerInvariant().StartsWith("var") OrElse p >= 0 AndAlso S(p).IsWord("nvarchar") Then S(i).Text = "2147483647"
                End If
            Next
            RewriteTop(S)
            Dim First As Integer = NextSig(S, -1)
            If S(First).IsWord("CREATE") AndAlso SigAt(S, NextSig(S, First)).IsWord("TABLE") Then
                RewriteCreateTable(S, NextSig(S, First), Extra)
            ElseIf S(First).IsWord("ALTER") AndAlso SigAt(S, NextSig(S, First)).IsWord("TABLE") Then
                RewriteAlterTable(S, NextSig(S, First), Extra)
            End If
        End Sub

        Private Function PrevSig(ByVal L As List(Of Tok), ByVal i As Integer) As Integer
            i -= 1
            While i >= 0 AndAlso (L(i).Kind = TokKind.Space OrElse L(i).Text = "") : i -= 1 : End While
            Return i
        End Function

        ' select [distinct] top n ...  ->  select [distinct] ... LIMIT n (at the end of that select's level)
        Private Sub RewriteTop(ByVal S As List(Of Tok))
            Dim i As Integer = 0
            While i < S.Count
                If S(i).IsWord("select") Then
                    Dim k As Integer = NextSig(S, i)
                    If SigAt(S, k).IsWord("distinct") OrElse SigAt(S, k).IsWord("all") Then k = NextSig(S, k)
                    ' Only TOP n and TOP (n) are handled; PERCENT and WITH TIES are left as they
                    ' stand, unlike SQL Server, where they take a percentage of the rows or add
                    ' tied rows.
                    If SigAt(S, k).IsWord("top") Then
                        Dim nTok As Integer = NextSig(S, k)
                        Dim Count As String = SigAt(S, nTok).Text
                        Dim Paren As Boolean = False
                        If SigAt(S, nTok).IsP("(") Then
                            Paren = True
                            Count = SigAt(S, NextSig(S, nTok)).Text
                            S(NextSig(S, nTok)).Text = ""
                            S(NextSig(S, nTok)).Text = ""
                        End If
                        S(k).Text = ""
                        S(nTok).Text = ""
                        Dim Depth As Integer = 0
                        Dim e As Integer = nTok + 1
                        While e < S.Count
                            If S(e).IsP("(") Then Depth += 1
                            If S(e).IsP(")") Then
                                If Depth = 0 Then Exit While
                                Depth -= 1
                            End If
                            e += 1
                        End While
                        S.Insert(e, New Tok(TokKind.Space, " LIMIT " & Count & " "))
                    End If
                End If
                i += 1
            End While
        End Sub

        ' Cuts the tokens from a to b (inclusive) into comma-separated parts at depth 0.
        Private Function Parts(ByVal S As List(Of Tok), ByVal a As Integer, ByVal b As Integer) As List(Of Integer())
            Dim R As New List(Of Integer())
            Dim Depth As Integer = 0
            Dim Start As Integer = a
            For i As Integer = a To b
                If S(i).IsP("(") Then Depth += 1
                If S(i).IsP(")") Then Depth -= 1
                If S(i).IsP(",") AndAlso Depth = 0 Then
                    R.Add(New Integer() {Start, i - 1})
                    Start = i + 1
                End If
            Next
            R.Add(New Integer() {Start, b})
            Return R
        End Function

        Private ReadOnly TextTypes() As String = {"char", "varchar", "nchar", "nvarchar", "text", "ntext", "sysname", "uniqueidentifier"}

        ' Rewrites one column definition S(a..b); returns the identity (seed, increment) when it has one.
        Private Function RewriteColumn(ByVal S As List(Of Tok), ByVal a As Integer, ByVal b As Integer, ByRef Column As String) As Decimal()
            Dim c As Integer = NextSig(S, a - 1)
            If c > b Then Return Nothing
            Dim Head As String = S(c).Text.ToUpperInvariant()
            If S(c).Kind = TokKind.Word AndAlso (Head = "CONSTRAINT" OrElse Head = "PRIMARY" OrElse Head = "UNIQUE" OrElse Head = "FOREIGN" OrElse Head = "CHECK" OrElse Head = "INDEX") Then Return Nothing
            Column = S(c).Name
            Dim TypeTok As Integer = NextSig(S, c)
            Dim Identity As Decimal() = Nothing
            Dim HasCollate As Boolean = False
            For i As Integer = a To b
                If S(i).IsWord("COLLATE") Then HasCollate = True
                If S(i).IsWord("IDENTITY") Then
                    Identity = New Decimal() {1, 1}
                    S(i).Text = ""
                    Dim p As Integer = NextSig(S, i)
                    If p <= b AndAlso S(p).IsP("(") Then
                        Dim Nums As New List(Of Decimal)
                        Dim k As Integer = p
                        While k <= b
                            If S(k).Kind = TokKind.Num Then Nums.Add(Val(S(k).Text) * If(PrevSig(S, k) >= 0 AndAlso S(PrevSig(S, k)).IsP("-"), -1, 1))
                            Dim Done As Boolean = S(k).IsP(")")
                            S(k).Text = ""
                            If Done Then Exit While
                            k += 1
                        End While
                        If Nums.Count = 2 Then Identity = Nums.ToArray()
                    End If
                End If
            Next
            If Identity IsNot Nothing Then
                ' The value is filled in by a trigger after the insert, so the column may be NULL for a moment.
                For i As Integer = a To b
                    If S(i).IsWord("NOT") AndAlso SigAt(S, NextSig(S, i)).IsWord("NULL") Then
                        S(NextSig(S, i)).Text = ""
                        S(i).Text = ""
                    End If
                Next
            ElseIf TypeTok <= b AndAlso Not HasCollate AndAlso Array.IndexOf(TextTypes, S(TypeTok).Text.ToLowerInvariant()) >= 0 Then
                Dim After As Integer = TypeTok
                Dim p As Integer = NextSig(S, TypeTok)
                If p <= b AndAlso S(p).IsP("(") Then
                    After = p
                    While After <= b AndAlso Not S(After).IsP(")") : After += 1 : End While
                End If
                S(After).Text &= " COLLATE NOCASE"
            End If
            Return Identity
        End Function

        Private Function Q(ByVal s As String) As String
            Return "'" & s.Replace("'", "''") & "'"
        End Function

        Private Function TriggerName(ByVal Kind As String, ByVal Table As String, ByVal Column As String) As String
            Return "[ident_" & Kind & "_" & Table.Replace("]", "") & "_" & Column.Replace("]", "") & "]"
        End Function

        ' The statements that number an IDENTITY column: its counter in sysidentity and two insert triggers.
        Private Sub IdentityStatements(ByVal Table As String, ByVal Column As String, ByVal Identity As Decimal(), ByVal Extra As List(Of String), ByVal ExistingRows As Boolean)
            Dim T As String = "[" & Table.Replace("]", "]]") & "]"
            Dim C As String = "[" & Column.Replace("]", "]]") & "]"
            Dim Key As String = "tblname=" & Q(Table) & " And colname=" & Q(Column)
            Dim Seed As String = Identity(0).ToString(Globalization.CultureInfo.InvariantCulture)
            Dim Incr As String = Identity(1).ToString(Globalization.CultureInfo.InvariantCulture)
            Extra.Add("CREATE TABLE IF NOT EXISTS sysidentity(tblname varchar(255) COLLATE NOCASE, colname varchar(255) COLLATE NOCASE, seed numeric, incr numeric, last numeric, PRIMARY KEY(tblname, colname))")
            If ExistingRows Then
                Extra.Add("UPDATE " & T & " SET " & C & "=" & Seed & "+" & Incr & "*(SELECT count(*) FROM " & T & " x WHERE x.rowid<" & T & ".rowid)")
            End If
            Extra.Add("INSERT OR REPLACE INTO sysidentity(tblname,colname,seed,incr,last) VALUES(" & Q(Table) & "," & Q(Column) & "," & Seed & "," & Incr & ",ifnull((SELECT max(" & C & ") FROM " & T & ")," & Seed & "-" & Incr & "))")
            Extra.Add("CREATE TRIGGER " & TriggerName("ins", Table, Column) & " AFTER INSERT ON " & T & " FOR EACH ROW WHEN NEW." & C & " IS NULL BEGIN " &
                      "UPDATE sysidentity SET last=last+incr WHERE " & Key & "; " &
                      "UPDATE " & T & " SET " & C & "=(SELECT last FROM sysidentity WHERE " & Key & ") WHERE rowid=NEW.rowid; END")
            ' An insert with an explicit identity value is accepted and raises the counter to that
            ' value. SQL Server refuses such a value unless IDENTITY_INSERT is ON for the table,
            ' and that SET statement is dropped here anyway.
            Extra.Add("CREATE TRIGGER " & TriggerName("set", Table, Column) & " AFTER INSERT ON " & T & " FOR EACH ROW WHEN NEW." & C & " IS NOT NULL BEGIN " &
                      "UPDATE sysidentity SET last=max(last,NEW." & C & ") WHERE " & Key & "; END")
        End Sub

        Private Sub RewriteCreateTable(ByVal S As List(Of Tok), ByVal TableWord As Integer, ByVal Extra As List(Of String))
            Dim n As Integer = NextSig(S, TableWord)
            If SigAt(S, n).IsWord("IF") Then n = NextSig(S, NextSig(S, NextSig(S, n)))
            If n >= S.Count Then Exit Sub
            Dim Table As String = S(n).Name
            Dim Open As Integer = NextSig(S, n)
            If Not SigAt(S, Open).IsP("(") Then Exit Sub
            Dim Depth As Integer = 0
            Dim Close As Integer = Open
            For Close = Open To S.Count - 1
                If S(Close).IsP("(") Then Depth += 1
                If S(Close).IsP(")") Then
                    Depth -= 1
                    If Depth = 0 Then Exit For
                End If
            Next
            For Each P As Integer() In Parts(S, Open + 1, Close - 1)
                Dim Column As String = Nothing
                Dim Identity As Decimal() = RewriteColumn(S, P(0), P(1), Column)
                If Identity IsNot Nothing Then IdentityStatements(Table, Column, Identity, Extra, False)
            Next
            ' ON [PRIMARY] / TEXTIMAGE_ON [PRIMARY] after the column list.
            For i As Integer = Close + 1 To S.Count - 1
                S(i).Text = ""
            Next
        End Sub

        Private Sub RewriteAlterTable(ByVal S As List(Of Tok), ByVal TableWord As Integer, ByVal Extra As List(Of String))
            Dim n As Integer = NextSig(S, TableWord)
            If n >= S.Count Then Exit Sub
            Dim Table As String = S(n).Name
            Dim Act As Integer = NextSig(S, n)
            If SigAt(S, Act).IsWord("ADD") Then
                Dim c As Integer = NextSig(S, Act)
                If SigAt(S, c).IsWord("COLUMN") Then c = NextSig(S, c)
                Dim Column As String = Nothing
                Dim Identity As Decimal() = RewriteColumn(S, c, S.Count - 1, Column)
                If Identity IsNot Nothing Then IdentityStatements(Table, Column, Identity, Extra, True)
            ElseIf SigAt(S, Act).IsWord("DROP") AndAlso SigAt(S, NextSig(S, Act)).IsWord("COLUMN") Then
                Dim Column As String = SigAt(S, NextSig(S, NextSig(S, Act))).Name
                ' The column's numbering triggers go first (SQLite refuses to drop a column a trigger uses).
                Dim Drop As String = "DROP TRIGGER IF EXISTS " & TriggerName("ins", Table, Column) & "; DROP TRIGGER IF EXISTS " & TriggerName("set", Table, Column) & "; "
                S.Insert(0, New Tok(TokKind.Space, Drop))
            End If
        End Sub

        ' ---------------- SQLite functions for T-SQL functions without a SQLite form ----------------
        Private m_Registered As Boolean

        Friend Sub RegisterFunctions()
            If m_Registered Then Exit Sub
            m_Registered = True
            SqliteFunction.RegisterFunction(GetType(FnNewId))
            SqliteFunction.RegisterFunction(GetType(FnLeft))
            SqliteFunction.RegisterFunction(GetType(FnRight))
            SqliteFunction.RegisterFunction(GetType(FnLen))
            SqliteFunction.RegisterFunction(GetType(FnDateDiff))
            SqliteFunction.RegisterFunction(GetType(FnDateAdd))
            SqliteFunction.RegisterFunction(GetType(FnCharIndex2))
            SqliteFunction.RegisterFunction(GetType(FnCharIndex3))
        End Sub

        Friend Function ToDate(ByVal v As Object) As Date
            If TypeOf v Is Date Then Return CDate(v)
            If TypeOf v Is String Then
                Dim d As Date
                If Date.TryParse(CStr(v), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Return d
                Return CDate(v)
            End If
            ' SQL Server counts numbers as days since 1900-01-01.
            Return New Date(1900, 1, 1).AddDays(CDbl(v))
        End Function

        <SqliteFunction(Name:="newid", Arguments:=0, FuncType:=FunctionType.Scalar)>
        Friend Class FnNewId
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                Return Guid.NewGuid().ToString().ToUpperInvariant()
            End Function
        End Class

        <SqliteFunction(Name:="ms_left", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Friend Class FnLeft
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                If args(0) Is Nothing OrElse IsDBNull(args(0)) OrElse args(1) Is Nothing OrElse IsDBNull(args(1)) Then Return DBNull.Value
                Dim s As String = Convert.ToString(args(0), Globalization.CultureInfo.InvariantCulture)
                ' A negative length is clamped to 0, giving an empty string, while SQL Server's
                ' LEFT raises an error for it.
                Dim n As Integer = Math.Max(0, CInt(args(1)))
                Return If(n >= s.Length, s, s.Substring(0, n))
            End Function
        End Class

        <SqliteFunction(Name:="ms_right", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Friend Class FnRight
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                If args(0) Is Nothing OrElse IsDBNull(args(0)) OrElse args(1) Is Nothing OrElse IsDBNull(args(1)) Then Return DBNull.Value
                Dim s As String = Convert.ToString(args(0), Globalization.CultureInfo.InvariantCulture)
                ' As in ms_left, a negative length gives an empty string here, while SQL Server's
                ' RIGHT raises an error.
                Dim n As Integer = Math.Max(0, CInt(args(1)))
                Return If(n >= s.Length, s, s.Substring(s.Length - n))
            End Function
        End Class

        ' len(): the length without trailing spaces.
        <SqliteFunction(Name:="len", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FnLen
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
                Return CLng(Convert.ToString(args(0), Globalization.CultureInfo.InvariantCulture).TrimEnd(" "c).Length)
            End Function
        End Class

        ' datediff(unit, a, b): the number of unit boundaries crossed from a to b, as SQL Server counts them.
        <SqliteFunction(Name:="datediff", Arguments:=3, FuncType:=FunctionType.Scalar)>
        Friend Class FnDateDiff
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                If IsDBNull(args(1)) OrElse IsDBNull(args(2)) OrElse args(1) Is Nothing OrElse args(2) Is Nothing Then Return DBNull.Value
                Dim a As Date = ToDate(args(1)), b As Date = ToDate(args(2))
                Select Case CStr(args(0)).ToLowerInvariant()
                    Case "year", "yy", "yyyy" : Return CLng(b.Year - a.Year)
                    Case "quarter", "qq", "q" : Return CLng((b.Year - a.Year) * 4 + (b.Month - 1) \ 3 - (a.Month - 1) \ 3)
                    Case "month", "mm", "m" : Return CLng((b.Year - a.Year) * 12 + b.Month - a.Month)
                    Case "week", "wk", "ww" : Return CLng((b.Date.AddDays(-b.DayOfWeek) - a.Date.AddDays(-a.DayOfWeek)).TotalDays / 7)
                    Case "hour", "hh" : Return CLng(Math.Floor((b - a.Date).TotalHours) - Math.Floor((a - a.Date).TotalHours))
                    Case "minute", "mi", "n" : Return CLng((b.Ticks \ TimeSpan.TicksPerMinute) - (a.Ticks \ TimeSpan.TicksPerMinute))
                    Case "second", "ss", "s" : Return CLng((b.Ticks \ TimeSpan.TicksPerSecond) - (a.Ticks \ TimeSpan.TicksPerSecond))
                    ' A unit not listed, such as millisecond, counts days here. SQL Server counts
                    ' that unit, and raises an error for a name it does not know.
                    Case Else : Return CLng((b.Date - a.Date).TotalDays)
                End Select
            End Function
        End Class

        ' charindex(find, text[, start]): the 1-based position of find in text (case-insensitive), 0 when absent.
        Friend Function CharIndex(ByVal args() As Object) As Object
            If IsDBNull(args(0)) OrElse IsDBNull(args(1)) OrElse args(0) Is Nothing OrElse args(1) Is Nothing Then Return DBNull.Value
            Dim Start As Integer = If(args.Length > 2 AndAlso Not IsDBNull(args(2)), Math.Max(1, CInt(args(2))), 1)
            Dim Text As String = Convert.ToString(args(1), Globalization.CultureInfo.InvariantCulture)
            If Start > Text.Length Then Return 0L
            ' An empty find string gives Start here, since IndexOf finds it at once (1 for
            ' charindex('', 'abc')); SQL Server's CHARINDEX returns 0 for it.
            Return CLng(Text.IndexOf(Convert.ToString(args(0), Globalization.CultureInfo.InvariantCulture), Start - 1, StringComparison.OrdinalIgnoreCase) + 1)
        End Function

        <SqliteFunction(Name:="charindex", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Friend Class FnCharIndex2
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                Return CharIndex(args)
            End Function
        End Class

        <SqliteFunction(Name:="charindex", Arguments:=3, FuncType:=FunctionType.Scalar)>
        Friend Class FnCharIndex3
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                Return CharIndex(args)
            End Function
        End Class

        ' dateadd(unit, n, d)
        <SqliteFunction(Name:="dateadd", Arguments:=3, FuncType:=FunctionType.Scalar)>
        Friend Class FnDateAdd
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                If IsDBNull(args(1)) OrElse IsDBNull(args(2)) OrElse args(1) Is Nothing OrElse args(2) Is Nothing Then Return DBNull.Value
                ' CInt rounds a fraction to the nearest even number, while SQL Server's DATEADD
                ' truncates it. dateadd(day, 1.5, d) therefore adds two days here and one there.
                Dim n As Integer = CInt(args(1))
                Dim d As Date = ToDate(args(2))
                Select Case CStr(args(0)).ToLowerInvariant()
                    Case "year", "yy", "yyyy" : d = d.AddYears(n)
                    Case "quarter", "qq", "q" : d = d.AddMonths(3 * n)
                    Case "month", "mm", "m" : d = d.AddMonths(n)
                    Case "week", "wk", "ww" : d = d.AddDays(7 * n)
                    Case "hour", "hh" : d = d.AddHours(n)
                    Case "minute", "mi", "n" : d = d.AddMinutes(n)
                    Case "second", "ss", "s" : d = d.AddSeconds(n)
                    ' A unit not listed adds days here, where SQL Server adds that unit (for
                    ' example milliseconds) or raises an error for an unknown name.
                    Case Else : d = d.AddDays(n)
                End Select
                ' The result is text with whole seconds, so the fractions of a second that SQL
                ' Server's DATEADD keeps are lost.
                Return d.ToString("yyyy-MM-dd HH:mm:ss")
            End Function
        End Class

    End Module
End Namespace

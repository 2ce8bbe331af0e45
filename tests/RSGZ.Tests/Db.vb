Imports System.IO
Imports Easy.Win

' A database EasyRsGz of the program's own script (Data\EasyRsGz), restored into a server folder of the test's own,
' and a driver for the modal windows the jobs open.
Public Class Db
    Implements IDisposable

    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "rsgz-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Cnn As EasyDBConnection

    Public Sub New()
        Directory.CreateDirectory(Dir)
        Environment.SetEnvironmentVariable("EASY_SQLSERVER_DIR", Dir & "/srv")
        Dim Script As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(Db).Assembly.Location), "../../../通用人事工资管理系统/Data/EasyRsGz"))
        Using M As New EasyDBConnection("data source=.;initial catalog=master;integrated security=SSPI")
            M.Open()
            Dim Files As DataTable = M.GetDataTable("RESTORE FILELISTONLY FROM DISK='" & Script & "'")
            M.Execute("RESTORE DATABASE [EasyRsGz] FROM DISK='" & Script & "' WITH MOVE '" & Files.Rows(0)(0) & "' TO '" & Dir & "/EasyRsGz.mdf', MOVE '" & Files.Rows(1)(0) & "' TO '" & Dir & "/EasyRsGz.ldf'")
        End Using
        Cnn = Connect()
    End Sub

    ' A second connection, to read results back as another client would.
    Public Function Connect() As EasyDBConnection
        Dim C As New EasyDBConnection("data source=.;initial catalog=EasyRsGz;integrated security=SSPI")
        C.Open()
        Return C
    End Function

    Public Function Value(ByVal Sql As String) As Object
        Using C As EasyDBConnection = Connect()
            Return C.GetSingleValue(Sql)
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Cnn.Close()
        Environment.SetEnvironmentVariable("EASY_SQLSERVER_DIR", Nothing)
        Try
            Directory.Delete(Dir, True)
        Catch
        End Try
    End Sub

    ' Runs Job (which opens modal windows) while a timer hands each newly opened window to OnForm; message
    ' boxes are closed and their texts kept in Messages. Windows left open after 30 s are closed.
    Public Shared Function Drive(ByVal Job As Action, ByVal OnForm As Action(Of Form)) As List(Of String)
        Dim Messages As New List(Of String)
        Dim Seen As New HashSet(Of Form)
        Dim Started As Date = Now
        Dim T As New Timer With {.Interval = 150}
        AddHandler T.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                   If f.GetType().Name.Contains("MessageBox") Then
                                       ' A question is answered Yes.
                                       Messages.Add(MessageText(f))
                                       Dim Yes As Button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = DialogResult.Yes OrElse b.Text = "Yes" OrElse b.Text.StartsWith("是"))
                                       If Yes IsNot Nothing Then Yes.PerformClick() Else f.Close()
                                   ElseIf Not Seen.Contains(f) AndAlso f.Visible Then
                                       Seen.Add(f)
                                       ' Later, outside this tick, so a window it opens is driven by the next ticks.
                                       If OnForm IsNot Nothing Then f.BeginInvoke(Sub() OnForm(f))
                                   End If
                               Next
                               If (Now - Started).TotalSeconds > 30 Then
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                       f.Close()
                                   Next
                               End If
                           End Sub
        T.Start()
        Try
            Job()
        Finally
            T.Stop()
            T.Dispose()
        End Try
        Return Messages
    End Function

    ' The text of a message box window (Mono keeps it in a field of its own).
    Private Shared Function MessageText(ByVal f As Form) As String
        Dim Field = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(Field Is Nothing, "", CStr(Field.GetValue(f))) & " " & f.Text
    End Function

    Public Shared Function Find(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return CType(Parent.Controls.Find(Name, True)(0), T)
    End Function
End Class

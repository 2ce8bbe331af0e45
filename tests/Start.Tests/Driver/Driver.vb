' Test-only helper, copied beside Start.exe in a temporary program folder (so Application.StartupPath is that
' folder). "StartDriver.exe <answers> <Start.exe args...>" calls Start's ModMain.Main on this STA thread and, from
' a WinForms timer, plays the user: every message box is printed and closed; frmUpdate and frmFTPLogin take the
' next answer ("ok", "cancel", or "login=server,port,user,pwd"). "StartDriver.exe launched ..." is the program
' that Start.ini's StartFileName launches: it records its arguments in launched.txt.
Imports System.IO
Imports System.Reflection

Module Driver
    Private Answers As New Queue(Of String)
    Private Handled As New HashSet(Of Form)

    <STAThread()> Sub Main(ByVal args() As String)
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        If args(0) = "launched" Then
            File.AppendAllText(Path.Combine(here, "launched.txt"), String.Join(" ", args) & vbLf)
            Return
        End If
        For Each a As String In args(0).Split(";"c)
            If a <> "" Then Answers.Enqueue(a)
        Next
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, AddressOf Tick
        timer.Start()
        Dim startMain As MethodInfo = Assembly.LoadFrom(Path.Combine(here, "Start.exe")).GetType("Start.ModMain").GetMethod("Main")
        startMain.Invoke(Nothing, New Object() {args.Skip(1).ToArray()})
        Console.WriteLine("END")
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not f.Visible OrElse Handled.Contains(f) Then Continue For
            Select Case f.Name
                Case "frmUpdate", "frmFTPLogin"
                    Handled.Add(f)
                    Console.WriteLine(f.Name & "|" & String.Join("|", f.Controls.Cast(Of Control).Where(Function(c) TypeOf c IsNot Button AndAlso c.Name <> "" AndAlso Not c.Name.StartsWith("Label") OrElse c.Name = "Label1" AndAlso f.Name = "frmUpdate").Select(Function(c) c.Name & "=" & c.Text)))
                    Dim answer As String = If(Answers.Count > 0, Answers.Dequeue(), "cancel")
                    If answer.StartsWith("login=") Then
                        Dim v() As String = answer.Substring(6).Split(","c)
                        f.Controls("txtFtpServer").Text = v(0) : f.Controls("txtFtpPort").Text = v(1)
                        f.Controls("txtUser").Text = v(2) : f.Controls("txtPWD").Text = v(3)
                        answer = "ok"
                    End If
                    CType(f.Controls(If(answer = "ok", "btnOK", "btnCancel")), Button).PerformClick()
                Case Else
                    Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    If text IsNot Nothing Then
                        Handled.Add(f)
                        Console.WriteLine("MSG|" & f.Text & "|" & CStr(text.GetValue(f)))
                        f.DialogResult = DialogResult.OK
                    End If
            End Select
        Next
    End Sub
End Module

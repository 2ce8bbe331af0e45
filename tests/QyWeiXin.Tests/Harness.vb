Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Easy.QyWeiXin

''' <summary>The WeiXinServer stand-in on a free loopback port, with 001 pointed at it (QyWeiXinApiBase).</summary>
Public Module Harness
    Public ReadOnly Server As WeiXinServer.Server = StartServer()

    Private Function StartServer() As WeiXinServer.Server
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim Port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim s As New WeiXinServer.Server(Port)
        s.Start()
        Environment.SetEnvironmentVariable("QyWeiXinApiBase", s.BaseAddress)
        Return s
    End Function

    ''' <summary>A Util for the corp with the module's token and connection dropped, as a new process would have it.</summary>
    Public Function NewUtil(ByVal CorpID As String, ByVal Secret As String, Optional ByVal AgentID As Integer = 0) As Util
        Dim u As New Util
        u.Connection = Nothing
        u.CorpId = ""
        u.AgentID = 0
        u.CorpId = CorpID
        u.AgentID = AgentID
        u.CorpSecret = Secret
        Return u
    End Function

    ''' <summary>
    ''' Runs f; a message box it shows (MsgBox is modal) is read and closed by a timer on this thread.
    ''' Shown gets the text of the message box, or Nothing.
    ''' </summary>
    Public Function CloseMsgBox(Of T)(ByVal f As Func(Of T), ByRef Shown As String) As T
        Dim Text As String = Nothing
        Dim Tmr As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Tmr.Tick, Sub()
                                 For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                     If frm.GetType().Name.Contains("MessageBox") Then
                                         Dim fld As FieldInfo = frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                         Text = If(fld Is Nothing, frm.Text, CStr(fld.GetValue(frm)))
                                         frm.Close()
                                     End If
                                 Next
                             End Sub
        Tmr.Start()
        Try
            Return f()
        Finally
            Tmr.Stop()
            Tmr.Dispose()
            Shown = Text
        End Try
    End Function
End Module

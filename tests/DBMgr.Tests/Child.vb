Imports Easy.ClientDBMgr

' The child process of the tests whose jobs read Application.StartupPath (LogInfo.ini, installdb): it runs from a
' copy of the program folder, drives the job and prints what it saw, one line each.
Module Child
    ' Args: the scenario, then the program's own arguments.
    Sub Main(ByVal Args() As String)
        Dim Lines As New List(Of String)
        Dim ProgramArgs() As String = Args.Skip(1).ToArray()
        Select Case Args(0)
            Case "preset"
                UI.Run(Sub() ModMain.main(New String() {}),
                       UI.At(Of frmLoginMaster)(Sub(f)
                                                      Lines.Add("login " & f.TxtDBServer.Text & " " & f.TxtDBUser.Text & " " & f.TxtDBPWD.Text & " " & f.rdoCnnectType2.Checked)
                                                      f.btnOk.PerformClick()
                                                  End Sub),
                       UI.At(Of frmMain)(Sub(f)
                                               Lines.Add("main " & f.cmbDBName.Items.Count & " " & f.cmbDBName.Text & " " & f.cmbDBName.Enabled & " " & f.txtMDFFile.Text)
                                               f.btnClose.PerformClick()
                                           End Sub))
            Case "none"
                Lines.AddRange(UI.Run(Sub() ModMain.main(ProgramArgs)).Messages)
            Case "restore"
                Dim U As UI = UI.Run(Sub() ModMain.main(ProgramArgs),
                                     UI.At(Of frmDBRestore)(Sub(f)
                                                                  Lines.Add("restore " & f.txtDBName.Text & " " & f.txtDBBackFile.Text & " " & f.txtDBPath.Text)
                                                                  f.btnOK.PerformClick()
                                                              End Sub))
                Lines.AddRange(U.Messages)
        End Select
        For Each L As String In Lines
            Console.WriteLine(L)
        Next
    End Sub
End Module

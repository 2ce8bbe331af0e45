Imports System.Threading
Imports System.Windows.Forms

' Drives the windows a job opens, as a user would: every 100 ms the newest visible window is offered to the next
' step. Message boxes that no step expects are noted (Messages) and closed with OK; Answer(..) notes and answers one.
Friend Class UI
    Public Class UIStep
        Public Match As Func(Of Form, Boolean)
        Public Act As Action(Of Form)
    End Class

    ''' <summary>
    ''' Every message box Tick meets is recorded here in order, whether a step answers it or it is
    ''' closed with OK. Run quotes the list when steps are left over.
    ''' </summary>
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Steps As New Queue(Of UIStep)
    ''' <summary>
    ''' True from the moment an Act is queued until it starts to run, so a tick in between cannot
    ''' act on the same window a second time.
    ''' </summary>
    Private Busy As Boolean
    ''' <summary>
    ''' Set by Run to 40 s after the start. Once it has passed, each tick cancels and closes the
    ''' newest window instead of answering it.
    ''' </summary>
    Private Deadline As Date

    Public Shared Function At(Of T As Form)(ByVal Act As Action(Of T)) As UIStep
        ' The test is TypeOf, so a step for T also takes a window of any class derived from T.
        Return New UIStep With {.Match = Function(f) TypeOf f Is T, .Act = Sub(f) Act(DirectCast(f, T))}
    End Function

    Public Shared Function Answer(ByVal Result As DialogResult) As UIStep
        Return New UIStep With {.Match = AddressOf IsMsg, .Act = Sub(f) f.DialogResult = Result}
    End Function

    Private Shared Function IsMsg(ByVal f As Form) As Boolean
        ' The runtime type is compared by name, so no type has to be referenced here.
        Return f.GetType().Name = "MessageBoxForm"
    End Function

    Private Shared Function MsgText(ByVal f As Form) As String
        ' The private field msgbox_text is used where the form has it. Otherwise the window
        ' caption is used, so something is always recorded in Messages.
        Dim Fld = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(Fld Is Nothing, f.Text, CStr(Fld.GetValue(f)))
    End Function

    ' Runs Body on a UI thread while Steps answer its windows; the steps that are left are reported.
    Public Shared Function Run(ByVal Body As Action, ByVal ParamArray Steps() As UIStep) As UI
        Dim U As New UI
        For Each S As UIStep In Steps
            U.Steps.Enqueue(S)
        Next
        ' The 40 s deadline lies well inside the 90 s Join below, so a stuck window is cancelled
        ' and noted before Run gives up.
        U.Deadline = Now.AddSeconds(40)
        Dim Err As Exception = Nothing
        Dim T As New Thread(Sub()
                                ' A Windows.Forms timer is created on the job's own thread, so
                                ' Tick runs on that thread whenever Body pumps messages, for
                                ' example inside a modal dialog's loop.
                                Dim Tm As New Windows.Forms.Timer With {.Interval = 100}
                                AddHandler Tm.Tick, Sub() U.Tick()
                                Tm.Start()
                                Try
                                    Body()
                                Catch ex As Exception
                                    Err = ex
                                End Try
                                Tm.Stop()
                                Tm.Dispose()
                            End Sub)
        ' WinForms dialogs need a single-threaded apartment.
        T.SetApartmentState(ApartmentState.STA)
        T.Start()
        If Not T.Join(90000) Then Throw New TimeoutException("the job's windows did not close")
        If Err IsNot Nothing Then Throw New Exception("the job failed: " & Err.Message, Err)
        ' A step left in the queue means a window it expected never became the newest one.
        If U.Steps.Count > 0 Then Throw New Exception(U.Steps.Count & " step(s) not reached; messages: " & String.Join(" | ", U.Messages))
        Return U
    End Function

    Private Sub Tick()
        If Busy Then Exit Sub
        Dim Top As Form = Nothing
        For Each F As Form In Application.OpenForms
            ' OpenForms lists forms in the order they opened. The last visible form with no
            ' DialogResult set is taken, which skips windows already answered but not yet closed.
            If F.Visible AndAlso F.DialogResult = DialogResult.None Then Top = F
        Next
        If Top Is Nothing Then Exit Sub
        If Now > Deadline Then
            Messages.Add("TIMEOUT at " & Top.Name)
            Top.DialogResult = DialogResult.Cancel
            Top.Close()
            Exit Sub
        End If
        Dim S As UIStep = Nothing
        ' Only the head of the queue is tried, so steps apply strictly in order. A window that is
        ' neither expected nor a message box is left alone until a later tick.
        If Steps.Count > 0 AndAlso Steps.Peek().Match(Top) Then
            S = Steps.Dequeue()
        ElseIf IsMsg(Top) Then
            S = New UIStep With {.Act = Sub(f) f.DialogResult = DialogResult.OK}
        Else
            Exit Sub
        End If
        If IsMsg(Top) Then Messages.Add(MsgText(Top))
        Busy = True
        Dim Target As Form = Top
        Target.BeginInvoke(New MethodInvoker(Sub()
                                                 ' Busy is cleared before Act because Act may open a
                                                 ' modal window, and ticks must keep serving that
                                                 ' window while Act waits.
                                                 Busy = False
                                                 S.Act(Target)
                                             End Sub))
    End Sub
End Class

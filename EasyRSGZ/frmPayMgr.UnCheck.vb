' Reverses the approval ("un-check") of one project's payroll for the form's current year and
' month, and lets a button show or hide the employee tree. The un-check handler checks permission
' and, when the OA button is visible, the approval step. After the user confirms, it undoes this
' period's carry-over inside one transaction, clears the period's check flag, and lets event
' handlers veto the change before it commits.
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyGrid

Partial Friend Class frmPayMgr
    Inherits System.Windows.Forms.Form

    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter

    Private Sub cmdUnCheck_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        If (Not EasyUser.CheckEnabledBillCommand("Sys-PayProject-" & ProjID, "cmdUnCheck", False, Nothing, 0)) Then
            MsgBox("对不起，您没有当前工资数据的弃审权限！", MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End If
        ' The approval lookup only runs when the OA examine command is shown; any step above 0
        ' blocks the un-check.
        If (Me.cmdOAExamine.Visible = True) Then
            If (CnnMain.GetSingleValue("Select FCheckStep from t_oa_files where FFileID='Sys-PayProject-" & ProjID & "-" & Year & Month & "'") > 0) Then
                MsgBox("当前工资数据已进入审批或已终审，不能弃审！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
        End If
        If (MsgBox("确定反审核当前工资数据表？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, ApplicationTitle) = MsgBoxResult.Yes) Then
            Try
                ' The carry-over reversal only applies when the grid has a gz_less column;
                ' otherwise only the check flag is cleared.
                If (Me.EasyGrid1.Cols.IndexOf("gz_less", False) >= 0) Then
                    ' Ordering by year and month reports the earliest later period that is still
                    ' checked, which must be un-checked first.
                    Dim r0 As DataRow = CnnAccount.GetSingleRow("Select top 1 FYear,FMonth from gz_projects_pay " _
                             & "Where FProjID=" & ProjID & " And isnull(FCheck,0)=1 And (FYear>" & Year & " or " _
                             & "FYear=" & Year & " And FMonth>" & Month & ") Order by FYear,FMonth")
                    If (Not r0 Is Nothing) Then
                        MsgBox(r0("FYear") & "年" & r0("FMonth") & "月份的工资已经审核，请先将其弃审！", MsgBoxStyle.Exclamation, ApplicationTitle)
                        Exit Sub
                    End If

                    ' Both stay 0 when no later period exists, so the next-period update below is
                    ' skipped.
                    Dim nextYear As Short, nextMonth As Short
                    r0 = CnnAccount.GetSingleRow("Select top 1 FYear,FMonth from gz_projects_pay " _
                             & "Where FProjID=" & ProjID & " And (FYear>" & Year & " or " _
                             & "FYear=" & Year & " And FMonth>" & Month & ") Order by FYear,FMonth")
                    If (Not r0 Is Nothing) Then
                        nextYear = r0("FYear")
                        nextMonth = r0("FMonth")
                    End If

                    Dim dt As DataTable = CnnAccount.GetDataTable("Select FEmpID,isnull(gz_Init,0) as gz_Init,isnull(gz_Less,0) as gz_Less from gz_pay " _
                          & "Where FYear=" & Year & " And FMonth=" & Month & " And FProjID=" & ProjID)

                    CnnAccount.BeginTrans()
                    For Each r As DataRow In dt.Rows
                        ' Each employee's standard row gets this period's values back: ShouldPay
                        ' becomes old ShouldPay minus gz_Less plus gz_Init. For example, 1000 -
                        ' 200 + 50 = 850. gz_Less becomes that result minus FactPay, taking the
                        ' pre-update ShouldPay.
                        CnnAccount.Execute("Update gz_pay_standard set gz_Init=" & r("gz_Init") _
                               & ",gz_Less=isnull(gz_ShouldPay,0)-(" & r("gz_Less") & ")+(" & r("gz_Init") _
                               & ")-isnull(gz_FactPay,0),gz_ShouldPay=isnull(gz_ShouldPay,0)-(" & r("gz_Less") _
                               & ")+(" & r("gz_Init") _
                               & ") Where FProjID=" & ProjID _
                               & " And FEmpID=" & r("FEmpID"))
                        If (nextMonth > 0) Then
                            ' The next existing period's row for the same employee gets the same
                            ' adjustment, so its carried-in balance matches the reversal.
                            CnnAccount.Execute("Update gz_pay set gz_Init=" & r("gz_Init") _
                                   & ",gz_Less=isnull(gz_ShouldPay,0)-(" & r("gz_Less") & ")+(" & r("gz_Init") _
                                   & ")-isnull(gz_FactPay,0),gz_ShouldPay=isnull(gz_ShouldPay,0)-(" & r("gz_Less") _
                                   & ")+(" & r("gz_Init") _
                                   & ") Where FYear=" & nextYear & " And FMonth=" & nextMonth & " And FProjID=" & ProjID _
                                   & " And FEmpID=" & r("FEmpID"))
                        End If
                    Next
                Else
                    ' The transaction is still opened so the flag update and the event handlers
                    ' share it.
                    CnnAccount.BeginTrans()
                End If

                CnnAccount.Execute("Update gz_projects_pay set FCheck=0 Where FProjID=" & ProjID & " And FYear=" & Year & " And FMonth=" & Month)

                Dim args As New EventHandler.CheckPayDataEventArgs()
                args.Year = Year : args.Month = Month : args.ProjID = ProjID
                ' Handlers may set Cancel; a veto rolls back every update above and skips the
                ' success message.
                IEventHandler.RaiseEventOnUnCheckPayData(sender, args)
                If (Not args.Cancel) Then
                    args = Nothing
                    If (CnnAccount.TransBegined) Then CnnAccount.CommitTrans()
                Else
                    args = Nothing
                    If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
                    Exit Sub
                End If

                MsgBox("反审核成功！", MsgBoxStyle.Information, ApplicationTitle)
                SetCheckState(False)

            Catch ex As Exception
                ' Any failure, including in a handler, undoes all writes made in the open
                ' transaction.
                If (CnnAccount.TransBegined) Then CnnAccount.RollbackTrans()
                MsgBox("反审核失败！原因：" & ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            End Try
        End If
    End Sub

    Private Sub cmdShowTree_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        ' The sender's Checked state drives the tree and the splitter together; the caption names
        ' the action the next click will perform.
        sender.Checked = Not sender.Checked
        If (sender.Checked) Then
            sender.Text = "隐藏人员树"
            Me.BasicNodeTreeView1.Visible = True
            Me.Splitter1.Visible = True
        Else
            sender.Text = "显示人员树"
            Me.BasicNodeTreeView1.Visible = False
            Me.Splitter1.Visible = False
        End If
    End Sub

End Class

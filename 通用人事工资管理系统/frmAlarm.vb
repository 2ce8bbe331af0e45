''' <summary>
''' Shows a list of reminder reports with a count of matching records for each, and a detail grid
''' for the selected one. On load, each report's stored query is wrapped in a count and the row is
''' highlighted when the count is above zero. Selecting a row rebuilds the detail grid from that
''' report's definition and saved column layout. For five alarm reports, double-clicking a row
''' changes a per-report number of days kept in local settings, then recounts and reloads. The Tag
''' value "Load" marks the population phase so that row-change events are ignored until the list is
''' complete.
''' </summary>
Public Class frmAlarm
    ''' <summary>
    ''' Held only while the form is open, so that skin changes raised elsewhere re-skin this form;
    ''' it is cleared on close.
    ''' </summary>
    Private WithEvents SkinEvent As Easy.Win.EasyUser.EventHandler

    ''' <summary>
    ''' Last mouse position seen by GridItem_MouseMove, used to skip repeated events at the same
    ''' point.
    ''' </summary>
    Private old_x As Integer
    Private old_y As Integer

    Private Sub frmAlarm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Persisted as "1" or "0", the same values that Load compares against when restoring the
        ' checkbox.
        EasyUser.SaveLocalValue("AutoShowAfterStart", IIf(chkAutoShowAfterStart.Checked, "1", "0"))
        SkinEvent = Nothing

    End Sub

    Private Sub frmAlarm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        Me.SkinEvent = EasyUser.EventHandler
        Me.GridDetail.Connection = Cnn
        ' Suppresses GridItem_AfterRowColChange while rows are being added, so no detail query
        ' runs per added row.
        Me.Tag = "Load"
        ' Reports are the children of the menu group whose class is Report and code is 0101, in
        ' their FIndex order; Val turns a missing group id into 0.
        Dim sqlstr As String = "Select FReportID,FReportName,FSourceString from t_r_main Where FParentID=" + CStr(Val(Cnn.GetSingleValue("Select FID from t_menu_tvw_group Where FClass='" + "Report" + "' And FCode='" + "0101'"))) & " Order by FIndex"
        Dim dr As DataRow
        Dim dt As DataTable = Cnn.GetDataTable(sqlstr)
        Dim r As Easy.Win.EasyGrid.RowCollection.Row
        Dim reportstyle As C1.Win.C1FlexGrid.CellStyle
        ' Shared highlight style, later looked up by the name "RowStyle" in GridItem_DoubleClick.
        reportstyle = Me.GridItem.Styles.Add("RowStyle")
        reportstyle.BackColor = System.Drawing.Color.GreenYellow
        Dim iNumber As Integer
        Dim iAlarmLimitDays As Integer
        For Each dr In dt.Rows
            r = Me.GridItem.Rows.Add
            r("FReportID", True) = dr.Item("FReportID")
            Select Case dr("FReportID")
                Case "Alarm4" '合同到期
                    ' Day limit per report, read from local settings under
                    ' "<ReportID>-AlarmLimitDays", with 30 as the default.
                    iAlarmLimitDays = Val(EasyUser.ReadLocalValue(dr.Item("FReportID") & "-AlarmLimitDays", 30))
                    ' Replaces the third character of the name with the day count: name "AB7CD"
                    ' with 45 days becomes "AB45CD".
                    r("FReportName", True) = Microsoft.VisualBasic.Left(dr.Item("FReportName"), 2) + iAlarmLimitDays.ToString + Microsoft.VisualBasic.Mid(dr.Item("FReportName"), 4)
                    ' The stored query loses its last character before conditions are appended.
                    ' The count covers dates from today up to the limit, while the query kept for
                    ' the detail grid has only the upper bound, so overdue records appear in the
                    ' detail but not in the count.
                    sqlstr = "Select count(*) from (" + Microsoft.VisualBasic.Left(dr.Item("FSourceString"), Len(dr.Item("FSourceString")) - 1) + " And DATEDIFF(day,getdate(),e.FHtEndDate)>=0 And DATEDIFF(day,getdate(),e.FHtEndDate)<=" + iAlarmLimitDays.ToString + ") a"
                    iNumber = Cnn.GetSingleValue(sqlstr)
                    r("FNumber", True) = iNumber
                    r("FSourceString", True) = Microsoft.VisualBasic.Left(dr.Item("FSourceString"), Len(dr.Item("FSourceString")) - 1) + " And DATEDIFF(day,getdate(),e.FHtEndDate)<=" + iAlarmLimitDays.ToString
                Case "Alarm14" '试用到期
                    iAlarmLimitDays = Val(EasyUser.ReadLocalValue(dr.Item("FReportID") & "-AlarmLimitDays", 30))
                    r("FReportName", True) = Microsoft.VisualBasic.Left(dr.Item("FReportName"), 2) + iAlarmLimitDays.ToString + Microsoft.VisualBasic.Mid(dr.Item("FReportName"), 4)
                    sqlstr = "Select count(*) from (" + Microsoft.VisualBasic.Left(dr.Item("FSourceString"), Len(dr.Item("FSourceString")) - 1) + " And DATEDIFF(day,getDate(),c.FEndDate)>=0 And DATEDIFF(day,getDate(),c.FEndDate)<=" + iAlarmLimitDays.ToString + ") a"
                    iNumber = Cnn.GetSingleValue(sqlstr)
                    r("FNumber", True) = iNumber
                    r("FSourceString", True) = Microsoft.VisualBasic.Left(dr.Item("FSourceString"), Len(dr.Item("FSourceString")) - 1) + " And DATEDIFF(day,getdate(),c.FEndDate)<=" + iAlarmLimitDays.ToString
                Case "Alarm15"
                    iAlarmLimitDays = Val(EasyUser.ReadLocalValue(dr.Item("FReportID") & "-AlarmLimitDays", 30))
                    r("FReportName", True) = Microsoft.VisualBasic.Left(dr.Item("FReportName"), 2) + iAlarmLimitDays.ToString + Microsoft.VisualBasic.Mid(dr.Item("FReportName"), 4)
                    ' Unlike the other alarms, this count has no lower bound, so past dates are
                    ' counted too.
                    sqlstr = "Select count(*) from (" + Microsoft.VisualBasic.Left(dr.Item("FSourceString"), Len(dr.Item("FSourceString")) - 1) + " And DATEDIFF(day,getDate(),a.FPlanBackDate)<=" + iAlarmLimitDays.ToString + ") a"
                    iNumber = Cnn.GetSingleValue(sqlstr)
                    r("FNumber", True) = iNumber
                    r("FSourceString", True) = Microsoft.VisualBasic.Left(dr.Item("FSourceString"), Len(dr.Item("FSourceString")) - 1) + " And DATEDIFF(day,getdate(),a.FPlanBackDate)<=" + iAlarmLimitDays.ToString
                Case "Alarm17", "Alarm20" '外借、派遣返回到期
                    iAlarmLimitDays = Val(EasyUser.ReadLocalValue(dr.Item("FReportID") & "-AlarmLimitDays", 30))
                    r("FReportName", True) = Microsoft.VisualBasic.Left(dr.Item("FReportName"), 2) + iAlarmLimitDays.ToString + Microsoft.VisualBasic.Mid(dr.Item("FReportName"), 4)
                    sqlstr = "Select count(*) from (" + Microsoft.VisualBasic.Left(dr.Item("FSourceString"), Len(dr.Item("FSourceString")) - 1) + " And DATEDIFF(day,getDate(),a.FEndDate)>=0 And DATEDIFF(day,getDate(),a.FEndDate)<=" + iAlarmLimitDays.ToString + ") a"
                    iNumber = Cnn.GetSingleValue(sqlstr)
                    r("FNumber", True) = iNumber
                    r("FSourceString", True) = Microsoft.VisualBasic.Left(dr.Item("FSourceString"), Len(dr.Item("FSourceString")) - 1) + " And DATEDIFF(day,getdate(),a.FEndDate)<=" + iAlarmLimitDays.ToString
                Case Else
                    r("FReportName", True) = dr.Item("FReportName")
                    ' Non-alarm reports are counted as stored, and their query is kept untrimmed
                    ' for the detail grid.
                    sqlstr = "Select count(*) from (" + Microsoft.VisualBasic.Left(dr.Item("FSourceString"), Len(dr.Item("FSourceString")) - 1) + ") a"
                    iNumber = Cnn.GetSingleValue(sqlstr)
                    r("FNumber", True) = iNumber
                    r("FSourceString", True) = dr.Item("FSourceString")
            End Select
            If iNumber > 0 Then
                r.Style = reportstyle
            End If
            r = Nothing
        Next
        ' Tag is cleared before selecting the first row, so the row-change handler's guard no
        ' longer blocks it.
        Me.Tag = ""
        Me.GridItem.Row = 0
        ' Restores the checkbox saved by FormClosed; anything other than "1", including no saved
        ' value, leaves it unchecked.
        Me.chkAutoShowAfterStart.Checked = IIf(EasyUser.ReadLocalValue("AutoShowAfterStart", "0") = "1", True, False)
    End Sub

    Private Sub GridItem_AfterRowColChange(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.AfterRowColChangeEventArgs) Handles GridItem.AfterRowColChange
        ' Acts only after loading has finished and only when the row actually changes, not on a
        ' column-only move.
        If Me.Tag = "" AndAlso e.NewRow <> e.OldRow Then
            ' Builds the detail columns from the report id, then applies the layout saved under
            ' "EasyReport-<ReportID>", the same key btnGridSet_Click uses. Only then is the stored
            ' query set and retrieved with no extra condition.
            EasyBill.ContructGrid(Me.GridItem(e.NewRow, "FReportID"), Me.GridDetail, Easy.Win.EasyWhere.QueryTypeEnum.自定义查询, 0)
            EasyUser.ReadGridSetting(Me.GridDetail, "EasyReport-" & Me.GridItem(e.NewRow, "FReportID"))
            Me.GridDetail.SourceString = Me.GridItem(e.NewRow, "FSourceString")
            Me.GridDetail.Retrieve("")
        End If
    End Sub

    Private Sub btnGridSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGridSet.Click
        ' Saves the layout under the key that GridItem_AfterRowColChange reads, so the layout is
        ' restored the next time this report is selected.
        EasyUser.GridSet(Me.GridDetail, "EasyReport-" & Me.GridItem(Me.GridItem.Row, "FReportID"), True, True, True, True)

    End Sub

    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        If EasyWhere.GetWhere(Me.GridItem(Me.GridItem.Row, "FReportID"), Easy.Win.EasyWhere.QueryTypeEnum.自定义查询, Nothing, False, Nothing) Then
            ' The user's condition is appended to the current source query with a leading " And ";
            ' an empty condition reloads the query unfiltered.
            Me.GridDetail.Retrieve(IIf(EasyWhere.WhereString <> "", " And " + EasyWhere.WhereString, ""))
        End If
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        ' A row with an FID column opens a basic item editor. Otherwise a row with both FBillID
        ' and FBillType opens that bill for editing. A detail grid with neither does nothing.
        If Me.GridDetail.Row >= 0 Then
            If Me.GridDetail.Cols.IndexOf("FID", False) >= 0 Then
                EasyBase.BasicItemEdit("01", Me.GridDetail.Item(Me.GridDetail.Row, "FID"), Nothing, False)
            ElseIf Me.GridDetail.Cols.IndexOf("FBillID", False) >= 0 AndAlso Me.GridDetail.Cols.IndexOf("FBillType", False) >= 0 Then
                EasyBill.ShowBill(Me.GridDetail.Item(Me.GridDetail.Row, "FBillType"), Easy.Win.EasyBill.FormShowConstants.Edit, Easy.Win.EasyBill.OperateModeEnum.修改, Me.GridDetail.Item(Me.GridDetail.Row, "FBillID"), Nothing, Nothing, Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Yes previews, No prints directly, and Cancel does nothing; both use the report id and
        ' displayed name of the selected list row.
        Select Case MsgBox("是否进行预览？", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question)
            Case MsgBoxResult.Yes
                EasyPrint.Preview(Me.GridItem(Me.GridItem.Row, "FReportID"), Me.GridDetail, Me.GridItem(Me.GridItem.Row, "FReportName"))
            Case MsgBoxResult.No
                EasyPrint.Print(Me.GridItem(Me.GridItem.Row, "FReportID"), Me.GridDetail, Me.GridItem(Me.GridItem.Row, "FReportName"))
        End Select

    End Sub

    Private Sub GridDetail_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridDetail.DoubleClick
        ' Double-clicking a detail record behaves exactly like the Open button.
        btnOpen_Click(btnOpen, e)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Detached before closing; FormClosed also clears it.
        SkinEvent = Nothing
        Me.Close()
    End Sub

    Private Sub SkinEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles SkinEvent.SkinChanged
        EasyUser.SetSkin(Me)
    End Sub

    Private Sub GridItem_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridItem.DoubleClick
        Dim s As String
        Dim AlarmLimitDays As Integer
        Dim day As String
        Dim dr As DataRow
        Dim sqlstr As String
        Dim iNumber As Integer
        ' Only the five day-limited alarm reports react; other rows ignore double-clicks.
        Select Case Me.GridItem(Nothing, "FReportID")
            Case "Alarm4", "Alarm14", "Alarm15", "Alarm17", "Alarm20"
                ' The prompt defaults to the current saved limit, and an empty answer, such as
                ' from Cancel, changes nothing.
                s = InputBox("报警提前天数：", "设置报警提前天数", Val(EasyUser.ReadLocalValue(Me.GridItem(Nothing, "FReportID") & "-AlarmLimitDays", 30)))
                If s <> "" Then
                    ' Val parses the leading number, so "45abc" gives 45. The raw text is what
                    ' gets saved, and later reads apply Val again to recover 45.
                    AlarmLimitDays = Val(s)
                    If AlarmLimitDays > 0 Then
                        EasyUser.SaveLocalValue(Me.GridItem(Nothing, "FReportID") & "-AlarmLimitDays", s)
                        ' The report is re-read from t_r_main, with single quotes doubled, so the
                        ' name and query are rebuilt from the stored originals rather than from
                        ' the already-edited grid values.
                        dr = Cnn.GetSingleRow("Select FReportID,FReportName,FSourceString from t_r_main Where FReportID='" & Replace(Me.GridItem(Nothing, "FReportID") & "", "'", "''") & "'")
                        ' Same character substitution as at load, using the new limit.
                        Me.GridItem(Nothing, "FReportName") = Microsoft.VisualBasic.Left(dr.Item("FReportName"), 2) + AlarmLimitDays.ToString + Microsoft.VisualBasic.Mid(dr.Item("FReportName"), 4)
                        Select Case dr("FReportID")
                            Case "Alarm4" '合同到期
                                day = "DATEDIFF(day,getdate(),e.FHtEndDate)"
                                s = "人"
                            Case "Alarm14" '试用到期
                                day = "DATEDIFF(day,getdate(),c.FEndDate)"
                                s = "个"
                            Case "Alarm15"
                                day = "DATEDIFF(day,getdate(),a.FPlanBackDate)"
                                s = "个"
                            Case "Alarm17", "Alarm20" '外借、派遣返回到期
                                day = "DATEDIFF(day,getdate(),a.FEndDate)"
                                s = "人"
                        End Select
                        ' As at load, the count leaves out records already past their date (Alarm15 excepted).
                        sqlstr = "Select count(*) from (" + Microsoft.VisualBasic.Left(dr.Item("FSourceString"), Len(dr.Item("FSourceString")) - 1) + IIf(dr("FReportID") = "Alarm15", "", " And " + day + ">=0") + " And " + day + "<=" + AlarmLimitDays.ToString + ") a"
                        iNumber = Cnn.GetSingleValue(sqlstr)
                        Me.GridItem(Nothing, "FNumber") = iNumber
                        ' Unlike at load, a zero count removes the highlight, so a row can lose it
                        ' after the limit is shortened.
                        If iNumber > 0 Then
                            Me.GridItem.Rows(Me.GridItem.Row).Style = Me.GridItem.Styles("RowStyle")
                        Else
                            Me.GridItem.Rows(Me.GridItem.Row).Style = Nothing
                        End If
                        ' The detail query keeps only the upper bound, as at load, and the detail
                        ' grid is reloaded directly instead of through a row change.
                        Me.GridItem(Nothing, "FSourceString", , True) = Microsoft.VisualBasic.Left(dr.Item("FSourceString"), Len(dr.Item("FSourceString")) - 1) + " And " + day + "<=" + AlarmLimitDays.ToString
                        Me.GridDetail.SourceString = Me.GridItem(Nothing, "FSourceString")
                        Me.GridDetail.Retrieve("")
                    Else
                        MsgBox("报警提前天数必须大于零！", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "提示")
                    End If
                End If
        End Select
    End Sub


    Private Sub GridItem_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridItem.MouseMove
        Dim sToolTip As String
        Try
            ' Tooltip work runs only when the pointer has actually moved, which avoids re-showing
            ' the balloon on repeated events at one spot.
            If (e.X <> old_x) Or (e.Y <> old_y) Then
                old_x = e.X
                old_y = e.Y

                Select Case Me.GridItem(Me.GridItem.MouseRow, "FReportID")
                    Case "Alarm4", "Alarm14", "Alarm15", "Alarm17", "Alarm20"
                        sToolTip = "双击修改提醒提前天数。"
                    Case Else
                        sToolTip = ""
                End Select
                If sToolTip <> "" Then
                    ToolTip1.SetToolTip(CType(sender, Control), sToolTip)
                    ' IsBalloon is set to False and then back to True before each Show call.
                    ToolTip1.IsBalloon = False
                    ToolTip1.IsBalloon = True
                    ToolTip1.Show(sToolTip, CType(sender, System.Windows.Forms.IWin32Window), e.X, e.Y)

                Else
                    ' Rows without a day limit hide any tooltip left over from an alarm row.
                    ToolTip1.Hide(CType(sender, System.Windows.Forms.IWin32Window))
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class

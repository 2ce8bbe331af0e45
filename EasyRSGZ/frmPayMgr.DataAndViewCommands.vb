' Event handlers for the pay manager form's commands that act on the pay grid EasyGrid1 for the
' form's current ProjID, Year and Month. They delete pay rows, open modal dialogs that read,
' import or export grid data, locate an employee, and open per-employee detail reports filtered to
' the current period. Each dialog gets its context through properties set before ShowDialog and is
' disposed right after it closes. A double-click on a grid column picks one of the four detail
' reports by matching the column against names configured per project, and a successful import
' reloads the grid through the refresh command.
Option Strict Off
Option Explicit On
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyGrid
Imports Easy.Win.Input

Partial Friend Class frmPayMgr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Held as a field so the import handler can pass it as the sender when it calls the refresh
    ''' handler.
    ''' </summary>
    Friend WithEvents cmdRefresh As C1.Win.C1Command.C1Command

    Private Sub cmdDelEmployee_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        ' A Row of -1 means no row is selected, so nothing is deleted and no prompt is shown.
        If EasyGrid1.Row >= 0 AndAlso MsgBox("确定删除选中人员的工资数据？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, ApplicationTitle) = MsgBoxResult.Yes Then
            EasyGrid1.Rows.Delete()
            ' Update runs right after the delete so the removal is committed, and the status bar
            ' count is then rebuilt from the remaining rows.
            EasyGrid1.Update()
            stbCount.Text = "人数:" & EasyGrid1.Rows.Count
        End If
    End Sub

    Private Sub cmdDelEmployeeAll_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        ' There is no selection check here because every row in the grid is removed.
        If MsgBox("确定删除当前表格内的所有人员的工资数据？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, ApplicationTitle) = MsgBoxResult.Yes Then
            EasyGrid1.Rows.DeleteAll()
            EasyGrid1.Update()
            stbCount.Text = "人数:" & EasyGrid1.Rows.Count
        End If
    End Sub

    Private Sub cmdReadData0_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Dim dlg As New frmReadSumData
        ' With Option Strict Off, sender is late-bound, so the dialog title comes from the text of
        ' whichever command was clicked.
        dlg.Text = sender.Text
        dlg.ProjID = ProjID
        dlg.Year = Year
        dlg.Month = Month
        ' The data type is the numeric suffix of the command name, which starts at character 12.
        ' For cmdReadData0 that gives 0, and for cmdReadData12 Val gives 12.
        dlg.DataType = Val(Mid(sender.Name, 12))
        dlg.Grid = Me.EasyGrid1
        dlg.ShowDialog()
        dlg.Dispose()
        dlg = Nothing
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' CheckedChanged fires for both the button being checked and the one being unchecked, so
        ' only the checked one sets the Enter key direction.
        If sender.Checked = True Then EasyGrid1.KeyActionEnter = EasyGrid.KeyActionEnterEnum.CellRight
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.Checked = True Then EasyGrid1.KeyActionEnter = EasyGrid.KeyActionEnterEnum.CellDown
    End Sub

    Private Sub cmdBankText_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Dim dlg As New frmBankText
        dlg.ProjID = ProjID
        dlg.ProjName = ProjName
        dlg.Year = Year
        dlg.Month = Month
        ' The dialog receives this form itself through pForm, not just the grid.
        dlg.pForm = Me
        dlg.ShowDialog()
        dlg.Dispose()
        dlg = Nothing
    End Sub

    Private Sub C1CommandHolder1_CommandClick(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.CommandClickEventArgs)
        ' Commands are routed by a prefix of their Category. Any category starting with User opens
        ' the user-defined read dialog, keyed by the command's name.
        If Strings.Left(e.Command.Category, 4) = "User" Then
            Dim UDFForm As New frmReadUDFData
            UDFForm.CommandName = e.Command.Name
            UDFForm.Text = e.Command.Text
            UDFForm.ProjID = ProjID
            UDFForm.Year = Year
            UDFForm.Month = Month
            UDFForm.Grid = EasyGrid1
            UDFForm.ShowDialog()
            UDFForm.Dispose()
            UDFForm = Nothing
        ElseIf Strings.Left(e.Command.Category, 12) = "GridSetting:" Then
            EasyUser.ReadGridSetting(EasyGrid1, "PayInput-" & ProjID)
        End If
    End Sub

    Private Sub cmdExport_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        ' The same string, year 年 month 月份 then project name, serves as both the first and last
        ' arguments to ExportData.
        EasyPrint.ExportData(Year & "年" & Month & "月份" & ProjName, _
            "", EasyGrid1, True, True, Year & "年" & Month & "月份" & ProjName)
    End Sub

    ''' <summary>
    ''' Climbs from any node to its tree root and reads the root's StateImageKey as a number. A key
    ''' Val cannot parse yields 0.
    ''' </summary>
    Private Function GetProjID(ByVal node As TreeNode) As Integer
        Do Until node.Parent Is Nothing
            node = node.Parent
        Loop
        GetProjID = Val(node.StateImageKey)
    End Function

    Private Sub cmdEmpLocate_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        ' The picker is limited to employees whose FDisabled is 0. A result of 0 or less is
        ' treated as no selection, and nothing happens.
        Dim EmpID As Integer = EasyBase.BaseSelectSingle("t_Employee", "t_Employee.FDisabled=0", "", 0, Nothing, True, "Name:FID;Visible:False" & vbTab & "Name:FCode" & vbTab & "Name:FName" & vbTab & "Name:FName_Spell;Visible:False")
        If EmpID > 0 Then
            '先定位到相应的方案
            Dim EmpProjID As Integer = CnnAccount.GetSingleValue("Select FProjID from gz_pay Where FEmpID=" & EmpID & " And FYear=" & Year & " And FMonth=" & Month)
            ' The row is searched for in the grid as currently loaded first, so the tree selection
            ' is changed only when it is not there.
            Dim Row As Integer = EasyGrid1.FindRow(EmpID, 0, "FEmpID", False, True, True)
            If Row >= 0 Then
                EasyGrid1.ScrollToRow(Row)
            Else
                Dim node As TreeNode
                ' Only top-level nodes are checked, and the loop does not stop at a match, so the
                ' last node whose key equals the project ID is the one left selected.
                For Each node In BasicNodeTreeView1.Nodes
                    If Val(node.StateImageKey) = EmpProjID Then
                        BasicNodeTreeView1.SelectedNode = node
                    End If
                Next node
                ' The search is repeated after the tree selection changes. If the row is still
                ' absent, the user gets a not-found message.
                Row = EasyGrid1.FindRow(EmpID, 0, "FEmpID", False, True, True)
                If Row >= 0 Then
                    EasyGrid1.ScrollToRow(Row)
                Else
                    MsgBox("对不起，没有定位到指定的员工工资数据！", MsgBoxStyle.Information, "提示")
                End If
            End If
        End If
    End Sub

    Private Sub cmdViewEmpProp_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        If EasyGrid1.Rows.Count > 0 Then
            ' The employee ID is read from the grid's FEmpID column with the row argument omitted,
            ' and is passed to the employee item editor.
            EasyBase.BasicItemEdit(Employee_ItemClassID, EasyGrid1.Item(, "FEmpID"), Nothing, True)
        Else
            MsgBox("请选择员工！", MsgBoxStyle.Information, "提示")
        End If
    End Sub

    Private Sub cmdReadDefaultColumn_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Dim dlg As New frmReadDefaultColumn
        dlg.ProjID = ProjID
        dlg.ProjName = ProjName
        dlg.Grid = EasyGrid1
        dlg.stbState = stbState
        dlg.stbHelp = stbHelp
        dlg.ShowDialog()
        dlg.Dispose()
        dlg = Nothing
    End Sub

    Private Sub cmdReadHisColumn_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Dim dlg As New frmReadHisColumn
        dlg.ProjID = ProjID
        dlg.ProjName = ProjName
        dlg.Year = Year
        dlg.Month = Month
        dlg.Grid = EasyGrid1
        dlg.stbState = stbState
        dlg.stbHelp = stbHelp
        dlg.ShowDialog()
        dlg.Dispose()
        dlg = Nothing
    End Sub

    Private Sub cmdShowPiece_Detail_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        If EasyGrid1.Rows.Count > 0 Then
            ' A single-period parameter set is built for the form's month. Its start and end dates
            ' come from the period helpers, and each is copied into both InputValue and Value.
            Dim Paremters As New Easy.Win.EasyWhere.ParameterCollection
            EasyWhere.SetInitParameter("Period", Easy.Win.EasyWhere.ParameterTypeEnum.PeriodSingleDate, Paremters)
            Paremters.Item("@StartDate").InputValue = EasyWhere.GetPeriodStartDate(Year, Month)
            Paremters.Item("@EndDate").InputValue = EasyWhere.GetPeriodEndDate(Year, Month)
            Paremters.Item("@StartDate").Value = Paremters.Item("@StartDate").InputValue
            Paremters.Item("@EndDate").Value = Paremters.Item("@EndDate").InputValue
            ' Only this report also sets Descript on the date parameters. The other three detail
            ' handlers leave it unset.
            Paremters.Item("@StartDate").Descript = Paremters.Item("@StartDate").InputValue
            Paremters.Item("@EndDate").Descript = Paremters.Item("@EndDate").InputValue
            ' The report is filtered to one employee through b.FEmpID, and the second text is the
            ' readable form of that filter, built from the code and name columns.
            EasyReport.ShowReport("Piece_Detail", Easy.Win.EasyReport.FormShowConstants.Modal, Easy.Win.EasyReport.RetrieveAfterOpenEnum.Retrieve, "b.FEmpID=" & Me.EasyGrid1.Item(, "FEmpID"), "人员 等于 " & Me.EasyGrid1.Item(, "FEmpCode") & " " & Me.EasyGrid1.Item(, "FEmpName"), , , Paremters)
            Paremters = Nothing
        End If
    End Sub

    Private Sub cmdShowTime_Detail_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        If EasyGrid1.Rows.Count > 0 Then
            Dim Paremters As New Easy.Win.EasyWhere.ParameterCollection
            EasyWhere.SetInitParameter("Period", Easy.Win.EasyWhere.ParameterTypeEnum.PeriodSingleDate, Paremters)
            Paremters.Item("@StartDate").InputValue = EasyWhere.GetPeriodStartDate(Year, Month)
            Paremters.Item("@EndDate").InputValue = EasyWhere.GetPeriodEndDate(Year, Month)
            Paremters.Item("@StartDate").Value = Paremters.Item("@StartDate").InputValue
            Paremters.Item("@EndDate").Value = Paremters.Item("@EndDate").InputValue
            EasyReport.ShowReport("Time_Detail", Easy.Win.EasyReport.FormShowConstants.Modal, Easy.Win.EasyReport.RetrieveAfterOpenEnum.Retrieve, "b.FEmpID=" & Me.EasyGrid1.Item(, "FEmpID"), "人员 等于 " & Me.EasyGrid1.Item(, "FEmpCode") & " " & Me.EasyGrid1.Item(, "FEmpName"), , , Paremters)
            Paremters = Nothing
        End If
    End Sub

    Private Sub cmdShow员工奖励明细表_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        If EasyGrid1.Rows.Count > 0 Then
            Dim Paremters As New Easy.Win.EasyWhere.ParameterCollection
            EasyWhere.SetInitParameter("Period", Easy.Win.EasyWhere.ParameterTypeEnum.PeriodSingleDate, Paremters)
            Paremters.Item("@StartDate").InputValue = EasyWhere.GetPeriodStartDate(Year, Month)
            Paremters.Item("@EndDate").InputValue = EasyWhere.GetPeriodEndDate(Year, Month)
            Paremters.Item("@StartDate").Value = Paremters.Item("@StartDate").InputValue
            Paremters.Item("@EndDate").Value = Paremters.Item("@EndDate").InputValue
            ' Reward and penalty details share one report. An extra condition on a.FKind, with its
            ' own readable text, selects the reward rows here.
            EasyReport.ShowReport("员工奖惩明细表", Easy.Win.EasyReport.FormShowConstants.Modal, Easy.Win.EasyReport.RetrieveAfterOpenEnum.Retrieve, "b.FEmpID=" & Me.EasyGrid1.Item(, "FEmpID"), "人员 等于 " & Me.EasyGrid1.Item(, "FEmpCode") & " " & Me.EasyGrid1.Item(, "FEmpName"), "a.FKind='奖励'", "类型 等于 奖励", Paremters)
            Paremters = Nothing
        End If
    End Sub

    Private Sub cmdShow员工惩处明细表_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        If EasyGrid1.Rows.Count > 0 Then
            Dim Paremters As New Easy.Win.EasyWhere.ParameterCollection
            EasyWhere.SetInitParameter("Period", Easy.Win.EasyWhere.ParameterTypeEnum.PeriodSingleDate, Paremters)
            Paremters.Item("@StartDate").InputValue = EasyWhere.GetPeriodStartDate(Year, Month)
            Paremters.Item("@EndDate").InputValue = EasyWhere.GetPeriodEndDate(Year, Month)
            Paremters.Item("@StartDate").Value = Paremters.Item("@StartDate").InputValue
            Paremters.Item("@EndDate").Value = Paremters.Item("@EndDate").InputValue
            ' Same report as the reward handler, with a.FKind set to the penalty kind.
            EasyReport.ShowReport("员工奖惩明细表", Easy.Win.EasyReport.FormShowConstants.Modal, Easy.Win.EasyReport.RetrieveAfterOpenEnum.Retrieve, "b.FEmpID=" & Me.EasyGrid1.Item(, "FEmpID"), "人员 等于 " & Me.EasyGrid1.Item(, "FEmpCode") & " " & Me.EasyGrid1.Item(, "FEmpName"), "a.FKind='惩处'", "类型 等于 惩处", Paremters)
            Paremters = Nothing
        End If
    End Sub

    Private Sub EasyGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The current column's field name is compared without regard to case against configured
        ' column names stored in t_r_syspara under keys ProjID-0-Column through ProjID-3-Column.
        ' The Case values are evaluated in order, each by its own query, until one matches.
        Select Case LCase(EasyGrid1.Cols(EasyGrid1.Col).FieldName)
            Case LCase(Trim(CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & ProjID & "-0-Column'")))
                ' The handlers are called directly with Nothing for sender and e; none of the four
                ' report handlers reads either argument.
                cmdShowPiece_Detail_Click(Nothing, Nothing)
            Case LCase(Trim(CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & ProjID & "-1-Column'")))
                cmdShowTime_Detail_Click(Nothing, Nothing)
            Case LCase(Trim(CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & ProjID & "-2-Column'")))
                cmdShow员工奖励明细表_Click(Nothing, Nothing)
            Case LCase(Trim(CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & ProjID & "-3-Column'")))
                cmdShow员工惩处明细表_Click(Nothing, Nothing)
        End Select
    End Sub

    Private Sub cmdImportFromExcel_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Dim ImportForm As New frmImport
        ImportForm.ProjID = ProjID
        ImportForm.Year = Year
        ImportForm.Month = Month
        If ImportForm.ShowDialog = DialogResult.OK Then
            ' The grid reloads only when the import dialog closes with OK. A cancelled import
            ' leaves the grid unchanged.
            cmdRefresh_Click(cmdRefresh, e)
        End If
        ImportForm.Dispose()
        ImportForm = Nothing
    End Sub

    Private Sub cmdExportUDF_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Dim dlg As New frmExport
        dlg.ProjID = ProjID
        ' The export dialog gets the grid and ProjID but not the year or month.
        dlg.Grid = Me.EasyGrid1
        dlg.ShowDialog()
        dlg.Dispose()
        dlg = Nothing
    End Sub

End Class

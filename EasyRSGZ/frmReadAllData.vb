Imports Easy.Win
Imports Easy.Win.EasyFC

''' <summary>
''' Dialog that reads payroll data into Grid. Up to 17 built-in reads (0 to 16) run first, then the
''' visible commands in gz_readcommand. Each result row is matched to a grid row by FEmpID.
''' </summary>
Friend Class frmReadAllData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ProjID prefixes every settings key read here ("&lt;ProjID&gt;-&lt;n&gt;-Visible", "-Column",
    ''' "-DataStyle", "-CommandText") and selects the rows of gz_readcommand.
    ''' </summary>
    Friend ProjID As Integer

    ''' <summary>
    ''' Month 13 means the whole year. Load may move Year and Month back one month before any read
    ''' uses them.
    ''' </summary>
    Friend Year As Integer
    Friend Month As Integer
    ''' <summary>
    ''' Grid must have an FEmpID column. Every read finds rows by it and writes into the columns
    ''' named by the settings.
    ''' </summary>
    Friend Grid As EasyGrid

    Private Sub frmReadAllData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        ' Month 13 stands for the whole year. The range runs from the period start of month 1 to
        ' the period end of month 12, and Year and Month keep their values.
        If Me.Month = 13 Then
            ' Both picker values come from the period helpers rather than from calendar month
            ' boundaries, so the range follows however those helpers define a period.
            Me.DateTimePicker1.Value = EasyWhere.GetPeriodStartDate(Me.Year, 1, -1)
            Me.DateTimePicker2.Value = EasyWhere.GetPeriodEndDate(Me.Year, 12, -1)
        Else
            ' With a positive @periodday the default range moves back one month, and month 1 wraps
            ' to month 12 of the prior year. Year and Month themselves change here, so the
            ' attendance reads below filter on the shifted month, not the one passed in.
            If Val(EasyWhere.GetSysVariableValue("@periodday", True, FieldType.Number)) > 0 Then
                ' Example: with a positive @periodday, Month 5 becomes Month 4 in the same Year,
                ' and Month 1 becomes Month 12 with Year reduced by one. Val yields 0 for text
                ' that does not begin with a number, so such a setting leaves the month as passed
                ' in.
                If Me.Month > 1 Then
                    Me.Month -= 1
                Else
                    Me.Year -= 1
                    Me.Month = 12
                End If
            End If
            ' These calls run after the shift, so the default range covers the same month that the
            ' attendance reads filter on.
            Me.DateTimePicker1.Value = EasyWhere.GetPeriodStartDate(Me.Year, Me.Month, -1)
            Me.DateTimePicker2.Value = EasyWhere.GetPeriodEndDate(Me.Year, Me.Month, -1)
        End If
    End Sub

    ''' <summary>
    ''' Runs every enabled read in a fixed order on the UI thread. Each read is one query followed
    ''' by a loop that writes into Grid cell by cell, and a later read that targets the same column
    ''' replaces the earlier values for the employees it returns. The handler does not return until
    ''' every read has finished, so Grid ends up holding the combined result.
    ''' </summary>
    Private Sub btnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRead.Click
        ' Tag stays "sys" for the whole read and is set back to "" only just before Update.
        Me.Grid.Tag = "sys"
        ' ColumnName is looked up again for every built-in read, so a name from an earlier read
        ' never carries into the next one. Each read either sets it or skips on an empty name.
        Dim ColumnName As String, row As DataRow
        Dim tb As DataTable


        Dim sql As String
        Dim frmsp As frmSplash
        ' In each read j counts the result rows processed and drives the progress text, i counts
        ' the rows that found a grid row, and row2 holds the grid row index from FindRow. Every
        ' read sets i and j back to 0 before its loop.
        Dim i, j As Integer, row2 As Integer
        ' Every built-in read below follows the same pattern. The Visible key switches it on, and
        ' the "<ProjID>-<n>-Column" entry in t_r_syspara names the grid column; an empty name
        ' skips the read. A failure shows a message and the next read still runs. Employees absent
        ' from a result keep whatever their cell already held; nothing is cleared.
        If EasyUser.ReadPublicValue(Me.ProjID & "-0-Visible", "1") = "1" Then
            ' The key is built from ProjID and the read number, so ProjID 7 looks up '7-0-Column'.
            ' If the lookup gives Nothing, the VB = comparison below treats Nothing as equal to
            ' "", so the read is skipped just as it is for an empty name.
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-0-Column'")
            If ColumnName <> "" Then
                ' Piece-rate and hourly reads use the picked date range, not Year and Month. They
                ' count only bills with FCheck1=1 and sum them per employee.
                sql = "Select b.FEmpID,sum(b.FMoney) as FValue " & _
                        "from Bill_EmpPieceDayReport_Base a inner join Bill_EmpPieceDayReport_Detail b on a.FBillID=b.FBillID " & _
                        "Where a.FDate between '" & Format(Me.DateTimePicker1.Value, "yyyy-MM-dd") & "' And '" & Format(Me.DateTimePicker2.Value, "yyyy-MM-dd") & "' And a.FCheck1=1 Group by b.FEmpID"
                ' A new splash is shown before the query runs, so its message is visible while the
                ' database works. Refresh is needed after every label change because the handler
                ' keeps the UI thread busy, and the splash would otherwise not repaint until the
                ' handler returns.
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在读入计件工资数据，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    ' Any exception from the query or from writing cells jumps to the Catch below.
                    ' Cells written before the failure keep their new values; nothing is rolled
                    ' back.
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        ' A negative result means the employee is not in the grid. That row is
                        ' skipped but still counted in the progress text.
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            ' The query groups by FEmpID, so each employee appears at most once
                            ' here and receives the money summed over the whole picked range.
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        ' Example: with 40 result rows the label counts from 1/40 up to 40/40, and
                        ' that count includes rows whose employee was not found in the grid.
                        frmsp.Label1.Text = "正在读入第" & j & "/" & tb.Rows.Count & "位员工的计件工资数据，请稍等..."
                        frmsp.Refresh()
                    Next
                    ' The table is disposed and the splash closed on the success path, while the
                    ' Catch closes the splash itself. Either way no splash stays open when the
                    ' next read starts.
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    ' MsgBox is modal, so the remaining reads wait until the message is dismissed
                    ' and then go on with the next Visible check.
                    MsgBox("读取工资数据失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        ' Read 1 follows read 0 but uses the hourly bill tables, with the same picker range and
        ' the same FCheck1=1 filter. It writes into the column named by '<ProjID>-1-Column'.
        If EasyUser.ReadPublicValue(Me.ProjID & "-1-Visible", "1") = "1" Then
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-1-Column'")
            If ColumnName <> "" Then
                sql = "Select b.FEmpID,sum(b.FMoney) as FValue " & _
                        "from Bill_EmpTimeDayReport_Base a inner join Bill_EmpTimeDayReport_Detail b on a.FBillID=b.FBillID " & _
                        "Where a.FDate between '" & Format(Me.DateTimePicker1.Value, "yyyy-MM-dd") & "' And '" & Format(Me.DateTimePicker2.Value, "yyyy-MM-dd") & "' And a.FCheck1=1 Group by b.FEmpID"
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在读入计时工资数据，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        frmsp.Label1.Text = "正在读入第" & j & "/" & tb.Rows.Count & "位员工的计时工资数据，请稍等..."
                        frmsp.Refresh()
                    Next
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    MsgBox("读取工资数据失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        ' The isnull wrapper makes a group whose FMoney values are all NULL sum to 0. Reads 0 and
        ' 1 use a plain sum, which gives NULL in that case. When values are present, both forms
        ' give the same total.
        If EasyUser.ReadPublicValue(Me.ProjID & "-2-Visible", "1") = "1" Then
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-2-Column'")
            If ColumnName <> "" Then
                ' Rewards and penalties come from the same bill tables and differ only in FKind:
                ' '奖励' here and '惩处' in the next read.
                sql = "Select b.FEmpID,sum(isnull(b.FMoney,0)) as FValue " & _
                        "from Bill_EmpRewardsAndPunishment_Base a inner join Bill_EmpRewardsAndPunishment_Detail b on a.FBillID=b.FBillID " & _
                        "Where a.FDate between '" & Format(Me.DateTimePicker1.Value, "yyyy-MM-dd") & "' And '" & Format(Me.DateTimePicker2.Value, "yyyy-MM-dd") & "' And a.FCheck1=1 And a.FKind='奖励' Group by b.FEmpID"
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在读入奖励数据，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        frmsp.Label1.Text = "正在读入第" & j & "/" & tb.Rows.Count & "位员工的奖励数据，请稍等..."
                        frmsp.Refresh()
                    Next
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    MsgBox("读取工资数据失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        ' Read 3 mirrors read 2. The sums are written as stored, because this code does not change
        ' their sign, so the sign a penalty has in the grid is the sign it has in the bill data.
        If EasyUser.ReadPublicValue(Me.ProjID & "-3-Visible", "1") = "1" Then
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-3-Column'")
            If ColumnName <> "" Then
                sql = "Select b.FEmpID,sum(isnull(b.FMoney,0)) as FValue " & _
                        "from Bill_EmpRewardsAndPunishment_Base a inner join Bill_EmpRewardsAndPunishment_Detail b on a.FBillID=b.FBillID " & _
                        "Where a.FDate between '" & Format(Me.DateTimePicker1.Value, "yyyy-MM-dd") & "' And '" & Format(Me.DateTimePicker2.Value, "yyyy-MM-dd") & "' And a.FCheck1=1 And a.FKind='惩处' Group by b.FEmpID"
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在读入惩处数据，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        frmsp.Label1.Text = "正在读入第" & j & "/" & tb.Rows.Count & "位员工的惩处数据，请稍等..."
                        frmsp.Refresh()
                    Next
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    MsgBox("读取工资数据失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        ' Read 4 is the first attendance read. The join links the month header to the total rows
        ' only by FYear and FMonth, with no aggregation. If an employee has several total rows for
        ' the month, each one is written in turn and the last one processed stays in the cell.
        If EasyUser.ReadPublicValue(Me.ProjID & "-4-Visible", "1") = "1" Then
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-4-Column'")
            ' When Load was given Month 13, Month is still 13 here, so the filter asks for rows
            ' with FMonth=13.
            If ColumnName <> "" Then
                ' From here on the attendance reads filter by Year and Month, not by the pickers.
                ' They return rows only when the chk_Emp_Work_Month row for that month has
                ' FCheck=1.
                sql = "Select b.FEmpID,b.FWorkDays as FValue " & _
                    "from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth " & _
                    "Where a.FYear=" & Me.Year & " And a.FMonth=" & Me.Month & " And a.FCheck=1"
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在读入出勤数据，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        frmsp.Label1.Text = "正在读入第" & j & "/" & tb.Rows.Count & "位员工的出勤数据，请稍等..."
                        frmsp.Refresh()
                    Next
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    MsgBox("读取出勤数据失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        ' Reads 5, 6 and 7 are the three overtime reads, and each has its own DataStyle key, so
        ' one column can carry hours while another carries days. Example: an FOverMinutes1 of 150
        ' with DataStyle "0" gives 1.00*150/60 = 2.5.
        If EasyUser.ReadPublicValue(Me.ProjID & "-5-Visible", "1") = "1" Then
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-5-Column'")
            If ColumnName <> "" Then
                ' A DataStyle of "0" gives hours, and it is also the result when the key is unset
                ' because the default is 0. Multiplying by 1.00 keeps the division from
                ' truncating, so 90 minutes gives 1.5 instead of 1. Any other DataStyle reads the
                ' day count.
                sql = "Select b.FEmpID," & IIf(EasyUser.ReadPublicValue(Me.ProjID & "-5-DataStyle", 0) = "0", "1.00*b.FOverMinutes1/60", "b.FOverDays1") & " as FValue " & _
                    "from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth " & _
                    "Where a.FYear=" & Me.Year & " And a.FMonth=" & Me.Month & " And a.FCheck=1"
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在读入工作日加班数据，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        frmsp.Label1.Text = "正在读入第" & j & "/" & tb.Rows.Count & "位员工的工作日加班数据，请稍等..."
                        frmsp.Refresh()
                    Next
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    MsgBox("读取工作日加班数据失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        ' Read 6 uses the second overtime pair, FOverMinutes2 and FOverDays2, and
        ' '<ProjID>-6-DataStyle' switches between them in the same way read 5 switches its own
        ' pair.
        If EasyUser.ReadPublicValue(Me.ProjID & "-6-Visible", "1") = "1" Then
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-6-Column'")
            If ColumnName <> "" Then
                ' IIf evaluates both of its branches. Both are plain strings here, so nothing runs
                ' as a side effect, and the choice is fixed once when the SQL text is built.
                sql = "Select b.FEmpID," & IIf(EasyUser.ReadPublicValue(Me.ProjID & "-6-DataStyle", 0) = "0", "1.00*b.FOverMinutes2/60", "b.FOverDays2") & " as FValue " & _
                    "from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth " & _
                    "Where a.FYear=" & Me.Year & " And a.FMonth=" & Me.Month & " And a.FCheck=1"
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在读入休息日加班数据，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        frmsp.Label1.Text = "正在读入第" & j & "/" & tb.Rows.Count & "位员工的休息日加班数据，请稍等..."
                        frmsp.Refresh()
                    Next
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    MsgBox("读取休息日加班数据失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        ' Read 7 uses the third overtime pair under its own DataStyle key. Apart from the field
        ' names and the messages, it matches reads 5 and 6.
        If EasyUser.ReadPublicValue(Me.ProjID & "-7-Visible", "1") = "1" Then
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-7-Column'")
            If ColumnName <> "" Then
                sql = "Select b.FEmpID," & IIf(EasyUser.ReadPublicValue(Me.ProjID & "-7-DataStyle", 0) = "0", "1.00*b.FOverMinutes3/60", "b.FOverDays3") & " as FValue " & _
                    "from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth " & _
                    "Where a.FYear=" & Me.Year & " And a.FMonth=" & Me.Month & " And a.FCheck=1"
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在读入节假日加班数据，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        frmsp.Label1.Text = "正在读入第" & j & "/" & tb.Rows.Count & "位员工的节假日加班数据，请稍等..."
                        frmsp.Refresh()
                    Next
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    MsgBox("读取节假日加班数据失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        ' Reads 8 to 12 copy the day counts FLeaveDays1 to FLeaveDays5 straight into the grid,
        ' with no unit conversion and no DataStyle switch.
        If EasyUser.ReadPublicValue(Me.ProjID & "-8-Visible", "1") = "1" Then
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-8-Column'")
            If ColumnName <> "" Then
                sql = "Select b.FEmpID,b.FLeaveDays1 as FValue " & _
                    "from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth " & _
                    "Where a.FYear=" & Me.Year & " And a.FMonth=" & Me.Month & " And a.FCheck=1"
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在读入病假天数，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        frmsp.Label1.Text = "正在读入第" & j & "/" & tb.Rows.Count & "位员工的病假天数，请稍等..."
                        frmsp.Refresh()
                    Next
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    MsgBox("读取病假天数失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        If EasyUser.ReadPublicValue(Me.ProjID & "-9-Visible", "1") = "1" Then
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-9-Column'")
            If ColumnName <> "" Then
                sql = "Select b.FEmpID,b.FLeaveDays2 as FValue " & _
                    "from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth " & _
                    "Where a.FYear=" & Me.Year & " And a.FMonth=" & Me.Month & " And a.FCheck=1"
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在读入事假天数，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        frmsp.Label1.Text = "正在读入第" & j & "/" & tb.Rows.Count & "位员工的事假天数，请稍等..."
                        frmsp.Refresh()
                    Next
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    MsgBox("读取事假天数失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        If EasyUser.ReadPublicValue(Me.ProjID & "-10-Visible", "1") = "1" Then
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-10-Column'")
            If ColumnName <> "" Then
                sql = "Select b.FEmpID,b.FLeaveDays3 as FValue " & _
                    "from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth " & _
                    "Where a.FYear=" & Me.Year & " And a.FMonth=" & Me.Month & " And a.FCheck=1"
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在读入年休假天数，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        frmsp.Label1.Text = "正在读入第" & j & "/" & tb.Rows.Count & "位员工的年休假天数，请稍等..."
                        frmsp.Refresh()
                    Next
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    MsgBox("读取年休假天数失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        ' Read 11 is the first read whose wording comes from the settings. If
        ' '<ProjID>-11-CommandText' is not set, ReadPublicValue returns the default caption passed
        ' to it.
        If EasyUser.ReadPublicValue(Me.ProjID & "-11-Visible", "1") = "1" Then
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-11-Column'")
            If ColumnName <> "" Then
                ' strCaption is declared inside this If block, so its scope ends with the block,
                ' and read 12 declares its own.
                Dim strCaption As String
                ' The caption from CommandText is reused in the progress text and in the error
                ' message, so a renamed command shows its own name in both.
                strCaption = EasyUser.ReadPublicValue(Me.ProjID & "-11-CommandText", "读入特殊假天数")
                sql = "Select b.FEmpID,b.FLeaveDays4 as FValue " & _
                    "from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth " & _
                    "Where a.FYear=" & Me.Year & " And a.FMonth=" & Me.Month & " And a.FCheck=1"
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在" & strCaption & "，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        ' In this format the caption leads and the running count comes near the
                        ' end, for example 3/40, rather than sitting inside a fixed sentence.
                        frmsp.Label1.Text = "正在" & strCaption & "，请稍等" & j & "/" & tb.Rows.Count & "..."
                        frmsp.Refresh()
                    Next
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    MsgBox(strCaption & "失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        ' Commands 12 to 16 default to Nothing rather than "1", so they run only when their
        ' Visible key has been set to "1". Commands 0 to 11 run unless switched off.
        If EasyUser.ReadPublicValue(Me.ProjID & "-12-Visible", Nothing) = "1" Then
            ' Read 12 takes FLeaveDays5 and has its own CommandText key and default caption, so
            ' reads 11 and 12 can be renamed separately.
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-12-Column'")
            If ColumnName <> "" Then
                Dim strCaption As String
                strCaption = EasyUser.ReadPublicValue(Me.ProjID & "-12-CommandText", "读入其它假天数")
                sql = "Select b.FEmpID,b.FLeaveDays5 as FValue " & _
                    "from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth " & _
                    "Where a.FYear=" & Me.Year & " And a.FMonth=" & Me.Month & " And a.FCheck=1"
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在" & strCaption & "，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        frmsp.Label1.Text = "正在" & strCaption & "，请稍等" & j & "/" & tb.Rows.Count & "..."
                        frmsp.Refresh()
                    Next
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    MsgBox(strCaption & "失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        ' Reads 13 to 16 copy late days, early-leave days, absent days and FOffDays. Like read 12,
        ' they stay off unless their Visible key is exactly "1".
        If EasyUser.ReadPublicValue(Me.ProjID & "-13-Visible", Nothing) = "1" Then
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-13-Column'")
            ' Not ColumnName = "" parses as Not (ColumnName = "") because comparison binds tighter
            ' than Not in VB. This test therefore behaves like the <> test used in reads 0 to 12.
            If Not ColumnName = "" Then
                sql = "Select b.FEmpID,b.FOnWorkLateDays as FValue " & _
                    "from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth " & _
                    "Where a.FYear=" & Me.Year & " And a.FMonth=" & Me.Month & " And a.FCheck=1"
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在读入迟到数据，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        frmsp.Label1.Text = "正在读入第" & j & "/" & tb.Rows.Count & "位员工的迟到数据，请稍等..."
                        frmsp.Refresh()
                    Next
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    MsgBox("读入迟到数据失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        ' Read 14 reads FOffWorkEarlyDays with the same month filter as read 13 and the same loop
        ' that overwrites cells by FEmpID.
        If EasyUser.ReadPublicValue(Me.ProjID & "-14-Visible", Nothing) = "1" Then
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-14-Column'")
            If Not ColumnName = "" Then
                sql = "Select b.FEmpID,b.FOffWorkEarlyDays as FValue " & _
                    "from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth " & _
                    "Where a.FYear=" & Me.Year & " And a.FMonth=" & Me.Month & " And a.FCheck=1"
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在读入早退数据，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        frmsp.Label1.Text = "正在读入第" & j & "/" & tb.Rows.Count & "位员工的早退数据，请稍等..."
                        frmsp.Refresh()
                    Next
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    MsgBox("读入早退数据失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        ' Read 15 reads FAbsentDays under the same rules as reads 13 and 14.
        If EasyUser.ReadPublicValue(Me.ProjID & "-15-Visible", Nothing) = "1" Then
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-15-Column'")
            If Not ColumnName = "" Then
                sql = "Select b.FEmpID,b.FAbsentDays as FValue " & _
                    "from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth " & _
                    "Where a.FYear=" & Me.Year & " And a.FMonth=" & Me.Month & " And a.FCheck=1"
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在读入旷工数据，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        frmsp.Label1.Text = "正在读入第" & j & "/" & tb.Rows.Count & "位员工的旷工数据，请稍等..."
                        frmsp.Refresh()
                    Next
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    MsgBox("读入旷工数据失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        ' Read 16 reads FOffDays and is the last built-in read. The custom commands below may
        ' still overwrite any column that it or an earlier read filled.
        If EasyUser.ReadPublicValue(Me.ProjID & "-16-Visible", Nothing) = "1" Then
            ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & Me.ProjID & "-16-Column'")
            If Not ColumnName = "" Then
                sql = "Select b.FEmpID,b.FOffDays as FValue " & _
                    "from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth " & _
                    "Where a.FYear=" & Me.Year & " And a.FMonth=" & Me.Month & " And a.FCheck=1"
                frmsp = New frmSplash
                frmsp.Label1.Text = "正在读入出差数据，请稍等..."
                frmsp.Show()
                frmsp.Refresh()
                Try
                    tb = CnnMain.GetDataTable(sql)
                    i = 0
                    j = 0
                    For Each row In tb.Rows
                        j += 1
                        row2 = Me.Grid.FindRow(row("FEmpID"), 0, "FEmpID", False, True, True)
                        If row2 >= 0 Then
                            Me.Grid.Item(row2, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = row("FValue")
                            i += 1
                        End If
                        frmsp.Label1.Text = "正在读入第" & j & "/" & tb.Rows.Count & "位员工的出差数据，请稍等..."
                        frmsp.Refresh()
                    Next
                    tb.Dispose()
                    tb = Nothing
                    frmsp.Close()
                    frmsp = Nothing
                Catch ee As Exception
                    MsgBox("读入出差数据失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                    frmsp.Close()
                    frmsp = Nothing
                End Try
            End If
        End If
        ' tbRead holds the command rows and dr0 the current command. i2 is the per-command
        ' progress counter and plays the role that j plays in the built-in reads.
        Dim tbRead As DataTable, dr0 As DataRow
        Dim i2 As Integer
        ' Only visible commands that name a target column run, in FIndex order. They run after the
        ' built-in reads, so a command that targets the same column as a built-in read overwrites
        ' it.
        tbRead = CnnMain.GetDataTable("Select * from gz_readcommand Where FProjID=" & Me.ProjID & " And FVisible=1 And FTagColumnName<>'' order by FIndex")
        ' Each command row supplies its SQL text in FSourceString and its target column in
        ' FTagColumnName. sql is rebuilt from FSourceString on every pass, so substitutions never
        ' carry over from one command to the next.
        For Each dr0 In tbRead.Rows
            ' The placeholders match in any case; the rest of the text stays as written.
            sql = dr0("FSourceString")
            ' Each pass replaces one occurrence and searches again from just past its start. The
            ' inserted text never contains the placeholder, so the loop ends. Dates go in quoted
            ' as 'yyyy-MM-dd'. @year and @month go in as bare numbers, so month 3 becomes 3.
            ' Matching is by prefix, so a longer token that begins with a placeholder name is
            ' rewritten as well.
            i = InStr(sql, "@startdate", CompareMethod.Text)
            Do While i > 0
                ' Example: in "FDate>=@startdate" InStr finds the placeholder at position 8. Left
                ' keeps the first 7 characters, the quoted picker date is inserted, and Mid
                ' resumes at 8+10, just past the 10-character placeholder.
                sql = Strings.Left(sql, i - 1) & "'" & Format(Me.DateTimePicker1.Value, "yyyy-MM-dd") & "'" & Mid(sql, i + 10)
                i = InStr(i + 1, sql, "@startdate", CompareMethod.Text)
            Loop
            ' @enddate is replaced after @startdate. Neither name is a prefix of the other, so
            ' swapping the order of these two loops would not change the result.
            i = InStr(sql, "@enddate", CompareMethod.Text)
            Do While i > 0
                ' The skip length 8 is the length of "@enddate". Each loop uses its own
                ' placeholder length (10, 8, 5, 6), so changing a placeholder name also means
                ' changing its length here, or the wrong characters are cut or kept.
                sql = Strings.Left(sql, i - 1) & "'" & Format(Me.DateTimePicker2.Value, "yyyy-MM-dd") & "'" & Mid(sql, i + 8)
                i = InStr(i + 1, sql, "@enddate", CompareMethod.Text)
            Loop
            i = InStr(sql, "@year", CompareMethod.Text)
            Do While i > 0
                ' Year is concatenated as plain digits with no quotes, so a command must use @year
                ' where a number is expected, for instance FYear=@year.
                sql = Strings.Left(sql, i - 1) & Me.Year & Mid(sql, i + 5)
                i = InStr(i + 1, sql, "@year", CompareMethod.Text)
            Loop
            i = InStr(sql, "@month", CompareMethod.Text)
            Do While i > 0
                ' When Load was given Month 13 the text receives 13. After the @periodday shift it
                ' receives the shifted month.
                sql = Strings.Left(sql, i - 1) & Me.Month & Mid(sql, i + 6)
                i = InStr(i + 1, sql, "@month", CompareMethod.Text)
            Loop
            ' Every command gets its own splash, and every command shows the same generic text.
            frmsp = New frmSplash
            frmsp.Label1.Text = "正在读入工资数据，请稍等..."
            frmsp.Show()
            frmsp.Refresh()
            Try
                ' A custom command must return the employee ID in its first column and the value
                ' in its second. Other columns are ignored, and rows whose ID is not in the grid
                ' are skipped.
                tb = CnnMain.GetDataTable(sql)
                ' i was last used as the InStr position and is set to 0 here before it is reused
                ' as the match count. i2 drives the progress text.
                i2 = 0
                i = 0
                For Each row In tb.Rows
                    i2 += 1
                    ' The employee ID is taken by position, so the command's column names do not
                    ' matter. A result with fewer than two columns makes row(1) throw, and that
                    ' lands in the Catch below.
                    row2 = Me.Grid.FindRow(row(0), 0, "FEmpID", False, True, True)
                    If row2 >= 0 Then
                        ' The target column name is read from the command row on every pass. A
                        ' command whose FTagColumnName matches an earlier command or a built-in
                        ' read replaces those values for the employees it returns.
                        Me.Grid.Item(row2, dr0("FTagColumnName"), EasyGrid.BufferNameEnum.Primary, True) = row(1)
                        i += 1
                    End If
                    frmsp.Label1.Text = "正在读入第" & i2 & "/" & tb.Rows.Count & "位员工的数据，请稍等..."
                    frmsp.Refresh()
                Next
                tb.Dispose()
                tb = Nothing
                frmsp.Close()
                frmsp = Nothing
            Catch ee As Exception
                ' A failing command shows its message, and the For Each then moves on to the next
                ' command row, so one failing command does not stop the others.
                MsgBox("读取工资数据失败，错误信息：" & ee.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
                frmsp.Close()
                frmsp = Nothing
            End Try
        Next
        ' The command table is released only after the loop, because the For Each iterates its
        ' Rows.
        tbRead.Dispose()
        tbRead = Nothing
        ' This point is reached when no exception escapes the reads above; failures caught inside
        ' each Try do not stop it.
        Me.Grid.Tag = ""
        Me.Grid.Update()
        ' The completion message appears whether or not any read showed a failure message earlier.
        MsgBox("读入数据完成！", MsgBoxStyle.Information, "提示")
        ' The form closes after all reads have run, including any that failed with a message.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel closes the form without touching Grid or its Tag. Any change Load made to Year and
    ''' Month stays in this form's own fields.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class

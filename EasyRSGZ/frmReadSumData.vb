' Reads one category of per-employee summary values (piece or hourly pay, rewards, penalties,
' attendance, overtime or leave figures) for a pay period and writes them into a configured column
' of a grid supplied by the caller. The caller sets ProjID, Year, Month, Grid and DataType before
' the form loads. Load sets the caption and calls ReadSetting, which resolves the target column
' and fills the period pickers. On Read, an event handler may supply the source table; otherwise a
' query chosen by DataType builds it. Each row is then matched to a grid row by FEmpID.
Imports Microsoft.VisualBasic.DateAndTime
Imports Easy.Win

Friend Class frmReadSumData
    Inherits System.Windows.Forms.Form

    Friend ProjID As Integer
    Friend Year As Integer
    Friend Month As Integer
    Friend Grid As EasyGrid
    Friend DataType As Short
    Dim DataName As String
    ''' <summary>
    ''' Target grid column for this project and data type, loaded by ReadSetting; while it is empty,
    ''' Read refuses to run.
    ''' </summary>
    Dim ColumnName As String
    ''' <summary>
    ''' Keeps the previous-month shift in ReadSetting to a single application, even though
    ''' ReadSetting runs again after the settings dialog returns OK.
    ''' </summary>
    Dim PeriodShifted As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' ReadSetting runs before the caption switch, so the pickers already hold the period when
    ''' types 4 to 16 disable them. A DataType outside 0 to 16 leaves the caption and pickers
    ''' untouched.
    ''' </summary>
    Private Sub frmReadSumData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        Call ReadSetting()

        Select Case DataType
            Case 0
                ' Each caption comes from a public value keyed "<ProjID>-<DataType>-CommandText",
                ' with the literal used as the fallback.
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-0-CommandText", "读入计件工资数据")
            Case 1
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-1-CommandText", "读入计时工资数据")
            Case 2
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-2-CommandText", "读入奖励金额数据")
            Case 3
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-3-CommandText", "读入惩处金额数据")
            Case 4
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-4-CommandText", "读入出勤天数")
                ' Types 4 to 16 query monthly totals by Year and Month rather than by date range,
                ' so the pickers only display the period and cannot be edited.
                Me.DateTimePicker1.Enabled = False
                Me.DateTimePicker2.Enabled = False
            Case 5
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-5-CommandText", "读入工作日加班数据")
                Me.DateTimePicker1.Enabled = False
                Me.DateTimePicker2.Enabled = False
            Case 6
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-6-CommandText", "读入休息日加班数据")
                Me.DateTimePicker1.Enabled = False
                Me.DateTimePicker2.Enabled = False
            Case 7
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-7-CommandText", "读入节假日加班数据")
                Me.DateTimePicker1.Enabled = False
                Me.DateTimePicker2.Enabled = False
            Case 8
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-8-CommandText", "读入病假天数")
                Me.DateTimePicker1.Enabled = False
                Me.DateTimePicker2.Enabled = False
            Case 9
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-9-CommandText", "读入事假天数")
                Me.DateTimePicker1.Enabled = False
                Me.DateTimePicker2.Enabled = False
            Case 10
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-10-CommandText", "读入年休假天数")
                Me.DateTimePicker1.Enabled = False
                Me.DateTimePicker2.Enabled = False
            Case 11
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-11-CommandText", "读入特殊假天数")
                Me.DateTimePicker1.Enabled = False
                Me.DateTimePicker2.Enabled = False
            Case 12
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-12-CommandText", "读入其它假天数")
                Me.DateTimePicker1.Enabled = False
                Me.DateTimePicker2.Enabled = False
            Case 13
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-13-CommandText", "读入迟到天数")
                Me.DateTimePicker1.Enabled = False
                Me.DateTimePicker2.Enabled = False
            Case 14
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-14-CommandText", "读入早退天数")
                Me.DateTimePicker1.Enabled = False
                Me.DateTimePicker2.Enabled = False
            Case 15
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-15-CommandText", "读入旷工天数")
                Me.DateTimePicker1.Enabled = False
                Me.DateTimePicker2.Enabled = False
            Case 16
                Me.Text = EasyUser.ReadPublicValue(ProjID & "-16-CommandText", "读入出差天数")
                Me.DateTimePicker1.Enabled = False
                Me.DateTimePicker2.Enabled = False
        End Select

    End Sub

    ''' <summary>
    ''' Builds the parameter key as ProjID-DataType-Column; for example ProjID 5 and DataType 2 look
    ''' up FKey '5-2-Column'.
    ''' </summary>
    Private Sub ReadSetting()
        ColumnName = CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & ProjID & "-" & DataType & "-" & "Column" & "'")
        ' Month 13 selects the whole year, from the start of period 1 to the end of period 12, and
        ' skips the shift.
        If Month = 13 Then
            Me.DateTimePicker1.Value = EasyWhere.GetPeriodStartDate(Year, 1, -1)
            Me.DateTimePicker2.Value = EasyWhere.GetPeriodEndDate(Year, 12, -1)
        Else
            ' When the @periodday variable is numerically positive, the period moves back one
            ' month. For example, Month 1 of year Y becomes Month 12 of year Y-1. Val turns
            ' non-numeric text into 0, which means no shift.
            If Not PeriodShifted AndAlso Val(EasyWhere.GetSysVariableValue("@periodday", True, EasyFC.FieldType.Text)) > 0 Then
                If Month > 1 Then
                    Month = Month - 1
                Else
                    Year = Year - 1
                    Month = 12
                End If
                ' Year and Month themselves are changed, so the event arguments and the monthly
                ' queries in btnRead_Click use the shifted period.
                PeriodShifted = True
            End If

            Me.DateTimePicker1.Value = EasyWhere.GetPeriodStartDate(Year, Month, -1)
            Me.DateTimePicker2.Value = EasyWhere.GetPeriodEndDate(Year, Month, -1)
        End If
    End Sub

    ''' <summary>
    ''' Needs ColumnName to be set. It fills the grid column from either a handler-supplied table or
    ''' a built-in query, and closes the form only after a successful write.
    ''' </summary>
    Private Sub btnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRead.Click
        If ColumnName = "" Then
            MsgBox("还没有设置数据接口，请先单击【设置】按钮进行设置！", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End If

        Dim sqlstr As String
        Dim dt As DataTable
        ' Gives event handlers the project, period, picked dates and data type. A handler that
        ' sets SrcDataTable replaces the built-in query.
        Dim ReadArgs As New EventHandler.OnReadDataEventArgs
        With ReadArgs
            .ProjID = ProjID
            .Year = Year
            .Month = Month
            .StartDate = Me.DateTimePicker1.Value
            .EndDate = Me.DateTimePicker2.Value
            .DataType = DataType
        End With
        IEventHandler.RaiseEventOnReadData(Me, ReadArgs)

        If ReadArgs.SrcDataTable Is Nothing Then

            ' Types 0 to 3 sum detail FMoney over bills dated between the picker values that have
            ' FCheck1=1. Types 2 and 3 share one table and differ only by FKind. Types 4 to 16
            ' read one column of chk_Emp_Work_Total for the month, and only when the month row has
            ' FCheck=1.
            Select Case DataType
                Case 0
                    sqlstr = "Select b.FEmpID,sum(b.FMoney) as FValue from Bill_EmpPieceDayReport_Base a inner join Bill_EmpPieceDayReport_Detail b on a.FBillID=b.FBillID " & _
                             "Where a.FDate between '" & Format(Me.DateTimePicker1.Value, "yyyy-MM-dd") & "' And '" & Format(Me.DateTimePicker2.Value, "yyyy-MM-dd") & "' And a.FCheck1=1 Group by b.FEmpID"
                Case 1
                    sqlstr = "Select b.FEmpID,sum(b.FMoney) as FValue from Bill_EmpTimeDayReport_Base a inner join Bill_EmpTimeDayReport_Detail b on a.FBillID=b.FBillID " & _
                             "Where a.FDate between '" & Format(Me.DateTimePicker1.Value, "yyyy-MM-dd") & "' And '" & Format(Me.DateTimePicker2.Value, "yyyy-MM-dd") & "' And a.FCheck1=1 Group by b.FEmpID"
                Case 2
                    sqlstr = "Select b.FEmpID,sum(isnull(b.FMoney,0)) as FValue from Bill_EmpRewardsAndPunishment_Base a inner join Bill_EmpRewardsAndPunishment_Detail b on a.FBillID=b.FBillID " & _
                             "Where a.FDate between '" & Format(Me.DateTimePicker1.Value, "yyyy-MM-dd") & "' And '" & Format(Me.DateTimePicker2.Value, "yyyy-MM-dd") & "' And a.FCheck1=1 And a.FKind='奖励' Group by b.FEmpID"
                Case 3
                    sqlstr = "Select b.FEmpID,sum(isnull(b.FMoney,0)) as FValue from Bill_EmpRewardsAndPunishment_Base a inner join Bill_EmpRewardsAndPunishment_Detail b on a.FBillID=b.FBillID " & _
                             "Where a.FDate between '" & Format(Me.DateTimePicker1.Value, "yyyy-MM-dd") & "' And '" & Format(Me.DateTimePicker2.Value, "yyyy-MM-dd") & "' And a.FCheck1=1 And a.FKind='惩处' Group by b.FEmpID"
                Case 4
                    sqlstr = "Select b.FEmpID,b.FWorkDays as FValue from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth Where a.FYear=" & Year & " And a.FMonth=" & Month & " And a.FCheck=1"
                Case 5
                    ' A DataStyle of "0" (the default) yields hours. Multiplying by 1.00 avoids
                    ' integer division, so 90 minutes gives 1.5 rather than 1. Any other style
                    ' reads the day count instead.
                    sqlstr = "Select b.FEmpID," & IIf(EasyUser.ReadPublicValue(ProjID & "-5-DataStyle", 0) = "0", "1.00*b.FOverMinutes1/60", "b.FOverDays1") & " as FValue from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth " & _
                             "Where a.FYear=" & Year & " And a.FMonth=" & Month & " And a.FCheck=1"
                Case 6
                    sqlstr = "Select b.FEmpID," & IIf(EasyUser.ReadPublicValue(ProjID & "-6-DataStyle", 0) = "0", "1.00*b.FOverMinutes2/60", "b.FOverDays2") & " as FValue from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth " & _
                             "Where a.FYear=" & Year & " And a.FMonth=" & Month & " And a.FCheck=1"
                Case 7
                    sqlstr = "Select b.FEmpID," & IIf(EasyUser.ReadPublicValue(ProjID & "-7-DataStyle", 0) = "0", "1.00*b.FOverMinutes3/60", "b.FOverDays3") & " as FValue from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth " & _
                             "Where a.FYear=" & Year & " And a.FMonth=" & Month & " And a.FCheck=1"
                Case 8
                    sqlstr = "Select b.FEmpID,b.FLeaveDays1 as FValue from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth Where a.FYear=" & Year & " And a.FMonth=" & Month & " And a.FCheck=1"
                Case 9
                    sqlstr = "Select b.FEmpID,b.FLeaveDays2 as FValue from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth Where a.FYear=" & Year & " And a.FMonth=" & Month & " And a.FCheck=1"
                Case 10
                    sqlstr = "Select b.FEmpID,b.FLeaveDays3 as FValue from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth Where a.FYear=" & Year & " And a.FMonth=" & Month & " And a.FCheck=1"
                Case 11
                    sqlstr = "Select b.FEmpID,b.FLeaveDays4 as FValue from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth Where a.FYear=" & Year & " And a.FMonth=" & Month & " And a.FCheck=1"
                Case 12
                    sqlstr = "Select b.FEmpID,b.FLeaveDays5 as FValue from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth Where a.FYear=" & Year & " And a.FMonth=" & Month & " And a.FCheck=1"
                Case 13
                    sqlstr = "Select b.FEmpID,b.FOnWorkLateDays as FValue from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth Where a.FYear=" & Year & " And a.FMonth=" & Month & " And a.FCheck=1"
                Case 14
                    sqlstr = "Select b.FEmpID,b.FOffWorkEarlyDays as FValue from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth Where a.FYear=" & Year & " And a.FMonth=" & Month & " And a.FCheck=1"
                Case 15
                    sqlstr = "Select b.FEmpID,b.FAbsentDays as FValue from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth Where a.FYear=" & Year & " And a.FMonth=" & Month & " And a.FCheck=1"
                Case 16
                    sqlstr = "Select b.FEmpID,b.FOffDays as FValue from chk_Emp_Work_Month a inner join chk_Emp_Work_Total b on a.FYear=b.FYear And a.FMonth=b.FMonth Where a.FYear=" & Year & " And a.FMonth=" & Month & " And a.FCheck=1"
            End Select

            Try
                ' For a DataType outside 0 to 16, sqlstr stays Nothing, which VB treats as equal
                ' to "". No query runs, dt stays Nothing, and the click does nothing more.
                If sqlstr <> "" Then dt = CnnMain.GetDataTable(sqlstr)
            Catch ex As Exception
                ' After a query error dt remains Nothing, so the loop below is skipped and the
                ' form stays open.
                MsgBox("读取工资数据失败，错误信息：" & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, ApplicationTitle)
            End Try
        Else
            ' A handler-supplied table must expose FEmpID and FValue columns, because the loop
            ' reads rows by those names.
            dt = ReadArgs.SrcDataTable
        End If


        If Not dt Is Nothing Then
            Dim f As New frmSplash
            Dim item As DataRow
            Dim i As Integer, ii As Integer
            Dim NewRow As Integer
            f.Label1.Text = "正在读入数据，请稍等..."
            f.Show()
            f.Refresh()
            Try
                ' Tag holds "sys" while values are written and is reset to empty after the loop.
                Grid.Tag = "sys"
                For Each item In dt.Rows
                    ' ii counts every source row for the progress text, while i counts only rows
                    ' matched to the grid.
                    ii += 1
                    NewRow = Grid.FindRow(item("FEmpID"), 0, "FEmpID", False, True, True)
                    ' A negative FindRow result means the employee is not in the grid, and that
                    ' row is skipped without an error.
                    If NewRow >= 0 Then
                        Grid.Item(NewRow, ColumnName, EasyGrid.BufferNameEnum.Primary, True) = item("FValue")
                        i += 1
                    End If
                    ' Shows progress such as "3/120" and refreshes the splash so the text repaints
                    ' during the loop.
                    f.Label1.Text = "正在读入第" & ii & "/" & dt.Rows.Count & "位员工的数据，请稍等..."
                    f.Refresh()
                Next
                Grid.Tag = ""
                Grid.Update()
                f.Close()
                f = Nothing
                ' The success message reports only matched employees, so i can be smaller than the
                ' row count.
                MsgBox("成功读入" & i & "位员工数据！", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "提示")
                Me.Close()
            Catch ex As Exception
                ' On a write error the splash is closed and the form stays open for another
                ' attempt.
                f.Close()
                f = Nothing
                MsgBox("读取工资数据失败，错误信息：" & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, ApplicationTitle)
            End Try
        End If
        ReadArgs = Nothing
    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the settings dialog for the same project and data type. On OK, ReadSetting reloads
    ''' ColumnName and resets both pickers, discarding any dates the user picked. PeriodShifted
    ''' prevents a second month shift.
    ''' </summary>
    Private Sub btnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSet.Click
        Dim f As New frmReadSumDataSet
        f.ProjID = ProjID
        f.DataType = DataType
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            Call ReadSetting()
        End If
        f.Dispose()
        f = Nothing
    End Sub
End Class

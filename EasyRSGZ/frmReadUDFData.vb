Imports Easy.Win
Imports Easy.Win.EasyFC

' 读入数据 of a user read command (gz_readcommand row FCommandName=CommandName of scheme ProjID): its SQL runs for the
' picked period (@startdate, @enddate, @year, @month put in as frmReadAllData does) and the second column of each row
' goes into the column FTagColumnName of the grid row whose FEmpID is the first column; the grid then saves.
Friend Class frmReadUDFData
    Friend CommandName As String
    Friend ProjID As Integer
    Friend Year As Integer
    Friend Month As Integer
    Friend Grid As EasyGrid
    Dim Command As DataRow

    Private Sub frmReadUDFData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        Command = CnnMain.GetSingleRow("Select * from gz_readcommand Where FProjID=@p1 And FCommandName=@p2", ProjID, CommandName)
        ' The period as frmReadAllData sets it: month 13 is the whole year; a positive @periodday reads the month before.
        If Me.Month = 13 Then
            Me.DateTimePicker1.Value = EasyWhere.GetPeriodStartDate(Me.Year, 1, -1)
            Me.DateTimePicker2.Value = EasyWhere.GetPeriodEndDate(Me.Year, 12, -1)
        Else
            If Val(EasyWhere.GetSysVariableValue("@periodday", True, FieldType.Number)) > 0 Then
                If Me.Month > 1 Then
                    Me.Month -= 1
                Else
                    Me.Year -= 1
                    Me.Month = 12
                End If
            End If
            Me.DateTimePicker1.Value = EasyWhere.GetPeriodStartDate(Me.Year, Me.Month, -1)
            Me.DateTimePicker2.Value = EasyWhere.GetPeriodEndDate(Me.Year, Me.Month, -1)
        End If
    End Sub

    Private Sub btnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRead.Click
        If Command Is Nothing OrElse IsNull(Command("FTagColumnName"), "") = "" Then
            MsgBox("还没有设置数据接口，请先在【数据读入命令管理】中设置！", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End If
        Dim sql As String = IsNull(Command("FSourceString"), "")
        sql = Strings.Replace(sql, "@startdate", "'" & Format(Me.DateTimePicker1.Value, "yyyy-MM-dd") & "'", Compare:=CompareMethod.Text)
        sql = Strings.Replace(sql, "@enddate", "'" & Format(Me.DateTimePicker2.Value, "yyyy-MM-dd") & "'", Compare:=CompareMethod.Text)
        sql = Strings.Replace(Strings.Replace(sql, "@year", CStr(Me.Year), Compare:=CompareMethod.Text), "@month", CStr(Me.Month), Compare:=CompareMethod.Text)
        Dim f As New frmSplash
        f.Label1.Text = "正在读入数据，请稍等..."
        f.Show()
        f.Refresh()
        Try
            Dim tb As DataTable = CnnMain.GetDataTable(sql)
            Dim i As Integer, row2 As Integer
            Grid.Tag = "sys"
            For Each row As DataRow In tb.Rows
                row2 = Grid.FindRow(row(0), 0, "FEmpID", False, True, True)
                If row2 >= 0 Then
                    Grid.Item(row2, Command("FTagColumnName"), EasyGrid.BufferNameEnum.Primary, True) = row(1)
                    i += 1
                End If
            Next
            Grid.Tag = ""
            Grid.Update()
            f.Close()
            MsgBox("成功读入" & i & "位员工数据！", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "提示")
            Me.Close()
        Catch ex As Exception
            f.Close()
            MsgBox("读取工资数据失败，错误信息：" & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, ApplicationTitle)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class

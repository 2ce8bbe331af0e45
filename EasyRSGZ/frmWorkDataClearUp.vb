' 考勤数据整理: clears the attendance data of a chosen period from the chk_ tables: the punches
' (chk_Emp_WorkCard_Data), the work calendar (chk_Emp_WorkScheme_Data) and the daily results (chk_Emp_Work_Detail)
' of its days, and the monthly results (chk_Emp_Work_Total, chk_Emp_Work_Month) of the whole months inside it.
Public Class frmWorkDataClearUp

    Private Sub frmWorkDataClearUp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dtpStart.Value = DateSerial(Today.Year, Today.Month, 1).AddMonths(-1)
        dtpEnd.Value = DateSerial(Today.Year, Today.Month, 1).AddDays(-1)
        EasyUser.SetSkin(Me)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim StartDate As Date = dtpStart.Value.Date, EndDate As Date = dtpEnd.Value.Date
        If MsgBox("将要清除 " & Format(StartDate, "yyyy-MM-dd") & " 至 " & Format(EndDate, "yyyy-MM-dd") & " 的考勤数据，清除后数据不可恢复，确定吗？", _
                  vbYesNo + vbQuestion + MsgBoxStyle.DefaultButton2, ApplicationTitle) <> MsgBoxResult.Yes Then Exit Sub
        ' The whole months of the period, as yyyymm.
        Dim FirstMonth As Date = IIf(StartDate.Day = 1, StartDate, DateSerial(StartDate.Year, StartDate.Month + 1, 1))
        Dim LastMonth As Date = IIf(EndDate.AddDays(1).Day = 1, EndDate, DateSerial(EndDate.Year, EndDate.Month, 0))
        Dim p1 As String = Format(StartDate, "yyyy-MM-dd"), p2 As String = Format(EndDate.AddDays(1), "yyyy-MM-dd")
        CnnMain.BeginTrans()
        Try
            For Each Table As String In {"chk_Emp_WorkCard_Data", "chk_Emp_WorkScheme_Data", "chk_Emp_Work_Detail"}
                CnnMain.Execute("Delete from " & Table & " Where FDate>=@p1 And FDate<@p2", p1, p2)
            Next
            For Each Table As String In {"chk_Emp_Work_Total", "chk_Emp_Work_Month"}
                CnnMain.Execute("Delete from " & Table & " Where FYear*100+FMonth between @p1 And @p2", FirstMonth.Year * 100 + FirstMonth.Month, LastMonth.Year * 100 + LastMonth.Month)
            Next
            CnnMain.CommitTrans()
        Catch ex As Exception
            CnnMain.RollbackTrans()
            MsgBox("清除失败：" & ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End Try
        MsgBox("考勤数据清除完毕！", MsgBoxStyle.Information, ApplicationTitle)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class

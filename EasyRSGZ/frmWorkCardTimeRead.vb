' Records work-card swipes by matching a scanned card number to an employee, inserting a
' timestamped row for them and showing their code and name, while a timer keeps the on-screen
' date, weekday and clock current.
Imports Easy.Win

Friend Class frmWorkCardTimeRead

    Private Sub btnRead_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRead.Click
        Dim emp As DataRow
        Dim strCardNo As String
        Dim strSQL As String

        ' The trimmed card number is encoded before being concatenated into both queries; empty
        ' input skips all lookup but still refocuses the box.
        strCardNo = EasyFC.SQLEncode(Trim(txtCardNo.Text))
        If strCardNo <> "" Then
            ' Clearing the box here lets the next swipe start fresh.
            txtCardNo.Text = ""
            emp = CnnMain.GetSingleRow("Select FID,FCode,FName,FParentID from t_Employee Where FWorkCardID='" & strCardNo & "'")
            If emp IsNot Nothing Then
                ' FDate keeps only the day and FDateTime the full local time.
                strSQL = "Insert Into chk_Emp_WorkCard_Data(FDate,FEmpID,FCardID,FDeptID,FDateTime)" & _
                    "Values('" & Format(Now.Date, "yyyy-MM-dd") & "'," & _
                    emp("FID") & ",'" & _
                    strCardNo & "'," & _
                    emp("FParentID") & ",'" & _
                    Format(Now, "yyyy-MM-dd HH:mm:ss") & "')"
                CnnMain.Execute(strSQL)
                txtEmpCode.ForeColor = Color.Black
                txtEmpCode.Text = emp("FCode")
                txtEmpName.ForeColor = Color.Black
                txtEmpName.Text = emp("FName")
                Beep()
            Else
                txtEmpCode.ForeColor = Color.Red
                txtEmpCode.Text = "无效！"
                txtEmpName.ForeColor = Color.Red
                txtEmpName.Text = "无效！"
                ' A double beep marks an unknown card, unlike the single beep on success.
                Beep()
                Beep()
            End If
        End If
        txtCardNo.Focus()
    End Sub


    Private Sub frmWorkCardTimeRead_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Calling the tick handler fills the labels at once rather than after the first tick.
        Timer1_Tick(Timer1, e)
        EasyUser.SetSkin(Me)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        lblDate.Text = Format(Now.Date, "yyyy年MM月dd日")
        ' DayOfWeek is 0 for Sunday, so adding 1 gives Mid's 1-based index; Wednesday (3) picks
        ' the fourth character.
        lblWeek.Text = "星期 " & Mid("日一二三四五六", Now.DayOfWeek + 1, 1)
        lblTime.Text = Format(Now, "HH:mm:ss")
    End Sub
End Class

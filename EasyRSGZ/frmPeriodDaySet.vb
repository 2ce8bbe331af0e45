''' <summary>
''' 月末统计日设定: the day of the month on which a pay period ends, kept as the system variable
''' @periodday (t_r_syspara) that EasyWhere.GetPeriodStartDate/GetPeriodEndDate and the read forms use.
''' 0 means the natural month; with 25 November's period runs from 10-26 to 11-25.
''' </summary>
Public Class frmPeriodDaySet

    Private Sub frmPeriodDaySet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        nudDay.Value = Math.Max(nudDay.Minimum, Math.Min(nudDay.Maximum, CInt(Val(Easy.Win.EasyFC.IsNull(EasyWhere.GetSysVariableValue("@periodday", True, Easy.Win.EasyFC.FieldType.Number), 0)))))
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        CnnMain.Execute("Delete from t_r_syspara Where FKey=@p1", "@periodday")
        CnnMain.Execute("Insert Into t_r_syspara(FKey,FValue) Values(@p1,@p2)", "@periodday", CStr(nudDay.Value))
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class

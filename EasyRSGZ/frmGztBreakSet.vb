' 折行列设置: the pay columns at which the wrapped payslip of a print ID ("zhgzt-<ProjID>") starts a new line, kept as
' the t_r_syspara rows 折行工资列-<PrintID>-<n> (FValue = the column's field name, in order) that SetBreakGztGrid reads.
Public Class frmGztBreakSet
    Friend PrintID As String
    Private Columns As DataTable

    Private Sub frmGztBreakSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ProjID As Integer = Val(Mid(PrintID, InStr(PrintID, "-") + 1))
        Columns = CnnAccount.GetDataTable("Select FColumnName,FColumnDesc from gz_column Where FProjID=@p1 And FColumnDesc<>'' Order by FIndex", ProjID)
        Dim Breaks As DataTable = CnnMain.GetDataTable("Select FValue from t_r_syspara Where FKey like @p1", "折行工资列-" & PrintID & "-%")
        For Each r As DataRow In Columns.Rows
            Dim Checked As Boolean = Breaks.Select("FValue='" & Replace(r("FColumnName"), "'", "''") & "'").Length > 0
            CheckedListBox1.Items.Add(r("FColumnDesc") & "", Checked)
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        CnnMain.Execute("Delete from t_r_syspara Where FKey like @p1", "折行工资列-" & PrintID & "-%")
        Dim n As Integer = 0
        For i As Integer = 0 To CheckedListBox1.Items.Count - 1
            If CheckedListBox1.GetItemChecked(i) Then
                n += 1
                CnnMain.Execute("Insert Into t_r_syspara(FKey,FValue) Values(@p1,@p2)", "折行工资列-" & PrintID & "-" & Format(n, "00"), Columns.Rows(i)("FColumnName"))
            End If
        Next
    End Sub
End Class

' 批量打印: the first and last row (1-based) of the grid whose payslips are printed.
Public Class frmBatchPrint
    Friend Grid As Easy.Win.EasyGrid

    Private Sub frmBatchPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The range starts as all rows of the grid and cannot go past its last row.
        NumericUpDown1.Maximum = Math.Max(Grid.Rows.Count, 1)
        NumericUpDown2.Maximum = Math.Max(Grid.Rows.Count, 1)
        NumericUpDown1.Value = 1
        NumericUpDown2.Value = Math.Max(Grid.Rows.Count, 1)
    End Sub
End Class

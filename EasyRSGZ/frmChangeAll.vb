' 全部修改: sets one pay column to one value, or to a formula over the row's other columns, for every employee the
' grid shows (the department or query in stbHelp), through the grid, and writes the grid (Update).
Public Class frmChangeAll
    Friend ProjID As Integer
    Friend Grid As Easy.Win.EasyGrid
    Friend stbState As System.Windows.Forms.ToolStripStatusLabel
    Friend stbHelp As System.Windows.Forms.ToolStripStatusLabel

    Private Sub frmChangeAll_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The visible pay columns the user may edit, by their names (the names formulas use).
        Dim dt As New DataTable
        dt.Columns.Add("FFieldName")
        dt.Columns.Add("FName")
        For i As Integer = 0 To Grid.Cols.Count - 1
            If Strings.Left(Grid.Cols(i).FieldName, 3) = "gz_" AndAlso Grid.Cols(i).Visible AndAlso Grid.Cols(i).AllowEditing Then
                dt.Rows.Add(Grid.Cols(i).FieldName, Grid.Cols(i).Name)
            End If
        Next
        cmbColumn.DisplayMember = "FName"
        cmbColumn.ValueMember = "FFieldName"
        cmbColumn.DataSource = dt
        lblRange.Text = "修改范围：" & IIf(stbHelp.Text = "", "全部人员", stbHelp.Text) & "（共" & Grid.Rows.Count & "人）"
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If cmbColumn.SelectedIndex < 0 Then
            MsgBox("请选择要修改的工资项目！", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Dim FieldName As String = cmbColumn.SelectedValue
        stbState.Text = "正在修改" & cmbColumn.Text & "..."
        ' As in the other batch changes, the Tag keeps the cell-save handler out; Update writes the rows.
        Grid.Tag = "sys"
        Try
            If chkExpression.Checked Then
                ' The formula is evaluated by the grid as the column's expression for every row, then the column's own
                ' expression is put back.
                Dim Col As Easy.Win.EasyGrid.Column = Grid.Cols(FieldName)
                Dim OldExpression As String = Col.Expression
                Col.Expression = txtValue.Text
                Grid.ReCalculate()
                Col.Expression = OldExpression
            Else
                For i As Integer = 0 To Grid.Rows.Count - 1
                    Grid.Item(i, FieldName) = txtValue.Text
                Next
            End If
            Grid.Update()
            Grid.Tag = ""
            stbState.Text = "就绪"
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Grid.Tag = ""
            stbState.Text = "就绪"
            MsgBox("修改失败！原因：" & ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        End Try
    End Sub
End Class

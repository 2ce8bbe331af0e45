Imports System.IO
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel

' 自定义导出: the chosen shown columns of the pay grid are written into an Excel workbook (.xls, or .xlsx by its
' extension) with NPOI: the captions in the first row, one row per grid row below, numbers as numbers. 从Excel导入
' (frmImport) reads such a workbook back.
Friend Class frmExport
    Friend ProjID As Integer
    Friend Grid As Easy.Win.EasyGrid
    ' The grid column index of each entry of clbColumns.
    Dim ColIndex As New List(Of Integer)

    Private Sub frmExport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        For i As Integer = 0 To Grid.Cols.Count - 1
            If Grid.Cols(i).Visible Then
                ColIndex.Add(i)
                clbColumns.Items.Add(Caption(i), True)
            End If
        Next
        Dim Title As String = "工资数据"
        If Grid.FindForm() IsNot Nothing Then Title = Grid.FindForm().Text
        txtFile.Text = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), Title & ".xls")
    End Sub

    ' The caption shown in the grid's last header row.
    Private Function Caption(ByVal i As Integer) As String
        Dim s() As String = Split(Grid.Cols(i).Caption, "|")
        Return s(s.Length - 1)
    End Function

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel 文件(*.xls)|*.xls|Excel 2007 文件(*.xlsx)|*.xlsx"
        dlg.FileName = txtFile.Text
        If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then txtFile.Text = dlg.FileName
        dlg.Dispose()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim Book As IWorkbook
        If LCase(Path.GetExtension(txtFile.Text)) = ".xlsx" Then Book = New XSSFWorkbook Else Book = New HSSFWorkbook
        Dim Sheet As ISheet = Book.CreateSheet("Sheet1")
        Dim Cols As New List(Of Integer)
        For Each n As Integer In clbColumns.CheckedIndices
            Cols.Add(ColIndex(n))
        Next
        Dim Row As IRow = Sheet.CreateRow(0)
        For j As Integer = 0 To Cols.Count - 1
            Row.CreateCell(j).SetCellValue(Caption(Cols(j)))
        Next
        For i As Integer = 0 To Grid.Rows.Count - 1
            Row = Sheet.CreateRow(i + 1)
            For j As Integer = 0 To Cols.Count - 1
                Dim v As Object = Grid.Item(i, Cols(j))
                If v Is Nothing OrElse IsDBNull(v) Then Continue For
                If TypeOf v Is String OrElse TypeOf v Is Date OrElse TypeOf v Is Boolean Then
                    Row.CreateCell(j).SetCellValue(CStr(v))
                Else
                    Row.CreateCell(j).SetCellValue(CDbl(v))
                End If
            Next
        Next
        Try
            Using fs As New FileStream(txtFile.Text, FileMode.Create, FileAccess.Write)
                Book.Write(fs)
            End Using
        Catch ex As Exception
            MsgBox("导出失败，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End Try
        MsgBox("成功导出" & Grid.Rows.Count & "行数据到" & txtFile.Text & "！", MsgBoxStyle.Information, "提示")
        Me.Close()
    End Sub
End Class

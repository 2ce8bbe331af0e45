Imports System.IO
Imports Easy.Win.EasyFC
Imports NPOI.SS.UserModel

' 从Excel导入: the month's pay of scheme ProjID from an Excel workbook (.xls/.xlsx, read with NPOI) the user picks:
' the first row holds the captions, the column "工号" finds the employee (t_Employee.FCode), and every column whose
' caption is an editable pay item of the scheme (gz_column FColumnCaption, FColumnDesc or FColumnName) goes into
' that employee's gz_pay row of Year/Month. OK means imported; a file that is no workbook changes nothing.
Friend Class frmImport
    Friend ProjID As Integer
    Friend Year As Integer
    Friend Month As Integer

    Private Sub frmImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim dlg As New OpenFileDialog
        dlg.Filter = "Excel 文件(*.xls;*.xlsx)|*.xls;*.xlsx|所有文件(*.*)|*.*"
        If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then txtFile.Text = dlg.FileName
        dlg.Dispose()
    End Sub

    ' The cell's value: a number, a text, or DBNull for an empty cell.
    Private Function CellValue(ByVal Cell As ICell) As Object
        If Cell Is Nothing Then Return DBNull.Value
        Dim Type As CellType = Cell.CellType
        ' Formula cells are read by their cached result, so a computed total imports as the number
        ' last stored in the file; nothing is recalculated.
        If Type = CellType.Formula Then Type = Cell.CachedFormulaResultType
        Select Case Type
            Case CellType.Numeric
                Return Cell.NumericCellValue
            Case CellType.String
                ' A text cell holding only blanks counts as empty, the same as a missing cell.
                If Cell.StringCellValue.Trim = "" Then Return DBNull.Value
                Return Cell.StringCellValue.Trim
            Case CellType.Boolean
                Return Cell.BooleanCellValue
        End Select
        ' Blank, error and other cell types all read as DBNull.
        Return DBNull.Value
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Not File.Exists(txtFile.Text) Then
            MsgBox("请选择要导入的Excel文件！", MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End If
        Dim Book As IWorkbook
        Try
            ' WorkbookFactory tells .xls from .xlsx by the content. The Using block closes the
            ' file once the workbook is in memory. A read failure stops before any database
            ' change.
            Using fs As New FileStream(txtFile.Text, FileMode.Open, FileAccess.Read)
                Book = WorkbookFactory.Create(fs)
            End Using
        Catch ex As Exception
            MsgBox("不能读取Excel文件" & txtFile.Text & "，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End Try
        ' Only the first sheet is read. The caption row is the first row that exists, which need
        ' not be row 0.
        Dim Sheet As ISheet = Book.GetSheetAt(0)
        Dim Head As IRow = Sheet.GetRow(Sheet.FirstRowNum)
        Dim CodeCol As Integer = -1
        Dim Cols As New Dictionary(Of Integer, DataRow)
        Dim Items As DataTable = CnnAccount.GetDataTable("Select FColumnName,FColumnDesc,FColumnCaption,FDataType from gz_column Where FProjID=@p1 And FColumnDesc<>'' And FAllowEdit=1", ProjID)
        If Head IsNot Nothing Then
            ' LastCellNum is one past the last cell, hence the -1.
            For j As Integer = Head.FirstCellNum To Head.LastCellNum - 1
                Dim Caption As String = IsNull(CellValue(Head.GetCell(j)), "").ToString
                ' If several columns are captioned 工号, the rightmost one is used.
                If Caption = "工号" Then CodeCol = j
                For Each Item As DataRow In Items.Rows
                    ' A caption matches an editable item by exact FColumnCaption or FColumnDesc,
                    ' or by FColumnName ignoring case. The first matching item wins, so one Excel
                    ' column feeds at most one pay item.
                    If Caption <> "" AndAlso (Caption = IsNull(Item("FColumnCaption"), "") OrElse Caption = IsNull(Item("FColumnDesc"), "") OrElse String.Equals(Caption, Item("FColumnName"), StringComparison.OrdinalIgnoreCase)) Then
                        Cols(j) = Item
                        Exit For
                    End If
                Next
            Next
        End If
        If CodeCol < 0 Or Cols.Count = 0 Then
            MsgBox("Excel文件的第一行没有【工号】列或没有可导入的工资项目列！", MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End If
        Dim Count As Integer
        Try
            ' All rows are written in one transaction, so any failure rolls back every row already
            ' updated in this import.
            CnnAccount.BeginTrans()
            ' Rows that are missing, have an empty 工号, or have a code not found in t_Employee are
            ' skipped without notice.
            For r As Integer = Sheet.FirstRowNum + 1 To Sheet.LastRowNum
                Dim Row As IRow = Sheet.GetRow(r)
                If Row Is Nothing Then Continue For
                Dim Code As Object = CellValue(Row.GetCell(CodeCol))
                If IsDBNull(Code) Then Continue For
                Dim EmpID As Object = CnnAccount.GetSingleValue("Select FID from t_Employee Where FCode=@p1", Code.ToString)
                If EmpID Is Nothing Then Continue For
                Dim Sets As New List(Of String), Values As New List(Of Object)
                For Each c As KeyValuePair(Of Integer, DataRow) In Cols
                    Dim v As Object = CellValue(Row.GetCell(c.Key))
                    ' Items with FDataType 1 are stored as text. For the others, a text cell is
                    ' converted with Val after its commas are removed: "1,234.50" gives 1234.5,
                    ' and "abc" gives 0. An empty cell stays DBNull and sets the item to null.
                    If IsNull(c.Value("FDataType"), 0) = 1 Then
                        If Not IsDBNull(v) Then v = v.ToString
                    ElseIf TypeOf v Is String Then
                        v = Val(Replace(v, ",", ""))
                    End If
                    Values.Add(v)
                    Sets.Add(c.Value("FColumnName") & "=@p" & Values.Count)
                Next
                ' The key values follow the item values, so their parameter numbers come after the
                ' items. With 3 item columns, Values.Count is 7 and the Where clause uses @p4 for
                ' ProjID, @p5 for Year, @p6 for Month and @p7 for EmpID.
                Values.AddRange(New Object() {ProjID, Year, Month, EmpID})
                ' Count adds up the rows actually updated. An employee who has no gz_pay row for
                ' this month adds 0, so the message counts only updated employees.
                Count += CnnAccount.Execute("Update gz_pay Set " & Join(Sets.ToArray, ",") & " Where FProjID=@p" & (Values.Count - 3) & " And FYear=@p" & (Values.Count - 2) & " And FMonth=@p" & (Values.Count - 1) & " And FEmpID=@p" & Values.Count, Values.ToArray)
            Next
            CnnAccount.CommitTrans()
        Catch ex As Exception
            If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
            MsgBox("导入工资数据失败，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End Try
        MsgBox("成功导入" & Count & "位员工的工资数据！", MsgBoxStyle.Information, "提示")
        ' Setting DialogResult closes the dialog and tells the caller that data was imported.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class

' Stand-in for the maker's framework control Easy.Win.EasyGrid (not available): a data grid written from its
' callers (EasyRSGZ frmPayMgr/frmReadSumData/frmReadAllData/EasyRSGZ, Easy.Win.QyWeiXin ModWeiXin, the main program's frmAlarm).
' It keeps its rows in a DataTable and shows them in a DataGridView:
' - Retrieve(extra, order) runs SourceString through Connection; SourceString's first "@" takes the extra
'   condition and the second "@" the order (an empty order drops the "order by" before it);
' - Item(row, column) reads/writes a cell (row Nothing = the current row; column = FieldName, Name or index);
' - a cell typed by the user raises ItemChanged (row, column, new value);
' - Expression columns are computed by System.Data (DataColumn.Expression) after an edit and by ReCalculate;
' - Update writes the changed cells of the Update columns to the table (UpdateTable, or the first table of
'   SourceString's FROM) by the DBKey columns, deletes removed rows and inserts added ones;
' - ColumnInfo (designer) lists columns as "FieldName[:Caption[:Visible]]" separated by ";".
Imports System.Text.RegularExpressions

Namespace Easy.Win
    <System.Reflection.DefaultMember("Item")>
    Public Class EasyGrid
        Inherits System.Windows.Forms.UserControl

        Public Enum BufferNameEnum
            Primary = 0
            Filter = 1
            Delete = 2
        End Enum
        Public Enum KeyActionEnterEnum
            None = 0
            CellRight = 1
            CellDown = 2
        End Enum
        Public Enum ModifiedStateEnum
            None = 0
            Modified = 1
            NewModified = 2
        End Enum

        ' For "Imports Easy.Win.EasyGrid.BasicModule1" (nothing of it is used by name).
        Public NotInheritable Class BasicModule1
        End Class

        Public Class ItemChangedEventArgs
            Inherits System.EventArgs
            Public Row As Integer
            Public Col As Integer
            Public NewValue As Object
            Public Sub New(ByVal Row As Integer, ByVal Col As Integer, ByVal NewValue As Object)
                Me.Row = Row : Me.Col = Col : Me.NewValue = NewValue
            End Sub
        End Class
        Public Class RetrieveStartEventArgs
            Inherits System.EventArgs
            Public Cancel As Boolean
        End Class
        Public Class AfterRowColChangeEventArgs
            Inherits System.EventArgs
            Public OldRow As Integer
            Public NewRow As Integer
            Public OldCol As Integer
            Public NewCol As Integer
        End Class

        Public Event ItemChanged(ByVal sender As Object, ByVal e As ItemChangedEventArgs)
        Public Event RetrieveStart(ByVal sender As Object, ByVal e As RetrieveStartEventArgs)
        Public Event RetrieveEnd(ByVal sender As Object, ByVal e As System.EventArgs)
        Public Event AfterRowColChange(ByVal sender As Object, ByVal e As AfterRowColChangeEventArgs)

#Region "Columns"
        Public Class Column
            Public Enum FieldTypeEnum
                Number = 0
                [String] = 1
                Money = 2
                [Date] = 3
                [Boolean] = 4
            End Enum
            Public Enum AlignEnum
                LeftCenter = 0
                CenterCenter = 1
                RightCenter = 2
            End Enum

            Friend Owner As EasyGrid
            Friend Key As String
            Private m_FieldName As String = ""
            Private m_Caption As String = ""
            Private m_Name As String = ""
            Private m_Visible As Boolean = True
            Private m_Format As String = ""
            Private m_Align As AlignEnum = AlignEnum.LeftCenter
            Private m_Width As Integer = 90
            Public FieldType As FieldTypeEnum = FieldTypeEnum.String
            Public Update As Boolean
            Public DBKey As Boolean
            Public AllowEditing As Boolean = True
            Public Expression As String = ""
            Public Visible2 As Boolean = True
            Public Footer1 As String = ""

            Public Property FieldName() As String
                Get
                    Return m_FieldName
                End Get
                Set(ByVal Value As String)
                    m_FieldName = If(Value, "")
                    If Owner IsNot Nothing Then Owner.ColumnsChanged()
                End Set
            End Property
            Public Property Caption() As String
                Get
                    Return m_Caption
                End Get
                Set(ByVal Value As String)
                    m_Caption = If(Value, "") : Changed()
                End Set
            End Property
            Public Property Name() As String
                Get
                    Return If(m_Name = "", m_FieldName, m_Name)
                End Get
                Set(ByVal Value As String)
                    m_Name = If(Value, "")
                End Set
            End Property
            Public Property Visible() As Boolean
                Get
                    Return m_Visible
                End Get
                Set(ByVal Value As Boolean)
                    m_Visible = Value : Changed()
                End Set
            End Property
            Public Property Format() As String
                Get
                    Return m_Format
                End Get
                Set(ByVal Value As String)
                    m_Format = If(Value, "") : Changed()
                End Set
            End Property
            Public Property TextAlign() As AlignEnum
                Get
                    Return m_Align
                End Get
                Set(ByVal Value As AlignEnum)
                    m_Align = Value : Changed()
                End Set
            End Property
            Public Property Width() As Integer
                Get
                    Return m_Width
                End Get
                Set(ByVal Value As Integer)
                    m_Width = Value : Changed()
                End Set
            End Property
            Friend ReadOnly Property IsNumeric() As Boolean
                Get
                    Return FieldType = FieldTypeEnum.Number OrElse FieldType = FieldTypeEnum.Money OrElse CInt(FieldType) > 4
                End Get
            End Property
            ' The DataTable column behind this grid column.
            Friend ReadOnly Property DataName() As String
                Get
                    Return If(m_FieldName <> "", m_FieldName, Key)
                End Get
            End Property
            Private Sub Changed()
                If Owner IsNot Nothing Then Owner.ColumnLook(Me)
            End Sub
        End Class

        Public Class ColumnCollection
            Implements IEnumerable
            Private ReadOnly Owner As EasyGrid
            Private ReadOnly List As New List(Of Column)
            Private NextKey As Integer
            Friend Sub New(ByVal Owner As EasyGrid)
                Me.Owner = Owner
            End Sub
            Public Function Add() As Column
                Dim c As New Column
                NextKey += 1
                c.Key = "__col" & NextKey
                c.Owner = Owner
                List.Add(c)
                Owner.ColumnsChanged()
                Return c
            End Function
            Public Sub Clear()
                List.Clear()
                Owner.ColumnsChanged()
            End Sub
            Public Sub Remove(ByVal Index As Integer)
                List.RemoveAt(Index)
                Owner.ColumnsChanged()
            End Sub
            Public ReadOnly Property Count() As Integer
                Get
                    Return List.Count
                End Get
            End Property
            Default Public ReadOnly Property Item(ByVal Index As Object) As Column
                Get
                    If TypeOf Index Is String Then
                        Dim i As Integer = IndexOf(CStr(Index))
                        If i < 0 Then Throw New ArgumentException("没有列 " & CStr(Index))
                        Return List(i)
                    End If
                    Return List(CInt(Index))
                End Get
            End Property
            ' The index of the column whose FieldName (or else Name) is Name, -1 when none; case does not matter.
            Public Function IndexOf(ByVal Name As String, Optional ByVal CaseSensitive As Boolean = False) As Integer
                For i As Integer = 0 To List.Count - 1
                    If String.Equals(List(i).FieldName, Name, StringComparison.OrdinalIgnoreCase) Then Return i
                Next
                For i As Integer = 0 To List.Count - 1
                    If String.Equals(List(i).Name, Name, StringComparison.OrdinalIgnoreCase) Then Return i
                Next
                Return -1
            End Function
            Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
                Return List.GetEnumerator()
            End Function
        End Class
#End Region

#Region "Rows"
        Public Class RowCollection
            Private ReadOnly Owner As EasyGrid
            Friend Sub New(ByVal Owner As EasyGrid)
                Me.Owner = Owner
            End Sub

            Public Class Row
                Private ReadOnly Owner As EasyGrid
                Friend ReadOnly Data As DataRow
                Private m_Style As C1.Win.C1FlexGrid.CellStyle
                Friend Sub New(ByVal Owner As EasyGrid, ByVal Data As DataRow)
                    Me.Owner = Owner : Me.Data = Data
                End Sub
                Public ReadOnly Property Index() As Integer
                    Get
                        Return Owner.m_Rows.IndexOf(Data)
                    End Get
                End Property
                Default Public Property Item(ByVal Col As Object, Optional ByVal Flag As Boolean = False) As Object
                    Get
                        Return Owner.Item(Index, Col)
                    End Get
                    Set(ByVal Value As Object)
                        Owner.Item(Index, Col, BufferNameEnum.Primary, Flag) = Value
                    End Set
                End Property
                Public Property Style() As C1.Win.C1FlexGrid.CellStyle
                    Get
                        Owner.m_RowStyles.TryGetValue(Data, m_Style)
                        Return m_Style
                    End Get
                    Set(ByVal Value As C1.Win.C1FlexGrid.CellStyle)
                        m_Style = Value
                        Owner.m_RowStyles(Data) = Value
                        Owner.ShowRowStyle(Index)
                    End Set
                End Property
            End Class

            Public Property Count() As Integer
                Get
                    Return Owner.m_Rows.Count
                End Get
                Set(ByVal Value As Integer)
                    Do While Owner.m_Rows.Count > Value
                        Owner.RemoveRow(Owner.m_Rows.Count - 1)
                    Loop
                    Do While Owner.m_Rows.Count < Value
                        Owner.NewRow()
                    Loop
                End Set
            End Property
            Default Public ReadOnly Property Item(ByVal Index As Integer) As Row
                Get
                    Return New Row(Owner, Owner.m_Rows(Index))
                End Get
            End Property
            Public Function Add() As Row
                Return New Row(Owner, Owner.NewRow())
            End Function
            ' Removes the current row (kept for Update's delete).
            Public Sub Delete()
                If Owner.Row >= 0 AndAlso Owner.Row < Owner.m_Rows.Count Then Owner.RemoveRow(Owner.Row)
            End Sub
            Public Sub DeleteAll()
                Do While Owner.m_Rows.Count > 0
                    Owner.RemoveRow(Owner.m_Rows.Count - 1)
                Loop
            End Sub
        End Class

        ' FlexGrid.Rows.Fixed: the number of header rows.
        Public Class FlexGridInfo
            Public Class RowInfo
                Public Fixed As Integer = 1
            End Class
            Public ReadOnly Rows As New RowInfo
        End Class
#End Region

        Private WithEvents View As New DataGridView
        Private WithEvents Footer As New DataGridView
        Private m_Table As New DataTable
        Friend m_Rows As New List(Of DataRow)
        Friend m_RowStyles As New Dictionary(Of DataRow, C1.Win.C1FlexGrid.CellStyle)
        Private m_Modified As New Dictionary(Of DataRow, HashSet(Of String))
        Private m_Cols As ColumnCollection
        Private m_RowsColl As RowCollection
        Private m_Styles As New C1.Win.C1FlexGrid.CellStyleCollection
        Private m_Flex As New FlexGridInfo
        Private m_Filling As Boolean
        Private m_Redraw As Boolean = True
        Private m_ShowFooter As Boolean = True
        Private m_AllowEditing As Boolean = True
        Private m_Row As Integer = -1
        Private m_Col As Integer = -1
        Private m_LastWhere As String = ""
        Private m_LastOrder As String = ""
        Private m_RowNumberCaption As String = ""
        Private m_FooterText As String = ""
        Private m_ColumnInfo As String

        Public Connection As Easy.Win.EasyDBConnection
        Public SourceString As String = ""
        Public UpdateTable As String = ""
        Public KeyActionEnter As KeyActionEnterEnum = KeyActionEnterEnum.CellDown
        Public AllowFreezing As C1.Win.C1FlexGrid.AllowFreezingEnum
        Public FooterFont As Font
        Public FootStyleInfo As String
        Public StyleInfo As String

        Public Sub New()
            m_Cols = New ColumnCollection(Me)
            m_RowsColl = New RowCollection(Me)
            View.Name = "View"
            View.Dock = DockStyle.Fill
            View.AllowUserToAddRows = False
            View.AllowUserToDeleteRows = False
            View.SelectionMode = DataGridViewSelectionMode.CellSelect
            View.MultiSelect = False
            Footer.Name = "Footer"
            Footer.Dock = DockStyle.Bottom
            Footer.Height = 24
            Footer.ColumnHeadersVisible = False
            Footer.AllowUserToAddRows = False
            Footer.ReadOnly = True
            Footer.ScrollBars = ScrollBars.None
            Footer.TabStop = False
            Footer.DefaultCellStyle.SelectionBackColor = Footer.DefaultCellStyle.BackColor
            Footer.DefaultCellStyle.SelectionForeColor = Footer.DefaultCellStyle.ForeColor
            Footer.Visible = False
            Controls.Add(View)
            Controls.Add(Footer)
            RowNumberWidth = 56
        End Sub

#Region "Properties"
        ' Width of the row-number column (the row headers).
        Public Property RowNumberWidth() As Integer
            Get
                Return View.RowHeadersWidth
            End Get
            Set(ByVal Value As Integer)
                View.RowHeadersWidth = Value
                Footer.RowHeadersWidth = Value
            End Set
        End Property
        Public ReadOnly Property Cols() As ColumnCollection
            Get
                Return m_Cols
            End Get
        End Property
        Public ReadOnly Property Rows() As RowCollection
            Get
                Return m_RowsColl
            End Get
        End Property
        Public ReadOnly Property Styles() As C1.Win.C1FlexGrid.CellStyleCollection
            Get
                Return m_Styles
            End Get
        End Property
        Public ReadOnly Property FlexGrid() As FlexGridInfo
            Get
                Return m_Flex
            End Get
        End Property
        Public Property AllowEditing() As Boolean
            Get
                Return m_AllowEditing
            End Get
            Set(ByVal Value As Boolean)
                m_AllowEditing = Value
                View.ReadOnly = Not Value
                For Each c As Column In m_Cols
                    ColumnLook(c)
                Next
            End Set
        End Property
        Public Property Redraw() As Boolean
            Get
                Return m_Redraw
            End Get
            Set(ByVal Value As Boolean)
                m_Redraw = Value
                If Value Then ShowAll()
            End Set
        End Property
        Public Property ShowFooter() As Boolean
            Get
                Return m_ShowFooter
            End Get
            Set(ByVal Value As Boolean)
                m_ShowFooter = Value
                ShowFooterRow()
            End Set
        End Property
        Public Property RowNumberCaption() As String
            Get
                Return m_RowNumberCaption
            End Get
            Set(ByVal Value As String)
                m_RowNumberCaption = Value
                View.TopLeftHeaderCell.Value = Value
            End Set
        End Property
        Public Property FooterText() As String
            Get
                Return m_FooterText
            End Get
            Set(ByVal Value As String)
                m_FooterText = Value
                ShowFooterRow()
            End Set
        End Property
        Public Property ColumnInfo() As String
            Get
                Return m_ColumnInfo
            End Get
            Set(ByVal Value As String)
                m_ColumnInfo = Value
                If String.IsNullOrEmpty(Value) Then Exit Property
                m_Cols.Clear()
                For Each Part As String In Value.Split(New Char() {";"c, ControlChars.Tab, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                    Dim p() As String = Part.Trim().Split(":"c)
                    Dim c As Column = m_Cols.Add()
                    c.FieldName = p(0)
                    c.Caption = If(p.Length > 1, p(1), p(0))
                    If p.Length > 2 Then c.Visible = (p(2) <> "0" AndAlso p(2).ToLower() <> "false")
                Next
            End Set
        End Property
        ' The current row (-1 when there is none); setting it raises AfterRowColChange.
        Public Property Row() As Integer
            Get
                Return m_Row
            End Get
            Set(ByVal Value As Integer)
                MoveTo(Value, m_Col)
            End Set
        End Property
        Public Property Col() As Integer
            Get
                Return m_Col
            End Get
            Set(ByVal Value As Integer)
                MoveTo(m_Row, Value)
            End Set
        End Property
        ' The row under the mouse (-1 when none).
        Public ReadOnly Property MouseRow() As Integer
            Get
                Dim p As Point = View.PointToClient(Control.MousePosition)
                Return View.HitTest(p.X, p.Y).RowIndex
            End Get
        End Property
#End Region

#Region "Cells"
        Private Function RowOf(ByVal Row As Object) As Integer
            If Row Is Nothing OrElse IsDBNull(Row) Then Return m_Row
            Return CInt(Row)
        End Function
        ' The grid column index of Col (index, FieldName or Name), -1 when none.
        Private Function ColOf(ByVal Col As Object) As Integer
            If TypeOf Col Is String Then Return m_Cols.IndexOf(CStr(Col))
            Return CInt(Col)
        End Function
        ' The DataTable column of Col: a grid column's data, or any column the query returned.
        Private Function DataColumnOf(ByVal Col As Object) As String
            Dim i As Integer = ColOf(Col)
            If i >= 0 AndAlso i < m_Cols.Count Then
                EnsureDataColumn(m_Cols(i))
                Return m_Cols(i).DataName
            End If
            If TypeOf Col Is String AndAlso m_Table.Columns.Contains(CStr(Col)) Then Return m_Table.Columns(CStr(Col)).ColumnName
            Throw New ArgumentException("没有列 " & CStr(Col))
        End Function

        ' The default member (see the class's DefaultMember): grid(row, col) = grid.Item(row, col); Item(, col) is the current row.
        Public Property Item(Optional ByVal Row As Object = Nothing, Optional ByVal Col As Object = Nothing, Optional ByVal Buffer As BufferNameEnum = BufferNameEnum.Primary, Optional ByVal Flag As Boolean = False) As Object
            Get
                Dim r As Integer = RowOf(Row)
                If r < 0 OrElse r >= m_Rows.Count Then Return Nothing
                Return m_Rows(r)(DataColumnOf(Col))
            End Get
            Set(ByVal Value As Object)
                Dim r As Integer = RowOf(Row)
                SetCell(r, DataColumnOf(Col), Value)
                RecalcRow(r)
                ShowRow(r)
            End Set
        End Property

        ' The cell's text as shown (with the column's Format).
        Public Function ItemDisplay(ByVal Row As Object, ByVal Col As Object) As String
            Dim v As Object = Item(Row, Col)
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            Dim i As Integer = ColOf(Col)
            If i >= 0 AndAlso m_Cols(i).Format <> "" AndAlso TypeOf v Is IFormattable Then Return CType(v, IFormattable).ToString(m_Cols(i).Format, Nothing)
            Return CStr(v)
        End Function

        ' Whether a cell / a row holds changes that Update has not written; setting None forgets them.
        Public Property ItemState(ByVal Row As Integer, Optional ByVal Col As Object = Nothing) As ModifiedStateEnum
            Get
                If Row < 0 OrElse Row >= m_Rows.Count Then Return ModifiedStateEnum.None
                Dim d As DataRow = m_Rows(Row)
                If d.RowState = DataRowState.Added Then Return ModifiedStateEnum.NewModified
                If Not m_Modified.ContainsKey(d) OrElse m_Modified(d).Count = 0 Then Return ModifiedStateEnum.None
                If Col Is Nothing Then Return ModifiedStateEnum.Modified
                Return If(m_Modified(d).Contains(DataColumnOf(Col)), ModifiedStateEnum.Modified, ModifiedStateEnum.None)
            End Get
            Set(ByVal Value As ModifiedStateEnum)
                If Row < 0 OrElse Row >= m_Rows.Count Then Exit Property
                Dim d As DataRow = m_Rows(Row)
                If Value <> ModifiedStateEnum.None Then
                    If Col IsNot Nothing Then Mark(d, DataColumnOf(Col))
                ElseIf m_Modified.ContainsKey(d) Then
                    If Col Is Nothing Then m_Modified.Remove(d) Else m_Modified(d).Remove(DataColumnOf(Col))
                End If
            End Set
        End Property

        Private Sub Mark(ByVal d As DataRow, ByVal Name As String)
            If Not m_Modified.ContainsKey(d) Then m_Modified(d) = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            m_Modified(d).Add(Name)
        End Sub

        Private Function Convert(ByVal Value As Object, ByVal Type As System.Type) As Object
            If Value Is Nothing OrElse IsDBNull(Value) Then Return DBNull.Value
            If Type Is GetType(Object) OrElse Type.IsInstanceOfType(Value) Then Return Value
            If TypeOf Value Is String AndAlso CStr(Value).Trim() = "" AndAlso Type IsNot GetType(String) Then Return DBNull.Value
            Try
                If Type Is GetType(Decimal) OrElse Type Is GetType(Double) OrElse Type Is GetType(Integer) OrElse Type Is GetType(Long) OrElse Type Is GetType(Single) OrElse Type Is GetType(Short) Then
                    Return System.Convert.ChangeType(CDbl(Value), Type)
                End If
                Return System.Convert.ChangeType(Value, Type)
            Catch ex As Exception
                Return Value.ToString()
            End Try
        End Function

        Private Sub SetCell(ByVal r As Integer, ByVal Name As String, ByVal Value As Object)
            If r < 0 OrElse r >= m_Rows.Count Then Throw New IndexOutOfRangeException("行号无效：" & r)
            Dim d As DataRow = m_Rows(r)
            Dim dc As DataColumn = m_Table.Columns(Name)
            Dim v As Object = Convert(Value, dc.DataType)
            If dc.DataType Is GetType(String) AndAlso Not IsDBNull(v) AndAlso Not TypeOf v Is String Then v = v.ToString()
            If Object.Equals(d(dc), v) Then Exit Sub
            d(dc) = v
            Mark(d, dc.ColumnName)
        End Sub

        ' The first row from StartRow whose column holds Value (compared as numbers when both are numbers), -1 when none.
        Public Function FindRow(ByVal Value As Object, ByVal StartRow As Integer, ByVal Col As Object, Optional ByVal a As Boolean = False, Optional ByVal b As Boolean = True, Optional ByVal c As Boolean = True) As Integer
            Dim Name As String = DataColumnOf(Col)
            For r As Integer = Math.Max(StartRow, 0) To m_Rows.Count - 1
                Dim v As Object = m_Rows(r)(Name)
                If IsDBNull(v) OrElse v Is Nothing Then Continue For
                If IsNumeric(v) AndAlso IsNumeric(Value) Then
                    If CDbl(v) = CDbl(Value) Then Return r
                ElseIf String.Equals(CStr(v).Trim(), CStr(Value).Trim(), StringComparison.OrdinalIgnoreCase) Then
                    Return r
                End If
            Next
            Return -1
        End Function
#End Region

#Region "Data"
        Private Function TypeOfCol(ByVal c As Column) As System.Type
            If c.IsNumeric Then Return GetType(Decimal)
            If c.FieldType = Column.FieldTypeEnum.Date Then Return GetType(Date)
            If c.FieldType = Column.FieldTypeEnum.Boolean Then Return GetType(Boolean)
            Return GetType(String)
        End Function

        ' The DataTable column of c, made (or re-typed, when its FieldType was set after it was made) as c's type.
        Private Sub EnsureDataColumn(ByVal c As Column)
            Dim Type As System.Type = TypeOfCol(c)
            If Not m_Table.Columns.Contains(c.DataName) Then
                m_Table.Columns.Add(c.DataName, Type)
                Exit Sub
            End If
            Dim Old As DataColumn = m_Table.Columns(c.DataName)
            If Old.DataType Is Type OrElse Old.Expression <> "" Then Exit Sub
            If Not (Old.DataType Is GetType(String) AndAlso c.FieldType <> Column.FieldTypeEnum.String) Then Exit Sub
            Dim Ordinal As Integer = Old.Ordinal
            Old.ColumnName = "__old"
            Dim NewCol As DataColumn = m_Table.Columns.Add(c.DataName, Type)
            NewCol.SetOrdinal(Ordinal)
            For Each d As DataRow In m_Table.Rows
                If d.RowState = DataRowState.Deleted Then Continue For
                Dim State As DataRowState = d.RowState
                Try
                    d(NewCol) = Convert(d(Old), Type)
                Catch ex As Exception
                End Try
                If State = DataRowState.Unchanged Then d.AcceptChanges()
            Next
            m_Table.Columns.Remove(Old)
        End Sub

        ' The SQL of SourceString with the extra condition and the order in its two @ markers.
        Private Function BuildSQL(ByVal Where As String, ByVal OrderBy As String) As String
            Dim p() As String = If(SourceString, "").Split("@"c)
            Where = If(Where, "") : OrderBy = If(OrderBy, "")
            If p.Length >= 3 Then
                Dim Middle As String = p(1)
                If OrderBy.Trim() = "" Then Middle = Regex.Replace(Middle, "order\s+by\s*$", "", RegexOptions.IgnoreCase)
                Return p(0) & " " & Where & " " & Middle & " " & OrderBy & " " & String.Join("@", p, 3, p.Length - 3) & p(2)
            ElseIf p.Length = 2 Then
                Return p(0) & " " & Where & " " & p(1)
            End If
            If Where.Trim() = "" Then Return SourceString
            Return SourceString & " " & Where
        End Function

        ' Reads the rows of SourceString; Where goes into the first @, OrderBy into the second.
        Public Function Retrieve(Optional ByVal Where As String = "", Optional ByVal OrderBy As String = "") As Integer
            Dim e As New RetrieveStartEventArgs
            RaiseEvent RetrieveStart(Me, e)
            If e.Cancel Then Return -1
            m_LastWhere = Where : m_LastOrder = OrderBy
            Dim Source As DataTable = Connection.GetDataTable(BuildSQL(Where, OrderBy))
            Load(Source)
            RaiseEvent RetrieveEnd(Me, System.EventArgs.Empty)
            Return m_Rows.Count
        End Function

        ' Reads again with the last condition and order, keeping the current row where it can.
        Public Sub RefreshData()
            Dim r As Integer = m_Row
            Retrieve(m_LastWhere, m_LastOrder)
            If r >= 0 AndAlso r < m_Rows.Count Then Row = r
        End Sub

        Private Sub Load(ByVal Source As DataTable)
            Dim t As New DataTable
            Dim Map As New List(Of KeyValuePair(Of DataColumn, DataColumn))
            For Each sc As DataColumn In Source.Columns
                If t.Columns.Contains(sc.ColumnName) Then Continue For
                Dim i As Integer = m_Cols.IndexOf(sc.ColumnName)
                Dim Type As System.Type = sc.DataType
                If i >= 0 AndAlso String.Equals(m_Cols(i).FieldName, sc.ColumnName, StringComparison.OrdinalIgnoreCase) Then Type = TypeOfCol(m_Cols(i))
                Map.Add(New KeyValuePair(Of DataColumn, DataColumn)(sc, t.Columns.Add(sc.ColumnName, Type)))
            Next
            For Each sr As DataRow In Source.Rows
                Dim d As DataRow = t.NewRow()
                For Each p As KeyValuePair(Of DataColumn, DataColumn) In Map
                    d(p.Value) = Convert(sr(p.Key), p.Value.DataType)
                Next
                t.Rows.Add(d)
            Next
            m_Table = t
            For Each c As Column In m_Cols
                EnsureDataColumn(c)
            Next
            m_Table.AcceptChanges()
            m_Rows = New List(Of DataRow)(m_Table.Rows.Cast(Of DataRow)())
            m_Modified.Clear()
            m_RowStyles.Clear()
            m_Row = If(m_Rows.Count > 0, 0, -1)
            ShowAll()
        End Sub

        ' Clears the rows (the columns stay).
        Public Sub Reset()
            Dim t As New DataTable
            m_Table = t
            For Each c As Column In m_Cols
                EnsureDataColumn(c)
            Next
            m_Rows.Clear()
            m_Modified.Clear()
            m_RowStyles.Clear()
            m_Row = -1
            ShowAll()
        End Sub

        Friend Function NewRow() As DataRow
            For Each c As Column In m_Cols
                EnsureDataColumn(c)
            Next
            Dim d As DataRow = m_Table.NewRow()
            m_Table.Rows.Add(d)
            m_Rows.Add(d)
            If m_Redraw AndAlso Not m_Filling Then ShowAll()
            Return d
        End Function

        Friend Sub RemoveRow(ByVal r As Integer)
            Dim d As DataRow = m_Rows(r)
            m_Rows.RemoveAt(r)
            m_Modified.Remove(d)
            m_RowStyles.Remove(d)
            d.Delete()
            If m_Row >= m_Rows.Count Then m_Row = m_Rows.Count - 1
            ShowAll()
        End Sub

        ' The table Update writes: UpdateTable, or the first table named after FROM in SourceString.
        Private Function TargetTable() As String
            If UpdateTable <> "" Then Return UpdateTable
            Dim m As Match = Regex.Match(If(SourceString, ""), "\bfrom\s+([\w\.\[\]]+)", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New InvalidOperationException("没有可更新的表。")
            Return m.Groups(1).Value.Replace("dbo.", "")
        End Function

        ' Writes removed rows (delete), added rows (insert) and changed cells of Update columns (update by the DBKey columns).
        Public Function Update() As Boolean
            FinishEditing()
            Dim Table As String = TargetTable()
            Dim Keys As New List(Of Column), Fields As New List(Of Column)
            For Each c As Column In m_Cols
                If c.FieldName = "" Then Continue For
                If c.DBKey Then Keys.Add(c) Else If c.Update Then Fields.Add(c)
            Next
            For Each d As DataRow In m_Table.Rows
                Dim Sql As String = "", Values As New List(Of Object)
                Select Case d.RowState
                    Case DataRowState.Deleted
                        If Keys.Count = 0 Then Continue For
                        Sql = "Delete from " & Table & " Where " & KeyCondition(Keys, d, DataRowVersion.Original, Values)
                    Case DataRowState.Added
                        Dim Names As New List(Of String), Marks As New List(Of String)
                        For Each c As Column In Keys.Concat(Fields)
                            If IsDBNull(d(c.DataName)) Then Continue For
                            Names.Add(c.FieldName) : Values.Add(d(c.DataName)) : Marks.Add("@p" & Values.Count)
                        Next
                        If Names.Count = 0 Then Continue For
                        Sql = "Insert Into " & Table & "(" & String.Join(",", Names) & ") Values(" & String.Join(",", Marks) & ")"
                    Case Else
                        If Not m_Modified.ContainsKey(d) OrElse Keys.Count = 0 Then Continue For
                        Dim Sets As New List(Of String)
                        For Each c As Column In Fields
                            If m_Modified(d).Contains(c.DataName) Then Values.Add(d(c.DataName)) : Sets.Add(c.FieldName & "=@p" & Values.Count)
                        Next
                        If Sets.Count = 0 Then Continue For
                        Sql = "Update " & Table & " Set " & String.Join(",", Sets) & " Where " & KeyCondition(Keys, d, DataRowVersion.Original, Values)
                End Select
                Connection.Execute(Sql, Values.ToArray())
            Next
            m_Table.AcceptChanges()
            m_Modified.Clear()
            Return True
        End Function

        Private Function KeyCondition(ByVal Keys As List(Of Column), ByVal d As DataRow, ByVal Version As DataRowVersion, ByVal Values As List(Of Object)) As String
            Dim Parts As New List(Of String)
            For Each c As Column In Keys
                Values.Add(d(c.DataName, Version))
                Parts.Add(c.FieldName & "=@p" & Values.Count)
            Next
            Return String.Join(" And ", Parts)
        End Function
#End Region

#Region "Expressions"
        ' A column's Expression as a System.Data expression: column FieldNames or Names become [FieldName],
        ' numeric ones with a null taken as 0.
        Private Function DataExpression(ByVal Expr As String) As String
            Return Regex.Replace(Expr, "'[^']*'|\[([^\]]+)\]|([A-Za-z_\u4e00-\u9fa5][\w\u4e00-\u9fa5]*)",
                Function(m As Match) As String
                    If m.Value.StartsWith("'") Then Return m.Value
                    Dim Name As String = If(m.Groups(1).Success, m.Groups(1).Value, m.Groups(2).Value)
                    Dim i As Integer = m_Cols.IndexOf(Name)
                    If i < 0 Then
                        If m_Table.Columns.Contains(Name) Then Return "[" & Name & "]"
                        Return m.Value
                    End If
                    Dim c As Column = m_Cols(i)
                    EnsureDataColumn(c)
                    If c.IsNumeric Then Return "IsNull([" & c.DataName & "],0)"
                    Return "[" & c.DataName & "]"
                End Function)
        End Function

        ' Computes the Expression columns of the given rows (all rows when Rows is Nothing) in column order.
        Private Sub Recalc(ByVal Which As IList(Of DataRow))
            For Each c As Column In m_Cols
                If String.IsNullOrEmpty(c.Expression) Then Continue For
                EnsureDataColumn(c)
                Dim tmp As DataColumn = Nothing
                Try
                    tmp = m_Table.Columns.Add("__expr", GetType(Object), DataExpression(c.Expression))
                    For Each d As DataRow In If(Which, m_Rows)
                        Dim v As Object = d(tmp)
                        Dim dc As DataColumn = m_Table.Columns(c.DataName)
                        v = Convert(v, dc.DataType)
                        If dc.DataType Is GetType(Decimal) AndAlso Not IsDBNull(v) Then v = Math.Round(CDec(v), 10)
                        If Not Object.Equals(d(dc), v) Then
                            d(dc) = v : Mark(d, dc.ColumnName)
                        ElseIf Which Is Nothing AndAlso d.HasVersion(DataRowVersion.Original) AndAlso Not Object.Equals(d(dc, DataRowVersion.Original), v) Then
                            ' Computed before (after a cell edit) but not yet written: a full recalculation marks it for Update.
                            Mark(d, dc.ColumnName)
                        End If
                    Next
                Catch ex As Exception
                    ' An expression System.Data cannot read leaves the column as it is.
                Finally
                    If tmp IsNot Nothing Then m_Table.Columns.Remove(tmp)
                End Try
            Next
        End Sub

        Private Sub RecalcRow(ByVal r As Integer)
            If r >= 0 AndAlso r < m_Rows.Count Then Recalc(New DataRow() {m_Rows(r)})
        End Sub

        Public Sub ReCalculate()
            Recalc(Nothing)
            ShowAll()
        End Sub

        Public Sub ReCalculateScrollRow()
            ReCalculate()
        End Sub
#End Region

#Region "View"
        Friend Sub ColumnsChanged()
            If m_Redraw Then ShowAll()
        End Sub

        Friend Sub ColumnLook(ByVal c As Column)
            Dim i As Integer = m_Cols.IndexOf(c.FieldName)
            For j As Integer = 0 To m_Cols.Count - 1
                If m_Cols(j) Is c Then i = j
            Next
            If i < 0 OrElse i >= View.Columns.Count Then Exit Sub
            Dim v As DataGridViewColumn = View.Columns(i)
            v.HeaderText = c.Caption.Split("|"c)(c.Caption.Split("|"c).Length - 1)
            v.Visible = c.Visible
            v.Width = c.Width
            v.ReadOnly = Not (c.AllowEditing AndAlso m_AllowEditing)
            v.DefaultCellStyle.Format = c.Format
            v.DefaultCellStyle.Alignment = If(c.TextAlign = Column.AlignEnum.RightCenter, DataGridViewContentAlignment.MiddleRight, If(c.TextAlign = Column.AlignEnum.CenterCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft))
            If i < Footer.Columns.Count Then
                Footer.Columns(i).Visible = c.Visible
                Footer.Columns(i).Width = c.Width
                Footer.Columns(i).DefaultCellStyle.Format = c.Format
                Footer.Columns(i).DefaultCellStyle.Alignment = v.DefaultCellStyle.Alignment
            End If
        End Sub

        ' Rebuilds the shown columns and rows from Cols and the rows.
        Private Sub ShowAll()
            If Not m_Redraw Then Exit Sub
            m_Filling = True
            Try
                View.Rows.Clear()
                View.Columns.Clear()
                Footer.Rows.Clear()
                Footer.Columns.Clear()
                For Each c As Column In m_Cols
                    EnsureDataColumn(c)
                    Dim v As New DataGridViewTextBoxColumn
                    v.Name = c.DataName
                    v.SortMode = DataGridViewColumnSortMode.NotSortable
                    View.Columns.Add(v)
                    Dim f As New DataGridViewTextBoxColumn
                    f.Name = c.DataName
                    Footer.Columns.Add(f)
                    ColumnLook(c)
                Next
                If m_Cols.Count > 0 Then
                    For r As Integer = 0 To m_Rows.Count - 1
                        View.Rows.Add()
                        ShowRow(r)
                    Next
                End If
                View.TopLeftHeaderCell.Value = m_RowNumberCaption
                ShowFooterRow()
                If m_Row >= 0 AndAlso m_Row < View.Rows.Count Then SelectCell(m_Row, m_Col)
            Finally
                m_Filling = False
            End Try
        End Sub

        Friend Sub ShowRow(ByVal r As Integer)
            If Not m_Redraw OrElse r < 0 OrElse r >= View.Rows.Count OrElse View.Columns.Count <> m_Cols.Count Then Exit Sub
            Dim Was As Boolean = m_Filling
            m_Filling = True
            Try
                Dim d As DataRow = m_Rows(r)
                For i As Integer = 0 To m_Cols.Count - 1
                    View.Rows(r).Cells(i).Value = d(m_Cols(i).DataName)
                Next
                View.Rows(r).HeaderCell.Value = CStr(r + 1)
                ShowRowStyle(r)
            Finally
                m_Filling = Was
            End Try
            ShowFooterRow()
        End Sub

        Friend Sub ShowRowStyle(ByVal r As Integer)
            If r < 0 OrElse r >= View.Rows.Count Then Exit Sub
            Dim s As C1.Win.C1FlexGrid.CellStyle = Nothing
            m_RowStyles.TryGetValue(m_Rows(r), s)
            View.Rows(r).DefaultCellStyle.BackColor = If(s Is Nothing, Color.Empty, s.BackColor)
        End Sub

        ' The footer row: FooterText, and the sum of each column whose Footer1 is "sum".
        Private Sub ShowFooterRow()
            Dim Any As Boolean = False
            For Each c As Column In m_Cols
                If c.Footer1 <> "" Then Any = True
            Next
            Footer.Visible = m_ShowFooter AndAlso Any
            If Not Footer.Visible OrElse Footer.Columns.Count <> m_Cols.Count OrElse m_Cols.Count = 0 Then Exit Sub
            If Footer.Rows.Count = 0 Then Footer.Rows.Add()
            Footer.Rows(0).HeaderCell.Value = m_FooterText
            For i As Integer = 0 To m_Cols.Count - 1
                If m_Cols(i).Footer1.ToLower() = "sum" Then
                    Dim s As Decimal = 0
                    For Each d As DataRow In m_Rows
                        If Not IsDBNull(d(m_Cols(i).DataName)) AndAlso IsNumeric(d(m_Cols(i).DataName)) Then s += CDec(d(m_Cols(i).DataName))
                    Next
                    Footer.Rows(0).Cells(i).Value = s
                End If
            Next
            Footer.ClearSelection()
        End Sub

        Private Sub SelectCell(ByVal r As Integer, ByVal c As Integer)
            If r < 0 OrElse r >= View.Rows.Count Then Exit Sub
            Dim ci As Integer = -1
            If c >= 0 AndAlso c < View.Columns.Count AndAlso View.Columns(c).Visible Then ci = c
            If ci < 0 Then
                For i As Integer = 0 To View.Columns.Count - 1
                    If View.Columns(i).Visible Then ci = i : Exit For
                Next
            End If
            If ci < 0 Then Exit Sub
            Try
                View.CurrentCell = View.Rows(r).Cells(ci)
            Catch ex As Exception
            End Try
        End Sub

        Private Sub MoveTo(ByVal r As Integer, ByVal c As Integer)
            Dim e As New AfterRowColChangeEventArgs
            e.OldRow = m_Row : e.OldCol = m_Col
            m_Row = r : m_Col = c
            e.NewRow = r : e.NewCol = c
            Dim Was As Boolean = m_Filling
            m_Filling = True
            SelectCell(r, c)
            m_Filling = Was
            RaiseEvent AfterRowColChange(Me, e)
        End Sub

        Public Sub ScrollToRow(ByVal Row As Integer)
            Me.Row = Row
            Try
                If Row >= 0 AndAlso Row < View.Rows.Count Then View.FirstDisplayedScrollingRowIndex = Row
            Catch ex As Exception
            End Try
        End Sub

        ' Ends a cell edit in progress, so its value reaches the rows (and ItemChanged).
        Public Sub FinishEditing()
            If View.IsCurrentCellInEditMode Then View.EndEdit()
        End Sub

        Private Sub View_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles View.CurrentCellChanged
            If m_Filling OrElse View.CurrentCell Is Nothing Then Exit Sub
            If View.CurrentCell.RowIndex <> m_Row OrElse View.CurrentCell.ColumnIndex <> m_Col Then
                MoveTo(View.CurrentCell.RowIndex, View.CurrentCell.ColumnIndex)
            End If
        End Sub

        ' A value typed into a cell: into the rows, the row's expressions, then ItemChanged.
        Private Sub View_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles View.CellValueChanged
            If m_Filling OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.RowIndex >= m_Rows.Count Then Exit Sub
            Dim NewValue As Object = View.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            Dim Name As String = m_Cols(e.ColumnIndex).DataName
            Dim Before As Object = m_Rows(e.RowIndex)(Name)
            SetCell(e.RowIndex, Name, NewValue)
            If Object.Equals(Before, m_Rows(e.RowIndex)(Name)) Then Exit Sub
            RecalcRow(e.RowIndex)
            BeginInvokeShowRow(e.RowIndex)
            RaiseEvent ItemChanged(Me, New ItemChangedEventArgs(e.RowIndex, e.ColumnIndex, NewValue))
        End Sub

        Private Sub BeginInvokeShowRow(ByVal r As Integer)
            ' The cell being committed cannot be rewritten inside its own change event.
            If IsHandleCreated Then
                BeginInvoke(New Action(Of Integer)(AddressOf ShowRow), r)
            Else
                ShowRow(r)
            End If
        End Sub

        Private Sub View_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles View.DataError
            e.Cancel = True
        End Sub

        Private Sub View_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles View.KeyDown
            If e.KeyCode = Keys.Enter AndAlso KeyActionEnter = KeyActionEnterEnum.CellRight AndAlso View.CurrentCell IsNot Nothing Then
                For c As Integer = View.CurrentCell.ColumnIndex + 1 To View.Columns.Count - 1
                    If View.Columns(c).Visible Then View.CurrentCell = View.Rows(View.CurrentCell.RowIndex).Cells(c) : Exit For
                Next
                e.Handled = True
            End If
        End Sub

        Private Sub View_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles View.DoubleClick
            OnDoubleClick(e)
        End Sub

        Private Sub View_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles View.MouseMove
            OnMouseMove(e)
        End Sub
#End Region
    End Class
End Namespace

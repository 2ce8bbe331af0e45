''' <summary>
''' 工资方案管理: the pay schemes (gz_Projects) and the columns of each (gz_column), as frmPayMgr reads them:
''' FColumnName is the gz_pay column, FColumnDesc the item's name (expressions name items by it, e.g.
''' [基本工资]+[岗位工资]), FColumnCaption the heading (the name when empty), FDataType 1 text / 2 money (summed) /
''' 3 number, FVisible, FAllowEdit, FProtect (per-field rights), FColumnExpression, FIndex the order.
''' </summary>
Public Class frmGzColumn
    ' The scheme whose columns the grid holds.
    Dim ProjID As Integer

    Private Sub frmGzColumn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        With EasyGrid1
            ' The grid edits gz_column through CnnAccount; FProjID and FColumnName are the two
            ' columns marked DBKey.
            .Connection = CnnAccount
            .UpdateTable = "gz_column"
            ' Arguments are field, caption, DBKey, Visible and AllowEditing: the scheme id is a
            ' hidden key, the gz_ field a shown read-only key, and FIndex is hidden and set only
            ' by AddColumn and MoveColumn.
            AddCol("FProjID", "工资方案", True, False, False)
            AddCol("FColumnName", "字段", True, True, False)
            AddCol("FColumnDesc", "项目名称", False, True, True)
            AddCol("FColumnCaption", "显示标题", False, True, True)
            AddCol("FDataType", "类型(1文本2金额3数值)", False, True, True)
            AddCol("FVisible", "显示(1/0)", False, True, True)
            AddCol("FAllowEdit", "允许录入(1/0)", False, True, True)
            AddCol("FProtect", "权限控制(1/0)", False, True, True)
            AddCol("FColumnExpression", "计算公式", False, True, True)
            AddCol("FIndex", "顺序", False, False, False)
            .Cols("FDataType").Width = 130
            .Cols("FColumnExpression").Width = 200
        End With
        LoadProjects(0)
    End Sub

    Private Sub AddCol(ByVal FieldName As String, ByVal Caption As String, ByVal DBKey As Boolean, ByVal Visible As Boolean, ByVal AllowEditing As Boolean)
        Dim col As Easy.Win.EasyGrid.Column = EasyGrid1.Cols.Add
        col.FieldName = FieldName
        col.Caption = Caption
        ' Flag, type and order columns are typed as numbers, matching the numeric comparisons
        ' SaveColumns makes; every column is marked for update.
        If FieldName = "FProjID" Or FieldName = "FDataType" Or FieldName = "FVisible" Or FieldName = "FAllowEdit" Or FieldName = "FProtect" Or FieldName = "FIndex" Then
            col.FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Number
        End If
        col.DBKey = DBKey
        col.Update = True
        col.Visible = Visible
        col.AllowEditing = AllowEditing
    End Sub

    ' The schemes in their order; SelectID is selected (the first when 0).
    Private Sub LoadProjects(ByVal SelectID As Integer)
        cmbProj.DisplayMember = "FProjName"
        cmbProj.ValueMember = "FProjID"
        cmbProj.DataSource = CnnAccount.GetDataTable("Select FProjID,FProjName from gz_Projects Order by FIndex,FProjID")
        ' With SelectID 0 the combo keeps its first scheme after binding; otherwise the given id
        ' is selected before the columns load.
        If SelectID > 0 Then cmbProj.SelectedValue = SelectID
        LoadColumns()
    End Sub

    Private Sub LoadColumns()
        ' No scheme, or a value not yet bound, clears the grid and sets ProjID to 0, which makes
        ' SaveColumns, AddColumn, rename and delete do nothing.
        If cmbProj.SelectedValue Is Nothing OrElse TypeOf cmbProj.SelectedValue Is DataRowView Then
            ProjID = 0
            EasyGrid1.Reset()
        Else
            ProjID = CInt(cmbProj.SelectedValue)
            ' The two @ marks take Retrieve's arguments, here no extra condition and ordering by
            ' FIndex.
            EasyGrid1.SourceString = "Select FProjID,FColumnName,FColumnDesc,FColumnCaption,FDataType,FVisible,FAllowEdit,FProtect,FColumnExpression,FIndex from gz_column Where FProjID=" & ProjID & " @ order by @"
            EasyGrid1.Retrieve("", "FIndex")
        End If
        txtProjName.Text = cmbProj.Text
    End Sub

    ' Writes the grid's changes; empty texts and flags are kept as '' and 0, as frmPayMgr compares them.
    Private Sub SaveColumns()
        If ProjID = 0 Then Exit Sub
        ' FinishEditing commits the cell still being edited so its value is part of the save.
        EasyGrid1.FinishEditing()
        For i As Integer = 0 To EasyGrid1.Rows.Count - 1
            ' Nulls become '' and 0, and any nonzero flag becomes 1: a flag typed as 5 is saved as
            ' 1.
            For Each Name As String In New String() {"FColumnDesc", "FColumnCaption", "FColumnExpression"}
                If IsDBNull(EasyGrid1.Item(i, Name)) Then EasyGrid1.Item(i, Name) = ""
            Next
            For Each Name As String In New String() {"FVisible", "FAllowEdit", "FProtect"}
                If IsDBNull(EasyGrid1.Item(i, Name)) Then EasyGrid1.Item(i, Name) = 0
            Next
            If EasyGrid1.Item(i, "FVisible") <> 0 Then EasyGrid1.Item(i, "FVisible") = 1
            If EasyGrid1.Item(i, "FAllowEdit") <> 0 Then EasyGrid1.Item(i, "FAllowEdit") = 1
            If EasyGrid1.Item(i, "FProtect") <> 0 Then EasyGrid1.Item(i, "FProtect") = 1
        Next
        Try
            ' A failed write shows the error and returns normally, so the caller carries on.
            EasyGrid1.Update()
        Catch ex As Exception
            MsgBox("保存工资项目错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
        End Try
    End Sub

    Private Sub cmbProj_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProj.SelectionChangeCommitted
        ' The outgoing scheme's edits are written before the grid reloads for the new one, while
        ' ProjID still holds the old id.
        SaveColumns()
        LoadColumns()
    End Sub

    Private Sub btnAddProj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddProj.Click
        If Trim(txtProjName.Text) = "" Then
            MsgBox("请输入工资方案名称！", MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End If
        ' Written first because LoadProjects reloads the grid.
        SaveColumns()
        ' The new id is one more than the largest, or 1 for an empty table; the new scheme's
        ' FIndex takes the same number.
        Dim NewID As Integer = Val(Easy.Win.EasyFC.IsNull(CnnAccount.GetSingleValue("Select max(FProjID) from gz_Projects"), 0)) + 1
        CnnAccount.Execute("Insert Into gz_Projects(FProjID,FProjName,FIndex) Values(@p1,@p2,@p1)", NewID, Trim(txtProjName.Text))
        ' Reloading with the new id selects it and shows its empty column list.
        LoadProjects(NewID)
    End Sub

    Private Sub btnRenameProj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRenameProj.Click
        If ProjID = 0 Or Trim(txtProjName.Text) = "" Then Exit Sub
        SaveColumns()
        CnnAccount.Execute("Update gz_Projects Set FProjName=@p1 Where FProjID=@p2", Trim(txtProjName.Text), ProjID)
        LoadProjects(ProjID)
    End Sub

    ' A scheme with pay months keeps its data; one without is removed with its columns and standard pay.
    Private Sub btnDelProj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelProj.Click
        If ProjID = 0 Then Exit Sub
        ' A scheme with any rows in gz_projects_pay is refused here, so its monthly pay data keeps
        ' its scheme.
        If CnnAccount.GetSingleValue("Select count(*) from gz_projects_pay Where FProjID=@p1", ProjID) > 0 Then
            MsgBox("该工资方案已有月度工资数据，不能删除！", MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End If
        If MsgBox("确定要删除工资方案【" & cmbProj.Text & "】吗？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, ApplicationTitle) <> MsgBoxResult.Yes Then Exit Sub
        ' Dependent rows are deleted before the scheme row itself.
        CnnAccount.Execute("Delete from gz_column Where FProjID=@p1", ProjID)
        CnnAccount.Execute("Delete from gz_pay_standard Where FProjID=@p1", ProjID)
        CnnAccount.Execute("Delete from gz_Projects Where FProjID=@p1", ProjID)
        ProjID = 0
        LoadProjects(0)
    End Sub

    ' A new item on the next free gz_pay column: gz_01..gz_80 for numbers, gz_101..gz_120 for text.
    Private Sub AddColumn(ByVal Text As Boolean)
        If ProjID = 0 Then Exit Sub
        Dim i As Integer, Name As String = ""
        ' Numbers search gz_01 to gz_80 and text gz_101 to gz_120, taking the first name the grid
        ' lacks: with gz_01 and gz_02 used, gz_03 is chosen; the format pads only to two digits,
        ' so 101 stays gz_101.
        For i = IIf(Text, 101, 1) To IIf(Text, 120, 80)
            If EasyGrid1.FindRow("gz_" & Format(i, "00"), 0, "FColumnName") < 0 Then
                Name = "gz_" & Format(i, "00")
                Exit For
            End If
        Next
        If Name = "" Then
            MsgBox("没有可用的工资项目了！", MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End If
        Dim Index As Integer = 0
        For i = 0 To EasyGrid1.Rows.Count - 1
            ' The new item goes after the highest FIndex in the grid, a null counting as 0: items
            ' numbered 1 to 7 put it at 8.
            Index = Math.Max(Index, Val(Easy.Win.EasyFC.IsNull(EasyGrid1.Item(i, "FIndex"), 0)))
        Next
        Dim r As Easy.Win.EasyGrid.RowCollection.Row = EasyGrid1.Rows.Add()
        r("FProjID") = ProjID
        r("FColumnName") = Name
        r("FColumnDesc") = ""
        r("FColumnCaption") = ""
        ' Text items get type 1, the others type 2; all start shown, editable, unprotected and
        ' without a formula.
        r("FDataType") = IIf(Text, 1, 2)
        r("FVisible") = 1
        r("FAllowEdit") = 1
        r("FProtect") = 0
        r("FColumnExpression") = ""
        r("FIndex") = Index + 1
        ' The new row becomes current; it reaches the database with the next SaveColumns.
        EasyGrid1.Row = EasyGrid1.Rows.Count - 1
    End Sub

    Private Sub btnAddCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddCol.Click
        AddColumn(False)
    End Sub

    Private Sub btnAddTextCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddTextCol.Click
        AddColumn(True)
    End Sub

    Private Sub btnDelCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelCol.Click
        If EasyGrid1.Row < 0 Then Exit Sub
        ' Deletes the current row and writes at once, removing the item from gz_column.
        EasyGrid1.Rows.Delete()
        SaveColumns()
    End Sub

    ' Moves the current item up (-1) or down (1): the items are numbered in their order, two swap places.
    Private Sub MoveColumn(ByVal Offset As Integer)
        Dim r As Integer = EasyGrid1.Row, n As Integer = EasyGrid1.Row + Offset
        ' Nothing happens without a current row or at the ends, such as moving the first item up
        ' or the last one down.
        If r < 0 Or n < 0 Or n >= EasyGrid1.Rows.Count Then Exit Sub
        ' Every item is first renumbered 1 to N in grid order, so gaps or repeated FIndex values
        ' cannot spoil the swap; with Offset -1 on row 2 (0-based), row 2 then gets FIndex 2 and
        ' row 1 gets 3.
        For i As Integer = 0 To EasyGrid1.Rows.Count - 1
            EasyGrid1.Item(i, "FIndex") = i + 1
        Next
        EasyGrid1.Item(r, "FIndex") = n + 1
        EasyGrid1.Item(n, "FIndex") = r + 1
        SaveColumns()
        ' Reloading by FIndex shows the new order, and the moved item stays current at its new
        ' position n.
        EasyGrid1.Retrieve("", "FIndex")
        EasyGrid1.Row = n
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        MoveColumn(-1)
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        MoveColumn(1)
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveColumns()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmGzColumn_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing by any route writes pending edits, the Close button included.
        SaveColumns()
    End Sub
End Class

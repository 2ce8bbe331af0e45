''' <summary>
''' 标准工资设置 (modeless): the standard amounts in gz_pay_standard of each employee given to a scheme, in the
''' scheme's columns (gz_column, as frmPayMgr shows them); frmPayMgr's 添加人员 starts a month's rows from them.
''' </summary>
Public Class frmStandardPayInput

    Private Sub frmStandardPayInput_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        ' The grid saves its changes into gz_pay_standard over the main connection.
        EasyGrid1.Connection = CnnMain
        EasyGrid1.UpdateTable = "gz_pay_standard"
        cmbProj.DisplayMember = "FProjName"
        cmbProj.ValueMember = "FProjID"
        ' Schemes are ordered by FIndex, then FProjID; LoadProject then builds the grid for the
        ' one shown first.
        cmbProj.DataSource = CnnMain.GetDataTable("Select FProjID,FProjName from gz_Projects Order by FIndex,FProjID")
        LoadProject()
    End Sub

    ' The scheme's employees with one column per scheme item.
    Private Sub LoadProject()
        ' Skips when no scheme is selected, or when the value is still a DataRowView rather than
        ' an FProjID.
        If cmbProj.SelectedValue Is Nothing OrElse TypeOf cmbProj.SelectedValue Is DataRowView Then Exit Sub
        Dim ProjID As Integer = CInt(cmbProj.SelectedValue)
        With EasyGrid1
            ' Columns are rebuilt on each scheme change because each scheme has its own items.
            .Cols.Clear()
            Dim col As Easy.Win.EasyGrid.Column = .Cols.Add
            col.FieldName = "FProjID"
            col.FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Number
            ' FProjID and FEmpID are hidden key columns, the pair that identifies a
            ' gz_pay_standard row.
            col.DBKey = True
            col.Visible = False
            col = .Cols.Add
            col.FieldName = "FEmpID"
            col.FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Number
            col.DBKey = True
            col.Visible = False
            col = .Cols.Add
            col.FieldName = "FEmpCode"
            col.Caption = "工号"
            ' Code and name come from the employee join and are shown read-only.
            col.AllowEditing = False
            col = .Cols.Add
            col.FieldName = "FEmpName"
            col.Caption = "姓名"
            col.AllowEditing = False
            For Each row As DataRow In CnnMain.GetDataTable("Select FColumnName,FColumnDesc,FColumnCaption,FDataType,FColumnExpression from gz_column Where FProjID=@p1 And FColumnDesc<>'' Order by FIndex", ProjID).Rows
                col = .Cols.Add
                col.FieldName = row("FColumnName")
                col.Name = row("FColumnDesc")
                col.Caption = IIf(Easy.Win.EasyFC.IsNull(row("FColumnCaption"), "") = "", row("FColumnDesc"), row("FColumnCaption"))
                col.FieldType = row("FDataType")
                ' Only the scheme's item columns are marked for saving.
                col.Update = True
                Dim Expression As String = Easy.Win.EasyFC.IsNull(row("FColumnExpression"), "")
                ' An expression starting with 员工资料 leaves the column plain and editable; any other
                ' expression becomes a read-only computed column after SetSysPara.
                If Expression <> "" And Strings.Left(Expression, 4) <> "员工资料" Then
                    col.Expression = EasyWhere.SetSysPara(Expression)
                    col.AllowEditing = False
                End If
                ' Data type 2 columns get a footer sum and two decimals, e.g. 1234.5 shows as
                ' 1,234.50.
                If row("FDataType") = 2 Then
                    col.Footer1 = "sum"
                    col.TextAlign = Easy.Win.EasyGrid.Column.AlignEnum.RightCenter
                    col.Format = "#,##0.00"
                End If
            Next
            .FooterText = "合计"
            ' The left join keeps standard rows whose employee no longer exists, with an empty
            ' code and name.
            .SourceString = "Select b.FCode as FEmpCode,b.FName as FEmpName,a.* from gz_pay_standard a left outer join t_Employee b on a.FEmpID=b.FID Where a.FProjID=" & ProjID & " @ order by @"
            .Retrieve("", "b.FCode")
        End With
    End Sub

    Private Sub cmbProj_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProj.SelectionChangeCommitted
        LoadProject()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' Expression columns are recomputed before Update so the saved values match the edited
            ' inputs.
            EasyGrid1.ReCalculate()
            EasyGrid1.Update()
            MsgBox("保存成功！", MsgBoxStyle.Information, ApplicationTitle)
        Catch ex As Exception
            ' The edits stay in the grid after a failed save, so it can be saved again.
            MsgBox("保存标准工资错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class

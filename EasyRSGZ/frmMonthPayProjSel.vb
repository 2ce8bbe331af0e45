''' <summary>
''' 月度工资: the pay month (a gz_projects_pay row: FYear, FMonth) and the scheme (cmbProj) whose data
''' EasyRSGZ.PayMgr then opens in frmPayMgr. A month the scheme has no row for yet is started here with
''' 新建月份, since frmPayMgr lists only the schemes of a month that have one.
''' </summary>
Public Class frmMonthPayProjSel

    Private Sub frmMonthPayProjSel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        With EasyGrid1
            .Connection = CnnAccount
            .AllowEditing = False
            Dim col As Easy.Win.EasyGrid.Column = .Cols.Add
            col.FieldName = "FYear"
            col.Caption = "年"
            col.FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Number
            col = .Cols.Add
            col.FieldName = "FMonth"
            col.Caption = "月"
            col.FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Number
        End With
        ' A new month defaults to the current year and month.
        nudYear.Value = Today.Year
        nudMonth.Value = Today.Month
        cmbProj.DisplayMember = "FProjName"
        cmbProj.ValueMember = "FProjID"
        ' Binding raises SelectedIndexChanged. While that happens SelectedValue can briefly be a
        ' DataRowView, which LoadMonths treats as no scheme.
        cmbProj.DataSource = CnnAccount.GetDataTable("Select FProjID,FProjName from gz_Projects Order by FIndex")
        LoadMonths()
    End Sub

    ' The pay months of the chosen scheme, the latest first.
    Private Sub LoadMonths()
        If cmbProj.SelectedValue Is Nothing OrElse TypeOf cmbProj.SelectedValue Is DataRowView Then
            EasyGrid1.Reset()
            Exit Sub
        End If
        ' The scheme ID is put directly into SourceString. Retrieve's two arguments fill the two @
        ' marks: here no extra condition, and newest first.
        EasyGrid1.SourceString = "Select FYear,FMonth from gz_projects_pay Where FProjID=" & CInt(cmbProj.SelectedValue) & " @ order by @"
        EasyGrid1.Retrieve("", "FYear desc,FMonth desc")
    End Sub

    Private Sub cmbProj_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProj.SelectedIndexChanged
        ' The grid has no columns until Load adds them, so index changes raised earlier are
        ' ignored.
        If EasyGrid1.Cols.Count > 0 Then LoadMonths()
    End Sub

    Private Sub btnNewMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewMonth.Click
        If cmbProj.SelectedValue Is Nothing Then
            MsgBox("请先选择工资方案！", MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End If
        Dim ProjID As Integer = CInt(cmbProj.SelectedValue)
        Dim Year As Integer = CInt(nudYear.Value), Month As Integer = CInt(nudMonth.Value)
        ' A month that already exists is not inserted again, so clicking twice is harmless. A new
        ' month starts with FCheck 0.
        If CnnAccount.GetSingleValue("Select count(*) from gz_projects_pay Where FProjID=@p1 And FYear=@p2 And FMonth=@p3", ProjID, Year, Month) = 0 Then
            CnnAccount.Execute("Insert Into gz_projects_pay(FProjID,FYear,FMonth,FCheck) Values(@p1,@p2,@p3,0)", ProjID, Year, Month)
        End If
        LoadMonths()
        ' Moves the grid to the month just created or found, so OK can be pressed straight away.
        For i As Integer = 0 To EasyGrid1.Rows.Count - 1
            If Val(EasyGrid1.Item(i, "FYear")) = Year And Val(EasyGrid1.Item(i, "FMonth")) = Month Then EasyGrid1.Row = i
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' A scheme and a month row must both be chosen before the caller may open frmPayMgr.
        If cmbProj.SelectedValue Is Nothing OrElse EasyGrid1.Row < 0 Then
            MsgBox("请选择工资方案及月份！", MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class

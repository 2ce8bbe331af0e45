''' <summary>
''' 工资方案分配: which employees belong to which scheme, one gz_pay_standard row (FProjID, FEmpID) each, as
''' frmPayMgr's 添加人员 reads them. Added employees start with no standard amounts; a removed one loses his.
''' </summary>
Public Class frmDistributeProj

    Private Sub frmDistributeProj_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        lstEmp.DisplayMember = "FText"
        lstEmp.ValueMember = "FID"
        lstProjEmp.DisplayMember = "FText"
        lstProjEmp.ValueMember = "FID"
        cmbProj.DisplayMember = "FProjName"
        cmbProj.ValueMember = "FProjID"
        cmbProj.DataSource = CnnMain.GetDataTable("Select FProjID,FProjName from gz_Projects Order by FIndex,FProjID")
        LoadEmployees()
    End Sub

    Private Function ProjID() As Integer
        ' No scheme, or a value read before the combo has bound its rows, gives 0, which Add and
        ' Remove take as nothing to do.
        If cmbProj.SelectedValue Is Nothing OrElse TypeOf cmbProj.SelectedValue Is DataRowView Then Return 0
        Return CInt(cmbProj.SelectedValue)
    End Function

    ' Left the employees in service not in the scheme, right those in it, by code.
    Private Sub LoadEmployees()
        ' One template serves both lists: the @ becomes Not In for the left list and In for the
        ' right, both with the current scheme as @p1, so the active employees are split by
        ' membership.
        Dim Sql As String = "Select FID,FCode,FName from t_Employee Where FDisabled=0 And FID @ (Select FEmpID from gz_pay_standard Where FProjID=@p1) Order by FCode"
        lstEmp.DataSource = Texts(CnnMain.GetDataTable(Sql.Replace("FID @", "FID Not In"), ProjID()))
        lstProjEmp.DataSource = Texts(CnnMain.GetDataTable(Sql.Replace("FID @", "FID In"), ProjID()))
        ' The selections are cleared after the rebind so that Add and Remove act only on rows the
        ' user picks afterwards.
        lstEmp.ClearSelected()
        lstProjEmp.ClearSelected()
    End Sub

    Private Function Texts(ByVal dt As DataTable) As DataTable
        ' Adds the display column to the fetched table itself: code and name joined by a space, a
        ' null part becoming an empty string.
        dt.Columns.Add("FText", GetType(String))
        For Each row As DataRow In dt.Rows
            row("FText") = Easy.Win.EasyFC.IsNull(row("FCode"), "") & " " & Easy.Win.EasyFC.IsNull(row("FName"), "")
        Next
        Return dt
    End Function

    Private Sub cmbProj_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProj.SelectionChangeCommitted
        LoadEmployees()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If ProjID() = 0 Then Exit Sub
        For Each Item As DataRowView In lstEmp.SelectedItems
            ' Each selected employee gets a bare row holding only the scheme and employee ids, so
            ' his standard amounts start empty.
            CnnMain.Execute("Insert Into gz_pay_standard(FProjID,FEmpID) Values(@p1,@p2)", ProjID(), Item("FID"))
        Next
        LoadEmployees()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If ProjID() = 0 OrElse lstProjEmp.SelectedItems.Count = 0 Then Exit Sub
        ' Asked first because deleting the gz_pay_standard row also drops that employee's standard
        ' pay in this scheme.
        If MsgBox("移出的人员的标准工资将被删除，确定吗？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, ApplicationTitle) <> MsgBoxResult.Yes Then Exit Sub
        For Each Item As DataRowView In lstProjEmp.SelectedItems
            CnnMain.Execute("Delete from gz_pay_standard Where FProjID=@p1 And FEmpID=@p2", ProjID(), Item("FID"))
        Next
        LoadEmployees()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class

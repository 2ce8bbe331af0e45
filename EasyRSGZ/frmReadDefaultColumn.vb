Imports Easy.Win
Imports Easy.Win.EasyFC

' 读入标准工资列: the chosen pay column of each shown employee is read from his standard pay of the scheme
' (Gz_pay_Standard, as 添加人员 copies it) into the grid, which then saves it.
Friend Class frmReadDefaultColumn
    ''' <summary>
    ''' Load and btnOK_Click use these fields, so they are set before the form loads: the scheme and
    ''' its name, the grid that receives the values, and the status labels that show progress and
    ''' the range.
    ''' </summary>
    Friend ProjID As Integer
    Friend ProjName As String
    Friend Grid As Easy.Win.EasyGrid
    Friend stbState As System.Windows.Forms.ToolStripStatusLabel
    Friend stbHelp As System.Windows.Forms.ToolStripStatusLabel

    Private Sub frmReadDefaultColumn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        Me.Text = Me.Text & "－" & ProjName
        cmbColumn.DisplayMember = "FColumnDesc"
        cmbColumn.ValueMember = "FColumnName"
        ' Only columns with a description are offered, in FIndex order; FColumnName is used both
        ' as the Gz_pay_Standard field and as the grid column.
        cmbColumn.DataSource = CnnMain.GetDataTable("Select FColumnName,FColumnDesc from gz_column Where FProjID=@p1 And FColumnDesc<>'' order by FIndex", ProjID)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' An empty column list leaves nothing selected, and then nothing is read.
        If cmbColumn.SelectedValue Is Nothing Then Exit Sub
        Dim Column As String = cmbColumn.SelectedValue
        Try
            ' The Tag reads "sys" only while the loop writes values, and it is cleared before
            ' Update saves them.
            Grid.Tag = "sys"
            For i As Integer = 0 To Grid.Rows.Count - 1
                stbState.Text = "正在读入第" & (i + 1) & "/" & Grid.Rows.Count & "位员工的" & cmbColumn.Text & "..."
                ' An employee without a row there keeps his value.
                Dim v As Object = CnnMain.GetSingleValue("Select " & Column & " from Gz_pay_Standard Where FProjID=@p1 And FEmpID=@p2", ProjID, Grid.Item(i, "FEmpID"))
                If v IsNot Nothing Then Grid.Item(i, Column, EasyGrid.BufferNameEnum.Primary, True) = v
            Next
            Grid.Tag = ""
            Grid.Update()
            stbState.Text = "就绪"
            ' The count is every row of the grid, including rows that kept their value.
            MsgBox("成功读入" & Grid.Rows.Count & "位员工的" & cmbColumn.Text & "！" & vbCrLf & "范围：" & stbHelp.Text, MsgBoxStyle.Information, "提示")
            Me.Close()
        Catch ex As Exception
            ' The form stays open, so the read can be run again.
            stbState.Text = "就绪"
            MsgBox("读取工资数据失败，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
        End Try
    End Sub
End Class

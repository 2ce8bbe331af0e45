Imports Easy.Win
Imports Easy.Win.EasyFC

' 读入历史月份列: the chosen pay column of each shown employee is read from an earlier month of the scheme (gz_pay)
' into the grid, which then saves it.
Friend Class frmReadHisColumn
    Friend ProjID As Integer
    Friend ProjName As String
    Friend Year As Integer
    Friend Month As Integer
    Friend Grid As Easy.Win.EasyGrid
    Friend stbState As System.Windows.Forms.ToolStripStatusLabel
    Friend stbHelp As System.Windows.Forms.ToolStripStatusLabel

    Private Sub frmReadHisColumn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        Me.Text = Me.Text & "－" & ProjName
        cmbColumn.DisplayMember = "FColumnDesc"
        cmbColumn.ValueMember = "FColumnName"
        cmbColumn.DataSource = CnnMain.GetDataTable("Select FColumnName,FColumnDesc from gz_column Where FProjID=@p1 And FColumnDesc<>'' order by FIndex", ProjID)
        ' The month before this one (month 1 and the year's month 13 look back into the year before).
        If Month > 1 And Month < 13 Then
            nudYear.Value = Year
            nudMonth.Value = Month - 1
        Else
            nudYear.Value = Year - 1
            nudMonth.Value = 12
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If cmbColumn.SelectedValue Is Nothing Then Exit Sub
        Dim Column As String = cmbColumn.SelectedValue
        Try
            Grid.Tag = "sys"
            For i As Integer = 0 To Grid.Rows.Count - 1
                stbState.Text = "正在读入第" & (i + 1) & "/" & Grid.Rows.Count & "位员工的" & cmbColumn.Text & "..."
                ' An employee without a row there keeps his value.
                Dim v As Object = CnnMain.GetSingleValue("Select " & Column & " from gz_pay Where FProjID=@p1 And FYear=@p2 And FMonth=@p3 And FEmpID=@p4", ProjID, CInt(nudYear.Value), CInt(nudMonth.Value), Grid.Item(i, "FEmpID"))
                If v IsNot Nothing Then Grid.Item(i, Column, EasyGrid.BufferNameEnum.Primary, True) = v
            Next
            Grid.Tag = ""
            Grid.Update()
            stbState.Text = "就绪"
            MsgBox("成功读入" & Grid.Rows.Count & "位员工" & nudYear.Value & "年" & nudMonth.Value & "月份的" & cmbColumn.Text & "！" & vbCrLf & "范围：" & stbHelp.Text, MsgBoxStyle.Information, "提示")
            Me.Close()
        Catch ex As Exception
            stbState.Text = "就绪"
            MsgBox("读取工资数据失败，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
        End Try
    End Sub
End Class

Imports Easy.Win
Imports Easy.Win.EasyFC

' 数据接口设置 of frmReadSumData: the target pay column of read type DataType in scheme ProjID (t_r_syspara
' "<ProjID>-<DataType>-Column", read back by frmReadSumData, frmReadAllData and frmPayMgr), and the public values
' "-CommandText", "-Visible" and, for the overtime types 5-7, "-DataStyle" ("0" hours, "1" days) that frmPayMgr's
' menu and the reads use.
Friend Class frmReadSumDataSet
    Friend ProjID As Integer
    Friend DataType As Short

    Private Function Key(ByVal Name As String) As String
        Return ProjID & "-" & DataType & "-" & Name
    End Function

    Private Sub frmReadSumDataSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        cmbColumn.DisplayMember = "FColumnDesc"
        cmbColumn.ValueMember = "FColumnName"
        cmbColumn.DataSource = CnnMain.GetDataTable("Select FColumnName,FColumnDesc from gz_column Where FProjID=@p1 And FColumnDesc<>'' order by FIndex", ProjID)
        cmbColumn.SelectedValue = IsNull(CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey=@p1", Key("Column")), "")
        txtCommandText.Text = IsNull(EasyUser.ReadPublicValue(Key("CommandText"), ""), "")
        ' Types 0 to 11 are shown unless hidden; 12 to 16 only once shown (as frmPayMgr's menu reads them).
        chkVisible.Checked = IsNull(EasyUser.ReadPublicValue(Key("Visible"), IIf(DataType <= 11, "1", "0")), "") = "1"
        cmbDataStyle.Items.AddRange(New Object() {"小时", "天"})
        cmbDataStyle.SelectedIndex = IIf(EasyUser.ReadPublicValue(Key("DataStyle"), 0) = "0", 0, 1)
        cmbDataStyle.Enabled = DataType >= 5 And DataType <= 7
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        CnnMain.Execute("Delete from t_r_syspara Where FKey=@p1", Key("Column"))
        If cmbColumn.SelectedValue IsNot Nothing Then
            CnnMain.Execute("Insert Into t_r_syspara(FKey,FValue) Values(@p1,@p2)", Key("Column"), cmbColumn.SelectedValue)
        End If
        If txtCommandText.Text.Trim <> "" Then EasyUser.SavePublicValue(Key("CommandText"), txtCommandText.Text.Trim)
        EasyUser.SavePublicValue(Key("Visible"), IIf(chkVisible.Checked, "1", "0"))
        If cmbDataStyle.Enabled Then EasyUser.SavePublicValue(Key("DataStyle"), cmbDataStyle.SelectedIndex)
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class

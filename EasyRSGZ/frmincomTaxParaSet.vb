''' <summary>
''' 扣缴个人所得税报告表参数设置: per scheme, the t_r_syspara keys frmPayMgr's tax report reads —
''' 个税绑定字段-&lt;ProjID&gt;-&lt;item&gt; (the pay column bound to a report column) with its fixed value
''' …&lt;item&gt;UDF, and 个税公式-&lt;ProjID&gt;-&lt;formula&gt; (the report's expressions and the item taking part).
''' </summary>
Public Class frmincomTaxParaSet
    ' The scheme the fields show.
    Dim ProjID As Integer
    ''' <summary>
    ''' Item i goes with cmbBind and txtUDF number i+1 and forms the keys
    ''' 个税绑定字段-&lt;ProjID&gt;-&lt;item&gt; and &lt;item&gt;UDF.
    ''' </summary>
    Dim BindItems() As String = {"不计入工薪收入的补贴、津贴", "减费用额", "扣缴所得税"}
    ''' <summary>
    ''' Item i goes with txtFormula number i+1 under the key 个税公式-&lt;ProjID&gt;-&lt;item&gt;.
    ''' </summary>
    Dim FormulaItems() As String = {"应纳税所得额公式", "税率公式", "速扣公式"}

    Private Sub frmincomTaxParaSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        cmbProj.DisplayMember = "FProjName"
        cmbProj.ValueMember = "FProjID"
        cmbProj.DataSource = CnnMain.GetDataTable("Select FProjID,FProjName from gz_Projects Order by FIndex,FProjID")
        ReadSetting()
    End Sub

    ''' <summary>
    ''' The controls are returned in the same order as BindItems, so index i pairs a control with
    ''' its item.
    ''' </summary>
    Private Function BindCombos() As ComboBox()
        Return New ComboBox() {cmbBind1, cmbBind2, cmbBind3}
    End Function

    Private Function UDFTexts() As TextBox()
        Return New TextBox() {txtUDF1, txtUDF2, txtUDF3}
    End Function

    Private Function FormulaTexts() As TextBox()
        Return New TextBox() {txtFormula1, txtFormula2, txtFormula3}
    End Function

    ''' <summary>
    ''' A missing key or a null value gives "".
    ''' </summary>
    Private Function Value(ByVal Key As String) As String
        Return Easy.Win.EasyFC.IsNull(CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey=@p1", Key), "")
    End Function

    Private Sub SaveValue(ByVal Key As String, ByVal Value As String)
        ' Deleting before inserting keeps one row per key, whether or not the key existed before.
        CnnMain.Execute("Delete from t_r_syspara Where FKey=@p1", Key)
        CnnMain.Execute("Insert Into t_r_syspara(FKey,FValue) Values(@p1,@p2)", Key, Value)
    End Sub

    ' A combo of the scheme's pay columns (the first entry empty: none), on the stored column.
    Private Sub FillColumns(ByVal Combo As ComboBox, ByVal Selected As String)
        Dim dt As DataTable = CnnMain.GetDataTable("Select FColumnName,FColumnDesc from gz_column Where FProjID=@p1 And FColumnDesc<>'' Order by FIndex", ProjID)
        ' An empty first row lets "none" be picked, and picking it saves "".
        Dim row As DataRow = dt.NewRow()
        row("FColumnName") = ""
        row("FColumnDesc") = ""
        dt.Rows.InsertAt(row, 0)
        Combo.DisplayMember = "FColumnDesc"
        Combo.ValueMember = "FColumnName"
        Combo.DataSource = dt
        Combo.SelectedIndex = 0
        For i As Integer = 0 To dt.Rows.Count - 1
            ' The stored name is matched without regard to case; with no match the combo stays on
            ' the empty row, so a column since removed from the scheme is saved as "" on the next
            ' save.
            If String.Equals(CStr(dt.Rows(i)("FColumnName")), Selected, StringComparison.OrdinalIgnoreCase) Then Combo.SelectedIndex = i
        Next
    End Sub

    Private Sub ReadSetting()
        ' Skips when no scheme is selected, or when the value is still a DataRowView.
        If cmbProj.SelectedValue Is Nothing OrElse TypeOf cmbProj.SelectedValue Is DataRowView Then Exit Sub
        ProjID = CInt(cmbProj.SelectedValue)
        For i As Integer = 0 To 2
            FillColumns(BindCombos()(i), Value("个税绑定字段-" & ProjID & "-" & BindItems(i)))
            UDFTexts()(i).Text = Value("个税绑定字段-" & ProjID & "-" & BindItems(i) & "UDF")
            FormulaTexts()(i).Text = Value("个税公式-" & ProjID & "-" & FormulaItems(i))
        Next
        ' The item taking part uses the same column list as the bindings.
        FillColumns(cmbItem, Value("个税公式-" & ProjID & "-参与计算项目"))
    End Sub

    Private Sub SaveSetting()
        ' ProjID is 0 until ReadSetting has loaded a scheme, and then nothing is saved.
        If ProjID = 0 Then Exit Sub
        For i As Integer = 0 To 2
            SaveValue("个税绑定字段-" & ProjID & "-" & BindItems(i), Easy.Win.EasyFC.IsNull(BindCombos()(i).SelectedValue, ""))
            SaveValue("个税绑定字段-" & ProjID & "-" & BindItems(i) & "UDF", Trim(UDFTexts()(i).Text))
            SaveValue("个税公式-" & ProjID & "-" & FormulaItems(i), Trim(FormulaTexts()(i).Text))
        Next
        SaveValue("个税公式-" & ProjID & "-参与计算项目", Easy.Win.EasyFC.IsNull(cmbItem.SelectedValue, ""))
    End Sub

    Private Sub cmbProj_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProj.SelectionChangeCommitted
        ' The save must come first: ProjID still holds the scheme being left, so its fields are
        ' stored under that scheme before ReadSetting switches to the new one.
        SaveSetting()
        ReadSetting()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Only the shown scheme is saved here; other schemes were saved when the selection moved
        ' away from them.
        SaveSetting()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class

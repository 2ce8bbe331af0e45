Imports System.IO
Imports Easy.Win.EasyFC

' 生成银行报盘文件: a text file for the bank with one line per employee shown in pForm's grid,
' "银行帐号,姓名,金额" (the amount from the chosen pay column, two decimals), in the GB2312 code page.
' The chosen column is kept per scheme in the public value "<ProjID>-BankText-Column".
Friend Class frmBankText
    ''' <summary>
    ''' Set by the caller before the form is shown: ProjID keys the saved column choice, ProjName,
    ''' Year and Month name the default file, and pForm's grid supplies the rows and the columns.
    ''' </summary>
    Friend ProjID As Integer
    Friend ProjName As String
    Friend Year As Integer
    Friend Month As Integer
    Friend pForm As frmPayMgr

    Private Sub frmBankText_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        Me.Text = Me.Text & "－" & ProjName
        Dim t As New DataTable
        t.Columns.Add("FieldName")
        t.Columns.Add("Caption")
        For Each c As Easy.Win.EasyGrid.Column In pForm.EasyGrid1.Cols
            ' Only gz_ pay columns whose type is not text are offered; LCase lets an upper-case
            ' field name match as well.
            If LCase(c.FieldName) Like "gz_*" AndAlso c.FieldType <> Easy.Win.EasyGrid.Column.FieldTypeEnum.String Then t.Rows.Add(c.FieldName, c.Caption)
        Next
        cmbColumn.DisplayMember = "Caption"
        cmbColumn.ValueMember = "FieldName"
        cmbColumn.DataSource = t
        Dim Saved As String = IsNull(EasyUser.ReadPublicValue(ProjID & "-BankText-Column", ""), "")
        ' The column last used for this scheme is reselected; an empty saved value leaves the
        ' combo's default pick.
        If Saved <> "" Then cmbColumn.SelectedValue = Saved
        ' Year and Month are not padded, so month 3 ends the name in 3月银行报盘.txt, placed in the
        ' user's documents folder.
        txtFile.Text = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ProjName & Year & "年" & Month & "月银行报盘.txt")
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim dlg As New SaveFileDialog
        dlg.Filter = "文本文件(*.txt)|*.txt|所有文件(*.*)|*.*"
        dlg.FileName = txtFile.Text
        If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then txtFile.Text = dlg.FileName
        dlg.Dispose()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If cmbColumn.SelectedValue Is Nothing Then
            MsgBox("请选择金额列！", MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End If
        Dim Grid As Easy.Win.EasyGrid = pForm.EasyGrid1
        Dim Lines As New List(Of String)
        For i As Integer = 0 To Grid.Rows.Count - 1
            ' An empty amount counts as 0, and Val with the format gives two decimals: 1234.5
            ' becomes 1234.50; an empty account or name stays an empty field.
            Lines.Add(IsNull(Grid.Item(i, "FGzkh"), "") & "," & IsNull(Grid.Item(i, "FEmpName"), "") & "," & Format(Val(IsNull(Grid.Item(i, cmbColumn.SelectedValue), 0)), "0.00"))
        Next
        Try
            File.WriteAllLines(txtFile.Text, Lines.ToArray, System.Text.Encoding.GetEncoding("GB2312"))
        Catch ex As Exception
            MsgBox("生成银行报盘文件失败，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End Try
        ' Stored only after the file is written, so a failed write keeps the previous choice.
        EasyUser.SavePublicValue(ProjID & "-BankText-Column", cmbColumn.SelectedValue)
        MsgBox("成功生成" & Lines.Count & "位员工的银行报盘文件" & txtFile.Text & "！", MsgBoxStyle.Information, "提示")
        Me.Close()
    End Sub
End Class

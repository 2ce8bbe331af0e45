<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmincomTaxParaSet
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbProj = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmbBind1 = New System.Windows.Forms.ComboBox
        Me.txtUDF1 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmbBind2 = New System.Windows.Forms.ComboBox
        Me.txtUDF2 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmbBind3 = New System.Windows.Forms.ComboBox
        Me.txtUDF3 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtFormula1 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtFormula2 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtFormula3 = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.cmbItem = New System.Windows.Forms.ComboBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "工资方案:"
        '
        'cmbProj
        '
        Me.cmbProj.Location = New System.Drawing.Point(170, 12)
        Me.cmbProj.Name = "cmbProj"
        Me.cmbProj.Size = New System.Drawing.Size(200, 20)
        Me.cmbProj.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(170, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "绑定工资项目"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(380, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "或固定值"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 68)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "不计入工薪收入的补贴、津贴:"
        '
        'cmbBind1
        '
        Me.cmbBind1.Location = New System.Drawing.Point(170, 64)
        Me.cmbBind1.Name = "cmbBind1"
        Me.cmbBind1.Size = New System.Drawing.Size(200, 20)
        Me.cmbBind1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'txtUDF1
        '
        Me.txtUDF1.Location = New System.Drawing.Point(380, 64)
        Me.txtUDF1.Name = "txtUDF1"
        Me.txtUDF1.Size = New System.Drawing.Size(100, 21)
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "减费用额:"
        '
        'cmbBind2
        '
        Me.cmbBind2.Location = New System.Drawing.Point(170, 92)
        Me.cmbBind2.Name = "cmbBind2"
        Me.cmbBind2.Size = New System.Drawing.Size(200, 20)
        Me.cmbBind2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'txtUDF2
        '
        Me.txtUDF2.Location = New System.Drawing.Point(380, 92)
        Me.txtUDF2.Name = "txtUDF2"
        Me.txtUDF2.Size = New System.Drawing.Size(100, 21)
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 124)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "扣缴所得税:"
        '
        'cmbBind3
        '
        Me.cmbBind3.Location = New System.Drawing.Point(170, 120)
        Me.cmbBind3.Name = "cmbBind3"
        Me.cmbBind3.Size = New System.Drawing.Size(200, 20)
        Me.cmbBind3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'txtUDF3
        '
        Me.txtUDF3.Location = New System.Drawing.Point(380, 120)
        Me.txtUDF3.Name = "txtUDF3"
        Me.txtUDF3.Size = New System.Drawing.Size(100, 21)
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 164)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "应纳税所得额公式:"
        '
        'txtFormula1
        '
        Me.txtFormula1.Location = New System.Drawing.Point(170, 160)
        Me.txtFormula1.Name = "txtFormula1"
        Me.txtFormula1.Size = New System.Drawing.Size(310, 21)
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 192)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = "税率公式:"
        '
        'txtFormula2
        '
        Me.txtFormula2.Location = New System.Drawing.Point(170, 188)
        Me.txtFormula2.Name = "txtFormula2"
        Me.txtFormula2.Size = New System.Drawing.Size(310, 21)
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 220)
        Me.Label9.Name = "Label9"
        Me.Label9.Text = "速扣公式:"
        '
        'txtFormula3
        '
        Me.txtFormula3.Location = New System.Drawing.Point(170, 216)
        Me.txtFormula3.Name = "txtFormula3"
        Me.txtFormula3.Size = New System.Drawing.Size(310, 21)
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 248)
        Me.Label10.Name = "Label10"
        Me.Label10.Text = "参与计算项目:"
        '
        'cmbItem
        '
        Me.cmbItem.Location = New System.Drawing.Point(170, 244)
        Me.cmbItem.Name = "cmbItem"
        Me.cmbItem.Size = New System.Drawing.Size(200, 20)
        Me.cmbItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(314, 284)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 23)
        Me.btnOK.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(400, 284)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 23)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Text = "取消(&C)"
        '
        'frmincomTaxParaSet
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(496, 320)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbProj)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbBind1)
        Me.Controls.Add(Me.txtUDF1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmbBind2)
        Me.Controls.Add(Me.txtUDF2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmbBind3)
        Me.Controls.Add(Me.txtUDF3)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtFormula1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtFormula2)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtFormula3)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.cmbItem)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmincomTaxParaSet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "扣缴个人所得税报告表参数设置"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbProj As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbBind1 As System.Windows.Forms.ComboBox
    Friend WithEvents txtUDF1 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbBind2 As System.Windows.Forms.ComboBox
    Friend WithEvents txtUDF2 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbBind3 As System.Windows.Forms.ComboBox
    Friend WithEvents txtUDF3 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtFormula1 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtFormula2 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtFormula3 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmbItem As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGzReadCommandMgr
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
        Me.lstCommand = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtCommandText = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbColumn = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.nudIndex = New System.Windows.Forms.NumericUpDown
        Me.chkVisible = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtSourceString = New System.Windows.Forms.TextBox
        Me.btnNew = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lstCommand
        '
        Me.lstCommand.IntegralHeight = False
        Me.lstCommand.Location = New System.Drawing.Point(12, 12)
        Me.lstCommand.Name = "lstCommand"
        Me.lstCommand.Size = New System.Drawing.Size(180, 376)
        Me.lstCommand.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(204, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "命令名称："
        '
        'txtCommandText
        '
        Me.txtCommandText.Location = New System.Drawing.Point(280, 12)
        Me.txtCommandText.Name = "txtCommandText"
        Me.txtCommandText.Size = New System.Drawing.Size(180, 21)
        Me.txtCommandText.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(204, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "目标工资列："
        '
        'cmbColumn
        '
        Me.cmbColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColumn.Location = New System.Drawing.Point(280, 39)
        Me.cmbColumn.Name = "cmbColumn"
        Me.cmbColumn.Size = New System.Drawing.Size(180, 20)
        Me.cmbColumn.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(204, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "顺序号："
        '
        'nudIndex
        '
        Me.nudIndex.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudIndex.Location = New System.Drawing.Point(280, 66)
        Me.nudIndex.Name = "nudIndex"
        Me.nudIndex.Size = New System.Drawing.Size(60, 21)
        Me.nudIndex.TabIndex = 6
        '
        'chkVisible
        '
        Me.chkVisible.Location = New System.Drawing.Point(360, 68)
        Me.chkVisible.Name = "chkVisible"
        Me.chkVisible.Size = New System.Drawing.Size(100, 16)
        Me.chkVisible.TabIndex = 7
        Me.chkVisible.Text = "在菜单中显示"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(204, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(344, 30)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "数据来源SQL：第1列为人员内码，第2列为数值；" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "可用@startdate、@enddate、@year、@month。"
        '
        'txtSourceString
        '
        Me.txtSourceString.Multiline = True
        Me.txtSourceString.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSourceString.Location = New System.Drawing.Point(204, 124)
        Me.txtSourceString.Name = "txtSourceString"
        Me.txtSourceString.Size = New System.Drawing.Size(344, 228)
        Me.txtSourceString.TabIndex = 9
        '
        'btnNew
        '
        Me.btnNew.Location = New System.Drawing.Point(204, 364)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(75, 23)
        Me.btnNew.TabIndex = 10
        Me.btnNew.Text = "新增(&N)"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(293, 364)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 11
        Me.btnSave.Text = "保存(&S)"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(382, 364)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 12
        Me.btnDelete.Text = "删除(&D)"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(471, 364)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 13
        Me.btnClose.Text = "关闭(&X)"
        '
        'frmGzReadCommandMgr
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(560, 400)
        Me.Controls.Add(Me.lstCommand)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtCommandText)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbColumn)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.nudIndex)
        Me.Controls.Add(Me.chkVisible)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtSourceString)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGzReadCommandMgr"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "数据读入命令管理"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents lstCommand As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCommandText As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbColumn As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents nudIndex As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkVisible As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSourceString As System.Windows.Forms.TextBox
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class

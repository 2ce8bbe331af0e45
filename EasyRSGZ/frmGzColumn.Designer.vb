<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGzColumn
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
        Me.txtProjName = New System.Windows.Forms.TextBox
        Me.btnAddProj = New System.Windows.Forms.Button
        Me.btnRenameProj = New System.Windows.Forms.Button
        Me.btnDelProj = New System.Windows.Forms.Button
        Me.EasyGrid1 = New Easy.Win.EasyGrid
        Me.btnAddCol = New System.Windows.Forms.Button
        Me.btnAddTextCol = New System.Windows.Forms.Button
        Me.btnDelCol = New System.Windows.Forms.Button
        Me.btnUp = New System.Windows.Forms.Button
        Me.btnDown = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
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
        Me.cmbProj.Location = New System.Drawing.Point(80, 12)
        Me.cmbProj.Name = "cmbProj"
        Me.cmbProj.Size = New System.Drawing.Size(160, 20)
        Me.cmbProj.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'txtProjName
        '
        Me.txtProjName.Location = New System.Drawing.Point(250, 12)
        Me.txtProjName.Name = "txtProjName"
        Me.txtProjName.Size = New System.Drawing.Size(140, 21)
        '
        'btnAddProj
        '
        Me.btnAddProj.Location = New System.Drawing.Point(400, 11)
        Me.btnAddProj.Name = "btnAddProj"
        Me.btnAddProj.Size = New System.Drawing.Size(80, 23)
        Me.btnAddProj.Text = "新增方案"
        '
        'btnRenameProj
        '
        Me.btnRenameProj.Location = New System.Drawing.Point(486, 11)
        Me.btnRenameProj.Name = "btnRenameProj"
        Me.btnRenameProj.Size = New System.Drawing.Size(80, 23)
        Me.btnRenameProj.Text = "方案改名"
        '
        'btnDelProj
        '
        Me.btnDelProj.Location = New System.Drawing.Point(572, 11)
        Me.btnDelProj.Name = "btnDelProj"
        Me.btnDelProj.Size = New System.Drawing.Size(80, 23)
        Me.btnDelProj.Text = "删除方案"
        '
        'EasyGrid1
        '
        Me.EasyGrid1.Location = New System.Drawing.Point(12, 44)
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.Size = New System.Drawing.Size(760, 340)
        Me.EasyGrid1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        '
        'btnAddCol
        '
        Me.btnAddCol.Location = New System.Drawing.Point(12, 396)
        Me.btnAddCol.Name = "btnAddCol"
        Me.btnAddCol.Size = New System.Drawing.Size(80, 23)
        Me.btnAddCol.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnAddCol.Text = "增加项目"
        '
        'btnAddTextCol
        '
        Me.btnAddTextCol.Location = New System.Drawing.Point(98, 396)
        Me.btnAddTextCol.Name = "btnAddTextCol"
        Me.btnAddTextCol.Size = New System.Drawing.Size(100, 23)
        Me.btnAddTextCol.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnAddTextCol.Text = "增加文本项目"
        '
        'btnDelCol
        '
        Me.btnDelCol.Location = New System.Drawing.Point(204, 396)
        Me.btnDelCol.Name = "btnDelCol"
        Me.btnDelCol.Size = New System.Drawing.Size(80, 23)
        Me.btnDelCol.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnDelCol.Text = "删除项目"
        '
        'btnUp
        '
        Me.btnUp.Location = New System.Drawing.Point(290, 396)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(60, 23)
        Me.btnUp.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnUp.Text = "上移"
        '
        'btnDown
        '
        Me.btnDown.Location = New System.Drawing.Point(356, 396)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(60, 23)
        Me.btnDown.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnDown.Text = "下移"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(606, 396)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 23)
        Me.btnSave.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnSave.Text = "保存(&S)"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(692, 396)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 23)
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnClose.Text = "关闭(&C)"
        '
        'frmGzColumn
        '
        Me.CancelButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 431)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbProj)
        Me.Controls.Add(Me.txtProjName)
        Me.Controls.Add(Me.btnAddProj)
        Me.Controls.Add(Me.btnRenameProj)
        Me.Controls.Add(Me.btnDelProj)
        Me.Controls.Add(Me.EasyGrid1)
        Me.Controls.Add(Me.btnAddCol)
        Me.Controls.Add(Me.btnAddTextCol)
        Me.Controls.Add(Me.btnDelCol)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnClose)
        Me.Name = "frmGzColumn"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "工资方案管理"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbProj As System.Windows.Forms.ComboBox
    Friend WithEvents txtProjName As System.Windows.Forms.TextBox
    Friend WithEvents btnAddProj As System.Windows.Forms.Button
    Friend WithEvents btnRenameProj As System.Windows.Forms.Button
    Friend WithEvents btnDelProj As System.Windows.Forms.Button
    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid
    Friend WithEvents btnAddCol As System.Windows.Forms.Button
    Friend WithEvents btnAddTextCol As System.Windows.Forms.Button
    Friend WithEvents btnDelCol As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class

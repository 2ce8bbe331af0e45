Partial Public Class frmAttachDB

    'Windows 窗体将重写 dispose 以清除组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDBName As System.Windows.Forms.TextBox
    Friend WithEvents txtMDFFile As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnGetMdfFile As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtDBName = New System.Windows.Forms.TextBox
        Me.txtMDFFile = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnGetMdfFile = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "数据库名称："
        '
        'txtDBName
        '
        Me.txtDBName.Location = New System.Drawing.Point(104, 16)
        Me.txtDBName.Name = "txtDBName"
        Me.txtDBName.Size = New System.Drawing.Size(302, 21)
        Me.txtDBName.TabIndex = 1
        Me.txtDBName.Text = ""
        '
        'txtMDFFile
        '
        Me.txtMDFFile.Location = New System.Drawing.Point(104, 48)
        Me.txtMDFFile.Name = "txtMDFFile"
        Me.txtMDFFile.Size = New System.Drawing.Size(302, 21)
        Me.txtMDFFile.TabIndex = 17
        Me.txtMDFFile.Text = ""
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 17)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "数据库文件："
        '
        'btnGetMdfFile
        '
        Me.btnGetMdfFile.Location = New System.Drawing.Point(408, 47)
        Me.btnGetMdfFile.Name = "btnGetMdfFile"
        Me.btnGetMdfFile.Size = New System.Drawing.Size(16, 23)
        Me.btnGetMdfFile.TabIndex = 18
        Me.btnGetMdfFile.Text = ">"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(240, 120)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 19
        Me.btnOK.Text = "附加(&A)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(328, 120)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 19
        Me.btnCancel.Text = "放弃(&C)"
        '
        'frmAttachDB
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(440, 173)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnGetMdfFile)
        Me.Controls.Add(Me.txtMDFFile)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDBName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAttachDB"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "附加数据库"
        Me.ResumeLayout(False)

    End Sub

End Class

Option Strict Off
Option Explicit On
Partial Class frmDBRestore
#Region "Windows 窗体设计器生成的代码 "
	Public Sub New()
		MyBase.New()
		'该调用是 Windows 窗体设计器所必需的。
		InitializeComponent()
	End Sub
	'Windows 窗体设计器需要它
	Private components As System.ComponentModel.IContainer
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	'注意:  以下过程是 Windows 窗体设计器所必需的
	'可以使用 Windows 窗体设计器修改它。
	'不要使用代码编辑器修改它。
	Friend WithEvents txtDBName As System.Windows.Forms.TextBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents txtDBBackFile As System.Windows.Forms.TextBox
	Friend WithEvents btnGetBackFile As System.Windows.Forms.Button
	Friend WithEvents txtDBPath As System.Windows.Forms.TextBox
	Friend WithEvents btnGetDBPath As System.Windows.Forms.Button
	Friend WithEvents lblDBPath As System.Windows.Forms.Label
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtDBName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtDBBackFile = New System.Windows.Forms.TextBox
        Me.btnGetBackFile = New System.Windows.Forms.Button
        Me.txtDBPath = New System.Windows.Forms.TextBox
        Me.btnGetDBPath = New System.Windows.Forms.Button
        Me.lblDBPath = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtDBName
        '
        Me.txtDBName.Location = New System.Drawing.Point(92, 46)
        Me.txtDBName.Name = "txtDBName"
        Me.txtDBName.Size = New System.Drawing.Size(294, 21)
        Me.txtDBName.TabIndex = 4
        Me.txtDBName.Text = ""
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(79, 17)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "还原数据库："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 17)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "备份文件："
        '
        'txtDBBackFile
        '
        Me.txtDBBackFile.Location = New System.Drawing.Point(92, 18)
        Me.txtDBBackFile.Name = "txtDBBackFile"
        Me.txtDBBackFile.Size = New System.Drawing.Size(282, 21)
        Me.txtDBBackFile.TabIndex = 1
        Me.txtDBBackFile.Text = ""
        '
        'btnGetBackFile
        '
        Me.btnGetBackFile.Location = New System.Drawing.Point(374, 18)
        Me.btnGetBackFile.Name = "btnGetBackFile"
        Me.btnGetBackFile.Size = New System.Drawing.Size(14, 21)
        Me.btnGetBackFile.TabIndex = 2
        Me.btnGetBackFile.Text = ">"
        '
        'txtDBPath
        '
        Me.txtDBPath.Location = New System.Drawing.Point(92, 74)
        Me.txtDBPath.Name = "txtDBPath"
        Me.txtDBPath.Size = New System.Drawing.Size(282, 21)
        Me.txtDBPath.TabIndex = 6
        Me.txtDBPath.Text = ""
        '
        'btnGetDBPath
        '
        Me.btnGetDBPath.Location = New System.Drawing.Point(374, 74)
        Me.btnGetDBPath.Name = "btnGetDBPath"
        Me.btnGetDBPath.Size = New System.Drawing.Size(14, 21)
        Me.btnGetDBPath.TabIndex = 7
        Me.btnGetDBPath.Text = ">"
        '
        'lblDBPath
        '
        Me.lblDBPath.AutoSize = True
        Me.lblDBPath.Location = New System.Drawing.Point(10, 76)
        Me.lblDBPath.Name = "lblDBPath"
        Me.lblDBPath.Size = New System.Drawing.Size(79, 17)
        Me.lblDBPath.TabIndex = 5
        Me.lblDBPath.Text = "数据库路径："
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(304, 154)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "取消(&C)"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(208, 154)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "确定(&O)"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(96, 104)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(280, 44)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "注意：如果还原的数据库已经存在，则覆盖该数据库；如果还原的数据库不存在，则必须指定新建的数据库路径。"
        '
        'frmDBRestore
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(400, 197)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtDBName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDBBackFile)
        Me.Controls.Add(Me.btnGetBackFile)
        Me.Controls.Add(Me.txtDBPath)
        Me.Controls.Add(Me.btnGetDBPath)
        Me.Controls.Add(Me.lblDBPath)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDBRestore"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "还原数据库"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class

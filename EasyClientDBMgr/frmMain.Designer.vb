Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnBackup As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnResore As System.Windows.Forms.Button
    Friend WithEvents cmbDBName As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtMDFFile As System.Windows.Forms.TextBox
    Friend WithEvents txtLDFFile As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnDetachDB As System.Windows.Forms.Button
    Friend WithEvents btnChgUserPWD As System.Windows.Forms.Button
    Friend WithEvents btnAttachDB As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.cmbDBName = New System.Windows.Forms.ComboBox
        Me.btnBackup = New System.Windows.Forms.Button
        Me.btnResore = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnAttachDB = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtMDFFile = New System.Windows.Forms.TextBox
        Me.txtLDFFile = New System.Windows.Forms.TextBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.btnDetachDB = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.btnChgUserPWD = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbDBName
        '
        Me.cmbDBName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDBName.Location = New System.Drawing.Point(112, 8)
        Me.cmbDBName.Name = "cmbDBName"
        Me.cmbDBName.Size = New System.Drawing.Size(302, 20)
        Me.cmbDBName.TabIndex = 5
        '
        'btnBackup
        '
        Me.btnBackup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBackup.Location = New System.Drawing.Point(296, 22)
        Me.btnBackup.Name = "btnBackup"
        Me.btnBackup.Size = New System.Drawing.Size(75, 23)
        Me.btnBackup.TabIndex = 0
        Me.btnBackup.Text = "备份..."
        '
        'btnResore
        '
        Me.btnResore.Location = New System.Drawing.Point(296, 22)
        Me.btnResore.Name = "btnResore"
        Me.btnResore.Size = New System.Drawing.Size(75, 23)
        Me.btnResore.TabIndex = 4
        Me.btnResore.Text = "恢复..."
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(282, 60)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "将一个备份文件恢复到数据库中，还原恢复数据库将丢失备份文件备份之后所有的操作数据；恢复数据库前请停止使用要恢复的数据库；点" & _
            "击【恢复】选择备份文件。"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(326, 400)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "关闭"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(30, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 12)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "数据库名称："
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btnBackup)
        Me.GroupBox1.Location = New System.Drawing.Point(30, 92)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(384, 58)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "备份"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(282, 23)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "将数据库备份到一个指定文件中。"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.btnResore)
        Me.GroupBox2.Location = New System.Drawing.Point(30, 156)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(384, 88)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "恢复"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(30, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "数据文件："
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.btnAttachDB)
        Me.GroupBox3.Location = New System.Drawing.Point(30, 250)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(384, 56)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "附加数据库"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(282, 14)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "将数据库文件附加到SQL Server服务中。"
        '
        'btnAttachDB
        '
        Me.btnAttachDB.Location = New System.Drawing.Point(296, 22)
        Me.btnAttachDB.Name = "btnAttachDB"
        Me.btnAttachDB.Size = New System.Drawing.Size(75, 23)
        Me.btnAttachDB.TabIndex = 1
        Me.btnAttachDB.Text = "附加"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(30, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "日志文件："
        '
        'txtMDFFile
        '
        Me.txtMDFFile.Location = New System.Drawing.Point(112, 36)
        Me.txtMDFFile.Name = "txtMDFFile"
        Me.txtMDFFile.ReadOnly = True
        Me.txtMDFFile.Size = New System.Drawing.Size(302, 21)
        Me.txtMDFFile.TabIndex = 13
        '
        'txtLDFFile
        '
        Me.txtLDFFile.Location = New System.Drawing.Point(112, 62)
        Me.txtLDFFile.Name = "txtLDFFile"
        Me.txtLDFFile.ReadOnly = True
        Me.txtLDFFile.Size = New System.Drawing.Size(302, 21)
        Me.txtLDFFile.TabIndex = 13
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnDetachDB)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Location = New System.Drawing.Point(30, 312)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(384, 72)
        Me.GroupBox4.TabIndex = 12
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "分离数据库"
        '
        'btnDetachDB
        '
        Me.btnDetachDB.Location = New System.Drawing.Point(296, 24)
        Me.btnDetachDB.Name = "btnDetachDB"
        Me.btnDetachDB.Size = New System.Drawing.Size(75, 23)
        Me.btnDetachDB.TabIndex = 1
        Me.btnDetachDB.Text = "分离"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(282, 40)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "将数据库从SQL Server服务中分离，数据库分离后应用程序将无法使用，分离前请停止使用数据库。"
        '
        'btnChgUserPWD
        '
        Me.btnChgUserPWD.Location = New System.Drawing.Point(215, 400)
        Me.btnChgUserPWD.Name = "btnChgUserPWD"
        Me.btnChgUserPWD.Size = New System.Drawing.Size(75, 23)
        Me.btnChgUserPWD.TabIndex = 14
        Me.btnChgUserPWD.Text = "修改密码"
        Me.btnChgUserPWD.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(448, 435)
        Me.Controls.Add(Me.btnChgUserPWD)
        Me.Controls.Add(Me.txtMDFFile)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.cmbDBName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtLDFFile)
        Me.Controls.Add(Me.GroupBox4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SQL Server数据库维护及配置工具"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLoginMaster
    Inherits System.Windows.Forms.Form

    ' 窗体重写 dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer
    Friend WithEvents TxtDBPWD As System.Windows.Forms.TextBox
    Friend WithEvents TxtDBUser As System.Windows.Forms.TextBox
    Friend WithEvents TxtDBServer As System.Windows.Forms.TextBox
    Friend WithEvents rdoCnnectType2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCnnectType1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtUserPWD As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    '注意:下面的过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TxtDBPWD = New System.Windows.Forms.TextBox
        Me.TxtDBUser = New System.Windows.Forms.TextBox
        Me.TxtDBServer = New System.Windows.Forms.TextBox
        Me.rdoCnnectType2 = New System.Windows.Forms.RadioButton
        Me.rdoCnnectType1 = New System.Windows.Forms.RadioButton
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtUserPWD = New System.Windows.Forms.TextBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TxtDBPWD
        '
        Me.TxtDBPWD.Location = New System.Drawing.Point(88, 134)
        Me.TxtDBPWD.Name = "TxtDBPWD"
        Me.TxtDBPWD.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtDBPWD.Size = New System.Drawing.Size(224, 21)
        Me.TxtDBPWD.TabIndex = 5
        '
        'TxtDBUser
        '
        Me.TxtDBUser.Location = New System.Drawing.Point(88, 107)
        Me.TxtDBUser.Name = "TxtDBUser"
        Me.TxtDBUser.Size = New System.Drawing.Size(224, 21)
        Me.TxtDBUser.TabIndex = 3
        Me.TxtDBUser.Text = "sa"
        '
        'TxtDBServer
        '
        Me.TxtDBServer.Location = New System.Drawing.Point(88, 23)
        Me.TxtDBServer.Name = "TxtDBServer"
        Me.TxtDBServer.Size = New System.Drawing.Size(224, 21)
        Me.TxtDBServer.TabIndex = 1
        Me.TxtDBServer.Text = "."
        '
        'rdoCnnectType2
        '
        Me.rdoCnnectType2.Checked = True
        Me.rdoCnnectType2.Location = New System.Drawing.Point(88, 76)
        Me.rdoCnnectType2.Name = "rdoCnnectType2"
        Me.rdoCnnectType2.Size = New System.Drawing.Size(116, 18)
        Me.rdoCnnectType2.TabIndex = 10
        Me.rdoCnnectType2.TabStop = True
        Me.rdoCnnectType2.Text = "SQL Server 身份"
        '
        'rdoCnnectType1
        '
        Me.rdoCnnectType1.Location = New System.Drawing.Point(88, 54)
        Me.rdoCnnectType1.Name = "rdoCnnectType1"
        Me.rdoCnnectType1.Size = New System.Drawing.Size(108, 18)
        Me.rdoCnnectType1.TabIndex = 9
        Me.rdoCnnectType1.Text = "Windows 身份"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 55)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(68, 16)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "连接方式："
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(6, 138)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 14)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "登录密码："
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(6, 111)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 12)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "登录名称："
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(6, 27)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 14)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "服务器名称："
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(363, 12)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 11
        Me.btnOk.Text = "连接(&L)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(363, 54)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "放弃(&C)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "登录密码："
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.TxtDBPWD)
        Me.GroupBox1.Controls.Add(Me.rdoCnnectType1)
        Me.GroupBox1.Controls.Add(Me.TxtDBUser)
        Me.GroupBox1.Controls.Add(Me.rdoCnnectType2)
        Me.GroupBox1.Controls.Add(Me.TxtDBServer)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(335, 168)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "数据库服务器"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtUserPWD)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 186)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(335, 61)
        Me.GroupBox2.TabIndex = 15
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "操作员"
        '
        'txtUserPWD
        '
        Me.txtUserPWD.Location = New System.Drawing.Point(88, 21)
        Me.txtUserPWD.Name = "txtUserPWD"
        Me.txtUserPWD.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUserPWD.Size = New System.Drawing.Size(224, 21)
        Me.txtUserPWD.TabIndex = 14
        '
        'frmLoginMaster
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(454, 271)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLoginMaster"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "连接SQL Server服务器"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class

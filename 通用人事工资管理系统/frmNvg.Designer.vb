<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNvg
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        ModMain.EasyUser.SaveLocalValue("EasyRsGz-Layer", NavigationPanel1.ActiveLayerID)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents NavigationPanel1 As Easy.Win.MainMenu.NavigationPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdPersonalMgr As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPayMgr As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSystemMgr As C1.Win.C1Command.C1Command
    Friend WithEvents cmdHelp As C1.Win.C1Command.C1Command
    Friend WithEvents cmdWebSite As C1.Win.C1Command.C1Command
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCheckOnWorkMgr As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1Command1 As C1.Win.C1Command.C1CommandControl
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents C1CommandControl1 As C1.Win.C1Command.C1CommandControl
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents picQQ As System.Windows.Forms.PictureBox
    Friend WithEvents lblTel As System.Windows.Forms.Label
    Friend WithEvents lblQQ As System.Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AlarmItem1 As Easy.Win.EasyReport.AlarmItem
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents MessageReceiver1 As Easy.Win.EasyReport.MessageReceiver
    Friend WithEvents MessageSender1 As Easy.Win.EasyReport.MessageSender
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNvg))
        Me.NavigationPanel1 = New Easy.Win.MainMenu.NavigationPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder()
        Me.cmdPersonalMgr = New C1.Win.C1Command.C1Command()
        Me.cmdPayMgr = New C1.Win.C1Command.C1Command()
        Me.cmdSystemMgr = New C1.Win.C1Command.C1Command()
        Me.cmdHelp = New C1.Win.C1Command.C1Command()
        Me.cmdWebSite = New C1.Win.C1Command.C1Command()
        Me.cmdCheckOnWorkMgr = New C1.Win.C1Command.C1Command()
        Me.C1Command1 = New C1.Win.C1Command.C1CommandControl()
        Me.C1CommandControl1 = New C1.Win.C1Command.C1CommandControl()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.picQQ = New System.Windows.Forms.PictureBox()
        Me.lblTel = New System.Windows.Forms.Label()
        Me.lblQQ = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar()
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AlarmItem1 = New Easy.Win.EasyReport.AlarmItem()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.MessageReceiver1 = New Easy.Win.EasyReport.MessageReceiver()
        Me.MessageSender1 = New Easy.Win.EasyReport.MessageSender()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.picQQ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1ToolBar1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.SuspendLayout()
        '
        'NavigationPanel1
        '
        Me.NavigationPanel1.ActiveLayerID = "人事管理"
        Me.NavigationPanel1.BackColor = System.Drawing.Color.AliceBlue
        Me.NavigationPanel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.NavigationPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NavigationPanel1.Location = New System.Drawing.Point(0, 0)
        Me.NavigationPanel1.MainMenu = Nothing
        Me.NavigationPanel1.Name = "NavigationPanel1"
        Me.NavigationPanel1.Size = New System.Drawing.Size(435, 397)
        Me.NavigationPanel1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(721, 64)
        Me.Panel1.TabIndex = 1
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdPersonalMgr)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPayMgr)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSystemMgr)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelp)
        Me.C1CommandHolder1.Commands.Add(Me.cmdWebSite)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCheckOnWorkMgr)
        Me.C1CommandHolder1.Commands.Add(Me.C1Command1)
        Me.C1CommandHolder1.Commands.Add(Me.C1CommandControl1)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdPersonalMgr
        '
        Me.cmdPersonalMgr.ImageIndex = 0
        Me.cmdPersonalMgr.Name = "cmdPersonalMgr"
        Me.cmdPersonalMgr.ShowShortcut = False
        Me.cmdPersonalMgr.Text = "人事管理"
        '
        'cmdPayMgr
        '
        Me.cmdPayMgr.ImageIndex = 0
        Me.cmdPayMgr.Name = "cmdPayMgr"
        Me.cmdPayMgr.Text = "工资管理"
        '
        'cmdSystemMgr
        '
        Me.cmdSystemMgr.ImageIndex = 0
        Me.cmdSystemMgr.Name = "cmdSystemMgr"
        Me.cmdSystemMgr.Text = "系统管理"
        '
        'cmdHelp
        '
        Me.cmdHelp.ImageIndex = 0
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Text = "帮    助"
        '
        'cmdWebSite
        '
        Me.cmdWebSite.ImageIndex = 0
        Me.cmdWebSite.Name = "cmdWebSite"
        Me.cmdWebSite.Text = "公司主页"
        '
        'cmdCheckOnWorkMgr
        '
        Me.cmdCheckOnWorkMgr.ImageIndex = 0
        Me.cmdCheckOnWorkMgr.Name = "cmdCheckOnWorkMgr"
        Me.cmdCheckOnWorkMgr.Text = "考勤管理"
        '
        'C1Command1
        '
        Me.C1Command1.Name = "C1Command1"
        Me.C1Command1.Text = "New Command"
        '
        'C1CommandControl1
        '
        Me.C1CommandControl1.Control = Me.GroupBox1
        Me.C1CommandControl1.Name = "C1CommandControl1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.picQQ)
        Me.GroupBox1.Controls.Add(Me.lblTel)
        Me.GroupBox1.Controls.Add(Me.lblQQ)
        Me.GroupBox1.Location = New System.Drawing.Point(1, 160)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(122, 95)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "技术支持"
        '
        'picQQ
        '
        Me.picQQ.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picQQ.ErrorImage = CType(resources.GetObject("picQQ.ErrorImage"), System.Drawing.Image)
        Me.picQQ.ImageLocation = ""
        Me.picQQ.InitialImage = CType(resources.GetObject("picQQ.InitialImage"), System.Drawing.Image)
        Me.picQQ.Location = New System.Drawing.Point(45, 39)
        Me.picQQ.Name = "picQQ"
        Me.picQQ.Size = New System.Drawing.Size(71, 24)
        Me.picQQ.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picQQ.TabIndex = 13
        Me.picQQ.TabStop = False
        '
        'lblTel
        '
        Me.lblTel.AutoSize = True
        Me.lblTel.Location = New System.Drawing.Point(3, 69)
        Me.lblTel.Name = "lblTel"
        Me.lblTel.Size = New System.Drawing.Size(35, 12)
        Me.lblTel.TabIndex = 0
        Me.lblTel.Text = "电话:"
        '
        'lblQQ
        '
        Me.lblQQ.AutoSize = True
        Me.lblQQ.Location = New System.Drawing.Point(9, 20)
        Me.lblQQ.Name = "lblQQ"
        Me.lblQQ.Size = New System.Drawing.Size(29, 12)
        Me.lblQQ.TabIndex = 0
        Me.lblQQ.Text = " QQ:"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLayoutVert = C1.Win.C1Command.ButtonLayoutEnum.TextBelow
        Me.C1ToolBar1.ButtonLookVert = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink7, Me.C1CommandLink2, Me.C1CommandLink3, Me.C1CommandLink4, Me.C1CommandLink5, Me.C1CommandLink8})
        Me.C1ToolBar1.Controls.Add(Me.GroupBox1)
        Me.C1ToolBar1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.C1ToolBar1.Dock = System.Windows.Forms.DockStyle.Left
        Me.C1ToolBar1.Horizontal = False
        Me.C1ToolBar1.Location = New System.Drawing.Point(0, 64)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(125, 397)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdPersonalMgr
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdCheckOnWorkMgr
        Me.C1CommandLink7.Delimiter = True
        Me.C1CommandLink7.SortOrder = 1
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdPayMgr
        Me.C1CommandLink2.Delimiter = True
        Me.C1CommandLink2.SortOrder = 2
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdSystemMgr
        Me.C1CommandLink3.Delimiter = True
        Me.C1CommandLink3.SortOrder = 3
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdHelp
        Me.C1CommandLink4.Delimiter = True
        Me.C1CommandLink4.SortOrder = 4
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdWebSite
        Me.C1CommandLink5.Delimiter = True
        Me.C1CommandLink5.SortOrder = 5
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.C1CommandControl1
        Me.C1CommandLink8.SortOrder = 6
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(125, 64)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.NavigationPanel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(596, 397)
        Me.SplitContainer1.SplitterDistance = 435
        Me.SplitContainer1.TabIndex = 2
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer2.Panel1.Controls.Add(Me.AlarmItem1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Size = New System.Drawing.Size(157, 397)
        Me.SplitContainer2.SplitterDistance = 223
        Me.SplitContainer2.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "报警/提醒："
        '
        'AlarmItem1
        '
        Me.AlarmItem1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AlarmItem1.Location = New System.Drawing.Point(0, 15)
        Me.AlarmItem1.Name = "AlarmItem1"
        Me.AlarmItem1.Size = New System.Drawing.Size(157, 205)
        Me.AlarmItem1.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.MessageReceiver1)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.MessageSender1)
        Me.SplitContainer3.Size = New System.Drawing.Size(157, 170)
        Me.SplitContainer3.SplitterDistance = 80
        Me.SplitContainer3.TabIndex = 0
        '
        'MessageReceiver1
        '
        Me.MessageReceiver1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessageReceiver1.Location = New System.Drawing.Point(0, 0)
        Me.MessageReceiver1.Name = "MessageReceiver1"
        Me.MessageReceiver1.Size = New System.Drawing.Size(157, 80)
        Me.MessageReceiver1.TabIndex = 0
        '
        'MessageSender1
        '
        Me.MessageSender1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessageSender1.Location = New System.Drawing.Point(0, 0)
        Me.MessageSender1.Name = "MessageSender1"
        Me.MessageSender1.Size = New System.Drawing.Size(157, 86)
        Me.MessageSender1.TabIndex = 0
        '
        'frmNvg
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(721, 461)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.C1ToolBar1)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmNvg"
        Me.Text = "桌面"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.picQQ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1ToolBar1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class

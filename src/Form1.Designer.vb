<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label_os_version = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Button_restart_later = New System.Windows.Forms.Button()
        Me.Button_restart = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBox_block_malware = New System.Windows.Forms.CheckBox()
        Me.CheckBox_block_ads = New System.Windows.Forms.CheckBox()
        Me.CheckBox_tcp_optimizer = New System.Windows.Forms.CheckBox()
        Me.CheckBox_optimize_latency = New System.Windows.Forms.CheckBox()
        Me.CheckBox_optimize_internet = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckBox_win_start = New System.Windows.Forms.CheckBox()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.Location = New System.Drawing.Point(26, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(146, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Internet Protection is Enabled"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "X-Optimizer"
        Me.NotifyIcon1.Visible = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 400
        '
        'Label_os_version
        '
        Me.Label_os_version.AutoSize = True
        Me.Label_os_version.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_os_version.Location = New System.Drawing.Point(8, 197)
        Me.Label_os_version.Name = "Label_os_version"
        Me.Label_os_version.Size = New System.Drawing.Size(134, 13)
        Me.Label_os_version.TabIndex = 9
        Me.Label_os_version.Text = "Operation System Version: "
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 216)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(522, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 10
        Me.StatusStrip1.Text = "Status"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(168, 17)
        Me.ToolStripStatusLabel2.Text = "© 2011 - 2013 Northwind Labs"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(10, 17)
        Me.ToolStripStatusLabel3.Text = "|"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline)
        Me.ToolStripStatusLabel1.ForeColor = System.Drawing.Color.Blue
        Me.ToolStripStatusLabel1.IsLink = True
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(144, 17)
        Me.ToolStripStatusLabel1.Text = "www.northwindlabs.example"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.error_icon
        Me.PictureBox1.Location = New System.Drawing.Point(9, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.Panel2)
        Me.GroupBox1.Controls.Add(Me.CheckBox_block_malware)
        Me.GroupBox1.Controls.Add(Me.CheckBox_block_ads)
        Me.GroupBox1.Controls.Add(Me.CheckBox_tcp_optimizer)
        Me.GroupBox1.Controls.Add(Me.CheckBox_optimize_latency)
        Me.GroupBox1.Controls.Add(Me.CheckBox_optimize_internet)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 20)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(512, 128)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Silver
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Button_restart_later)
        Me.Panel2.Controls.Add(Me.Button_restart)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Location = New System.Drawing.Point(90, 38)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(327, 53)
        Me.Panel2.TabIndex = 18
        Me.Panel2.Visible = False
        '
        'Button_restart_later
        '
        Me.Button_restart_later.Location = New System.Drawing.Point(191, 24)
        Me.Button_restart_later.Name = "Button_restart_later"
        Me.Button_restart_later.Size = New System.Drawing.Size(75, 23)
        Me.Button_restart_later.TabIndex = 2
        Me.Button_restart_later.Text = "Restart later"
        Me.Button_restart_later.UseVisualStyleBackColor = True
        '
        'Button_restart
        '
        Me.Button_restart.Location = New System.Drawing.Point(60, 24)
        Me.Button_restart.Name = "Button_restart"
        Me.Button_restart.Size = New System.Drawing.Size(75, 23)
        Me.Button_restart.TabIndex = 1
        Me.Button_restart.Text = "Restart now"
        Me.Button_restart.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(21, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(286, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "You must restart your computer after you apply this settings."
        '
        'CheckBox_block_malware
        '
        Me.CheckBox_block_malware.AutoSize = True
        Me.CheckBox_block_malware.Location = New System.Drawing.Point(6, 36)
        Me.CheckBox_block_malware.Name = "CheckBox_block_malware"
        Me.CheckBox_block_malware.Size = New System.Drawing.Size(401, 17)
        Me.CheckBox_block_malware.TabIndex = 17
        Me.CheckBox_block_malware.Text = "Block Malware, most major parasites, and unwanted Adware/Spyware domains."
        Me.CheckBox_block_malware.UseVisualStyleBackColor = True
        '
        'CheckBox_block_ads
        '
        Me.CheckBox_block_ads.AutoSize = True
        Me.CheckBox_block_ads.Location = New System.Drawing.Point(6, 14)
        Me.CheckBox_block_ads.Name = "CheckBox_block_ads"
        Me.CheckBox_block_ads.Size = New System.Drawing.Size(499, 17)
        Me.CheckBox_block_ads.TabIndex = 16
        Me.CheckBox_block_ads.Text = "Block ads, banners, 3rd party Cookies, 3rd party page counters, web bugs, and even" & _
    " most hijackers."
        Me.CheckBox_block_ads.UseVisualStyleBackColor = True
        '
        'CheckBox_tcp_optimizer
        '
        Me.CheckBox_tcp_optimizer.AutoSize = True
        Me.CheckBox_tcp_optimizer.Location = New System.Drawing.Point(6, 105)
        Me.CheckBox_tcp_optimizer.Name = "CheckBox_tcp_optimizer"
        Me.CheckBox_tcp_optimizer.Size = New System.Drawing.Size(209, 17)
        Me.CheckBox_tcp_optimizer.TabIndex = 15
        Me.CheckBox_tcp_optimizer.Text = "Optimize your TCP/IP Internet settings."
        Me.CheckBox_tcp_optimizer.UseVisualStyleBackColor = True
        '
        'CheckBox_optimize_latency
        '
        Me.CheckBox_optimize_latency.AutoSize = True
        Me.CheckBox_optimize_latency.Location = New System.Drawing.Point(6, 82)
        Me.CheckBox_optimize_latency.Name = "CheckBox_optimize_latency"
        Me.CheckBox_optimize_latency.Size = New System.Drawing.Size(199, 17)
        Me.CheckBox_optimize_latency.TabIndex = 14
        Me.CheckBox_optimize_latency.Text = "Optimize your game network latency."
        Me.CheckBox_optimize_latency.UseVisualStyleBackColor = True
        '
        'CheckBox_optimize_internet
        '
        Me.CheckBox_optimize_internet.AutoSize = True
        Me.CheckBox_optimize_internet.Location = New System.Drawing.Point(6, 59)
        Me.CheckBox_optimize_internet.Name = "CheckBox_optimize_internet"
        Me.CheckBox_optimize_internet.Size = New System.Drawing.Size(187, 17)
        Me.CheckBox_optimize_internet.TabIndex = 13
        Me.CheckBox_optimize_internet.Text = "Optimize your Internet connection."
        Me.CheckBox_optimize_internet.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBox_win_start)
        Me.GroupBox2.Location = New System.Drawing.Point(5, 149)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(512, 42)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        '
        'CheckBox_win_start
        '
        Me.CheckBox_win_start.AutoSize = True
        Me.CheckBox_win_start.Location = New System.Drawing.Point(6, 16)
        Me.CheckBox_win_start.Name = "CheckBox_win_start"
        Me.CheckBox_win_start.Size = New System.Drawing.Size(282, 17)
        Me.CheckBox_win_start.TabIndex = 16
        Me.CheckBox_win_start.Text = "Run a X-Optimizer automatically when Windows starts."
        Me.CheckBox_win_start.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(522, 238)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Label_os_version)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label_os_version As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox_block_malware As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_block_ads As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_tcp_optimizer As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_optimize_latency As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_optimize_internet As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox_win_start As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Button_restart_later As System.Windows.Forms.Button
    Friend WithEvents Button_restart As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class

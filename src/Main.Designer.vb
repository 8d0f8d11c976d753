<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.lbl2 = New System.Windows.Forms.Label
        Me.lblSiteStatus = New System.Windows.Forms.Label
        Me.lblLastTransaction = New System.Windows.Forms.Label
        Me.label62 = New System.Windows.Forms.Label
        Me.timerHeartbeat = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblDBconnection = New System.Windows.Forms.Label
        Me.lblOPCstatus = New System.Windows.Forms.Label
        Me.lblDBcon = New System.Windows.Forms.Label
        Me.label64 = New System.Windows.Forms.Label
        Me.btnHistory = New System.Windows.Forms.Button
        Me.btnPending = New System.Windows.Forms.Button
        Me.btnFailed = New System.Windows.Forms.Button
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblLastLogin = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblModem = New System.Windows.Forms.Label
        Me.lblModemStatus = New System.Windows.Forms.Label
        Me.lblLastRun = New System.Windows.Forms.Label
        Me.lblSchedulerStatus = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.listMainWindow = New System.Windows.Forms.ListBox
        Me.cbMonitorWebLink = New System.Windows.Forms.CheckBox
        Me.lblWeblinkServer = New System.Windows.Forms.Label
        Me.lblWebLink = New System.Windows.Forms.Label
        Me.txtWarning = New System.Windows.Forms.TextBox
        Me.picboxMinimize = New System.Windows.Forms.PictureBox
        Me.picboxExpandCollapse = New System.Windows.Forms.PictureBox
        CType(Me.picboxMinimize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picboxExpandCollapse, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl2
        '
        Me.lbl2.AutoSize = True
        Me.lbl2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl2.Location = New System.Drawing.Point(55, 68)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(130, 25)
        Me.lbl2.TabIndex = 0
        Me.lbl2.Text = "OPC Server: "
        Me.lbl2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSiteStatus
        '
        Me.lblSiteStatus.AutoSize = True
        Me.lblSiteStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSiteStatus.ForeColor = System.Drawing.Color.Green
        Me.lblSiteStatus.Location = New System.Drawing.Point(150, 13)
        Me.lblSiteStatus.Name = "lblSiteStatus"
        Me.lblSiteStatus.Size = New System.Drawing.Size(24, 25)
        Me.lblSiteStatus.TabIndex = 1
        Me.lblSiteStatus.Text = "?"
        '
        'lblLastTransaction
        '
        Me.lblLastTransaction.AutoSize = True
        Me.lblLastTransaction.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastTransaction.ForeColor = System.Drawing.Color.Green
        Me.lblLastTransaction.Location = New System.Drawing.Point(382, 41)
        Me.lblLastTransaction.Name = "lblLastTransaction"
        Me.lblLastTransaction.Size = New System.Drawing.Size(24, 25)
        Me.lblLastTransaction.TabIndex = 3
        Me.lblLastTransaction.Text = "?"
        '
        'label62
        '
        Me.label62.AutoSize = True
        Me.label62.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label62.Location = New System.Drawing.Point(278, 41)
        Me.label62.Name = "label62"
        Me.label62.Size = New System.Drawing.Size(120, 25)
        Me.label62.TabIndex = 2
        Me.label62.Text = "Last update:"
        Me.label62.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'timerHeartbeat
        '
        Me.timerHeartbeat.Enabled = True
        Me.timerHeartbeat.Interval = 60000
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(32, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 25)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Website status: "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDBconnection
        '
        Me.lblDBconnection.AutoSize = True
        Me.lblDBconnection.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDBconnection.ForeColor = System.Drawing.Color.Green
        Me.lblDBconnection.Location = New System.Drawing.Point(382, 69)
        Me.lblDBconnection.Name = "lblDBconnection"
        Me.lblDBconnection.Size = New System.Drawing.Size(24, 25)
        Me.lblDBconnection.TabIndex = 5
        Me.lblDBconnection.Text = "?"
        '
        'lblOPCstatus
        '
        Me.lblOPCstatus.AutoSize = True
        Me.lblOPCstatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOPCstatus.ForeColor = System.Drawing.Color.Green
        Me.lblOPCstatus.Location = New System.Drawing.Point(150, 69)
        Me.lblOPCstatus.Name = "lblOPCstatus"
        Me.lblOPCstatus.Size = New System.Drawing.Size(24, 25)
        Me.lblOPCstatus.TabIndex = 7
        Me.lblOPCstatus.Text = "?"
        '
        'lblDBcon
        '
        Me.lblDBcon.AutoSize = True
        Me.lblDBcon.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDBcon.Location = New System.Drawing.Point(258, 68)
        Me.lblDBcon.Name = "lblDBcon"
        Me.lblDBcon.Size = New System.Drawing.Size(145, 25)
        Me.lblDBcon.TabIndex = 6
        Me.lblDBcon.Text = "DB connection:"
        Me.lblDBcon.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'label64
        '
        Me.label64.AutoSize = True
        Me.label64.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label64.Location = New System.Drawing.Point(260, 13)
        Me.label64.Name = "label64"
        Me.label64.Size = New System.Drawing.Size(144, 25)
        Me.label64.TabIndex = 8
        Me.label64.Text = "Last user login:"
        Me.label64.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnHistory
        '
        Me.btnHistory.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHistory.Location = New System.Drawing.Point(149, 423)
        Me.btnHistory.Name = "btnHistory"
        Me.btnHistory.Size = New System.Drawing.Size(125, 29)
        Me.btnHistory.TabIndex = 10
        Me.btnHistory.Text = "Show History"
        Me.btnHistory.UseVisualStyleBackColor = True
        '
        'btnPending
        '
        Me.btnPending.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPending.Location = New System.Drawing.Point(12, 423)
        Me.btnPending.Name = "btnPending"
        Me.btnPending.Size = New System.Drawing.Size(125, 29)
        Me.btnPending.TabIndex = 11
        Me.btnPending.Text = "Show Pending"
        Me.btnPending.UseVisualStyleBackColor = True
        '
        'btnFailed
        '
        Me.btnFailed.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFailed.Location = New System.Drawing.Point(286, 423)
        Me.btnFailed.Name = "btnFailed"
        Me.btnFailed.Size = New System.Drawing.Size(125, 29)
        Me.btnFailed.TabIndex = 12
        Me.btnFailed.Text = "Show Failed"
        Me.btnFailed.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.Location = New System.Drawing.Point(583, 59)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(95, 29)
        Me.btnRefresh.TabIndex = 13
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(580, 423)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(95, 29)
        Me.btnClose.TabIndex = 14
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        Me.btnClose.Visible = False
        '
        'lblLastLogin
        '
        Me.lblLastLogin.AutoSize = True
        Me.lblLastLogin.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastLogin.ForeColor = System.Drawing.Color.Green
        Me.lblLastLogin.Location = New System.Drawing.Point(382, 13)
        Me.lblLastLogin.Name = "lblLastLogin"
        Me.lblLastLogin.Size = New System.Drawing.Size(24, 25)
        Me.lblLastLogin.TabIndex = 34
        Me.lblLastLogin.Text = "?"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label4.Location = New System.Drawing.Point(9, 136)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(130, 18)
        Me.Label4.TabIndex = 35
        Me.Label4.Text = "ZoneDial event log"
        '
        'lblModem
        '
        Me.lblModem.AutoSize = True
        Me.lblModem.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModem.Location = New System.Drawing.Point(83, 98)
        Me.lblModem.Name = "lblModem"
        Me.lblModem.Size = New System.Drawing.Size(84, 25)
        Me.lblModem.TabIndex = 37
        Me.lblModem.Text = "Modem:"
        Me.lblModem.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblModem.Visible = False
        '
        'lblModemStatus
        '
        Me.lblModemStatus.AutoSize = True
        Me.lblModemStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModemStatus.ForeColor = System.Drawing.Color.Green
        Me.lblModemStatus.Location = New System.Drawing.Point(152, 98)
        Me.lblModemStatus.Name = "lblModemStatus"
        Me.lblModemStatus.Size = New System.Drawing.Size(43, 25)
        Me.lblModemStatus.TabIndex = 36
        Me.lblModemStatus.Text = "n/a"
        Me.lblModemStatus.Visible = False
        '
        'lblLastRun
        '
        Me.lblLastRun.AutoSize = True
        Me.lblLastRun.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastRun.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblLastRun.Location = New System.Drawing.Point(560, 41)
        Me.lblLastRun.Name = "lblLastRun"
        Me.lblLastRun.Size = New System.Drawing.Size(118, 17)
        Me.lblLastRun.TabIndex = 38
        Me.lblLastRun.Text = "initializing window"
        Me.lblLastRun.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSchedulerStatus
        '
        Me.lblSchedulerStatus.AutoSize = True
        Me.lblSchedulerStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSchedulerStatus.ForeColor = System.Drawing.Color.Green
        Me.lblSchedulerStatus.Location = New System.Drawing.Point(150, 40)
        Me.lblSchedulerStatus.Name = "lblSchedulerStatus"
        Me.lblSchedulerStatus.Size = New System.Drawing.Size(24, 25)
        Me.lblSchedulerStatus.TabIndex = 40
        Me.lblSchedulerStatus.Text = "?"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(6, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(188, 25)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "Scheduling service: "
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'listMainWindow
        '
        Me.listMainWindow.BackColor = System.Drawing.SystemColors.Window
        Me.listMainWindow.Cursor = System.Windows.Forms.Cursors.Default
        Me.listMainWindow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.listMainWindow.ForeColor = System.Drawing.SystemColors.WindowText
        Me.listMainWindow.HorizontalScrollbar = True
        Me.listMainWindow.ItemHeight = 16
        Me.listMainWindow.Location = New System.Drawing.Point(12, 157)
        Me.listMainWindow.Name = "listMainWindow"
        Me.listMainWindow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.listMainWindow.Size = New System.Drawing.Size(663, 244)
        Me.listMainWindow.TabIndex = 43
        '
        'cbMonitorWebLink
        '
        Me.cbMonitorWebLink.AutoSize = True
        Me.cbMonitorWebLink.Location = New System.Drawing.Point(523, 104)
        Me.cbMonitorWebLink.Name = "cbMonitorWebLink"
        Me.cbMonitorWebLink.Size = New System.Drawing.Size(152, 19)
        Me.cbMonitorWebLink.TabIndex = 44
        Me.cbMonitorWebLink.Text = "keep WebLink running"
        Me.cbMonitorWebLink.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbMonitorWebLink.UseVisualStyleBackColor = True
        '
        'lblWeblinkServer
        '
        Me.lblWeblinkServer.AutoSize = True
        Me.lblWeblinkServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWeblinkServer.Location = New System.Drawing.Point(253, 98)
        Me.lblWeblinkServer.Name = "lblWeblinkServer"
        Me.lblWeblinkServer.Size = New System.Drawing.Size(160, 25)
        Me.lblWeblinkServer.TabIndex = 45
        Me.lblWeblinkServer.Text = "WebLink server: "
        Me.lblWeblinkServer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWebLink
        '
        Me.lblWebLink.AutoSize = True
        Me.lblWebLink.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWebLink.ForeColor = System.Drawing.Color.Green
        Me.lblWebLink.Location = New System.Drawing.Point(382, 98)
        Me.lblWebLink.Name = "lblWebLink"
        Me.lblWebLink.Size = New System.Drawing.Size(24, 25)
        Me.lblWebLink.TabIndex = 46
        Me.lblWebLink.Text = "?"
        '
        'txtWarning
        '
        Me.txtWarning.BackColor = System.Drawing.SystemColors.Control
        Me.txtWarning.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtWarning.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWarning.ForeColor = System.Drawing.Color.DarkRed
        Me.txtWarning.Location = New System.Drawing.Point(12, 463)
        Me.txtWarning.Multiline = True
        Me.txtWarning.Name = "txtWarning"
        Me.txtWarning.Size = New System.Drawing.Size(603, 56)
        Me.txtWarning.TabIndex = 48
        Me.txtWarning.Text = resources.GetString("txtWarning.Text")
        '
        'picboxMinimize
        '
        Me.picboxMinimize.Image = My.Resources.minimize
        Me.picboxMinimize.InitialImage = CType(resources.GetObject("picboxMinimize.InitialImage"), System.Drawing.Image)
        Me.picboxMinimize.Location = New System.Drawing.Point(659, 12)
        Me.picboxMinimize.Name = "picboxMinimize"
        Me.picboxMinimize.Size = New System.Drawing.Size(16, 16)
        Me.picboxMinimize.TabIndex = 50
        Me.picboxMinimize.TabStop = False
        Me.picboxMinimize.Tag = "-1"
        '
        'picboxExpandCollapse
        '
        Me.picboxExpandCollapse.Image = My.Resources.shrink1
        Me.picboxExpandCollapse.InitialImage = CType(resources.GetObject("picboxExpandCollapse.InitialImage"), System.Drawing.Image)
        Me.picboxExpandCollapse.Location = New System.Drawing.Point(638, 12)
        Me.picboxExpandCollapse.Margin = New System.Windows.Forms.Padding(0)
        Me.picboxExpandCollapse.Name = "picboxExpandCollapse"
        Me.picboxExpandCollapse.Size = New System.Drawing.Size(16, 16)
        Me.picboxExpandCollapse.TabIndex = 49
        Me.picboxExpandCollapse.TabStop = False
        Me.picboxExpandCollapse.Tag = "-1"
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(698, 506)
        Me.ControlBox = False
        Me.Controls.Add(Me.picboxMinimize)
        Me.Controls.Add(Me.picboxExpandCollapse)
        Me.Controls.Add(Me.txtWarning)
        Me.Controls.Add(Me.lblWebLink)
        Me.Controls.Add(Me.lblWeblinkServer)
        Me.Controls.Add(Me.cbMonitorWebLink)
        Me.Controls.Add(Me.listMainWindow)
        Me.Controls.Add(Me.lblModemStatus)
        Me.Controls.Add(Me.lblSchedulerStatus)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblLastRun)
        Me.Controls.Add(Me.lblModem)
        Me.Controls.Add(Me.lblLastLogin)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnFailed)
        Me.Controls.Add(Me.btnPending)
        Me.Controls.Add(Me.btnHistory)
        Me.Controls.Add(Me.label64)
        Me.Controls.Add(Me.lblOPCstatus)
        Me.Controls.Add(Me.lblDBcon)
        Me.Controls.Add(Me.lblDBconnection)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblLastTransaction)
        Me.Controls.Add(Me.label62)
        Me.Controls.Add(Me.lblSiteStatus)
        Me.Controls.Add(Me.lbl2)
        Me.Controls.Add(Me.Label4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(720, 557)
        Me.Name = "Main"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "ZoneDial Building Services system monitor module"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        CType(Me.picboxMinimize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picboxExpandCollapse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents lblSiteStatus As System.Windows.Forms.Label
    Friend WithEvents lblLastTransaction As System.Windows.Forms.Label
    Friend WithEvents label62 As System.Windows.Forms.Label
    Friend WithEvents timerHeartbeat As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblDBconnection As System.Windows.Forms.Label
    Friend WithEvents lblOPCstatus As System.Windows.Forms.Label
    Friend WithEvents lblDBcon As System.Windows.Forms.Label
    Friend WithEvents label64 As System.Windows.Forms.Label
    Friend WithEvents btnHistory As System.Windows.Forms.Button
    Friend WithEvents btnPending As System.Windows.Forms.Button
    Friend WithEvents btnFailed As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblLastLogin As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblModem As System.Windows.Forms.Label
    Friend WithEvents lblModemStatus As System.Windows.Forms.Label
    Friend WithEvents lblLastRun As System.Windows.Forms.Label
    Friend WithEvents lblSchedulerStatus As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents listMainWindow As System.Windows.Forms.ListBox
    Friend WithEvents cbMonitorWebLink As System.Windows.Forms.CheckBox
    Friend WithEvents lblWeblinkServer As System.Windows.Forms.Label
    Friend WithEvents lblWebLink As System.Windows.Forms.Label
    Friend WithEvents txtWarning As System.Windows.Forms.TextBox
    Friend WithEvents picboxExpandCollapse As System.Windows.Forms.PictureBox
    Friend WithEvents picboxMinimize As System.Windows.Forms.PictureBox
End Class

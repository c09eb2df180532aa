Partial Class Main
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel6 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel5 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ClearScreen2 = New System.Windows.Forms.Button
        Me.Restart2 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.WipeOneCycle = New System.Windows.Forms.Button
        Me.Restart = New System.Windows.Forms.Button
        Me.TakeaSnapshotWithAnnotate = New System.Windows.Forms.Button
        Me.pictureBox2 = New System.Windows.Forms.PictureBox
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.Logging = New System.Windows.Forms.Button
        Me.ClearScreen = New System.Windows.Forms.Button
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.TurnCirculatorOn = New System.Windows.Forms.Button
        Me.TakeaSnapshot = New System.Windows.Forms.Button
        Me.LogoBox = New System.Windows.Forms.PictureBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ManagePCPDAFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ScrollIntervalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ScrollInterval1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ScrollInterval2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ScrollInterval5 = New System.Windows.Forms.ToolStripMenuItem
        Me.ScrollInterval10 = New System.Windows.Forms.ToolStripMenuItem
        Me.ScrollInterval15 = New System.Windows.Forms.ToolStripMenuItem
        Me.ScrollInterval30 = New System.Windows.Forms.ToolStripMenuItem
        Me.ScrollInterval60 = New System.Windows.Forms.ToolStripMenuItem
        Me.ScrollIntervalCustom = New System.Windows.Forms.ToolStripMenuItem
        Me.CustomScroll = New System.Windows.Forms.ToolStripTextBox
        Me.SetSnapshotLocation = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItem5 = New System.Windows.Forms.ToolStripMenuItem
        Me.GraphingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyPDAFilesToPC = New System.Windows.Forms.ToolStripMenuItem
        Me.ChangeCOMPortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ControlSoftwareVersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LoggingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ManageMantaFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LoggingIntervalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MantaWarmupTimeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem24 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem25 = New System.Windows.Forms.ToolStripMenuItem
        Me.CustomToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.IntervalMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem
        Me.CustomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TurbidityWipesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CalRecordToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SensorInfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CalibrateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetMantaTimeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetBPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DebugScrollMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SensorsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ObbeRaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Manta2VersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteACustomParameterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SensorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SystemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AutoShutDownTimeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CommandPromptToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.ToolStripContainer1.BottomToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.pictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LogoBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.BottomToolStripPanel
        '
        Me.ToolStripContainer1.BottomToolStripPanel.Controls.Add(Me.StatusStrip1)
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.AutoScroll = True
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.ClearScreen2)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.Restart2)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.Button2)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.Button1)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.WipeOneCycle)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.Restart)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.TakeaSnapshotWithAnnotate)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.pictureBox2)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.ListView2)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.Logging)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.ClearScreen)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.ListView1)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.TurnCirculatorOn)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.TakeaSnapshot)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.LogoBox)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(673, 306)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(673, 372)
        Me.ToolStripContainer1.TabIndex = 26
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.MenuStrip1)
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.StatusStrip1.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1, Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel6, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3, Me.ToolStripStatusLabel4, Me.ToolStripStatusLabel5})
        Me.StatusStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 0)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.StatusStrip1.Size = New System.Drawing.Size(673, 41)
        Me.StatusStrip1.TabIndex = 16
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.AutoToolTip = True
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(117, 35)
        Me.ToolStripProgressBar1.ToolTipText = "Waiting for response from command:"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoToolTip = True
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 36)
        Me.ToolStripStatusLabel1.ToolTipText = "Connected on COM port, 19200-8-N-1-N."
        '
        'ToolStripStatusLabel6
        '
        Me.ToolStripStatusLabel6.ForeColor = System.Drawing.SystemColors.Highlight
        Me.ToolStripStatusLabel6.Name = "ToolStripStatusLabel6"
        Me.ToolStripStatusLabel6.Size = New System.Drawing.Size(0, 36)
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.AutoToolTip = True
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(12, 36)
        Me.ToolStripStatusLabel2.Text = " "
        Me.ToolStripStatusLabel2.ToolTipText = "Location of Snapshot file on PC."
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.AutoToolTip = True
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(12, 36)
        Me.ToolStripStatusLabel3.Text = " "
        Me.ToolStripStatusLabel3.ToolTipText = "Click Logging is OFF above data box to turn logging on."
        Me.ToolStripStatusLabel3.Visible = False
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.AutoToolTip = True
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(12, 36)
        Me.ToolStripStatusLabel4.Text = " "
        Me.ToolStripStatusLabel4.ToolTipText = "Use Manta2->Logging Setup->Interval to change."
        '
        'ToolStripStatusLabel5
        '
        Me.ToolStripStatusLabel5.AutoToolTip = True
        Me.ToolStripStatusLabel5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripStatusLabel5.Name = "ToolStripStatusLabel5"
        Me.ToolStripStatusLabel5.Size = New System.Drawing.Size(12, 36)
        Me.ToolStripStatusLabel5.Text = " "
        Me.ToolStripStatusLabel5.ToolTipText = "Click Logging is OFF above data box to change log file name."
        '
        'ClearScreen2
        '
        Me.ClearScreen2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ClearScreen2.Location = New System.Drawing.Point(680, 36)
        Me.ClearScreen2.Name = "ClearScreen2"
        Me.ClearScreen2.Size = New System.Drawing.Size(170, 49)
        Me.ClearScreen2.TabIndex = 31
        Me.ClearScreen2.Text = "Clear Screen"
        Me.ClearScreen2.UseVisualStyleBackColor = True
        '
        'Restart2
        '
        Me.Restart2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Restart2.Location = New System.Drawing.Point(680, 91)
        Me.Restart2.Name = "Restart2"
        Me.Restart2.Size = New System.Drawing.Size(170, 49)
        Me.Restart2.TabIndex = 30
        Me.Restart2.Text = "Restart"
        Me.Restart2.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button2.Location = New System.Drawing.Point(856, 36)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(170, 49)
        Me.Button2.TabIndex = 29
        Me.Button2.Text = "Auto-Search for Selratec"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(487, 92)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(170, 49)
        Me.Button1.TabIndex = 28
        Me.Button1.Text = "List Bluetooth Selratec"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'WipeOneCycle
        '
        Me.WipeOneCycle.Location = New System.Drawing.Point(486, 36)
        Me.WipeOneCycle.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.WipeOneCycle.Name = "WipeOneCycle"
        Me.WipeOneCycle.Size = New System.Drawing.Size(170, 49)
        Me.WipeOneCycle.TabIndex = 27
        Me.WipeOneCycle.Text = "Wipe One Cycle Now"
        Me.WipeOneCycle.UseVisualStyleBackColor = True
        '
        'Restart
        '
        Me.Restart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Restart.Location = New System.Drawing.Point(22797, 36)
        Me.Restart.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Restart.Name = "Restart"
        Me.Restart.Size = New System.Drawing.Size(170, 49)
        Me.Restart.TabIndex = 26
        Me.Restart.Text = "Restart Selratec Software"
        Me.Restart.UseVisualStyleBackColor = True
        '
        'TakeaSnapshotWithAnnotate
        '
        Me.TakeaSnapshotWithAnnotate.Location = New System.Drawing.Point(312, 91)
        Me.TakeaSnapshotWithAnnotate.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TakeaSnapshotWithAnnotate.Name = "TakeaSnapshotWithAnnotate"
        Me.TakeaSnapshotWithAnnotate.Size = New System.Drawing.Size(170, 49)
        Me.TakeaSnapshotWithAnnotate.TabIndex = 25
        Me.TakeaSnapshotWithAnnotate.Text = "Capture One Line of Data to PC without Annotation"
        Me.TakeaSnapshotWithAnnotate.UseVisualStyleBackColor = True
        '
        'pictureBox2
        '
        Me.pictureBox2.Location = New System.Drawing.Point(1235, 69)
        Me.pictureBox2.Name = "pictureBox2"
        Me.pictureBox2.Size = New System.Drawing.Size(16, 16)
        Me.pictureBox2.TabIndex = 24
        Me.pictureBox2.TabStop = False
        '
        'ListView2
        '
        Me.ListView2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView2.BackColor = System.Drawing.Color.Gold
        Me.ListView2.FullRowSelect = True
        Me.ListView2.GridLines = True
        Me.ListView2.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListView2.Location = New System.Drawing.Point(6, 146)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Scrollable = False
        Me.ListView2.Size = New System.Drawing.Size(11449, 20)
        Me.ListView2.TabIndex = 23
        Me.ListView2.UseCompatibleStateImageBehavior = False
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'Logging
        '
        Me.Logging.ForeColor = System.Drawing.Color.Red
        Me.Logging.Location = New System.Drawing.Point(138, 36)
        Me.Logging.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Logging.Name = "Logging"
        Me.Logging.Size = New System.Drawing.Size(170, 49)
        Me.Logging.TabIndex = 21
        Me.Logging.Text = "Selratec Logging is OFF"
        Me.Logging.UseVisualStyleBackColor = True
        '
        'ClearScreen
        '
        Me.ClearScreen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearScreen.Location = New System.Drawing.Point(22797, 91)
        Me.ClearScreen.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ClearScreen.Name = "ClearScreen"
        Me.ClearScreen.Size = New System.Drawing.Size(170, 49)
        Me.ClearScreen.TabIndex = 19
        Me.ClearScreen.Text = "Clear Data from PC Display"
        Me.ClearScreen.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(6, 171)
        Me.ListView1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(9465, 1728)
        Me.ListView1.TabIndex = 17
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'TurnCirculatorOn
        '
        Me.TurnCirculatorOn.Location = New System.Drawing.Point(312, 36)
        Me.TurnCirculatorOn.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TurnCirculatorOn.Name = "TurnCirculatorOn"
        Me.TurnCirculatorOn.Size = New System.Drawing.Size(170, 49)
        Me.TurnCirculatorOn.TabIndex = 9
        Me.TurnCirculatorOn.Text = "Circulator is OFF"
        Me.TurnCirculatorOn.UseVisualStyleBackColor = True
        '
        'TakeaSnapshot
        '
        Me.TakeaSnapshot.Location = New System.Drawing.Point(138, 91)
        Me.TakeaSnapshot.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.TakeaSnapshot.Name = "TakeaSnapshot"
        Me.TakeaSnapshot.Size = New System.Drawing.Size(170, 49)
        Me.TakeaSnapshot.TabIndex = 7
        Me.TakeaSnapshot.Text = "Capture One Line of Data to PC with Annotation"
        Me.TakeaSnapshot.UseVisualStyleBackColor = True
        '
        'LogoBox
        '
        Me.LogoBox.BackgroundImage = Global.Manta2_Control_Software.My.Resources.Resources.logo_med_ps_back_flat_half
        Me.LogoBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.LogoBox.Location = New System.Drawing.Point(6, 36)
        Me.LogoBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.LogoBox.Name = "LogoBox"
        Me.LogoBox.Size = New System.Drawing.Size(128, 64)
        Me.LogoBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.LogoBox.TabIndex = 4
        Me.LogoBox.TabStop = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.MenuStrip1.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.LoggingToolStripMenuItem, Me.SensorsToolStripMenuItem, Me.SystemToolStripMenuItem, Me.CommandPromptToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(673, 25)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ManagePCPDAFilesToolStripMenuItem, Me.ScrollIntervalToolStripMenuItem, Me.SetSnapshotLocation, Me.MenuItem5, Me.GraphingToolStripMenuItem, Me.CopyPDAFilesToPC, Me.ChangeCOMPortToolStripMenuItem, Me.ControlSoftwareVersionToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 21)
        Me.FileToolStripMenuItem.Text = "&PC"
        Me.FileToolStripMenuItem.ToolTipText = "Create, Download, and Delete Logs"
        '
        'ManagePCPDAFilesToolStripMenuItem
        '
        Me.ManagePCPDAFilesToolStripMenuItem.Name = "ManagePCPDAFilesToolStripMenuItem"
        Me.ManagePCPDAFilesToolStripMenuItem.Size = New System.Drawing.Size(231, 22)
        Me.ManagePCPDAFilesToolStripMenuItem.Text = "Explore PC &Files..."
        Me.ManagePCPDAFilesToolStripMenuItem.Visible = False
        '
        'ScrollIntervalToolStripMenuItem
        '
        Me.ScrollIntervalToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ScrollInterval1, Me.ScrollInterval2, Me.ScrollInterval5, Me.ScrollInterval10, Me.ScrollInterval15, Me.ScrollInterval30, Me.ScrollInterval60, Me.ScrollIntervalCustom})
        Me.ScrollIntervalToolStripMenuItem.Name = "ScrollIntervalToolStripMenuItem"
        Me.ScrollIntervalToolStripMenuItem.Size = New System.Drawing.Size(231, 22)
        Me.ScrollIntervalToolStripMenuItem.Text = "Set S&croll Interval..."
        '
        'ScrollInterval1
        '
        Me.ScrollInterval1.Checked = True
        Me.ScrollInterval1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ScrollInterval1.Name = "ScrollInterval1"
        Me.ScrollInterval1.Size = New System.Drawing.Size(142, 22)
        Me.ScrollInterval1.Text = "1 second"
        Me.ScrollInterval1.Visible = False
        '
        'ScrollInterval2
        '
        Me.ScrollInterval2.Name = "ScrollInterval2"
        Me.ScrollInterval2.Size = New System.Drawing.Size(142, 22)
        Me.ScrollInterval2.Text = "2 seconds"
        Me.ScrollInterval2.Visible = False
        '
        'ScrollInterval5
        '
        Me.ScrollInterval5.Name = "ScrollInterval5"
        Me.ScrollInterval5.Size = New System.Drawing.Size(142, 22)
        Me.ScrollInterval5.Text = "5 seconds"
        Me.ScrollInterval5.Visible = False
        '
        'ScrollInterval10
        '
        Me.ScrollInterval10.Name = "ScrollInterval10"
        Me.ScrollInterval10.Size = New System.Drawing.Size(142, 22)
        Me.ScrollInterval10.Text = "10 seconds"
        Me.ScrollInterval10.Visible = False
        '
        'ScrollInterval15
        '
        Me.ScrollInterval15.Name = "ScrollInterval15"
        Me.ScrollInterval15.Size = New System.Drawing.Size(142, 22)
        Me.ScrollInterval15.Text = "15 seconds"
        Me.ScrollInterval15.Visible = False
        '
        'ScrollInterval30
        '
        Me.ScrollInterval30.Name = "ScrollInterval30"
        Me.ScrollInterval30.Size = New System.Drawing.Size(142, 22)
        Me.ScrollInterval30.Text = "30 seconds"
        Me.ScrollInterval30.Visible = False
        '
        'ScrollInterval60
        '
        Me.ScrollInterval60.Name = "ScrollInterval60"
        Me.ScrollInterval60.Size = New System.Drawing.Size(142, 22)
        Me.ScrollInterval60.Text = "60 seconds"
        Me.ScrollInterval60.Visible = False
        '
        'ScrollIntervalCustom
        '
        Me.ScrollIntervalCustom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CustomScroll})
        Me.ScrollIntervalCustom.Name = "ScrollIntervalCustom"
        Me.ScrollIntervalCustom.Size = New System.Drawing.Size(142, 22)
        Me.ScrollIntervalCustom.Text = "Custom"
        Me.ScrollIntervalCustom.Visible = False
        '
        'CustomScroll
        '
        Me.CustomScroll.AutoToolTip = True
        Me.CustomScroll.Name = "CustomScroll"
        Me.CustomScroll.Size = New System.Drawing.Size(100, 23)
        Me.CustomScroll.Text = "    seconds"
        Me.CustomScroll.ToolTipText = "Press Enter to Accept"
        '
        'SetSnapshotLocation
        '
        Me.SetSnapshotLocation.Name = "SetSnapshotLocation"
        Me.SetSnapshotLocation.Size = New System.Drawing.Size(231, 22)
        Me.SetSnapshotLocation.Text = "&Set Snapshot Location..."
        '
        'MenuItem5
        '
        Me.MenuItem5.Name = "MenuItem5"
        Me.MenuItem5.Size = New System.Drawing.Size(231, 22)
        Me.MenuItem5.Text = "Automatic Snapshot..."
        '
        'GraphingToolStripMenuItem
        '
        Me.GraphingToolStripMenuItem.Name = "GraphingToolStripMenuItem"
        Me.GraphingToolStripMenuItem.Size = New System.Drawing.Size(231, 22)
        Me.GraphingToolStripMenuItem.Text = "&Graphing..."
        '
        'CopyPDAFilesToPC
        '
        Me.CopyPDAFilesToPC.Name = "CopyPDAFilesToPC"
        Me.CopyPDAFilesToPC.Size = New System.Drawing.Size(231, 22)
        Me.CopyPDAFilesToPC.Text = "Copy PDA Files to PC"
        Me.CopyPDAFilesToPC.Visible = False
        '
        'ChangeCOMPortToolStripMenuItem
        '
        Me.ChangeCOMPortToolStripMenuItem.Name = "ChangeCOMPortToolStripMenuItem"
        Me.ChangeCOMPortToolStripMenuItem.Size = New System.Drawing.Size(231, 22)
        Me.ChangeCOMPortToolStripMenuItem.Text = "COM &Ports..."
        '
        'ControlSoftwareVersionToolStripMenuItem
        '
        Me.ControlSoftwareVersionToolStripMenuItem.Name = "ControlSoftwareVersionToolStripMenuItem"
        Me.ControlSoftwareVersionToolStripMenuItem.Size = New System.Drawing.Size(231, 22)
        Me.ControlSoftwareVersionToolStripMenuItem.Text = "Control Software Version..."
        '
        'LoggingToolStripMenuItem
        '
        Me.LoggingToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ManageMantaFilesToolStripMenuItem, Me.LoggingIntervalToolStripMenuItem, Me.CalRecordToolStripMenuItem, Me.SensorInfoToolStripMenuItem, Me.CalibrateToolStripMenuItem, Me.ObbeRaToolStripMenuItem, Me.Manta2VersionToolStripMenuItem, Me.ToolStripMenuItem1, Me.DeleteACustomParameterToolStripMenuItem})
        Me.LoggingToolStripMenuItem.Name = "LoggingToolStripMenuItem"
        Me.LoggingToolStripMenuItem.Size = New System.Drawing.Size(64, 21)
        Me.LoggingToolStripMenuItem.Text = "P&roteus"
        Me.LoggingToolStripMenuItem.ToolTipText = "Change Logging settings"
        '
        'ManageMantaFilesToolStripMenuItem
        '
        Me.ManageMantaFilesToolStripMenuItem.Name = "ManageMantaFilesToolStripMenuItem"
        Me.ManageMantaFilesToolStripMenuItem.Size = New System.Drawing.Size(290, 22)
        Me.ManageMantaFilesToolStripMenuItem.Text = "&Manage Selratec Files..."
        '
        'LoggingIntervalToolStripMenuItem
        '
        Me.LoggingIntervalToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MantaWarmupTimeToolStripMenuItem, Me.IntervalMenuItem, Me.TurbidityWipesToolStripMenuItem})
        Me.LoggingIntervalToolStripMenuItem.Name = "LoggingIntervalToolStripMenuItem"
        Me.LoggingIntervalToolStripMenuItem.Size = New System.Drawing.Size(290, 22)
        Me.LoggingIntervalToolStripMenuItem.Text = "Logging &Set-Up..."
        '
        'MantaWarmupTimeToolStripMenuItem
        '
        Me.MantaWarmupTimeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem14, Me.ToolStripMenuItem15, Me.ToolStripMenuItem16, Me.ToolStripMenuItem17, Me.ToolStripMenuItem18, Me.ToolStripMenuItem19, Me.ToolStripMenuItem20, Me.ToolStripMenuItem21, Me.ToolStripMenuItem22, Me.ToolStripMenuItem23, Me.ToolStripMenuItem24, Me.ToolStripMenuItem25, Me.CustomToolStripMenuItem1})
        Me.MantaWarmupTimeToolStripMenuItem.Name = "MantaWarmupTimeToolStripMenuItem"
        Me.MantaWarmupTimeToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.MantaWarmupTimeToolStripMenuItem.Text = "&Warm-up Time"
        Me.MantaWarmupTimeToolStripMenuItem.Visible = False
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Checked = True
        Me.ToolStripMenuItem14.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem14.Text = "1 minute"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem15.Text = "2 minutes"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem16.Text = "5 minutes"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem17.Text = "10 minutes"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem18.Text = "15 minutes"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem19.Text = "20 minutes"
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem20.Text = "30 minutes"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem21.Text = "1 hour"
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        Me.ToolStripMenuItem22.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem22.Text = "2 hours"
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem23.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem23.Text = "3 hours"
        '
        'ToolStripMenuItem24
        '
        Me.ToolStripMenuItem24.Name = "ToolStripMenuItem24"
        Me.ToolStripMenuItem24.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem24.Text = "4 hours"
        '
        'ToolStripMenuItem25
        '
        Me.ToolStripMenuItem25.Name = "ToolStripMenuItem25"
        Me.ToolStripMenuItem25.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem25.Text = "6 hours"
        '
        'CustomToolStripMenuItem1
        '
        Me.CustomToolStripMenuItem1.Name = "CustomToolStripMenuItem1"
        Me.CustomToolStripMenuItem1.Size = New System.Drawing.Size(139, 22)
        Me.CustomToolStripMenuItem1.Text = "Custom..."
        '
        'IntervalMenuItem
        '
        Me.IntervalMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem11, Me.ToolStripMenuItem12, Me.ToolStripMenuItem13, Me.CustomToolStripMenuItem})
        Me.IntervalMenuItem.Name = "IntervalMenuItem"
        Me.IntervalMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.IntervalMenuItem.Text = "&Interval"
        Me.IntervalMenuItem.Visible = False
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Checked = True
        Me.ToolStripMenuItem2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem2.Text = "1 minute"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem3.Text = "2 minutes"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem4.Text = "5 minutes"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem5.Text = "10 minutes"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem6.Text = "15 minutes"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem7.Text = "20 minutes"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem8.Text = "30 minutes"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem9.Text = "1 hour"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem10.Text = "2 hours"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem11.Text = "3 hours"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem12.Text = "4 hours"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripMenuItem13.Text = "6 hours"
        '
        'CustomToolStripMenuItem
        '
        Me.CustomToolStripMenuItem.Name = "CustomToolStripMenuItem"
        Me.CustomToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.CustomToolStripMenuItem.Text = "Custom..."
        '
        'TurbidityWipesToolStripMenuItem
        '
        Me.TurbidityWipesToolStripMenuItem.Name = "TurbidityWipesToolStripMenuItem"
        Me.TurbidityWipesToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.TurbidityWipesToolStripMenuItem.Text = "Turbidity Wipes..."
        Me.TurbidityWipesToolStripMenuItem.Visible = False
        '
        'CalRecordToolStripMenuItem
        '
        Me.CalRecordToolStripMenuItem.Name = "CalRecordToolStripMenuItem"
        Me.CalRecordToolStripMenuItem.Size = New System.Drawing.Size(290, 22)
        Me.CalRecordToolStripMenuItem.Text = "&Cal Log..."
        '
        'SensorInfoToolStripMenuItem
        '
        Me.SensorInfoToolStripMenuItem.Name = "SensorInfoToolStripMenuItem"
        Me.SensorInfoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.SensorInfoToolStripMenuItem.Size = New System.Drawing.Size(290, 22)
        Me.SensorInfoToolStripMenuItem.Text = "Sensors and Parameters &List..."
        '
        'CalibrateToolStripMenuItem
        '
        Me.CalibrateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetMantaTimeToolStripMenuItem, Me.SetBPToolStripMenuItem, Me.DebugScrollMenuItem, Me.SensorsToolStripMenuItem1})
        Me.CalibrateToolStripMenuItem.Name = "CalibrateToolStripMenuItem"
        Me.CalibrateToolStripMenuItem.Size = New System.Drawing.Size(290, 22)
        Me.CalibrateToolStripMenuItem.Text = "Calibrate..."
        '
        'SetMantaTimeToolStripMenuItem
        '
        Me.SetMantaTimeToolStripMenuItem.Name = "SetMantaTimeToolStripMenuItem"
        Me.SetMantaTimeToolStripMenuItem.Size = New System.Drawing.Size(271, 22)
        Me.SetMantaTimeToolStripMenuItem.Text = "Set Selratec Time and Date..."
        '
        'SetBPToolStripMenuItem
        '
        Me.SetBPToolStripMenuItem.Name = "SetBPToolStripMenuItem"
        Me.SetBPToolStripMenuItem.Size = New System.Drawing.Size(271, 22)
        Me.SetBPToolStripMenuItem.Text = "Set BP..."
        '
        'DebugScrollMenuItem
        '
        Me.DebugScrollMenuItem.Name = "DebugScrollMenuItem"
        Me.DebugScrollMenuItem.Size = New System.Drawing.Size(271, 22)
        Me.DebugScrollMenuItem.Text = "Scroll Debug Data From a Sensor"
        '
        'SensorsToolStripMenuItem1
        '
        Me.SensorsToolStripMenuItem1.Name = "SensorsToolStripMenuItem1"
        Me.SensorsToolStripMenuItem1.Size = New System.Drawing.Size(271, 22)
        Me.SensorsToolStripMenuItem1.Text = "None"
        '
        'ObbeRaToolStripMenuItem
        '
        Me.ObbeRaToolStripMenuItem.Name = "ObbeRaToolStripMenuItem"
        Me.ObbeRaToolStripMenuItem.Size = New System.Drawing.Size(290, 22)
        Me.ObbeRaToolStripMenuItem.Text = "Selratec Control Interface..."
        '
        'Manta2VersionToolStripMenuItem
        '
        Me.Manta2VersionToolStripMenuItem.Name = "Manta2VersionToolStripMenuItem"
        Me.Manta2VersionToolStripMenuItem.Size = New System.Drawing.Size(290, 22)
        Me.Manta2VersionToolStripMenuItem.Text = "Selratec Version..."
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(290, 22)
        Me.ToolStripMenuItem1.Text = "Create a Custom Parameter..."
        '
        'DeleteACustomParameterToolStripMenuItem
        '
        Me.DeleteACustomParameterToolStripMenuItem.Name = "DeleteACustomParameterToolStripMenuItem"
        Me.DeleteACustomParameterToolStripMenuItem.Size = New System.Drawing.Size(290, 22)
        Me.DeleteACustomParameterToolStripMenuItem.Text = "Delete a Custom Parameter..."
        '
        'SensorsToolStripMenuItem
        '
        Me.SensorsToolStripMenuItem.Name = "SensorsToolStripMenuItem"
        Me.SensorsToolStripMenuItem.Size = New System.Drawing.Size(155, 21)
        Me.SensorsToolStripMenuItem.Text = "&Sensors and Parametrs"
        Me.SensorsToolStripMenuItem.ToolTipText = "Chart Representations of the Logs"
        Me.SensorsToolStripMenuItem.Visible = False
        '
        'SystemToolStripMenuItem
        '
        Me.SystemToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AutoShutDownTimeToolStripMenuItem})
        Me.SystemToolStripMenuItem.Name = "SystemToolStripMenuItem"
        Me.SystemToolStripMenuItem.Size = New System.Drawing.Size(61, 21)
        Me.SystemToolStripMenuItem.Text = "S&ystem"
        Me.SystemToolStripMenuItem.ToolTipText = "Information about the Selratec"
        Me.SystemToolStripMenuItem.Visible = False
        '
        'AutoShutDownTimeToolStripMenuItem
        '
        Me.AutoShutDownTimeToolStripMenuItem.Name = "AutoShutDownTimeToolStripMenuItem"
        Me.AutoShutDownTimeToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.AutoShutDownTimeToolStripMenuItem.Text = "Selratec &Auto Shutdown..."
        '
        'CommandPromptToolStripMenuItem
        '
        Me.CommandPromptToolStripMenuItem.Name = "CommandPromptToolStripMenuItem"
        Me.CommandPromptToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
                    Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.CommandPromptToolStripMenuItem.Size = New System.Drawing.Size(127, 21)
        Me.CommandPromptToolStripMenuItem.Text = "Command Prompt"
        Me.CommandPromptToolStripMenuItem.Visible = False
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(673, 372)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MinimumSize = New System.Drawing.Size(647, 410)
        Me.Name = "Main"
        Me.ShowIcon = False
        Me.Text = "Selratec Manager"
        Me.ToolStripContainer1.BottomToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.BottomToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.ContentPanel.PerformLayout()
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.pictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LogoBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents LogoBox As System.Windows.Forms.PictureBox
    Friend WithEvents TakeaSnapshot As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ManagePCPDAFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GraphingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangeCOMPortToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoggingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManageMantaFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoggingIntervalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MantaWarmupTimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem19 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem21 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem22 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem24 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem25 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CustomToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CustomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TurbidityWipesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalRecordToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SensorsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SystemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoShutDownTimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CommandPromptToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class

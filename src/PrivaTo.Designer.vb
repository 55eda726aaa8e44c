Partial Class PrivaTo
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrivaTo))
        Me.ComboBox_ReMap = New System.Windows.Forms.ComboBox()
        Me.Button_ReMap = New System.Windows.Forms.Button()
        Me.CheckBox_Remote = New System.Windows.Forms.CheckBox()
        Me.CheckBox_RFOutputOn = New System.Windows.Forms.CheckBox()
        Me.FrequencyLabel = New System.Windows.Forms.Label()
        Me.FreqStepLabel = New System.Windows.Forms.Label()
        Me.FreqStartLabel = New System.Windows.Forms.Label()
        Me.TextBox_FreqStart = New System.Windows.Forms.TextBox()
        Me.FreqStopLabel = New System.Windows.Forms.Label()
        Me.TextBox_FreqStop = New System.Windows.Forms.TextBox()
        Me.PowerLabel = New System.Windows.Forms.Label()
        Me.PowerStepLabel = New System.Windows.Forms.Label()
        Me.PowerStartLabel = New System.Windows.Forms.Label()
        Me.TextBox_PowerStart = New System.Windows.Forms.TextBox()
        Me.PowerStopLabel = New System.Windows.Forms.Label()
        Me.TextBox_PowerStop = New System.Windows.Forms.TextBox()
        Me.Button_Start = New System.Windows.Forms.Button()
        Me.Button_Stop = New System.Windows.Forms.Button()
        Me.CheckBox_Cont = New System.Windows.Forms.CheckBox()
        Me.ComboBox_Sweep = New System.Windows.Forms.ComboBox()
        Me.CountLabel = New System.Windows.Forms.Label()
        Me.DwellTimeLabel = New System.Windows.Forms.Label()
        Me.DirectionLabel = New System.Windows.Forms.Label()
        Me.ComboBox_Direction = New System.Windows.Forms.ComboBox()
        Me.TrigSourceLabel = New System.Windows.Forms.Label()
        Me.ComboBox_TrigSource = New System.Windows.Forms.ComboBox()
        Me.CheckBox_Lockout = New System.Windows.Forms.CheckBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemapHardwareToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.T2100_Compatible = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetDwellStepToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripTextBox_DwellStep = New System.Windows.Forms.ToolStripTextBox()
        Me.OutputBlankingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TempCompensationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OffToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OnToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrequencyListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowSweepParametersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimerSweep = New System.Windows.Forms.Timer(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Button_Trig = New System.Windows.Forms.Button()
        Me.Timer_PollDevice = New System.Windows.Forms.Timer(Me.components)
        Me.LabelSlope = New System.Windows.Forms.Label()
        Me.ComboBox_TrigSlope = New System.Windows.Forms.ComboBox()
        Me.ToolTip_SCPI = New System.Windows.Forms.ToolTip(Me.components)
        Me.PowOutLabel = New System.Windows.Forms.Label()
        Me.SweepUpDown = New TALDAVEXUpDown()
        Me.PowerStepUpDown = New TALDAVEXUpDown()
        Me.PowerUpDown = New TALDAVEXUpDown()
        Me.FrequencyUpDown = New TALDAVEXUpDown()
        Me.DwellTimeUpDown = New TALDAVEXUpDown()
        Me.FreqStepUpDown = New TALDAVEXUpDown()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ComboBox_ReMap
        '
        Me.ComboBox_ReMap.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_ReMap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox_ReMap.FormattingEnabled = True
        Me.ComboBox_ReMap.Location = New System.Drawing.Point(133, 3)
        Me.ComboBox_ReMap.Name = "ComboBox_ReMap"
        Me.ComboBox_ReMap.Size = New System.Drawing.Size(156, 21)
        Me.ComboBox_ReMap.TabIndex = 1
        '
        'Button_ReMap
        '
        Me.Button_ReMap.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_ReMap.Location = New System.Drawing.Point(133, 28)
        Me.Button_ReMap.Name = "Button_ReMap"
        Me.Button_ReMap.Size = New System.Drawing.Size(156, 23)
        Me.Button_ReMap.TabIndex = 2
        Me.Button_ReMap.Text = "ReMap Hardware"
        Me.Button_ReMap.UseVisualStyleBackColor = True
        '
        'CheckBox_Remote
        '
        Me.CheckBox_Remote.AutoSize = True
        Me.CheckBox_Remote.Enabled = False
        Me.CheckBox_Remote.Location = New System.Drawing.Point(133, 56)
        Me.CheckBox_Remote.Name = "CheckBox_Remote"
        Me.CheckBox_Remote.Size = New System.Drawing.Size(70, 19)
        Me.CheckBox_Remote.TabIndex = 3
        Me.CheckBox_Remote.Text = "Remote"
        Me.CheckBox_Remote.UseVisualStyleBackColor = True
        '
        'CheckBox_RFOutputOn
        '
        Me.CheckBox_RFOutputOn.AutoSize = True
        Me.CheckBox_RFOutputOn.Enabled = False
        Me.CheckBox_RFOutputOn.Location = New System.Drawing.Point(133, 79)
        Me.CheckBox_RFOutputOn.Name = "CheckBox_RFOutputOn"
        Me.CheckBox_RFOutputOn.Size = New System.Drawing.Size(100, 19)
        Me.CheckBox_RFOutputOn.TabIndex = 5
        Me.CheckBox_RFOutputOn.Text = "RF Output On"
        Me.CheckBox_RFOutputOn.UseVisualStyleBackColor = True
        '
        'FrequencyLabel
        '
        Me.FrequencyLabel.AutoSize = True
        Me.FrequencyLabel.Location = New System.Drawing.Point(3, 113)
        Me.FrequencyLabel.Name = "FrequencyLabel"
        Me.FrequencyLabel.Size = New System.Drawing.Size(64, 30)
        Me.FrequencyLabel.TabIndex = 6
        Me.FrequencyLabel.Text = "Frequency" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "[MHz]"
        '
        'FreqStepLabel
        '
        Me.FreqStepLabel.AutoSize = True
        Me.FreqStepLabel.Location = New System.Drawing.Point(184, 113)
        Me.FreqStepLabel.Name = "FreqStepLabel"
        Me.FreqStepLabel.Size = New System.Drawing.Size(32, 15)
        Me.FreqStepLabel.TabIndex = 8
        Me.FreqStepLabel.Text = "Step"
        '
        'FreqStartLabel
        '
        Me.FreqStartLabel.AutoSize = True
        Me.FreqStartLabel.Location = New System.Drawing.Point(3, 155)
        Me.FreqStartLabel.Name = "FreqStartLabel"
        Me.FreqStartLabel.Size = New System.Drawing.Size(32, 15)
        Me.FreqStartLabel.TabIndex = 10
        Me.FreqStartLabel.Text = "Start"
        '
        'TextBox_FreqStart
        '
        Me.TextBox_FreqStart.Enabled = False
        Me.TextBox_FreqStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_FreqStart.Location = New System.Drawing.Point(72, 149)
        Me.TextBox_FreqStart.Name = "TextBox_FreqStart"
        Me.TextBox_FreqStart.Size = New System.Drawing.Size(89, 21)
        Me.TextBox_FreqStart.TabIndex = 8
        Me.TextBox_FreqStart.Text = "10.0"
        Me.TextBox_FreqStart.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FreqStopLabel
        '
        Me.FreqStopLabel.AutoSize = True
        Me.FreqStopLabel.Location = New System.Drawing.Point(184, 152)
        Me.FreqStopLabel.Name = "FreqStopLabel"
        Me.FreqStopLabel.Size = New System.Drawing.Size(32, 15)
        Me.FreqStopLabel.TabIndex = 12
        Me.FreqStopLabel.Text = "Stop"
        '
        'TextBox_FreqStop
        '
        Me.TextBox_FreqStop.Enabled = False
        Me.TextBox_FreqStop.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_FreqStop.Location = New System.Drawing.Point(222, 149)
        Me.TextBox_FreqStop.Name = "TextBox_FreqStop"
        Me.TextBox_FreqStop.Size = New System.Drawing.Size(90, 21)
        Me.TextBox_FreqStop.TabIndex = 9
        Me.TextBox_FreqStop.Text = "40000.0"
        Me.TextBox_FreqStop.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PowerLabel
        '
        Me.PowerLabel.AutoSize = True
        Me.PowerLabel.Location = New System.Drawing.Point(3, 188)
        Me.PowerLabel.Name = "PowerLabel"
        Me.PowerLabel.Size = New System.Drawing.Size(42, 30)
        Me.PowerLabel.TabIndex = 14
        Me.PowerLabel.Text = "Power" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "[dBm]"
        '
        'PowerStepLabel
        '
        Me.PowerStepLabel.AutoSize = True
        Me.PowerStepLabel.Location = New System.Drawing.Point(184, 188)
        Me.PowerStepLabel.Name = "PowerStepLabel"
        Me.PowerStepLabel.Size = New System.Drawing.Size(32, 15)
        Me.PowerStepLabel.TabIndex = 16
        Me.PowerStepLabel.Text = "Step"
        '
        'PowerStartLabel
        '
        Me.PowerStartLabel.AutoSize = True
        Me.PowerStartLabel.Location = New System.Drawing.Point(3, 227)
        Me.PowerStartLabel.Name = "PowerStartLabel"
        Me.PowerStartLabel.Size = New System.Drawing.Size(32, 15)
        Me.PowerStartLabel.TabIndex = 18
        Me.PowerStartLabel.Text = "Start"
        '
        'TextBox_PowerStart
        '
        Me.TextBox_PowerStart.Enabled = False
        Me.TextBox_PowerStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_PowerStart.Location = New System.Drawing.Point(72, 224)
        Me.TextBox_PowerStart.Name = "TextBox_PowerStart"
        Me.TextBox_PowerStart.Size = New System.Drawing.Size(89, 21)
        Me.TextBox_PowerStart.TabIndex = 12
        Me.TextBox_PowerStart.Text = "-60.0"
        Me.TextBox_PowerStart.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PowerStopLabel
        '
        Me.PowerStopLabel.AutoSize = True
        Me.PowerStopLabel.Location = New System.Drawing.Point(184, 227)
        Me.PowerStopLabel.Name = "PowerStopLabel"
        Me.PowerStopLabel.Size = New System.Drawing.Size(32, 15)
        Me.PowerStopLabel.TabIndex = 20
        Me.PowerStopLabel.Text = "Stop"
        '
        'TextBox_PowerStop
        '
        Me.TextBox_PowerStop.Enabled = False
        Me.TextBox_PowerStop.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_PowerStop.Location = New System.Drawing.Point(222, 224)
        Me.TextBox_PowerStop.Name = "TextBox_PowerStop"
        Me.TextBox_PowerStop.Size = New System.Drawing.Size(90, 21)
        Me.TextBox_PowerStop.TabIndex = 13
        Me.TextBox_PowerStop.Text = "35.0"
        Me.TextBox_PowerStop.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button_Start
        '
        Me.Button_Start.Enabled = False
        Me.Button_Start.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_Start.Location = New System.Drawing.Point(3, 251)
        Me.Button_Start.Name = "Button_Start"
        Me.Button_Start.Size = New System.Drawing.Size(70, 30)
        Me.Button_Start.TabIndex = 14
        Me.Button_Start.Text = "Start"
        Me.Button_Start.UseVisualStyleBackColor = True
        '
        'Button_Stop
        '
        Me.Button_Stop.Enabled = False
        Me.Button_Stop.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_Stop.Location = New System.Drawing.Point(163, 251)
        Me.Button_Stop.Name = "Button_Stop"
        Me.Button_Stop.Size = New System.Drawing.Size(70, 30)
        Me.Button_Stop.TabIndex = 15
        Me.Button_Stop.Text = "Stop"
        Me.Button_Stop.UseVisualStyleBackColor = True
        '
        'CheckBox_Cont
        '
        Me.CheckBox_Cont.AutoSize = True
        Me.CheckBox_Cont.Enabled = False
        Me.CheckBox_Cont.Location = New System.Drawing.Point(243, 257)
        Me.CheckBox_Cont.Name = "CheckBox_Cont"
        Me.CheckBox_Cont.Size = New System.Drawing.Size(88, 19)
        Me.CheckBox_Cont.TabIndex = 16
        Me.CheckBox_Cont.Text = "Continuous"
        Me.CheckBox_Cont.UseVisualStyleBackColor = True
        '
        'ComboBox_Sweep
        '
        Me.ComboBox_Sweep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Sweep.Enabled = False
        Me.ComboBox_Sweep.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox_Sweep.FormattingEnabled = True
        Me.ComboBox_Sweep.Items.AddRange(New Object() {"No Sweep", "Frequency Sweep", "Power Sweep"})
        Me.ComboBox_Sweep.Location = New System.Drawing.Point(3, 293)
        Me.ComboBox_Sweep.Name = "ComboBox_Sweep"
        Me.ComboBox_Sweep.Size = New System.Drawing.Size(178, 23)
        Me.ComboBox_Sweep.TabIndex = 17
        '
        'CountLabel
        '
        Me.CountLabel.AutoSize = True
        Me.CountLabel.Location = New System.Drawing.Point(181, 293)
        Me.CountLabel.Name = "CountLabel"
        Me.CountLabel.Size = New System.Drawing.Size(39, 15)
        Me.CountLabel.TabIndex = 26
        Me.CountLabel.Text = "Count"
        '
        'DwellTimeLabel
        '
        Me.DwellTimeLabel.AutoSize = True
        Me.DwellTimeLabel.Location = New System.Drawing.Point(3, 334)
        Me.DwellTimeLabel.Name = "DwellTimeLabel"
        Me.DwellTimeLabel.Size = New System.Drawing.Size(69, 30)
        Me.DwellTimeLabel.TabIndex = 28
        Me.DwellTimeLabel.Text = "Dwell Time" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "[Seconds]"
        '
        'DirectionLabel
        '
        Me.DirectionLabel.AutoSize = True
        Me.DirectionLabel.Location = New System.Drawing.Point(184, 334)
        Me.DirectionLabel.Name = "DirectionLabel"
        Me.DirectionLabel.Size = New System.Drawing.Size(56, 15)
        Me.DirectionLabel.TabIndex = 31
        Me.DirectionLabel.Text = "Direction"
        '
        'ComboBox_Direction
        '
        Me.ComboBox_Direction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Direction.Enabled = False
        Me.ComboBox_Direction.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox_Direction.FormattingEnabled = True
        Me.ComboBox_Direction.Items.AddRange(New Object() {"UP", "DOWN"})
        Me.ComboBox_Direction.Location = New System.Drawing.Point(243, 331)
        Me.ComboBox_Direction.Name = "ComboBox_Direction"
        Me.ComboBox_Direction.Size = New System.Drawing.Size(88, 23)
        Me.ComboBox_Direction.TabIndex = 20
        '
        'TrigSourceLabel
        '
        Me.TrigSourceLabel.AutoSize = True
        Me.TrigSourceLabel.Location = New System.Drawing.Point(3, 372)
        Me.TrigSourceLabel.Name = "TrigSourceLabel"
        Me.TrigSourceLabel.Size = New System.Drawing.Size(88, 15)
        Me.TrigSourceLabel.TabIndex = 33
        Me.TrigSourceLabel.Text = "Trigger Source"
        '
        'ComboBox_TrigSource
        '
        Me.ComboBox_TrigSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_TrigSource.Enabled = False
        Me.ComboBox_TrigSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox_TrigSource.FormattingEnabled = True
        Me.ComboBox_TrigSource.Items.AddRange(New Object() {"IMMediate", "EXTernal", "BUS"})
        Me.ComboBox_TrigSource.Location = New System.Drawing.Point(90, 368)
        Me.ComboBox_TrigSource.Name = "ComboBox_TrigSource"
        Me.ComboBox_TrigSource.Size = New System.Drawing.Size(91, 23)
        Me.ComboBox_TrigSource.TabIndex = 21
        '
        'CheckBox_Lockout
        '
        Me.CheckBox_Lockout.AutoSize = True
        Me.CheckBox_Lockout.Enabled = False
        Me.CheckBox_Lockout.Location = New System.Drawing.Point(210, 56)
        Me.CheckBox_Lockout.Name = "CheckBox_Lockout"
        Me.CheckBox_Lockout.Size = New System.Drawing.Size(102, 19)
        Me.CheckBox_Lockout.TabIndex = 4
        Me.CheckBox_Lockout.Text = "Local Lockout"
        Me.CheckBox_Lockout.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemapHardwareToolStripMenuItem, Me.OpenToolStripMenuItem, Me.RefreshToolStripMenuItem, Me.CloseToolStripMenuItem, Me.T2100_Compatible, Me.SetDwellStepToolStripMenuItem, Me.OutputBlankingToolStripMenuItem, Me.TempCompensationToolStripMenuItem, Me.FrequencyListToolStripMenuItem, Me.ShowSweepParametersToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(194, 246)
        '
        'RemapHardwareToolStripMenuItem
        '
        Me.RemapHardwareToolStripMenuItem.Name = "RemapHardwareToolStripMenuItem"
        Me.RemapHardwareToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.RemapHardwareToolStripMenuItem.Text = "Remap Hardware"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'RefreshToolStripMenuItem
        '
        Me.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem"
        Me.RefreshToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.RefreshToolStripMenuItem.Text = "Refresh"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'T2100_Compatible
        '
        Me.T2100_Compatible.CheckOnClick = True
        Me.T2100_Compatible.Name = "T2100_Compatible"
        Me.T2100_Compatible.Size = New System.Drawing.Size(193, 22)
        Me.T2100_Compatible.Text = "T2100 Compatible"
        '
        'SetDwellStepToolStripMenuItem
        '
        Me.SetDwellStepToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripTextBox_DwellStep})
        Me.SetDwellStepToolStripMenuItem.Name = "SetDwellStepToolStripMenuItem"
        Me.SetDwellStepToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.SetDwellStepToolStripMenuItem.Text = "Set Dwell Time Step"
        '
        'ToolStripTextBox_DwellStep
        '
        Me.ToolStripTextBox_DwellStep.Name = "ToolStripTextBox_DwellStep"
        Me.ToolStripTextBox_DwellStep.Size = New System.Drawing.Size(80, 21)
        Me.ToolStripTextBox_DwellStep.Text = "5.0"
        '
        'OutputBlankingToolStripMenuItem
        '
        Me.OutputBlankingToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OffToolStripMenuItem, Me.OnToolStripMenuItem})
        Me.OutputBlankingToolStripMenuItem.Name = "OutputBlankingToolStripMenuItem"
        Me.OutputBlankingToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.OutputBlankingToolStripMenuItem.Text = "Output Blanking"
        '
        'OffToolStripMenuItem
        '
        Me.OffToolStripMenuItem.Name = "OffToolStripMenuItem"
        Me.OffToolStripMenuItem.Size = New System.Drawing.Size(90, 22)
        Me.OffToolStripMenuItem.Text = "Off"
        '
        'OnToolStripMenuItem
        '
        Me.OnToolStripMenuItem.Name = "OnToolStripMenuItem"
        Me.OnToolStripMenuItem.Size = New System.Drawing.Size(90, 22)
        Me.OnToolStripMenuItem.Text = "On"
        '
        'TempCompensationToolStripMenuItem
        '
        Me.TempCompensationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OffToolStripMenuItem1, Me.OnToolStripMenuItem1})
        Me.TempCompensationToolStripMenuItem.Name = "TempCompensationToolStripMenuItem"
        Me.TempCompensationToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.TempCompensationToolStripMenuItem.Text = "Temp Compensation"
        '
        'OffToolStripMenuItem1
        '
        Me.OffToolStripMenuItem1.Name = "OffToolStripMenuItem1"
        Me.OffToolStripMenuItem1.Size = New System.Drawing.Size(90, 22)
        Me.OffToolStripMenuItem1.Text = "Off"
        '
        'OnToolStripMenuItem1
        '
        Me.OnToolStripMenuItem1.Name = "OnToolStripMenuItem1"
        Me.OnToolStripMenuItem1.Size = New System.Drawing.Size(90, 22)
        Me.OnToolStripMenuItem1.Text = "On"
        '
        'FrequencyListToolStripMenuItem
        '
        Me.FrequencyListToolStripMenuItem.Name = "FrequencyListToolStripMenuItem"
        Me.FrequencyListToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.FrequencyListToolStripMenuItem.Text = "List Mode..."
        '
        'ShowSweepParametersToolStripMenuItem
        '
        Me.ShowSweepParametersToolStripMenuItem.Checked = True
        Me.ShowSweepParametersToolStripMenuItem.CheckOnClick = True
        Me.ShowSweepParametersToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowSweepParametersToolStripMenuItem.Name = "ShowSweepParametersToolStripMenuItem"
        Me.ShowSweepParametersToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.ShowSweepParametersToolStripMenuItem.Text = "Show Sweep Parameters"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(4, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(106, 97)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Button_Trig
        '
        Me.Button_Trig.Enabled = False
        Me.Button_Trig.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Button_Trig.Location = New System.Drawing.Point(82, 251)
        Me.Button_Trig.Name = "Button_Trig"
        Me.Button_Trig.Size = New System.Drawing.Size(70, 30)
        Me.Button_Trig.TabIndex = 22
        Me.Button_Trig.Text = "Trigger"
        Me.Button_Trig.UseVisualStyleBackColor = True
        '
        'Timer_PollDevice
        '
        Me.Timer_PollDevice.Enabled = True
        Me.Timer_PollDevice.Interval = 2000
        '
        'LabelSlope
        '
        Me.LabelSlope.AutoSize = True
        Me.LabelSlope.Location = New System.Drawing.Point(184, 370)
        Me.LabelSlope.Name = "LabelSlope"
        Me.LabelSlope.Size = New System.Drawing.Size(39, 15)
        Me.LabelSlope.TabIndex = 34
        Me.LabelSlope.Text = "Slope"
        '
        'ComboBox_TrigSlope
        '
        Me.ComboBox_TrigSlope.AutoCompleteCustomSource.AddRange(New String() {"POSitive", "NEGative", "EITHer"})
        Me.ComboBox_TrigSlope.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_TrigSlope.Enabled = False
        Me.ComboBox_TrigSlope.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox_TrigSlope.FormattingEnabled = True
        Me.ComboBox_TrigSlope.Items.AddRange(New Object() {"POSitive", "NEGative", "EITHer"})
        Me.ComboBox_TrigSlope.Location = New System.Drawing.Point(243, 368)
        Me.ComboBox_TrigSlope.Name = "ComboBox_TrigSlope"
        Me.ComboBox_TrigSlope.Size = New System.Drawing.Size(88, 23)
        Me.ComboBox_TrigSlope.TabIndex = 35
        '
        'PowOutLabel
        '
        Me.PowOutLabel.AutoSize = True
        Me.PowOutLabel.Location = New System.Drawing.Point(52, 189)
        Me.PowOutLabel.Name = "PowOutLabel"
        Me.PowOutLabel.Size = New System.Drawing.Size(12, 15)
        Me.PowOutLabel.TabIndex = 36
        Me.PowOutLabel.Text = "*"
        '
        'SweepUpDown
        '
        Me.SweepUpDown.DisplayFormat = "####0.000000"
        Me.SweepUpDown.DisplayScale = 1.0R
        Me.SweepUpDown.Enable = True
        Me.SweepUpDown.Enabled = False
        Me.SweepUpDown.ErrorBackColor = System.Drawing.Color.Yellow
        Me.SweepUpDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SweepUpDown.Increment = 1.0R
        Me.SweepUpDown.Location = New System.Drawing.Point(222, 282)
        Me.SweepUpDown.Maximum = 40000.0R
        Me.SweepUpDown.Minimum = -60.0R
        Me.SweepUpDown.Name = "SweepUpDown"
        Me.SweepUpDown.Resolution = 1.0R
        Me.SweepUpDown.Size = New System.Drawing.Size(109, 42)
        Me.SweepUpDown.TabIndex = 18
        Me.SweepUpDown.Value = 0.0R
        '
        'PowerStepUpDown
        '
        Me.PowerStepUpDown.DisplayFormat = "####0.000000"
        Me.PowerStepUpDown.DisplayScale = 1.0R
        Me.PowerStepUpDown.Enable = True
        Me.PowerStepUpDown.Enabled = False
        Me.PowerStepUpDown.ErrorBackColor = System.Drawing.Color.Yellow
        Me.PowerStepUpDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PowerStepUpDown.Increment = 1.0R
        Me.PowerStepUpDown.Location = New System.Drawing.Point(222, 176)
        Me.PowerStepUpDown.Maximum = 40000.0R
        Me.PowerStepUpDown.Minimum = -60.0R
        Me.PowerStepUpDown.Name = "PowerStepUpDown"
        Me.PowerStepUpDown.Resolution = 1.0R
        Me.PowerStepUpDown.Size = New System.Drawing.Size(109, 42)
        Me.PowerStepUpDown.TabIndex = 11
        Me.PowerStepUpDown.Value = 0.0R
        '
        'PowerUpDown
        '
        Me.PowerUpDown.DisplayFormat = "####0.000000"
        Me.PowerUpDown.DisplayScale = 1.0R
        Me.PowerUpDown.Enable = True
        Me.PowerUpDown.Enabled = False
        Me.PowerUpDown.ErrorBackColor = System.Drawing.Color.Yellow
        Me.PowerUpDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PowerUpDown.Increment = 1.0R
        Me.PowerUpDown.Location = New System.Drawing.Point(72, 176)
        Me.PowerUpDown.Maximum = 40000.0R
        Me.PowerUpDown.Minimum = -60.0R
        Me.PowerUpDown.Name = "PowerUpDown"
        Me.PowerUpDown.Resolution = 1.0R
        Me.PowerUpDown.Size = New System.Drawing.Size(109, 42)
        Me.PowerUpDown.TabIndex = 10
        Me.PowerUpDown.Value = 0.0R
        '
        'FrequencyUpDown
        '
        Me.FrequencyUpDown.DisplayFormat = "####0.000000"
        Me.FrequencyUpDown.DisplayScale = 1.0R
        Me.FrequencyUpDown.Enable = True
        Me.FrequencyUpDown.Enabled = False
        Me.FrequencyUpDown.ErrorBackColor = System.Drawing.Color.Yellow
        Me.FrequencyUpDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrequencyUpDown.Increment = 1.0R
        Me.FrequencyUpDown.Location = New System.Drawing.Point(72, 101)
        Me.FrequencyUpDown.Maximum = 40000.0R
        Me.FrequencyUpDown.Minimum = -60.0R
        Me.FrequencyUpDown.Name = "FrequencyUpDown"
        Me.FrequencyUpDown.Resolution = 1.0R
        Me.FrequencyUpDown.Size = New System.Drawing.Size(109, 42)
        Me.FrequencyUpDown.TabIndex = 6
        Me.FrequencyUpDown.Value = 0.0R
        '
        'DwellTimeUpDown
        '
        Me.DwellTimeUpDown.DisplayFormat = "####0.000000"
        Me.DwellTimeUpDown.DisplayScale = 1.0R
        Me.DwellTimeUpDown.Enable = True
        Me.DwellTimeUpDown.Enabled = False
        Me.DwellTimeUpDown.ErrorBackColor = System.Drawing.Color.Yellow
        Me.DwellTimeUpDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DwellTimeUpDown.Increment = 1.0R
        Me.DwellTimeUpDown.Location = New System.Drawing.Point(72, 322)
        Me.DwellTimeUpDown.Maximum = 40000.0R
        Me.DwellTimeUpDown.Minimum = -60.0R
        Me.DwellTimeUpDown.Name = "DwellTimeUpDown"
        Me.DwellTimeUpDown.Resolution = 1.0R
        Me.DwellTimeUpDown.Size = New System.Drawing.Size(109, 42)
        Me.DwellTimeUpDown.TabIndex = 19
        Me.DwellTimeUpDown.Value = 0.0R
        '
        'FreqStepUpDown
        '
        Me.FreqStepUpDown.DisplayFormat = "####0.000000"
        Me.FreqStepUpDown.DisplayScale = 1.0R
        Me.FreqStepUpDown.Enable = True
        Me.FreqStepUpDown.Enabled = False
        Me.FreqStepUpDown.ErrorBackColor = System.Drawing.Color.Yellow
        Me.FreqStepUpDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FreqStepUpDown.Increment = 1.0R
        Me.FreqStepUpDown.Location = New System.Drawing.Point(222, 101)
        Me.FreqStepUpDown.Maximum = 40000.0R
        Me.FreqStepUpDown.Minimum = -60.0R
        Me.FreqStepUpDown.Name = "FreqStepUpDown"
        Me.FreqStepUpDown.Resolution = 1.0R
        Me.FreqStepUpDown.Size = New System.Drawing.Size(109, 42)
        Me.FreqStepUpDown.TabIndex = 7
        Me.FreqStepUpDown.Value = 0.0R
        '
        'PrivaTo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PowOutLabel)
        Me.Controls.Add(Me.CheckBox_Lockout)
        Me.Controls.Add(Me.ComboBox_TrigSlope)
        Me.Controls.Add(Me.LabelSlope)
        Me.Controls.Add(Me.SweepUpDown)
        Me.Controls.Add(Me.Button_Trig)
        Me.Controls.Add(Me.ComboBox_TrigSource)
        Me.Controls.Add(Me.PowerStepUpDown)
        Me.Controls.Add(Me.PowerUpDown)
        Me.Controls.Add(Me.FrequencyUpDown)
        Me.Controls.Add(Me.DwellTimeUpDown)
        Me.Controls.Add(Me.FreqStepUpDown)
        Me.Controls.Add(Me.TextBox_PowerStop)
        Me.Controls.Add(Me.PowerStartLabel)
        Me.Controls.Add(Me.CountLabel)
        Me.Controls.Add(Me.TrigSourceLabel)
        Me.Controls.Add(Me.CheckBox_Cont)
        Me.Controls.Add(Me.DwellTimeLabel)
        Me.Controls.Add(Me.DirectionLabel)
        Me.Controls.Add(Me.ComboBox_Direction)
        Me.Controls.Add(Me.TextBox_FreqStart)
        Me.Controls.Add(Me.Button_Start)
        Me.Controls.Add(Me.TextBox_PowerStart)
        Me.Controls.Add(Me.Button_Stop)
        Me.Controls.Add(Me.PowerStopLabel)
        Me.Controls.Add(Me.ComboBox_Sweep)
        Me.Controls.Add(Me.PowerLabel)
        Me.Controls.Add(Me.TextBox_FreqStop)
        Me.Controls.Add(Me.PowerStepLabel)
        Me.Controls.Add(Me.FreqStartLabel)
        Me.Controls.Add(Me.ComboBox_ReMap)
        Me.Controls.Add(Me.FreqStopLabel)
        Me.Controls.Add(Me.CheckBox_RFOutputOn)
        Me.Controls.Add(Me.Button_ReMap)
        Me.Controls.Add(Me.CheckBox_Remote)
        Me.Controls.Add(Me.FrequencyLabel)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.FreqStepLabel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "PrivaTo"
        Me.Size = New System.Drawing.Size(334, 394)
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

Partial Class frmPlayer
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPlayer))
        Me.BtnRec = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.BtnPlay = New System.Windows.Forms.Button
        Me.BtnRewind = New System.Windows.Forms.Button
        Me.BtnBack = New System.Windows.Forms.Button
        Me.BtnForward = New System.Windows.Forms.Button
        Me.BtnStop = New System.Windows.Forms.Button
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TimeDisplay = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ComboGlobalPresets = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSplitButton2 = New System.Windows.Forms.ToolStripSplitButton
        Me.SaveAsNewPresetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ComboEQPreset = New System.Windows.Forms.ComboBox
        Me.HScrBassIntensity = New System.Windows.Forms.HScrollBar
        Me.ChkBassReduction = New System.Windows.Forms.CheckBox
        Me.HScrEQIntensity = New System.Windows.Forms.HScrollBar
        Me.HScrReverbMix = New System.Windows.Forms.HScrollBar
        Me.HScrReverbSize = New System.Windows.Forms.HScrollBar
        Me.ChkEQ = New System.Windows.Forms.CheckBox
        Me.ChkReverb = New System.Windows.Forms.CheckBox
        Me.HScrDelayMix = New System.Windows.Forms.HScrollBar
        Me.HScrDelayTime = New System.Windows.Forms.HScrollBar
        Me.ChkDelay = New System.Windows.Forms.CheckBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.RadioButton7 = New System.Windows.Forms.RadioButton
        Me.RadioButton6 = New System.Windows.Forms.RadioButton
        Me.RadioButton5 = New System.Windows.Forms.RadioButton
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.VScrVoiceLevel = New System.Windows.Forms.VScrollBar
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.ComboMusicEQ = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.VScrMusicLevel = New System.Windows.Forms.VScrollBar
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.VuMeterVoice = New VUMeter_UserCtrl
        Me.VuMeterMusic = New VUMeter_UserCtrl
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.PbMicX1 = New pbMicX
        Me.Label17 = New System.Windows.Forms.Label
        Me.ChkMicMute = New System.Windows.Forms.CheckBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.HScrMicLevel = New System.Windows.Forms.HScrollBar
        Me.Label15 = New System.Windows.Forms.Label
        Me.HScrVoiceRemoval = New System.Windows.Forms.HScrollBar
        Me.Label8 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.TimerPlayback = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl2 = New System.Windows.Forms.TabControl
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.LabelArtist1 = New System.Windows.Forms.Label
        Me.LabelPath = New System.Windows.Forms.Label
        Me.LabelArtist = New System.Windows.Forms.Label
        Me.Button7 = New System.Windows.Forms.Button
        Me.LabelSong1 = New System.Windows.Forms.Label
        Me.LabelSong = New System.Windows.Forms.Label
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSplitButton1 = New System.Windows.Forms.ToolStripSplitButton
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ClearRecordedDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ShowLibraryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripDropDownButton2 = New System.Windows.Forms.ToolStripDropDownButton
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TimerRMSLevel = New System.Windows.Forms.Timer(Me.components)
        Me.TrkBarVolume = New System.Windows.Forms.TrackBar
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.PictureBoxRecMap = New System.Windows.Forms.PictureBox
        Me.TimerWelcome = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.TrkBarVolume, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.PictureBoxRecMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnRec
        '
        Me.BtnRec.ImageKey = "rec2.gif"
        Me.BtnRec.ImageList = Me.ImageList1
        Me.BtnRec.Location = New System.Drawing.Point(2, 131)
        Me.BtnRec.Name = "BtnRec"
        Me.BtnRec.Size = New System.Drawing.Size(29, 24)
        Me.BtnRec.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.BtnRec, "Record")
        Me.BtnRec.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "rec2.gif")
        Me.ImageList1.Images.SetKeyName(1, "Play.gif")
        Me.ImageList1.Images.SetKeyName(2, "Stop.gif")
        Me.ImageList1.Images.SetKeyName(3, "rewind.gif")
        Me.ImageList1.Images.SetKeyName(4, "back.gif")
        Me.ImageList1.Images.SetKeyName(5, "foward.gif")
        Me.ImageList1.Images.SetKeyName(6, "open.gif")
        Me.ImageList1.Images.SetKeyName(7, "Save.gif")
        Me.ImageList1.Images.SetKeyName(8, "New.gif")
        Me.ImageList1.Images.SetKeyName(9, "Undo.gif")
        Me.ImageList1.Images.SetKeyName(10, "redo.gif")
        Me.ImageList1.Images.SetKeyName(11, "Playfrom.gif")
        '
        'BtnPlay
        '
        Me.BtnPlay.ImageKey = "Play.gif"
        Me.BtnPlay.ImageList = Me.ImageList1
        Me.BtnPlay.Location = New System.Drawing.Point(31, 131)
        Me.BtnPlay.Name = "BtnPlay"
        Me.BtnPlay.Size = New System.Drawing.Size(29, 24)
        Me.BtnPlay.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.BtnPlay, "Play")
        Me.BtnPlay.UseVisualStyleBackColor = True
        '
        'BtnRewind
        '
        Me.BtnRewind.ImageKey = "rewind.gif"
        Me.BtnRewind.ImageList = Me.ImageList1
        Me.BtnRewind.Location = New System.Drawing.Point(72, 131)
        Me.BtnRewind.Name = "BtnRewind"
        Me.BtnRewind.Size = New System.Drawing.Size(29, 24)
        Me.BtnRewind.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.BtnRewind, "Rewind")
        Me.BtnRewind.UseVisualStyleBackColor = True
        '
        'BtnBack
        '
        Me.BtnBack.ImageKey = "back.gif"
        Me.BtnBack.ImageList = Me.ImageList1
        Me.BtnBack.Location = New System.Drawing.Point(101, 131)
        Me.BtnBack.Name = "BtnBack"
        Me.BtnBack.Size = New System.Drawing.Size(29, 24)
        Me.BtnBack.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.BtnBack, "Back")
        Me.BtnBack.UseVisualStyleBackColor = True
        '
        'BtnForward
        '
        Me.BtnForward.ImageKey = "foward.gif"
        Me.BtnForward.ImageList = Me.ImageList1
        Me.BtnForward.Location = New System.Drawing.Point(130, 131)
        Me.BtnForward.Name = "BtnForward"
        Me.BtnForward.Size = New System.Drawing.Size(29, 24)
        Me.BtnForward.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.BtnForward, "Forward")
        Me.BtnForward.UseVisualStyleBackColor = True
        '
        'BtnStop
        '
        Me.BtnStop.ImageKey = "Stop.gif"
        Me.BtnStop.ImageList = Me.ImageList1
        Me.BtnStop.Location = New System.Drawing.Point(174, 131)
        Me.BtnStop.Name = "BtnStop"
        Me.BtnStop.Size = New System.Drawing.Size(29, 24)
        Me.BtnStop.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.BtnStop, "Stop")
        Me.BtnStop.UseVisualStyleBackColor = True
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Location = New System.Drawing.Point(2, 88)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(279, 17)
        Me.HScrollBar1.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.HScrollBar1, "Playback position")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TimeDisplay)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(97, 56)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Time"
        '
        'TimeDisplay
        '
        Me.TimeDisplay.Font = New System.Drawing.Font("Times New Roman", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeDisplay.Location = New System.Drawing.Point(5, 16)
        Me.TimeDisplay.Name = "TimeDisplay"
        Me.TimeDisplay.Size = New System.Drawing.Size(86, 28)
        Me.TimeDisplay.TabIndex = 0
        Me.TimeDisplay.Text = "02:34"
        Me.TimeDisplay.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.PictureBox1.Location = New System.Drawing.Point(3, 125)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(278, 1)
        Me.PictureBox1.TabIndex = 9
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.PictureBox2.Location = New System.Drawing.Point(3, 126)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(278, 1)
        Me.PictureBox2.TabIndex = 10
        Me.PictureBox2.TabStop = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(2, 161)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(282, 218)
        Me.TabControl1.TabIndex = 10
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ToolStrip2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.ComboEQPreset)
        Me.TabPage1.Controls.Add(Me.HScrBassIntensity)
        Me.TabPage1.Controls.Add(Me.ChkBassReduction)
        Me.TabPage1.Controls.Add(Me.HScrEQIntensity)
        Me.TabPage1.Controls.Add(Me.HScrReverbMix)
        Me.TabPage1.Controls.Add(Me.HScrReverbSize)
        Me.TabPage1.Controls.Add(Me.ChkEQ)
        Me.TabPage1.Controls.Add(Me.ChkReverb)
        Me.TabPage1.Controls.Add(Me.HScrDelayMix)
        Me.TabPage1.Controls.Add(Me.HScrDelayTime)
        Me.TabPage1.Controls.Add(Me.ChkDelay)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(274, 192)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Voice FX"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ToolStrip2
        '
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ComboGlobalPresets, Me.ToolStripButton4, Me.ToolStripSplitButton2})
        Me.ToolStrip2.Location = New System.Drawing.Point(3, 3)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip2.Size = New System.Drawing.Size(268, 25)
        Me.ToolStrip2.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.ToolStrip2, "Preset functions")
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(47, 22)
        Me.ToolStripLabel1.Text = "Presets:"
        '
        'ComboGlobalPresets
        '
        Me.ComboGlobalPresets.Name = "ComboGlobalPresets"
        Me.ComboGlobalPresets.Size = New System.Drawing.Size(140, 25)
        Me.ComboGlobalPresets.ToolTipText = "Preset list"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton4.Text = "ToolStripButton4"
        Me.ToolStripButton4.ToolTipText = "Load preset"
        '
        'ToolStripSplitButton2
        '
        Me.ToolStripSplitButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSplitButton2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveAsNewPresetToolStripMenuItem})
        Me.ToolStripSplitButton2.Image = CType(resources.GetObject("ToolStripSplitButton2.Image"), System.Drawing.Image)
        Me.ToolStripSplitButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton2.Name = "ToolStripSplitButton2"
        Me.ToolStripSplitButton2.Size = New System.Drawing.Size(32, 22)
        Me.ToolStripSplitButton2.Text = "ToolStripSplitButton2"
        Me.ToolStripSplitButton2.ToolTipText = "Save preset"
        '
        'SaveAsNewPresetToolStripMenuItem
        '
        Me.SaveAsNewPresetToolStripMenuItem.Name = "SaveAsNewPresetToolStripMenuItem"
        Me.SaveAsNewPresetToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.SaveAsNewPresetToolStripMenuItem.Text = "Save as new preset..."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(214, 153)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Intensity"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(214, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(23, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Mix"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(214, 33)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(23, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Mix"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(103, 146)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(37, 13)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Preset"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(92, 109)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(46, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Intensity"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(92, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Room size"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(103, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Delay"
        '
        'ComboEQPreset
        '
        Me.ComboEQPreset.FormattingEnabled = True
        Me.ComboEQPreset.Location = New System.Drawing.Point(83, 162)
        Me.ComboEQPreset.Name = "ComboEQPreset"
        Me.ComboEQPreset.Size = New System.Drawing.Size(114, 21)
        Me.ComboEQPreset.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.ComboEQPreset, "EQ Preset")
        '
        'HScrBassIntensity
        '
        Me.HScrBassIntensity.LargeChange = 3
        Me.HScrBassIntensity.Location = New System.Drawing.Point(83, 122)
        Me.HScrBassIntensity.Maximum = 0
        Me.HScrBassIntensity.Minimum = -12
        Me.HScrBassIntensity.Name = "HScrBassIntensity"
        Me.HScrBassIntensity.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.HScrBassIntensity.Size = New System.Drawing.Size(84, 16)
        Me.HScrBassIntensity.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.HScrBassIntensity, "Bass reduction intensity")
        '
        'ChkBassReduction
        '
        Me.ChkBassReduction.Location = New System.Drawing.Point(12, 113)
        Me.ChkBassReduction.Name = "ChkBassReduction"
        Me.ChkBassReduction.Size = New System.Drawing.Size(83, 34)
        Me.ChkBassReduction.TabIndex = 7
        Me.ChkBassReduction.Text = "Bass reduction"
        Me.ToolTip1.SetToolTip(Me.ChkBassReduction, "Enable/Disable Bass reduction")
        Me.ChkBassReduction.UseVisualStyleBackColor = True
        '
        'HScrEQIntensity
        '
        Me.HScrEQIntensity.LargeChange = 3
        Me.HScrEQIntensity.Location = New System.Drawing.Point(200, 166)
        Me.HScrEQIntensity.Maximum = 12
        Me.HScrEQIntensity.Name = "HScrEQIntensity"
        Me.HScrEQIntensity.Size = New System.Drawing.Size(68, 16)
        Me.HScrEQIntensity.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.HScrEQIntensity, "EQ Intensity")
        '
        'HScrReverbMix
        '
        Me.HScrReverbMix.Location = New System.Drawing.Point(180, 85)
        Me.HScrReverbMix.Maximum = 0
        Me.HScrReverbMix.Minimum = -60
        Me.HScrReverbMix.Name = "HScrReverbMix"
        Me.HScrReverbMix.Size = New System.Drawing.Size(88, 16)
        Me.HScrReverbMix.SmallChange = 2
        Me.HScrReverbMix.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.HScrReverbMix, "Reverb mix")
        '
        'HScrReverbSize
        '
        Me.HScrReverbSize.LargeChange = 50
        Me.HScrReverbSize.Location = New System.Drawing.Point(83, 85)
        Me.HScrReverbSize.Maximum = 3000
        Me.HScrReverbSize.Minimum = 100
        Me.HScrReverbSize.Name = "HScrReverbSize"
        Me.HScrReverbSize.Size = New System.Drawing.Size(84, 16)
        Me.HScrReverbSize.SmallChange = 10
        Me.HScrReverbSize.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.HScrReverbSize, "Reverb Room size")
        Me.HScrReverbSize.Value = 500
        '
        'ChkEQ
        '
        Me.ChkEQ.AutoSize = True
        Me.ChkEQ.Location = New System.Drawing.Point(12, 166)
        Me.ChkEQ.Name = "ChkEQ"
        Me.ChkEQ.Size = New System.Drawing.Size(41, 17)
        Me.ChkEQ.TabIndex = 9
        Me.ChkEQ.Text = "EQ"
        Me.ToolTip1.SetToolTip(Me.ChkEQ, "Enable/Disable EQ")
        Me.ChkEQ.UseVisualStyleBackColor = True
        '
        'ChkReverb
        '
        Me.ChkReverb.AutoSize = True
        Me.ChkReverb.Location = New System.Drawing.Point(12, 85)
        Me.ChkReverb.Name = "ChkReverb"
        Me.ChkReverb.Size = New System.Drawing.Size(61, 17)
        Me.ChkReverb.TabIndex = 4
        Me.ChkReverb.Text = "Reverb"
        Me.ToolTip1.SetToolTip(Me.ChkReverb, "Enable/Disable Reverb")
        Me.ChkReverb.UseVisualStyleBackColor = True
        '
        'HScrDelayMix
        '
        Me.HScrDelayMix.Location = New System.Drawing.Point(180, 46)
        Me.HScrDelayMix.Name = "HScrDelayMix"
        Me.HScrDelayMix.Size = New System.Drawing.Size(88, 16)
        Me.HScrDelayMix.SmallChange = 2
        Me.HScrDelayMix.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.HScrDelayMix, "Delay Mix")
        Me.HScrDelayMix.Value = 50
        '
        'HScrDelayTime
        '
        Me.HScrDelayTime.LargeChange = 20
        Me.HScrDelayTime.Location = New System.Drawing.Point(83, 46)
        Me.HScrDelayTime.Maximum = 2000
        Me.HScrDelayTime.Minimum = 10
        Me.HScrDelayTime.Name = "HScrDelayTime"
        Me.HScrDelayTime.Size = New System.Drawing.Size(84, 16)
        Me.HScrDelayTime.SmallChange = 5
        Me.HScrDelayTime.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.HScrDelayTime, "Delay time")
        Me.HScrDelayTime.Value = 10
        '
        'ChkDelay
        '
        Me.ChkDelay.AutoSize = True
        Me.ChkDelay.Location = New System.Drawing.Point(12, 46)
        Me.ChkDelay.Name = "ChkDelay"
        Me.ChkDelay.Size = New System.Drawing.Size(53, 17)
        Me.ChkDelay.TabIndex = 1
        Me.ChkDelay.Text = "Delay"
        Me.ToolTip1.SetToolTip(Me.ChkDelay, "Enable/Disable delay")
        Me.ChkDelay.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.Transparent
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(274, 192)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Mix"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.GroupBox6)
        Me.GroupBox4.Controls.Add(Me.CheckBox6)
        Me.GroupBox4.Controls.Add(Me.VScrVoiceLevel)
        Me.GroupBox4.Location = New System.Drawing.Point(143, 9)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(128, 177)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Voice"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.RadioButton7)
        Me.GroupBox6.Controls.Add(Me.RadioButton6)
        Me.GroupBox6.Controls.Add(Me.RadioButton5)
        Me.GroupBox6.Controls.Add(Me.RadioButton4)
        Me.GroupBox6.Controls.Add(Me.RadioButton3)
        Me.GroupBox6.Controls.Add(Me.RadioButton2)
        Me.GroupBox6.Controls.Add(Me.RadioButton1)
        Me.GroupBox6.Location = New System.Drawing.Point(40, 19)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(82, 134)
        Me.GroupBox6.TabIndex = 6
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Boost"
        '
        'RadioButton7
        '
        Me.RadioButton7.AutoSize = True
        Me.RadioButton7.Location = New System.Drawing.Point(46, 99)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.Size = New System.Drawing.Size(36, 17)
        Me.RadioButton7.TabIndex = 4
        Me.RadioButton7.Tag = "12"
        Me.RadioButton7.Text = "6x"
        Me.RadioButton7.UseVisualStyleBackColor = True
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Location = New System.Drawing.Point(46, 78)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(36, 17)
        Me.RadioButton6.TabIndex = 5
        Me.RadioButton6.Tag = "10"
        Me.RadioButton6.Text = "5x"
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(6, 99)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(36, 17)
        Me.RadioButton5.TabIndex = 4
        Me.RadioButton5.Tag = "8"
        Me.RadioButton5.Text = "4x"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(6, 78)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(36, 17)
        Me.RadioButton4.TabIndex = 4
        Me.RadioButton4.Tag = "6"
        Me.RadioButton4.Text = "3x"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(6, 57)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(36, 17)
        Me.RadioButton3.TabIndex = 4
        Me.RadioButton3.Tag = "4"
        Me.RadioButton3.Text = "2x"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(6, 36)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(36, 17)
        Me.RadioButton2.TabIndex = 4
        Me.RadioButton2.Tag = "2"
        Me.RadioButton2.Text = "1x"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(6, 15)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(51, 17)
        Me.RadioButton1.TabIndex = 4
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Tag = "0"
        Me.RadioButton1.Text = "None"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Location = New System.Drawing.Point(6, 156)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(47, 17)
        Me.CheckBox6.TabIndex = 4
        Me.CheckBox6.Text = "Solo"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'VScrVoiceLevel
        '
        Me.VScrVoiceLevel.Location = New System.Drawing.Point(8, 16)
        Me.VScrVoiceLevel.Maximum = 109
        Me.VScrVoiceLevel.Name = "VScrVoiceLevel"
        Me.VScrVoiceLevel.Size = New System.Drawing.Size(21, 137)
        Me.VScrVoiceLevel.TabIndex = 3
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBox7)
        Me.GroupBox2.Controls.Add(Me.ComboMusicEQ)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.VScrMusicLevel)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(131, 177)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Music"
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Location = New System.Drawing.Point(6, 156)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(47, 17)
        Me.CheckBox7.TabIndex = 2
        Me.CheckBox7.Text = "Solo"
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'ComboMusicEQ
        '
        Me.ComboMusicEQ.FormattingEnabled = True
        Me.ComboMusicEQ.Location = New System.Drawing.Point(44, 66)
        Me.ComboMusicEQ.Name = "ComboMusicEQ"
        Me.ComboMusicEQ.Size = New System.Drawing.Size(81, 21)
        Me.ComboMusicEQ.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(43, 50)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(25, 13)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "EQ:"
        '
        'VScrMusicLevel
        '
        Me.VScrMusicLevel.Location = New System.Drawing.Point(9, 16)
        Me.VScrMusicLevel.Maximum = 109
        Me.VScrMusicLevel.Name = "VScrMusicLevel"
        Me.VScrMusicLevel.Size = New System.Drawing.Size(21, 137)
        Me.VScrMusicLevel.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label14)
        Me.TabPage4.Controls.Add(Me.Label13)
        Me.TabPage4.Controls.Add(Me.Label12)
        Me.TabPage4.Controls.Add(Me.Label11)
        Me.TabPage4.Controls.Add(Me.Label10)
        Me.TabPage4.Controls.Add(Me.PictureBox3)
        Me.TabPage4.Controls.Add(Me.VuMeterVoice)
        Me.TabPage4.Controls.Add(Me.VuMeterMusic)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(274, 192)
        Me.TabPage4.TabIndex = 2
        Me.TabPage4.Text = "Visual Meter"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label14.Location = New System.Drawing.Point(67, 23)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(45, 13)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Too low"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label13.Location = New System.Drawing.Point(204, 23)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(22, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "OK"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label12.Location = New System.Drawing.Point(232, 23)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(29, 13)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "High"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(20, 81)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(34, 13)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "Voice"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(19, 43)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(35, 13)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Music"
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PictureBox3.Location = New System.Drawing.Point(214, 38)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(1, 67)
        Me.PictureBox3.TabIndex = 3
        Me.PictureBox3.TabStop = False
        '
        'VuMeterVoice
        '
        Me.VuMeterVoice.BarShapeWidth = 2
        Me.VuMeterVoice.BarWidth = 3
        Me.VuMeterVoice.BorderColor = System.Drawing.Color.Black
        Me.VuMeterVoice.BorderVisible = True
        Me.VuMeterVoice.Color1 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.VuMeterVoice.Color2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.VuMeterVoice.EmptyBarColor = System.Drawing.Color.Empty
        Me.VuMeterVoice.Location = New System.Drawing.Point(78, 77)
        Me.VuMeterVoice.MaxValue = 400
        Me.VuMeterVoice.Name = "VuMeterVoice"
        Me.VuMeterVoice.ShowEmptyBars = False
        Me.VuMeterVoice.Size = New System.Drawing.Size(159, 20)
        Me.VuMeterVoice.TabIndex = 0
        Me.VuMeterVoice.Value = 0
        '
        'VuMeterMusic
        '
        Me.VuMeterMusic.BarShapeWidth = 2
        Me.VuMeterMusic.BarWidth = 3
        Me.VuMeterMusic.BorderColor = System.Drawing.Color.Black
        Me.VuMeterMusic.BorderVisible = True
        Me.VuMeterMusic.Color1 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.VuMeterMusic.Color2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.VuMeterMusic.EmptyBarColor = System.Drawing.Color.Empty
        Me.VuMeterMusic.Location = New System.Drawing.Point(78, 39)
        Me.VuMeterMusic.MaxValue = 400
        Me.VuMeterMusic.Name = "VuMeterMusic"
        Me.VuMeterMusic.ShowEmptyBars = False
        Me.VuMeterMusic.Size = New System.Drawing.Size(159, 20)
        Me.VuMeterMusic.TabIndex = 0
        Me.VuMeterMusic.Value = 0
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.PbMicX1)
        Me.TabPage5.Controls.Add(Me.Label17)
        Me.TabPage5.Controls.Add(Me.ChkMicMute)
        Me.TabPage5.Controls.Add(Me.Label16)
        Me.TabPage5.Controls.Add(Me.HScrMicLevel)
        Me.TabPage5.Controls.Add(Me.Label15)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(274, 192)
        Me.TabPage5.TabIndex = 3
        Me.TabPage5.Text = "Mic Level"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'PbMicX1
        '
        Me.PbMicX1.BackgroundImage = CType(resources.GetObject("PbMicX1.BackgroundImage"), System.Drawing.Image)
        Me.PbMicX1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PbMicX1.hMixer = 169433424
        Me.PbMicX1.Location = New System.Drawing.Point(212, 143)
        Me.PbMicX1.MicCtrlCount = 3
        Me.PbMicX1.MicGain = CType(pbMicX.pb_GAIN_STATE.Off, EvdeTra.pbMicX.pb_GAIN_STATE)
        Me.PbMicX1.MicGainLabel = "Amplificación de micrófono"
        Me.PbMicX1.MicGainLabelShort = "Amplificación d" & Microsoft.VisualBasic.ChrW(0)
        Me.PbMicX1.MicLabel = "Volumen de micrófono"
        Me.PbMicX1.MicLabelShort = "Volumen de micr" & Microsoft.VisualBasic.ChrW(0)
        Me.PbMicX1.MicMute = CType(pbMicX.pb_MUTE_STATE.Off, EvdeTra.pbMicX.pb_MUTE_STATE)
        Me.PbMicX1.MicMuteLabel = "Silencio del micrófono"
        Me.PbMicX1.MicMuteLabelShort = "Silencio del mi" & Microsoft.VisualBasic.ChrW(0)
        Me.PbMicX1.MicVolume = 57278
        Me.PbMicX1.MixerName = "C-Media CM6501 Like Sound Devic"
        Me.PbMicX1.MixerSelect = CType(pbMicX.pb_MIXER_SELECT.Mixer_0, EvdeTra.pbMicX.pb_MIXER_SELECT)
        Me.PbMicX1.MixerState = CType(pbMicX.pb_MIXER_RETURN_STATE.Ready, EvdeTra.pbMicX.pb_MIXER_RETURN_STATE)
        Me.PbMicX1.Name = "PbMicX1"
        Me.PbMicX1.Size = New System.Drawing.Size(47, 30)
        Me.PbMicX1.TabIndex = 0
        Me.PbMicX1.Visible = False
        '
        'Label17
        '
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label17.Location = New System.Drawing.Point(20, 133)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(234, 31)
        Me.Label17.TabIndex = 6
        Me.Label17.Text = "It is recommended to use headphones when recording to prevent feedback."
        '
        'ChkMicMute
        '
        Me.ChkMicMute.AutoSize = True
        Me.ChkMicMute.Location = New System.Drawing.Point(24, 102)
        Me.ChkMicMute.Name = "ChkMicMute"
        Me.ChkMicMute.Size = New System.Drawing.Size(50, 17)
        Me.ChkMicMute.TabIndex = 5
        Me.ChkMicMute.Text = "Mute"
        Me.ChkMicMute.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(221, 69)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(33, 13)
        Me.Label16.TabIndex = 4
        Me.Label16.Text = "100%"
        '
        'HScrMicLevel
        '
        Me.HScrMicLevel.LargeChange = 5000
        Me.HScrMicLevel.Location = New System.Drawing.Point(23, 63)
        Me.HScrMicLevel.Maximum = 70000
        Me.HScrMicLevel.Name = "HScrMicLevel"
        Me.HScrMicLevel.Size = New System.Drawing.Size(194, 22)
        Me.HScrMicLevel.SmallChange = 500
        Me.HScrMicLevel.TabIndex = 3
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(20, 9)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(238, 43)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "This sets the volume of the microphone at the speakers. This doesn't affect the v" & _
            "olume of the recording"
        '
        'HScrVoiceRemoval
        '
        Me.HScrVoiceRemoval.Location = New System.Drawing.Point(3, 33)
        Me.HScrVoiceRemoval.Name = "HScrVoiceRemoval"
        Me.HScrVoiceRemoval.Size = New System.Drawing.Size(77, 16)
        Me.HScrVoiceRemoval.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.HScrVoiceRemoval, "Voice Removal level")
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(77, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Voice removal:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.HScrVoiceRemoval)
        Me.GroupBox3.Location = New System.Drawing.Point(107, 28)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(85, 56)
        Me.GroupBox3.TabIndex = 14
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Options"
        '
        'TimerPlayback
        '
        Me.TimerPlayback.Interval = 200
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage3)
        Me.TabControl2.Location = New System.Drawing.Point(2, 385)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(282, 110)
        Me.TabControl2.TabIndex = 11
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.LabelArtist1)
        Me.TabPage3.Controls.Add(Me.LabelPath)
        Me.TabPage3.Controls.Add(Me.LabelArtist)
        Me.TabPage3.Controls.Add(Me.Button7)
        Me.TabPage3.Controls.Add(Me.LabelSong1)
        Me.TabPage3.Controls.Add(Me.LabelSong)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(274, 84)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "File information"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'LabelArtist1
        '
        Me.LabelArtist1.AutoSize = True
        Me.LabelArtist1.Location = New System.Drawing.Point(36, 29)
        Me.LabelArtist1.Name = "LabelArtist1"
        Me.LabelArtist1.Size = New System.Drawing.Size(30, 13)
        Me.LabelArtist1.TabIndex = 21
        Me.LabelArtist1.Text = "Artist"
        '
        'LabelPath
        '
        Me.LabelPath.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LabelPath.Location = New System.Drawing.Point(3, 51)
        Me.LabelPath.Name = "LabelPath"
        Me.LabelPath.Size = New System.Drawing.Size(281, 38)
        Me.LabelPath.TabIndex = 19
        Me.LabelPath.Text = "Path:"
        '
        'LabelArtist
        '
        Me.LabelArtist.AutoSize = True
        Me.LabelArtist.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelArtist.Location = New System.Drawing.Point(3, 29)
        Me.LabelArtist.Name = "LabelArtist"
        Me.LabelArtist.Size = New System.Drawing.Size(33, 13)
        Me.LabelArtist.TabIndex = 23
        Me.LabelArtist.Text = "Artist:"
        '
        'Button7
        '
        Me.Button7.ImageKey = "open.gif"
        Me.Button7.ImageList = Me.ImageList1
        Me.Button7.Location = New System.Drawing.Point(237, 9)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(31, 24)
        Me.Button7.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.Button7, "Change song...")
        Me.Button7.UseVisualStyleBackColor = True
        '
        'LabelSong1
        '
        Me.LabelSong1.AutoSize = True
        Me.LabelSong1.Location = New System.Drawing.Point(36, 9)
        Me.LabelSong1.Name = "LabelSong1"
        Me.LabelSong1.Size = New System.Drawing.Size(32, 13)
        Me.LabelSong1.TabIndex = 24
        Me.LabelSong1.Text = "Song"
        '
        'LabelSong
        '
        Me.LabelSong.AutoSize = True
        Me.LabelSong.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSong.Location = New System.Drawing.Point(3, 9)
        Me.LabelSong.Name = "LabelSong"
        Me.LabelSong.Size = New System.Drawing.Size(35, 13)
        Me.LabelSong.TabIndex = 22
        Me.LabelSong.Text = "Song:"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripSplitButton1, Me.ToolStripButton3, Me.ToolStripSeparator1, Me.ToolStripButton6, Me.ToolStripButton7, Me.ToolStripSeparator2, Me.ToolStripDropDownButton1, Me.ToolStripDropDownButton2})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(289, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "ToolStripButton1"
        Me.ToolStripButton1.ToolTipText = "New"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "ToolStripButton2"
        Me.ToolStripButton2.ToolTipText = "Open"
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSplitButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveAsToolStripMenuItem})
        Me.ToolStripSplitButton1.Image = CType(resources.GetObject("ToolStripSplitButton1.Image"), System.Drawing.Image)
        Me.ToolStripSplitButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton1.Name = "ToolStripSplitButton1"
        Me.ToolStripSplitButton1.Size = New System.Drawing.Size(32, 22)
        Me.ToolStripSplitButton1.Text = "Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save as..."
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton3.Text = "Wma"
        Me.ToolStripButton3.ToolTipText = "Export to Windows media audio"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.Enabled = False
        Me.ToolStripButton6.Image = CType(resources.GetObject("ToolStripButton6.Image"), System.Drawing.Image)
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton6.Text = "ToolStripButton6"
        Me.ToolStripButton6.ToolTipText = "Undo"
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton7.Enabled = False
        Me.ToolStripButton7.Image = CType(resources.GetObject("ToolStripButton7.Image"), System.Drawing.Image)
        Me.ToolStripButton7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton7.Text = "ToolStripButton7"
        Me.ToolStripButton7.ToolTipText = "Redo"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsToolStripMenuItem, Me.ToolStripSeparator5, Me.ProjectToolStripMenuItem, Me.ToolStripSeparator4, Me.ShowLibraryToolStripMenuItem})
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(57, 22)
        Me.ToolStripDropDownButton1.Text = "Options"
        Me.ToolStripDropDownButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.Image = CType(resources.GetObject("SettingsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.SettingsToolStripMenuItem.Text = "Setup"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(141, 6)
        '
        'ProjectToolStripMenuItem
        '
        Me.ProjectToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClearRecordedDataToolStripMenuItem})
        Me.ProjectToolStripMenuItem.Name = "ProjectToolStripMenuItem"
        Me.ProjectToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.ProjectToolStripMenuItem.Text = "Project"
        '
        'ClearRecordedDataToolStripMenuItem
        '
        Me.ClearRecordedDataToolStripMenuItem.Name = "ClearRecordedDataToolStripMenuItem"
        Me.ClearRecordedDataToolStripMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.ClearRecordedDataToolStripMenuItem.Text = "Clear"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(141, 6)
        '
        'ShowLibraryToolStripMenuItem
        '
        Me.ShowLibraryToolStripMenuItem.Image = CType(resources.GetObject("ShowLibraryToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ShowLibraryToolStripMenuItem.Name = "ShowLibraryToolStripMenuItem"
        Me.ShowLibraryToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.ShowLibraryToolStripMenuItem.Text = "Show library"
        '
        'ToolStripDropDownButton2
        '
        Me.ToolStripDropDownButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButton2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem, Me.ToolStripSeparator3, Me.AboutToolStripMenuItem})
        Me.ToolStripDropDownButton2.Image = CType(resources.GetObject("ToolStripDropDownButton2.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton2.Name = "ToolStripDropDownButton2"
        Me.ToolStripDropDownButton2.Size = New System.Drawing.Size(41, 22)
        Me.ToolStripDropDownButton2.Text = "Help"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(111, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 10000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        '
        'TimerRMSLevel
        '
        Me.TimerRMSLevel.Interval = 50
        '
        'TrkBarVolume
        '
        Me.TrkBarVolume.AutoSize = False
        Me.TrkBarVolume.Location = New System.Drawing.Point(1, 19)
        Me.TrkBarVolume.Maximum = 100
        Me.TrkBarVolume.Name = "TrkBarVolume"
        Me.TrkBarVolume.Size = New System.Drawing.Size(76, 33)
        Me.TrkBarVolume.TabIndex = 14
        Me.TrkBarVolume.TickFrequency = 10
        Me.TrkBarVolume.Value = 100
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.TrkBarVolume)
        Me.GroupBox5.Location = New System.Drawing.Point(200, 28)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(79, 56)
        Me.GroupBox5.TabIndex = 15
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Volume"
        '
        'PictureBoxRecMap
        '
        Me.PictureBoxRecMap.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBoxRecMap.Location = New System.Drawing.Point(3, 108)
        Me.PictureBoxRecMap.Name = "PictureBoxRecMap"
        Me.PictureBoxRecMap.Size = New System.Drawing.Size(280, 14)
        Me.PictureBoxRecMap.TabIndex = 16
        Me.PictureBoxRecMap.TabStop = False
        '
        'TimerWelcome
        '
        Me.TimerWelcome.Interval = 1000
        '
        'frmPlayer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(289, 500)
        Me.Controls.Add(Me.PictureBoxRecMap)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.TabControl2)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.HScrollBar1)
        Me.Controls.Add(Me.BtnStop)
        Me.Controls.Add(Me.BtnForward)
        Me.Controls.Add(Me.BtnBack)
        Me.Controls.Add(Me.BtnRewind)
        Me.Controls.Add(Me.BtnPlay)
        Me.Controls.Add(Me.BtnRec)
        Me.Controls.Add(Me.GroupBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmPlayer"
        Me.Text = "Just sing"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.TrkBarVolume, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.PictureBoxRecMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

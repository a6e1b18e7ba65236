Imports MTV3D65


Partial Class MakerDisplay
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MakerDisplay))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.Parts = New System.Windows.Forms.TabPage
        Me.Button5 = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Button14 = New System.Windows.Forms.Button
        Me.TextBox29 = New System.Windows.Forms.TextBox
        Me.Button54 = New System.Windows.Forms.Button
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.Button55 = New System.Windows.Forms.Button
        Me.Button53 = New System.Windows.Forms.Button
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.Button52 = New System.Windows.Forms.Button
        Me.Button51 = New System.Windows.Forms.Button
        Me.TextBox9 = New System.Windows.Forms.TextBox
        Me.Button50 = New System.Windows.Forms.Button
        Me.Button57 = New System.Windows.Forms.Button
        Me.Button56 = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ButtonSetRotation = New System.Windows.Forms.Button
        Me.TextBox26 = New System.Windows.Forms.TextBox
        Me.TextBox27 = New System.Windows.Forms.TextBox
        Me.TextBox28 = New System.Windows.Forms.TextBox
        Me.TextBox30 = New System.Windows.Forms.TextBox
        Me.Button48 = New System.Windows.Forms.Button
        Me.Button46 = New System.Windows.Forms.Button
        Me.Button64 = New System.Windows.Forms.Button
        Me.Button45 = New System.Windows.Forms.Button
        Me.Button47 = New System.Windows.Forms.Button
        Me.Button44 = New System.Windows.Forms.Button
        Me.Button49 = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button13 = New System.Windows.Forms.Button
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Label41 = New System.Windows.Forms.Label
        Me.Button58 = New System.Windows.Forms.Button
        Me.ButtonMoveYneg = New System.Windows.Forms.Button
        Me.ButtonMoveYpos = New System.Windows.Forms.Button
        Me.TextBox11 = New System.Windows.Forms.TextBox
        Me.Button59 = New System.Windows.Forms.Button
        Me.ButtonMoveXpos = New System.Windows.Forms.Button
        Me.ButtonMoveZneg = New System.Windows.Forms.Button
        Me.ButtonMoveZpos = New System.Windows.Forms.Button
        Me.Button60 = New System.Windows.Forms.Button
        Me.ButtonMoveXneg = New System.Windows.Forms.Button
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.PartsList = New System.Windows.Forms.ListBox
        Me.Materials = New System.Windows.Forms.TabPage
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.CheckBoxSkin = New System.Windows.Forms.CheckBox
        Me.Button35 = New System.Windows.Forms.Button
        Me.Button37 = New System.Windows.Forms.Button
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button16 = New System.Windows.Forms.Button
        Me.SetMaterial = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.MatDisplay = New System.Windows.Forms.PictureBox
        Me.DiffuseMatSel = New System.Windows.Forms.PictureBox
        Me.EmmisiveMatSel = New System.Windows.Forms.PictureBox
        Me.MaterialTextures = New System.Windows.Forms.ListBox
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.ParticlesTab = New System.Windows.Forms.TabPage
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.Button27 = New System.Windows.Forms.Button
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.Button28 = New System.Windows.Forms.Button
        Me.TextBox17 = New System.Windows.Forms.TextBox
        Me.TextBox21 = New System.Windows.Forms.TextBox
        Me.Label35 = New System.Windows.Forms.Label
        Me.TextBox12 = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.TextBox14 = New System.Windows.Forms.TextBox
        Me.TextBox16 = New System.Windows.Forms.TextBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.TextBox22 = New System.Windows.Forms.TextBox
        Me.TextBox20 = New System.Windows.Forms.TextBox
        Me.Button29 = New System.Windows.Forms.Button
        Me.TextBox23 = New System.Windows.Forms.TextBox
        Me.TextBox18 = New System.Windows.Forms.TextBox
        Me.TextBox15 = New System.Windows.Forms.TextBox
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.PictureBox10 = New System.Windows.Forms.PictureBox
        Me.PictureBox9 = New System.Windows.Forms.PictureBox
        Me.PictureBox7 = New System.Windows.Forms.PictureBox
        Me.ListBox6 = New System.Windows.Forms.ListBox
        Me.TextBox10 = New System.Windows.Forms.TextBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.TextBox24 = New System.Windows.Forms.TextBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.TextBox19 = New System.Windows.Forms.TextBox
        Me.TextBox25 = New System.Windows.Forms.TextBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.TextBox13 = New System.Windows.Forms.TextBox
        Me.PictureBox8 = New System.Windows.Forms.PictureBox
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Button32 = New System.Windows.Forms.Button
        Me.Button33 = New System.Windows.Forms.Button
        Me.Button34 = New System.Windows.Forms.Button
        Me.Button31 = New System.Windows.Forms.Button
        Me.Button30 = New System.Windows.Forms.Button
        Me.Button26 = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button12 = New System.Windows.Forms.Button
        Me.Button11 = New System.Windows.Forms.Button
        Me.Button10 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.PictureBox16 = New System.Windows.Forms.PictureBox
        Me.PictureBox15 = New System.Windows.Forms.PictureBox
        Me.PictureBox14 = New System.Windows.Forms.PictureBox
        Me.PictureBox13 = New System.Windows.Forms.PictureBox
        Me.PictureBox12 = New System.Windows.Forms.PictureBox
        Me.PictureBox11 = New System.Windows.Forms.PictureBox
        Me.PictureBox6 = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button36 = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.CheckBox11 = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.ScaleBar = New System.Windows.Forms.HScrollBar
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.Button69 = New System.Windows.Forms.Button
        Me.Button68 = New System.Windows.Forms.Button
        Me.Button67 = New System.Windows.Forms.Button
        Me.Button65 = New System.Windows.Forms.Button
        Me.Button15 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button66 = New System.Windows.Forms.Button
        Me.CheckBox9 = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.CheckBox8 = New System.Windows.Forms.CheckBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.LabelScale = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton
        Me.Export = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.Undo = New System.Windows.Forms.ToolStripButton
        Me.redo = New System.Windows.Forms.ToolStripButton
        Me.lockbutton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.PartPlaceTimer = New System.Windows.Forms.Timer(Me.components)
        Me.OtherPartPlaceTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MaterialTimer = New System.Windows.Forms.Timer(Me.components)
        Me.CDe = New System.Windows.Forms.ColorDialog
        Me.CDd = New System.Windows.Forms.ColorDialog
        Me.ParticleColorDialog = New System.Windows.Forms.ColorDialog
        Me.ParticleTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ParticleSlideTimer = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label22 = New System.Windows.Forms.Label
        Me.ComboBox3 = New System.Windows.Forms.ComboBox
        Me.Button63 = New System.Windows.Forms.Button
        Me.Button62 = New System.Windows.Forms.Button
        Me.Button61 = New System.Windows.Forms.Button
        Me.Button38 = New System.Windows.Forms.Button
        Me.TrackBar4 = New System.Windows.Forms.TrackBar
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.TrackBar3 = New System.Windows.Forms.TrackBar
        Me.Button25 = New System.Windows.Forms.Button
        Me.Button17 = New System.Windows.Forms.Button
        Me.Button18 = New System.Windows.Forms.Button
        Me.Button19 = New System.Windows.Forms.Button
        Me.Button20 = New System.Windows.Forms.Button
        Me.Button21 = New System.Windows.Forms.Button
        Me.PictureBox18 = New System.Windows.Forms.PictureBox
        Me.PictureBox19 = New System.Windows.Forms.PictureBox
        Me.Button22 = New System.Windows.Forms.Button
        Me.Button23 = New System.Windows.Forms.Button
        Me.Button24 = New System.Windows.Forms.Button
        Me.AnimateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.PlaybackTimer = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.helplabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.WalkAroundTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Display = New System.Windows.Forms.PictureBox
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.EventLog1 = New System.Diagnostics.EventLog
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.EventLog2 = New System.Diagnostics.EventLog
        Me.TabControl1.SuspendLayout()
        Me.Parts.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Materials.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MatDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DiffuseMatSel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmmisiveMatSel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ParticlesTab.SuspendLayout()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        CType(Me.PictureBox16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.TrackBar4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox19, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.Display, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EventLog2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Parts)
        Me.TabControl1.Controls.Add(Me.Materials)
        Me.TabControl1.Controls.Add(Me.ParticlesTab)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Left
        Me.TabControl1.Location = New System.Drawing.Point(0, 25)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Padding = New System.Drawing.Point(10, 4)
        Me.TabControl1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.ShowToolTips = True
        Me.TabControl1.Size = New System.Drawing.Size(212, 585)
        Me.TabControl1.TabIndex = 0
        '
        'Parts
        '
        Me.Parts.Controls.Add(Me.Button5)
        Me.Parts.Controls.Add(Me.GroupBox3)
        Me.Parts.Controls.Add(Me.GroupBox2)
        Me.Parts.Controls.Add(Me.GroupBox1)
        Me.Parts.Controls.Add(Me.Label21)
        Me.Parts.Controls.Add(Me.Label12)
        Me.Parts.Controls.Add(Me.PartsList)
        Me.Parts.Location = New System.Drawing.Point(4, 44)
        Me.Parts.Name = "Parts"
        Me.Parts.Padding = New System.Windows.Forms.Padding(3)
        Me.Parts.Size = New System.Drawing.Size(204, 537)
        Me.Parts.TabIndex = 1
        Me.Parts.Text = "Parts"
        Me.Parts.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(144, 439)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(57, 25)
        Me.Button5.TabIndex = 82
        Me.Button5.Text = "Detach"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button14)
        Me.GroupBox3.Controls.Add(Me.TextBox29)
        Me.GroupBox3.Controls.Add(Me.Button54)
        Me.GroupBox3.Controls.Add(Me.TextBox6)
        Me.GroupBox3.Controls.Add(Me.Button55)
        Me.GroupBox3.Controls.Add(Me.Button53)
        Me.GroupBox3.Controls.Add(Me.TextBox8)
        Me.GroupBox3.Controls.Add(Me.Button52)
        Me.GroupBox3.Controls.Add(Me.Button51)
        Me.GroupBox3.Controls.Add(Me.TextBox9)
        Me.GroupBox3.Controls.Add(Me.Button50)
        Me.GroupBox3.Controls.Add(Me.Button57)
        Me.GroupBox3.Controls.Add(Me.Button56)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 289)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(195, 100)
        Me.GroupBox3.TabIndex = 25
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Scale"
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(163, 79)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(32, 21)
        Me.Button14.TabIndex = 92
        Me.Button14.Text = "Set"
        Me.Button14.UseVisualStyleBackColor = True
        '
        'TextBox29
        '
        Me.TextBox29.Location = New System.Drawing.Point(151, 7)
        Me.TextBox29.Name = "TextBox29"
        Me.TextBox29.Size = New System.Drawing.Size(43, 20)
        Me.TextBox29.TabIndex = 9
        Me.TextBox29.Text = ".05"
        '
        'Button54
        '
        Me.Button54.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button54.Location = New System.Drawing.Point(29, 15)
        Me.Button54.Name = "Button54"
        Me.Button54.Size = New System.Drawing.Size(21, 21)
        Me.Button54.TabIndex = 67
        Me.Button54.Text = "z"
        Me.Button54.UseVisualStyleBackColor = False
        '
        'TextBox6
        '
        Me.TextBox6.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TextBox6.Location = New System.Drawing.Point(0, 80)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(55, 20)
        Me.TextBox6.TabIndex = 91
        Me.TextBox6.Text = "25"
        '
        'Button55
        '
        Me.Button55.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button55.Location = New System.Drawing.Point(12, 35)
        Me.Button55.Name = "Button55"
        Me.Button55.Size = New System.Drawing.Size(21, 21)
        Me.Button55.TabIndex = 66
        Me.Button55.Text = "x"
        Me.Button55.UseVisualStyleBackColor = False
        '
        'Button53
        '
        Me.Button53.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button53.Location = New System.Drawing.Point(29, 54)
        Me.Button53.Name = "Button53"
        Me.Button53.Size = New System.Drawing.Size(21, 21)
        Me.Button53.TabIndex = 68
        Me.Button53.Text = "z"
        Me.Button53.UseVisualStyleBackColor = False
        '
        'TextBox8
        '
        Me.TextBox8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TextBox8.Location = New System.Drawing.Point(54, 80)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(55, 20)
        Me.TextBox8.TabIndex = 90
        Me.TextBox8.Text = "25"
        '
        'Button52
        '
        Me.Button52.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button52.Location = New System.Drawing.Point(46, 35)
        Me.Button52.Name = "Button52"
        Me.Button52.Size = New System.Drawing.Size(21, 21)
        Me.Button52.TabIndex = 69
        Me.Button52.Text = "x"
        Me.Button52.UseVisualStyleBackColor = False
        '
        'Button51
        '
        Me.Button51.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button51.Location = New System.Drawing.Point(73, 15)
        Me.Button51.Name = "Button51"
        Me.Button51.Size = New System.Drawing.Size(21, 21)
        Me.Button51.TabIndex = 71
        Me.Button51.Text = "y"
        Me.Button51.UseVisualStyleBackColor = False
        '
        'TextBox9
        '
        Me.TextBox9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TextBox9.Location = New System.Drawing.Point(108, 80)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(55, 20)
        Me.TextBox9.TabIndex = 89
        Me.TextBox9.Text = "25"
        '
        'Button50
        '
        Me.Button50.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button50.Location = New System.Drawing.Point(73, 54)
        Me.Button50.Name = "Button50"
        Me.Button50.Size = New System.Drawing.Size(21, 21)
        Me.Button50.TabIndex = 72
        Me.Button50.Text = "y"
        Me.Button50.UseVisualStyleBackColor = False
        '
        'Button57
        '
        Me.Button57.Location = New System.Drawing.Point(100, 15)
        Me.Button57.Name = "Button57"
        Me.Button57.Size = New System.Drawing.Size(34, 21)
        Me.Button57.TabIndex = 76
        Me.Button57.Text = "all"
        Me.Button57.UseVisualStyleBackColor = True
        '
        'Button56
        '
        Me.Button56.Location = New System.Drawing.Point(100, 54)
        Me.Button56.Name = "Button56"
        Me.Button56.Size = New System.Drawing.Size(34, 21)
        Me.Button56.TabIndex = 77
        Me.Button56.Text = "all"
        Me.Button56.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ButtonSetRotation)
        Me.GroupBox2.Controls.Add(Me.TextBox26)
        Me.GroupBox2.Controls.Add(Me.TextBox27)
        Me.GroupBox2.Controls.Add(Me.TextBox28)
        Me.GroupBox2.Controls.Add(Me.TextBox30)
        Me.GroupBox2.Controls.Add(Me.Button48)
        Me.GroupBox2.Controls.Add(Me.Button46)
        Me.GroupBox2.Controls.Add(Me.Button64)
        Me.GroupBox2.Controls.Add(Me.Button45)
        Me.GroupBox2.Controls.Add(Me.Button47)
        Me.GroupBox2.Controls.Add(Me.Button44)
        Me.GroupBox2.Controls.Add(Me.Button49)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 183)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(195, 100)
        Me.GroupBox2.TabIndex = 24
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Rotation"
        '
        'ButtonSetRotation
        '
        Me.ButtonSetRotation.Location = New System.Drawing.Point(163, 79)
        Me.ButtonSetRotation.Name = "ButtonSetRotation"
        Me.ButtonSetRotation.Size = New System.Drawing.Size(32, 20)
        Me.ButtonSetRotation.TabIndex = 102
        Me.ButtonSetRotation.Text = "Set"
        Me.ButtonSetRotation.UseVisualStyleBackColor = True
        '
        'TextBox26
        '
        Me.TextBox26.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TextBox26.Location = New System.Drawing.Point(108, 80)
        Me.TextBox26.Name = "TextBox26"
        Me.TextBox26.Size = New System.Drawing.Size(55, 20)
        Me.TextBox26.TabIndex = 101
        Me.TextBox26.Text = "25"
        '
        'TextBox27
        '
        Me.TextBox27.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TextBox27.Location = New System.Drawing.Point(54, 80)
        Me.TextBox27.Name = "TextBox27"
        Me.TextBox27.Size = New System.Drawing.Size(55, 20)
        Me.TextBox27.TabIndex = 100
        Me.TextBox27.Text = "25"
        '
        'TextBox28
        '
        Me.TextBox28.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TextBox28.Location = New System.Drawing.Point(1, 80)
        Me.TextBox28.Name = "TextBox28"
        Me.TextBox28.Size = New System.Drawing.Size(55, 20)
        Me.TextBox28.TabIndex = 99
        Me.TextBox28.Text = "25"
        '
        'TextBox30
        '
        Me.TextBox30.Location = New System.Drawing.Point(151, 8)
        Me.TextBox30.Name = "TextBox30"
        Me.TextBox30.Size = New System.Drawing.Size(43, 20)
        Me.TextBox30.TabIndex = 10
        Me.TextBox30.Text = "15"
        '
        'Button48
        '
        Me.Button48.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button48.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button48.Location = New System.Drawing.Point(29, 15)
        Me.Button48.Name = "Button48"
        Me.Button48.Size = New System.Drawing.Size(21, 21)
        Me.Button48.TabIndex = 60
        Me.Button48.Text = "z"
        Me.Button48.UseVisualStyleBackColor = False
        '
        'Button46
        '
        Me.Button46.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button46.Location = New System.Drawing.Point(46, 36)
        Me.Button46.Name = "Button46"
        Me.Button46.Size = New System.Drawing.Size(21, 21)
        Me.Button46.TabIndex = 62
        Me.Button46.Text = "x"
        Me.Button46.UseVisualStyleBackColor = False
        '
        'Button64
        '
        Me.Button64.Location = New System.Drawing.Point(119, 36)
        Me.Button64.Name = "Button64"
        Me.Button64.Size = New System.Drawing.Size(73, 23)
        Me.Button64.TabIndex = 84
        Me.Button64.Text = "Reset"
        Me.Button64.UseVisualStyleBackColor = True
        '
        'Button45
        '
        Me.Button45.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button45.Location = New System.Drawing.Point(73, 17)
        Me.Button45.Name = "Button45"
        Me.Button45.Size = New System.Drawing.Size(21, 21)
        Me.Button45.TabIndex = 64
        Me.Button45.Text = "y"
        Me.Button45.UseVisualStyleBackColor = False
        '
        'Button47
        '
        Me.Button47.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button47.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button47.Location = New System.Drawing.Point(29, 57)
        Me.Button47.Name = "Button47"
        Me.Button47.Size = New System.Drawing.Size(21, 21)
        Me.Button47.TabIndex = 61
        Me.Button47.Text = "z"
        Me.Button47.UseVisualStyleBackColor = False
        '
        'Button44
        '
        Me.Button44.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button44.Location = New System.Drawing.Point(73, 57)
        Me.Button44.Name = "Button44"
        Me.Button44.Size = New System.Drawing.Size(21, 21)
        Me.Button44.TabIndex = 65
        Me.Button44.Text = "y"
        Me.Button44.UseVisualStyleBackColor = False
        '
        'Button49
        '
        Me.Button49.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button49.Location = New System.Drawing.Point(12, 36)
        Me.Button49.Name = "Button49"
        Me.Button49.Size = New System.Drawing.Size(21, 21)
        Me.Button49.TabIndex = 59
        Me.Button49.Text = "x"
        Me.Button49.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button13)
        Me.GroupBox1.Controls.Add(Me.TextBox5)
        Me.GroupBox1.Controls.Add(Me.TextBox4)
        Me.GroupBox1.Controls.Add(Me.TextBox3)
        Me.GroupBox1.Controls.Add(Me.Label41)
        Me.GroupBox1.Controls.Add(Me.Button58)
        Me.GroupBox1.Controls.Add(Me.ButtonMoveYneg)
        Me.GroupBox1.Controls.Add(Me.ButtonMoveYpos)
        Me.GroupBox1.Controls.Add(Me.TextBox11)
        Me.GroupBox1.Controls.Add(Me.Button59)
        Me.GroupBox1.Controls.Add(Me.ButtonMoveXpos)
        Me.GroupBox1.Controls.Add(Me.ButtonMoveZneg)
        Me.GroupBox1.Controls.Add(Me.ButtonMoveZpos)
        Me.GroupBox1.Controls.Add(Me.Button60)
        Me.GroupBox1.Controls.Add(Me.ButtonMoveXneg)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 78)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(195, 100)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Position"
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(163, 79)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(32, 20)
        Me.Button13.TabIndex = 98
        Me.Button13.Text = "Set"
        Me.Button13.UseVisualStyleBackColor = True
        '
        'TextBox5
        '
        Me.TextBox5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TextBox5.Location = New System.Drawing.Point(108, 80)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(55, 20)
        Me.TextBox5.TabIndex = 97
        Me.TextBox5.Text = "25"
        '
        'TextBox4
        '
        Me.TextBox4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TextBox4.Location = New System.Drawing.Point(54, 80)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(55, 20)
        Me.TextBox4.TabIndex = 96
        Me.TextBox4.Text = "25"
        '
        'TextBox3
        '
        Me.TextBox3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TextBox3.Location = New System.Drawing.Point(1, 80)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(55, 20)
        Me.TextBox3.TabIndex = 95
        Me.TextBox3.Text = "25"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(132, 34)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(36, 13)
        Me.Label41.TabIndex = 81
        Me.Label41.Text = "Mirror:"
        '
        'Button58
        '
        Me.Button58.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button58.Location = New System.Drawing.Point(139, 49)
        Me.Button58.Name = "Button58"
        Me.Button58.Size = New System.Drawing.Size(21, 21)
        Me.Button58.TabIndex = 80
        Me.Button58.Text = "y"
        Me.Button58.UseVisualStyleBackColor = False
        '
        'ButtonMoveYneg
        '
        Me.ButtonMoveYneg.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ButtonMoveYneg.Location = New System.Drawing.Point(77, 54)
        Me.ButtonMoveYneg.Name = "ButtonMoveYneg"
        Me.ButtonMoveYneg.Size = New System.Drawing.Size(21, 21)
        Me.ButtonMoveYneg.TabIndex = 94
        Me.ButtonMoveYneg.Text = "y"
        Me.ButtonMoveYneg.UseVisualStyleBackColor = False
        '
        'ButtonMoveYpos
        '
        Me.ButtonMoveYpos.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ButtonMoveYpos.Location = New System.Drawing.Point(77, 13)
        Me.ButtonMoveYpos.Name = "ButtonMoveYpos"
        Me.ButtonMoveYpos.Size = New System.Drawing.Size(21, 21)
        Me.ButtonMoveYpos.TabIndex = 93
        Me.ButtonMoveYpos.Text = "y"
        Me.ButtonMoveYpos.UseVisualStyleBackColor = False
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(149, 9)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(43, 20)
        Me.TextBox11.TabIndex = 8
        Me.TextBox11.Text = "5"
        '
        'Button59
        '
        Me.Button59.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button59.Location = New System.Drawing.Point(116, 49)
        Me.Button59.Name = "Button59"
        Me.Button59.Size = New System.Drawing.Size(21, 21)
        Me.Button59.TabIndex = 79
        Me.Button59.Text = "x"
        Me.Button59.UseVisualStyleBackColor = False
        '
        'ButtonMoveXpos
        '
        Me.ButtonMoveXpos.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonMoveXpos.Location = New System.Drawing.Point(47, 34)
        Me.ButtonMoveXpos.Name = "ButtonMoveXpos"
        Me.ButtonMoveXpos.Size = New System.Drawing.Size(21, 21)
        Me.ButtonMoveXpos.TabIndex = 92
        Me.ButtonMoveXpos.Text = "x"
        Me.ButtonMoveXpos.UseVisualStyleBackColor = False
        '
        'ButtonMoveZneg
        '
        Me.ButtonMoveZneg.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonMoveZneg.Location = New System.Drawing.Point(29, 54)
        Me.ButtonMoveZneg.Name = "ButtonMoveZneg"
        Me.ButtonMoveZneg.Size = New System.Drawing.Size(21, 21)
        Me.ButtonMoveZneg.TabIndex = 91
        Me.ButtonMoveZneg.Text = "z"
        Me.ButtonMoveZneg.UseVisualStyleBackColor = False
        '
        'ButtonMoveZpos
        '
        Me.ButtonMoveZpos.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonMoveZpos.Location = New System.Drawing.Point(29, 14)
        Me.ButtonMoveZpos.Name = "ButtonMoveZpos"
        Me.ButtonMoveZpos.Size = New System.Drawing.Size(21, 21)
        Me.ButtonMoveZpos.TabIndex = 90
        Me.ButtonMoveZpos.Text = "z"
        Me.ButtonMoveZpos.UseVisualStyleBackColor = False
        '
        'Button60
        '
        Me.Button60.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button60.Location = New System.Drawing.Point(162, 49)
        Me.Button60.Name = "Button60"
        Me.Button60.Size = New System.Drawing.Size(21, 21)
        Me.Button60.TabIndex = 78
        Me.Button60.Text = "z"
        Me.Button60.UseVisualStyleBackColor = False
        '
        'ButtonMoveXneg
        '
        Me.ButtonMoveXneg.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonMoveXneg.Location = New System.Drawing.Point(12, 34)
        Me.ButtonMoveXneg.Name = "ButtonMoveXneg"
        Me.ButtonMoveXneg.Size = New System.Drawing.Size(21, 21)
        Me.ButtonMoveXneg.TabIndex = 89
        Me.ButtonMoveXneg.Text = "x"
        Me.ButtonMoveXneg.UseVisualStyleBackColor = False
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(6, 451)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(81, 13)
        Me.Label21.TabIndex = 22
        Me.Label21.Text = "Object Count: 0"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(5, 436)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 13)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "Triangle Count: 0"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PartsList
        '
        Me.PartsList.FormattingEnabled = True
        Me.PartsList.Location = New System.Drawing.Point(3, 3)
        Me.PartsList.Name = "PartsList"
        Me.PartsList.Size = New System.Drawing.Size(198, 69)
        Me.PartsList.TabIndex = 7
        '
        'Materials
        '
        Me.Materials.Controls.Add(Me.CheckBox3)
        Me.Materials.Controls.Add(Me.NumericUpDown1)
        Me.Materials.Controls.Add(Me.CheckBoxSkin)
        Me.Materials.Controls.Add(Me.Button35)
        Me.Materials.Controls.Add(Me.Button37)
        Me.Materials.Controls.Add(Me.HScrollBar1)
        Me.Materials.Controls.Add(Me.Label6)
        Me.Materials.Controls.Add(Me.Button16)
        Me.Materials.Controls.Add(Me.SetMaterial)
        Me.Materials.Controls.Add(Me.Label2)
        Me.Materials.Controls.Add(Me.Label4)
        Me.Materials.Controls.Add(Me.MatDisplay)
        Me.Materials.Controls.Add(Me.DiffuseMatSel)
        Me.Materials.Controls.Add(Me.EmmisiveMatSel)
        Me.Materials.Controls.Add(Me.MaterialTextures)
        Me.Materials.Controls.Add(Me.ComboBox2)
        Me.Materials.Location = New System.Drawing.Point(4, 44)
        Me.Materials.Name = "Materials"
        Me.Materials.Padding = New System.Windows.Forms.Padding(3)
        Me.Materials.Size = New System.Drawing.Size(204, 537)
        Me.Materials.TabIndex = 2
        Me.Materials.Text = "Materials"
        Me.Materials.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(6, 407)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(80, 17)
        Me.CheckBox3.TabIndex = 60
        Me.CheckBox3.Text = "Team Color"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(161, 466)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(37, 20)
        Me.NumericUpDown1.TabIndex = 59
        Me.NumericUpDown1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown1.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'CheckBoxSkin
        '
        Me.CheckBoxSkin.AutoSize = True
        Me.CheckBoxSkin.Location = New System.Drawing.Point(6, 430)
        Me.CheckBoxSkin.Name = "CheckBoxSkin"
        Me.CheckBoxSkin.Size = New System.Drawing.Size(151, 17)
        Me.CheckBoxSkin.TabIndex = 58
        Me.CheckBoxSkin.Text = "Use Skin Color (Hats Only)"
        Me.CheckBoxSkin.UseVisualStyleBackColor = True
        '
        'Button35
        '
        Me.Button35.Location = New System.Drawing.Point(107, 135)
        Me.Button35.Name = "Button35"
        Me.Button35.Size = New System.Drawing.Size(91, 23)
        Me.Button35.TabIndex = 57
        Me.Button35.Text = "Select None"
        Me.Button35.UseVisualStyleBackColor = True
        '
        'Button37
        '
        Me.Button37.Location = New System.Drawing.Point(107, 109)
        Me.Button37.Name = "Button37"
        Me.Button37.Size = New System.Drawing.Size(91, 23)
        Me.Button37.TabIndex = 56
        Me.Button37.Text = "Select All"
        Me.Button37.UseVisualStyleBackColor = True
        '
        'HScrollBar1
        '
        Me.HScrollBar1.LargeChange = 1
        Me.HScrollBar1.Location = New System.Drawing.Point(6, 466)
        Me.HScrollBar1.Maximum = 10
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(151, 20)
        Me.HScrollBar1.TabIndex = 3
        Me.HScrollBar1.Value = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 452)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(43, 13)
        Me.Label6.TabIndex = 53
        Me.Label6.Text = "Opacity"
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(6, 135)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(91, 23)
        Me.Button16.TabIndex = 50
        Me.Button16.Text = "Get"
        Me.Button16.UseVisualStyleBackColor = True
        '
        'SetMaterial
        '
        Me.SetMaterial.Location = New System.Drawing.Point(6, 109)
        Me.SetMaterial.Name = "SetMaterial"
        Me.SetMaterial.Size = New System.Drawing.Size(91, 23)
        Me.SetMaterial.TabIndex = 49
        Me.SetMaterial.Text = "Set"
        Me.SetMaterial.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(31, 357)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "Diffuse"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(130, 357)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 48
        Me.Label4.Text = "Emissive"
        '
        'MatDisplay
        '
        Me.MatDisplay.Location = New System.Drawing.Point(6, 5)
        Me.MatDisplay.Name = "MatDisplay"
        Me.MatDisplay.Size = New System.Drawing.Size(192, 100)
        Me.MatDisplay.TabIndex = 54
        Me.MatDisplay.TabStop = False
        '
        'DiffuseMatSel
        '
        Me.DiffuseMatSel.BackColor = System.Drawing.Color.White
        Me.DiffuseMatSel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DiffuseMatSel.Location = New System.Drawing.Point(6, 373)
        Me.DiffuseMatSel.Name = "DiffuseMatSel"
        Me.DiffuseMatSel.Size = New System.Drawing.Size(91, 25)
        Me.DiffuseMatSel.TabIndex = 41
        Me.DiffuseMatSel.TabStop = False
        '
        'EmmisiveMatSel
        '
        Me.EmmisiveMatSel.BackColor = System.Drawing.Color.White
        Me.EmmisiveMatSel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EmmisiveMatSel.Location = New System.Drawing.Point(107, 373)
        Me.EmmisiveMatSel.Name = "EmmisiveMatSel"
        Me.EmmisiveMatSel.Size = New System.Drawing.Size(91, 25)
        Me.EmmisiveMatSel.TabIndex = 47
        Me.EmmisiveMatSel.TabStop = False
        '
        'MaterialTextures
        '
        Me.MaterialTextures.FormattingEnabled = True
        Me.MaterialTextures.Location = New System.Drawing.Point(6, 191)
        Me.MaterialTextures.Name = "MaterialTextures"
        Me.MaterialTextures.Size = New System.Drawing.Size(192, 160)
        Me.MaterialTextures.TabIndex = 22
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(6, 164)
        Me.ComboBox2.MaxDropDownItems = 30
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(192, 21)
        Me.ComboBox2.TabIndex = 23
        '
        'ParticlesTab
        '
        Me.ParticlesTab.Controls.Add(Me.CheckBox4)
        Me.ParticlesTab.Controls.Add(Me.Button27)
        Me.ParticlesTab.Controls.Add(Me.CheckBox5)
        Me.ParticlesTab.Controls.Add(Me.Label34)
        Me.ParticlesTab.Controls.Add(Me.Button28)
        Me.ParticlesTab.Controls.Add(Me.TextBox17)
        Me.ParticlesTab.Controls.Add(Me.TextBox21)
        Me.ParticlesTab.Controls.Add(Me.Label35)
        Me.ParticlesTab.Controls.Add(Me.TextBox12)
        Me.ParticlesTab.Controls.Add(Me.Label28)
        Me.ParticlesTab.Controls.Add(Me.Label23)
        Me.ParticlesTab.Controls.Add(Me.TextBox14)
        Me.ParticlesTab.Controls.Add(Me.TextBox16)
        Me.ParticlesTab.Controls.Add(Me.Label32)
        Me.ParticlesTab.Controls.Add(Me.TextBox22)
        Me.ParticlesTab.Controls.Add(Me.TextBox20)
        Me.ParticlesTab.Controls.Add(Me.Button29)
        Me.ParticlesTab.Controls.Add(Me.TextBox23)
        Me.ParticlesTab.Controls.Add(Me.TextBox18)
        Me.ParticlesTab.Controls.Add(Me.TextBox15)
        Me.ParticlesTab.Controls.Add(Me.TextBox7)
        Me.ParticlesTab.Controls.Add(Me.Label27)
        Me.ParticlesTab.Controls.Add(Me.Label26)
        Me.ParticlesTab.Controls.Add(Me.PictureBox10)
        Me.ParticlesTab.Controls.Add(Me.PictureBox9)
        Me.ParticlesTab.Controls.Add(Me.PictureBox7)
        Me.ParticlesTab.Controls.Add(Me.ListBox6)
        Me.ParticlesTab.Controls.Add(Me.TextBox10)
        Me.ParticlesTab.Controls.Add(Me.Label31)
        Me.ParticlesTab.Controls.Add(Me.TextBox24)
        Me.ParticlesTab.Controls.Add(Me.Label33)
        Me.ParticlesTab.Controls.Add(Me.TextBox19)
        Me.ParticlesTab.Controls.Add(Me.TextBox25)
        Me.ParticlesTab.Controls.Add(Me.Label29)
        Me.ParticlesTab.Controls.Add(Me.TextBox13)
        Me.ParticlesTab.Controls.Add(Me.PictureBox8)
        Me.ParticlesTab.Location = New System.Drawing.Point(4, 44)
        Me.ParticlesTab.Name = "ParticlesTab"
        Me.ParticlesTab.Size = New System.Drawing.Size(204, 537)
        Me.ParticlesTab.TabIndex = 3
        Me.ParticlesTab.Text = "Particles"
        Me.ParticlesTab.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(124, 223)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(63, 17)
        Me.CheckBox4.TabIndex = 115
        Me.CheckBox4.Text = "Surface"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'Button27
        '
        Me.Button27.Location = New System.Drawing.Point(6, 5)
        Me.Button27.Name = "Button27"
        Me.Button27.Size = New System.Drawing.Size(190, 23)
        Me.Button27.TabIndex = 79
        Me.Button27.Text = "Add Emmiter"
        Me.Button27.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(18, 223)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(64, 17)
        Me.CheckBox5.TabIndex = 114
        Me.CheckBox5.Text = "Looping"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(8, 402)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(40, 13)
        Me.Label34.TabIndex = 108
        Me.Label34.Text = "Power:"
        '
        'Button28
        '
        Me.Button28.Location = New System.Drawing.Point(8, 30)
        Me.Button28.Name = "Button28"
        Me.Button28.Size = New System.Drawing.Size(65, 26)
        Me.Button28.TabIndex = 81
        Me.Button28.Text = "Set"
        Me.Button28.UseVisualStyleBackColor = True
        '
        'TextBox17
        '
        Me.TextBox17.Location = New System.Drawing.Point(94, 445)
        Me.TextBox17.Name = "TextBox17"
        Me.TextBox17.Size = New System.Drawing.Size(29, 20)
        Me.TextBox17.TabIndex = 98
        Me.TextBox17.Text = "16"
        '
        'TextBox21
        '
        Me.TextBox21.Location = New System.Drawing.Point(62, 350)
        Me.TextBox21.Name = "TextBox21"
        Me.TextBox21.Size = New System.Drawing.Size(23, 20)
        Me.TextBox21.TabIndex = 103
        Me.TextBox21.Text = "0"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(8, 377)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(50, 13)
        Me.Label35.TabIndex = 113
        Me.Label35.Text = "Random:"
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(62, 327)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(55, 20)
        Me.TextBox12.TabIndex = 85
        Me.TextBox12.Text = "10"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(8, 285)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(30, 13)
        Me.Label28.TabIndex = 90
        Me.Label28.Text = "Max:"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(8, 243)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(43, 13)
        Me.Label23.TabIndex = 84
        Me.Label23.Text = "Radius:"
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(62, 285)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(55, 20)
        Me.TextBox14.TabIndex = 89
        Me.TextBox14.Text = "50"
        '
        'TextBox16
        '
        Me.TextBox16.Location = New System.Drawing.Point(66, 445)
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.Size = New System.Drawing.Size(30, 20)
        Me.TextBox16.TabIndex = 97
        Me.TextBox16.Text = "16"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(8, 448)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(30, 13)
        Me.Label32.TabIndex = 102
        Me.Label32.Text = "Size:"
        '
        'TextBox22
        '
        Me.TextBox22.Location = New System.Drawing.Point(62, 398)
        Me.TextBox22.Name = "TextBox22"
        Me.TextBox22.Size = New System.Drawing.Size(55, 20)
        Me.TextBox22.TabIndex = 107
        Me.TextBox22.Text = "5"
        '
        'TextBox20
        '
        Me.TextBox20.Location = New System.Drawing.Point(89, 350)
        Me.TextBox20.Name = "TextBox20"
        Me.TextBox20.Size = New System.Drawing.Size(23, 20)
        Me.TextBox20.TabIndex = 104
        Me.TextBox20.Text = "0"
        '
        'Button29
        '
        Me.Button29.Location = New System.Drawing.Point(132, 30)
        Me.Button29.Name = "Button29"
        Me.Button29.Size = New System.Drawing.Size(64, 26)
        Me.Button29.TabIndex = 109
        Me.Button29.Text = "Get"
        Me.Button29.UseVisualStyleBackColor = True
        '
        'TextBox23
        '
        Me.TextBox23.Location = New System.Drawing.Point(117, 373)
        Me.TextBox23.Name = "TextBox23"
        Me.TextBox23.Size = New System.Drawing.Size(23, 20)
        Me.TextBox23.TabIndex = 112
        Me.TextBox23.Text = "0"
        '
        'TextBox18
        '
        Me.TextBox18.Location = New System.Drawing.Point(120, 445)
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(30, 20)
        Me.TextBox18.TabIndex = 99
        Me.TextBox18.Text = "16"
        '
        'TextBox15
        '
        Me.TextBox15.Location = New System.Drawing.Point(62, 306)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(55, 20)
        Me.TextBox15.TabIndex = 91
        Me.TextBox15.Text = "100"
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(39, 445)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(30, 20)
        Me.TextBox7.TabIndex = 96
        Me.TextBox7.Text = "16"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(8, 264)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(27, 13)
        Me.Label27.TabIndex = 88
        Me.Label27.Text = "Life:"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(8, 327)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(44, 13)
        Me.Label26.TabIndex = 86
        Me.Label26.Text = "Weight:"
        '
        'PictureBox10
        '
        Me.PictureBox10.BackColor = System.Drawing.Color.White
        Me.PictureBox10.Location = New System.Drawing.Point(123, 418)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(21, 21)
        Me.PictureBox10.TabIndex = 95
        Me.PictureBox10.TabStop = False
        '
        'PictureBox9
        '
        Me.PictureBox9.BackColor = System.Drawing.Color.White
        Me.PictureBox9.Location = New System.Drawing.Point(96, 418)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(21, 21)
        Me.PictureBox9.TabIndex = 94
        Me.PictureBox9.TabStop = False
        '
        'PictureBox7
        '
        Me.PictureBox7.BackColor = System.Drawing.Color.White
        Me.PictureBox7.Location = New System.Drawing.Point(42, 418)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(21, 21)
        Me.PictureBox7.TabIndex = 80
        Me.PictureBox7.TabStop = False
        '
        'ListBox6
        '
        Me.ListBox6.FormattingEnabled = True
        Me.ListBox6.Location = New System.Drawing.Point(7, 58)
        Me.ListBox6.Name = "ListBox6"
        Me.ListBox6.Size = New System.Drawing.Size(189, 160)
        Me.ListBox6.TabIndex = 78
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(62, 243)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(55, 20)
        Me.TextBox10.TabIndex = 83
        Me.TextBox10.Text = "50"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(8, 423)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(34, 13)
        Me.Label31.TabIndex = 101
        Me.Label31.Text = "Color:"
        '
        'TextBox24
        '
        Me.TextBox24.Location = New System.Drawing.Point(89, 373)
        Me.TextBox24.Name = "TextBox24"
        Me.TextBox24.Size = New System.Drawing.Size(23, 20)
        Me.TextBox24.TabIndex = 111
        Me.TextBox24.Text = "0"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(8, 354)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(52, 13)
        Me.Label33.TabIndex = 106
        Me.Label33.Text = "Direction:"
        '
        'TextBox19
        '
        Me.TextBox19.Location = New System.Drawing.Point(117, 350)
        Me.TextBox19.Name = "TextBox19"
        Me.TextBox19.Size = New System.Drawing.Size(23, 20)
        Me.TextBox19.TabIndex = 105
        Me.TextBox19.Text = "0"
        '
        'TextBox25
        '
        Me.TextBox25.Location = New System.Drawing.Point(62, 373)
        Me.TextBox25.Name = "TextBox25"
        Me.TextBox25.Size = New System.Drawing.Size(23, 20)
        Me.TextBox25.TabIndex = 110
        Me.TextBox25.Text = "0"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(8, 306)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(41, 13)
        Me.Label29.TabIndex = 92
        Me.Label29.Text = "Speed:"
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(62, 264)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(55, 20)
        Me.TextBox13.TabIndex = 87
        Me.TextBox13.Text = "5"
        '
        'PictureBox8
        '
        Me.PictureBox8.BackColor = System.Drawing.Color.White
        Me.PictureBox8.Location = New System.Drawing.Point(69, 418)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(21, 21)
        Me.PictureBox8.TabIndex = 93
        Me.PictureBox8.TabStop = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Button32)
        Me.TabPage1.Controls.Add(Me.Button33)
        Me.TabPage1.Controls.Add(Me.Button34)
        Me.TabPage1.Controls.Add(Me.Button31)
        Me.TabPage1.Controls.Add(Me.Button30)
        Me.TabPage1.Controls.Add(Me.Button26)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Button12)
        Me.TabPage1.Controls.Add(Me.Button11)
        Me.TabPage1.Controls.Add(Me.Button10)
        Me.TabPage1.Controls.Add(Me.Button9)
        Me.TabPage1.Controls.Add(Me.Button7)
        Me.TabPage1.Controls.Add(Me.Button6)
        Me.TabPage1.Controls.Add(Me.PictureBox16)
        Me.TabPage1.Controls.Add(Me.PictureBox15)
        Me.TabPage1.Controls.Add(Me.PictureBox14)
        Me.TabPage1.Controls.Add(Me.PictureBox13)
        Me.TabPage1.Controls.Add(Me.PictureBox12)
        Me.TabPage1.Controls.Add(Me.PictureBox11)
        Me.TabPage1.Controls.Add(Me.PictureBox6)
        Me.TabPage1.Controls.Add(Me.PictureBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 44)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(204, 537)
        Me.TabPage1.TabIndex = 5
        Me.TabPage1.Text = "Animation"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Button32
        '
        Me.Button32.Location = New System.Drawing.Point(146, 196)
        Me.Button32.Name = "Button32"
        Me.Button32.Size = New System.Drawing.Size(23, 32)
        Me.Button32.TabIndex = 24
        Me.Button32.Text = "X"
        Me.Button32.UseVisualStyleBackColor = True
        '
        'Button33
        '
        Me.Button33.Location = New System.Drawing.Point(146, 158)
        Me.Button33.Name = "Button33"
        Me.Button33.Size = New System.Drawing.Size(23, 32)
        Me.Button33.TabIndex = 23
        Me.Button33.Text = "X"
        Me.Button33.UseVisualStyleBackColor = True
        '
        'Button34
        '
        Me.Button34.Location = New System.Drawing.Point(146, 120)
        Me.Button34.Name = "Button34"
        Me.Button34.Size = New System.Drawing.Size(23, 32)
        Me.Button34.TabIndex = 22
        Me.Button34.Text = "X"
        Me.Button34.UseVisualStyleBackColor = True
        '
        'Button31
        '
        Me.Button31.Location = New System.Drawing.Point(146, 82)
        Me.Button31.Name = "Button31"
        Me.Button31.Size = New System.Drawing.Size(23, 32)
        Me.Button31.TabIndex = 21
        Me.Button31.Text = "X"
        Me.Button31.UseVisualStyleBackColor = True
        '
        'Button30
        '
        Me.Button30.Location = New System.Drawing.Point(146, 44)
        Me.Button30.Name = "Button30"
        Me.Button30.Size = New System.Drawing.Size(23, 32)
        Me.Button30.TabIndex = 20
        Me.Button30.Text = "X"
        Me.Button30.UseVisualStyleBackColor = True
        '
        'Button26
        '
        Me.Button26.Location = New System.Drawing.Point(146, 6)
        Me.Button26.Name = "Button26"
        Me.Button26.Size = New System.Drawing.Size(23, 32)
        Me.Button26.TabIndex = 19
        Me.Button26.Text = "X"
        Me.Button26.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(95, 365)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(73, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "No Animation:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(142, 337)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(26, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Set:"
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(8, 196)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(135, 32)
        Me.Button12.TabIndex = 13
        Me.Button12.Text = "Death Animation"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(8, 158)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(135, 32)
        Me.Button11.TabIndex = 11
        Me.Button11.Text = "Trick Animation"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(8, 120)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(135, 32)
        Me.Button10.TabIndex = 9
        Me.Button10.Text = "Action A Animation"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(8, 82)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(135, 32)
        Me.Button9.TabIndex = 7
        Me.Button9.Text = "Action B Animation"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(8, 44)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(135, 32)
        Me.Button7.TabIndex = 5
        Me.Button7.Text = "Walk Animation"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(8, 6)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(135, 32)
        Me.Button6.TabIndex = 0
        Me.Button6.Text = "Idle Animation"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'PictureBox16
        '
        Me.PictureBox16.BackColor = System.Drawing.Color.Maroon
        Me.PictureBox16.Location = New System.Drawing.Point(167, 360)
        Me.PictureBox16.Name = "PictureBox16"
        Me.PictureBox16.Size = New System.Drawing.Size(16, 22)
        Me.PictureBox16.TabIndex = 18
        Me.PictureBox16.TabStop = False
        '
        'PictureBox15
        '
        Me.PictureBox15.BackColor = System.Drawing.Color.Green
        Me.PictureBox15.Location = New System.Drawing.Point(167, 332)
        Me.PictureBox15.Name = "PictureBox15"
        Me.PictureBox15.Size = New System.Drawing.Size(16, 22)
        Me.PictureBox15.TabIndex = 16
        Me.PictureBox15.TabStop = False
        '
        'PictureBox14
        '
        Me.PictureBox14.BackColor = System.Drawing.Color.Maroon
        Me.PictureBox14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox14.Location = New System.Drawing.Point(175, 202)
        Me.PictureBox14.Name = "PictureBox14"
        Me.PictureBox14.Size = New System.Drawing.Size(16, 22)
        Me.PictureBox14.TabIndex = 14
        Me.PictureBox14.TabStop = False
        '
        'PictureBox13
        '
        Me.PictureBox13.BackColor = System.Drawing.Color.Maroon
        Me.PictureBox13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox13.Location = New System.Drawing.Point(175, 164)
        Me.PictureBox13.Name = "PictureBox13"
        Me.PictureBox13.Size = New System.Drawing.Size(16, 22)
        Me.PictureBox13.TabIndex = 12
        Me.PictureBox13.TabStop = False
        '
        'PictureBox12
        '
        Me.PictureBox12.BackColor = System.Drawing.Color.Maroon
        Me.PictureBox12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox12.Location = New System.Drawing.Point(175, 126)
        Me.PictureBox12.Name = "PictureBox12"
        Me.PictureBox12.Size = New System.Drawing.Size(16, 22)
        Me.PictureBox12.TabIndex = 10
        Me.PictureBox12.TabStop = False
        '
        'PictureBox11
        '
        Me.PictureBox11.BackColor = System.Drawing.Color.Maroon
        Me.PictureBox11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox11.Location = New System.Drawing.Point(175, 88)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(16, 22)
        Me.PictureBox11.TabIndex = 8
        Me.PictureBox11.TabStop = False
        '
        'PictureBox6
        '
        Me.PictureBox6.BackColor = System.Drawing.Color.Maroon
        Me.PictureBox6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox6.Location = New System.Drawing.Point(175, 50)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(16, 22)
        Me.PictureBox6.TabIndex = 6
        Me.PictureBox6.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Maroon
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Location = New System.Drawing.Point(175, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 22)
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Button8)
        Me.TabPage3.Controls.Add(Me.Button36)
        Me.TabPage3.Controls.Add(Me.Panel2)
        Me.TabPage3.Controls.Add(Me.ComboBox1)
        Me.TabPage3.Controls.Add(Me.ScaleBar)
        Me.TabPage3.Controls.Add(Me.CheckBox2)
        Me.TabPage3.Controls.Add(Me.Button69)
        Me.TabPage3.Controls.Add(Me.Button68)
        Me.TabPage3.Controls.Add(Me.Button67)
        Me.TabPage3.Controls.Add(Me.Button65)
        Me.TabPage3.Controls.Add(Me.Button15)
        Me.TabPage3.Controls.Add(Me.Button3)
        Me.TabPage3.Controls.Add(Me.Button4)
        Me.TabPage3.Controls.Add(Me.Button2)
        Me.TabPage3.Controls.Add(Me.Button66)
        Me.TabPage3.Controls.Add(Me.CheckBox9)
        Me.TabPage3.Controls.Add(Me.Button1)
        Me.TabPage3.Controls.Add(Me.CheckBox8)
        Me.TabPage3.Controls.Add(Me.CheckBox1)
        Me.TabPage3.Controls.Add(Me.LabelScale)
        Me.TabPage3.Controls.Add(Me.Label13)
        Me.TabPage3.Controls.Add(Me.Label11)
        Me.TabPage3.Controls.Add(Me.TextBox2)
        Me.TabPage3.Controls.Add(Me.Label10)
        Me.TabPage3.Controls.Add(Me.TextBox1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 44)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(204, 537)
        Me.TabPage3.TabIndex = 7
        Me.TabPage3.Text = "Info | Display"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(161, 419)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(37, 29)
        Me.Button8.TabIndex = 97
        Me.Button8.Text = "CT"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button36
        '
        Me.Button36.Location = New System.Drawing.Point(161, 386)
        Me.Button36.Name = "Button36"
        Me.Button36.Size = New System.Drawing.Size(37, 29)
        Me.Button36.TabIndex = 96
        Me.Button36.Text = "CR"
        Me.Button36.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.CheckBox11)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.RadioButton1)
        Me.Panel2.Controls.Add(Me.RadioButton3)
        Me.Panel2.Controls.Add(Me.RadioButton2)
        Me.Panel2.Location = New System.Drawing.Point(23, 187)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(110, 127)
        Me.Panel2.TabIndex = 5
        '
        'CheckBox11
        '
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Checked = True
        Me.CheckBox11.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox11.Location = New System.Drawing.Point(9, 9)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(79, 17)
        Me.CheckBox11.TabIndex = 35
        Me.CheckBox11.Text = "Hold\Wear"
        Me.CheckBox11.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 43)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Mount Type"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(11, 60)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(77, 17)
        Me.RadioButton1.TabIndex = 32
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Sword\Hat"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(11, 101)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(56, 17)
        Me.RadioButton3.TabIndex = 34
        Me.RadioButton3.Text = "Gun\?"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(11, 80)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(86, 17)
        Me.RadioButton2.TabIndex = 33
        Me.RadioButton2.Text = "Shield\Torso"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"Monster", "Block", "Item"})
        Me.ComboBox1.Location = New System.Drawing.Point(85, 58)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(113, 21)
        Me.ComboBox1.TabIndex = 7
        Me.ComboBox1.Text = "Monster"
        '
        'ScaleBar
        '
        Me.ScaleBar.LargeChange = 1
        Me.ScaleBar.Location = New System.Drawing.Point(9, 150)
        Me.ScaleBar.Maximum = 16
        Me.ScaleBar.Minimum = 1
        Me.ScaleBar.Name = "ScaleBar"
        Me.ScaleBar.Size = New System.Drawing.Size(184, 20)
        Me.ScaleBar.TabIndex = 31
        Me.ScaleBar.Value = 8
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(9, 334)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(79, 17)
        Me.CheckBox2.TabIndex = 30
        Me.CheckBox2.Text = "AUTOCAM"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'Button69
        '
        Me.Button69.Location = New System.Drawing.Point(163, 115)
        Me.Button69.Name = "Button69"
        Me.Button69.Size = New System.Drawing.Size(30, 30)
        Me.Button69.TabIndex = 29
        Me.Button69.Text = "4"
        Me.Button69.UseVisualStyleBackColor = True
        '
        'Button68
        '
        Me.Button68.Location = New System.Drawing.Point(127, 115)
        Me.Button68.Name = "Button68"
        Me.Button68.Size = New System.Drawing.Size(30, 30)
        Me.Button68.TabIndex = 28
        Me.Button68.Text = "2"
        Me.Button68.UseVisualStyleBackColor = True
        '
        'Button67
        '
        Me.Button67.Location = New System.Drawing.Point(89, 115)
        Me.Button67.Name = "Button67"
        Me.Button67.Size = New System.Drawing.Size(30, 30)
        Me.Button67.TabIndex = 27
        Me.Button67.Text = "1"
        Me.Button67.UseVisualStyleBackColor = True
        '
        'Button65
        '
        Me.Button65.Location = New System.Drawing.Point(50, 115)
        Me.Button65.Name = "Button65"
        Me.Button65.Size = New System.Drawing.Size(30, 30)
        Me.Button65.TabIndex = 26
        Me.Button65.Text = ".5"
        Me.Button65.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(9, 115)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(30, 30)
        Me.Button15.TabIndex = 25
        Me.Button15.Text = ".25"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(6, 461)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(73, 29)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "Pan Up"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(6, 496)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(73, 29)
        Me.Button4.TabIndex = 2
        Me.Button4.Text = "Pan Down"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(125, 461)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(73, 29)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Zoom In"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button66
        '
        Me.Button66.Location = New System.Drawing.Point(50, 432)
        Me.Button66.Name = "Button66"
        Me.Button66.Size = New System.Drawing.Size(93, 23)
        Me.Button66.TabIndex = 18
        Me.Button66.Text = "Next Sky"
        Me.Button66.UseVisualStyleBackColor = True
        '
        'CheckBox9
        '
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Checked = True
        Me.CheckBox9.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox9.Location = New System.Drawing.Point(9, 398)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(91, 17)
        Me.CheckBox9.TabIndex = 17
        Me.CheckBox9.Text = "Show Ground"
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(125, 496)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(73, 29)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Zoom Out"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'CheckBox8
        '
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Location = New System.Drawing.Point(9, 357)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(115, 17)
        Me.CheckBox8.TabIndex = 16
        Me.CheckBox8.Text = "Enable Antialiasing"
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(9, 378)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(110, 17)
        Me.CheckBox1.TabIndex = 11
        Me.CheckBox1.Text = "Show Avatar Size"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'LabelScale
        '
        Me.LabelScale.AutoSize = True
        Me.LabelScale.Location = New System.Drawing.Point(6, 99)
        Me.LabelScale.Name = "LabelScale"
        Me.LabelScale.Size = New System.Drawing.Size(46, 13)
        Me.LabelScale.TabIndex = 10
        Me.LabelScale.Text = "Scale: 2"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(20, 61)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(54, 13)
        Me.Label13.TabIndex = 8
        Me.Label13.Text = "What is it:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(11, 32)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(63, 13)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "My name is:"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(85, 32)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(113, 20)
        Me.TextBox2.TabIndex = 4
        Me.TextBox2.Text = "Me"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(34, 9)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(40, 13)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "I call it:"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(85, 6)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(113, 20)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.Text = "George"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton2, Me.ToolStripButton4, Me.ToolStripButton1, Me.ToolStripSeparator1, Me.ToolStripButton5, Me.ToolStripButton3, Me.Export, Me.ToolStripSeparator2, Me.Undo, Me.redo, Me.lockbutton, Me.ToolStripButton6})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(892, 25)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.Image = My.Resources.Resources.document_new
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(51, 22)
        Me.ToolStripButton2.Text = "New"
        Me.ToolStripButton2.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.Image = My.Resources.Resources.folder
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(53, 22)
        Me.ToolStripButton4.Text = "Load"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.AutoToolTip = False
        Me.ToolStripButton1.Image = My.Resources.Resources.save
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(51, 22)
        Me.ToolStripButton1.Text = "Save"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(87, 22)
        Me.ToolStripButton5.Text = "Save Image"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.Image = My.Resources.Resources.note_new
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(63, 22)
        Me.ToolStripButton3.Text = "Import"
        '
        'Export
        '
        Me.Export.Image = My.Resources.Resources.teapot
        Me.Export.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Export.Name = "Export"
        Me.Export.Size = New System.Drawing.Size(70, 22)
        Me.Export.Text = "Export.X"
        Me.Export.ToolTipText = "Export"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'Undo
        '
        Me.Undo.Image = My.Resources.Resources.back
        Me.Undo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Undo.Name = "Undo"
        Me.Undo.Size = New System.Drawing.Size(55, 22)
        Me.Undo.Text = "undo"
        Me.Undo.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'redo
        '
        Me.redo.Image = My.Resources.Resources.forward
        Me.redo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.redo.Name = "redo"
        Me.redo.Size = New System.Drawing.Size(51, 22)
        Me.redo.Text = "redo"
        '
        'lockbutton
        '
        Me.lockbutton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lockbutton.BackColor = System.Drawing.Color.LightGreen
        Me.lockbutton.Image = My.Resources.Resources.unlock
        Me.lockbutton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.lockbutton.Name = "lockbutton"
        Me.lockbutton.Size = New System.Drawing.Size(69, 22)
        Me.lockbutton.Text = "Editable"
        Me.lockbutton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton6.Margin = New System.Windows.Forms.Padding(0, 1, 5, 2)
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(47, 22)
        Me.ToolStripButton6.Text = "Config"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'PartPlaceTimer
        '
        Me.PartPlaceTimer.Interval = 1
        '
        'OtherPartPlaceTimer
        '
        Me.OtherPartPlaceTimer.Interval = 1
        '
        'MaterialTimer
        '
        Me.MaterialTimer.Interval = 1
        '
        'CDe
        '
        Me.CDe.AnyColor = True
        Me.CDe.FullOpen = True
        '
        'CDd
        '
        Me.CDd.AnyColor = True
        Me.CDd.FullOpen = True
        '
        'ParticleColorDialog
        '
        Me.ParticleColorDialog.AnyColor = True
        Me.ParticleColorDialog.FullOpen = True
        '
        'ParticleTimer
        '
        Me.ParticleTimer.Interval = 1
        '
        'ParticleSlideTimer
        '
        Me.ParticleSlideTimer.Interval = 1
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "NewFile.png"
        Me.OpenFileDialog1.Filter = "Monster Planet Files (*.png)|*.png"
        Me.OpenFileDialog1.RestoreDirectory = True
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "nof"
        Me.SaveFileDialog1.FileName = "NewFile"
        Me.SaveFileDialog1.Filter = "Neverdaunt Object Files (*.nof)|*.nof|All files (*.*)|*.*"
        Me.SaveFileDialog1.InitialDirectory = "creations"
        Me.SaveFileDialog1.RestoreDirectory = True
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.Controls.Add(Me.Label22)
        Me.Panel1.Controls.Add(Me.ComboBox3)
        Me.Panel1.Controls.Add(Me.Button63)
        Me.Panel1.Controls.Add(Me.Button62)
        Me.Panel1.Controls.Add(Me.Button61)
        Me.Panel1.Controls.Add(Me.Button38)
        Me.Panel1.Controls.Add(Me.TrackBar4)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Controls.Add(Me.Label15)
        Me.Panel1.Controls.Add(Me.TrackBar3)
        Me.Panel1.Controls.Add(Me.Button25)
        Me.Panel1.Controls.Add(Me.Button17)
        Me.Panel1.Controls.Add(Me.Button18)
        Me.Panel1.Controls.Add(Me.Button19)
        Me.Panel1.Controls.Add(Me.Button20)
        Me.Panel1.Controls.Add(Me.Button21)
        Me.Panel1.Controls.Add(Me.PictureBox18)
        Me.Panel1.Controls.Add(Me.PictureBox19)
        Me.Panel1.Controls.Add(Me.Button22)
        Me.Panel1.Controls.Add(Me.Button23)
        Me.Panel1.Controls.Add(Me.Button24)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(212, 25)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(208, 585)
        Me.Panel1.TabIndex = 3
        Me.Panel1.Visible = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(12, 197)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(38, 13)
        Me.Label22.TabIndex = 46
        Me.Label22.Text = "Sound"
        '
        'ComboBox3
        '
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Location = New System.Drawing.Point(56, 194)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(143, 21)
        Me.ComboBox3.TabIndex = 5
        '
        'Button63
        '
        Me.Button63.Enabled = False
        Me.Button63.Location = New System.Drawing.Point(106, 463)
        Me.Button63.Name = "Button63"
        Me.Button63.Size = New System.Drawing.Size(93, 36)
        Me.Button63.TabIndex = 44
        Me.Button63.Text = "Smooth Part Frame"
        Me.Button63.UseVisualStyleBackColor = True
        '
        'Button62
        '
        Me.Button62.Enabled = False
        Me.Button62.Location = New System.Drawing.Point(106, 421)
        Me.Button62.Name = "Button62"
        Me.Button62.Size = New System.Drawing.Size(93, 36)
        Me.Button62.TabIndex = 43
        Me.Button62.Text = "Smooth Part Animation"
        Me.Button62.UseVisualStyleBackColor = True
        '
        'Button61
        '
        Me.Button61.Location = New System.Drawing.Point(7, 463)
        Me.Button61.Name = "Button61"
        Me.Button61.Size = New System.Drawing.Size(93, 36)
        Me.Button61.TabIndex = 42
        Me.Button61.Text = "Smooth Frame"
        Me.Button61.UseVisualStyleBackColor = True
        '
        'Button38
        '
        Me.Button38.Location = New System.Drawing.Point(106, 391)
        Me.Button38.Name = "Button38"
        Me.Button38.Size = New System.Drawing.Size(93, 23)
        Me.Button38.TabIndex = 41
        Me.Button38.Text = "Reset Part"
        Me.Button38.UseVisualStyleBackColor = True
        '
        'TrackBar4
        '
        Me.TrackBar4.LargeChange = 10
        Me.TrackBar4.Location = New System.Drawing.Point(0, 231)
        Me.TrackBar4.Maximum = 60
        Me.TrackBar4.Minimum = 1
        Me.TrackBar4.Name = "TrackBar4"
        Me.TrackBar4.Size = New System.Drawing.Size(205, 45)
        Me.TrackBar4.TabIndex = 40
        Me.TrackBar4.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.TrackBar4.Value = 30
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(12, 217)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(70, 13)
        Me.Label16.TabIndex = 39
        Me.Label16.Text = "Frame Speed"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(12, 143)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(78, 13)
        Me.Label15.TabIndex = 5
        Me.Label15.Text = "Frame Selector"
        '
        'TrackBar3
        '
        Me.TrackBar3.LargeChange = 1
        Me.TrackBar3.Location = New System.Drawing.Point(3, 159)
        Me.TrackBar3.Maximum = 5
        Me.TrackBar3.Name = "TrackBar3"
        Me.TrackBar3.Size = New System.Drawing.Size(196, 45)
        Me.TrackBar3.TabIndex = 5
        '
        'Button25
        '
        Me.Button25.Location = New System.Drawing.Point(7, 3)
        Me.Button25.Name = "Button25"
        Me.Button25.Size = New System.Drawing.Size(129, 29)
        Me.Button25.TabIndex = 38
        Me.Button25.Text = "Save-n-Return"
        Me.Button25.UseVisualStyleBackColor = True
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(142, 3)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(57, 29)
        Me.Button17.TabIndex = 37
        Me.Button17.Text = "Return"
        Me.Button17.UseVisualStyleBackColor = True
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(7, 420)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(93, 37)
        Me.Button18.TabIndex = 36
        Me.Button18.Text = "Smooth Animation"
        Me.Button18.UseVisualStyleBackColor = True
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(7, 391)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(93, 23)
        Me.Button19.TabIndex = 35
        Me.Button19.Text = "Reset Frame"
        Me.Button19.UseVisualStyleBackColor = True
        '
        'Button20
        '
        Me.Button20.Location = New System.Drawing.Point(106, 362)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(93, 23)
        Me.Button20.TabIndex = 34
        Me.Button20.Text = "Paste Frame"
        Me.Button20.UseVisualStyleBackColor = True
        '
        'Button21
        '
        Me.Button21.Location = New System.Drawing.Point(7, 362)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(93, 23)
        Me.Button21.TabIndex = 33
        Me.Button21.Text = "Copy Frame"
        Me.Button21.UseVisualStyleBackColor = True
        '
        'PictureBox18
        '
        Me.PictureBox18.Location = New System.Drawing.Point(183, 277)
        Me.PictureBox18.Name = "PictureBox18"
        Me.PictureBox18.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox18.TabIndex = 31
        Me.PictureBox18.TabStop = False
        '
        'PictureBox19
        '
        Me.PictureBox19.Location = New System.Drawing.Point(7, 277)
        Me.PictureBox19.Name = "PictureBox19"
        Me.PictureBox19.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox19.TabIndex = 30
        Me.PictureBox19.TabStop = False
        '
        'Button22
        '
        Me.Button22.Location = New System.Drawing.Point(106, 37)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(93, 23)
        Me.Button22.TabIndex = 27
        Me.Button22.Text = "Import"
        Me.Button22.UseVisualStyleBackColor = True
        '
        'Button23
        '
        Me.Button23.Location = New System.Drawing.Point(7, 37)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(93, 23)
        Me.Button23.TabIndex = 26
        Me.Button23.Text = "Export"
        Me.Button23.UseVisualStyleBackColor = True
        '
        'Button24
        '
        Me.Button24.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button24.Location = New System.Drawing.Point(7, 76)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(192, 52)
        Me.Button24.TabIndex = 25
        Me.Button24.Text = "PLAY"
        Me.Button24.UseVisualStyleBackColor = True
        '
        'AnimateTimer
        '
        Me.AnimateTimer.Interval = 1
        '
        'PlaybackTimer
        '
        Me.PlaybackTimer.Interval = 1
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel, Me.helplabel})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 610)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatusStrip1.Size = New System.Drawing.Size(892, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 4
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(438, 17)
        Me.StatusLabel.Spring = True
        Me.StatusLabel.Text = "i am a status label :D"
        '
        'helplabel
        '
        Me.helplabel.Name = "helplabel"
        Me.helplabel.Size = New System.Drawing.Size(438, 17)
        Me.helplabel.Spring = True
        Me.helplabel.Text = "im a help label :("
        Me.helplabel.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        '
        'WalkAroundTimer
        '
        Me.WalkAroundTimer.Interval = 1
        '
        'Display
        '
        Me.Display.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Display.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Display.Location = New System.Drawing.Point(420, 25)
        Me.Display.Name = "Display"
        Me.Display.Size = New System.Drawing.Size(472, 585)
        Me.Display.TabIndex = 1
        Me.Display.TabStop = False
        '
        'EventLog1
        '
        Me.EventLog1.SynchronizingObject = Me
        '
        'EventLog2
        '
        Me.EventLog2.SynchronizingObject = Me
        '
        'MakerDisplay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(892, 632)
        Me.Controls.Add(Me.Display)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MakerDisplay"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Maker - Beta 0.7"
        Me.TabControl1.ResumeLayout(False)
        Me.Parts.ResumeLayout(False)
        Me.Parts.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Materials.ResumeLayout(False)
        Me.Materials.PerformLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MatDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DiffuseMatSel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmmisiveMatSel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ParticlesTab.ResumeLayout(False)
        Me.ParticlesTab.PerformLayout()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.PictureBox16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.TrackBar4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox19, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.Display, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EventLog2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

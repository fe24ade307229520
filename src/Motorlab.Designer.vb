<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Class Motorlab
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
        Me.PortOpen = New System.Windows.Forms.Label()
        Me.Connect = New System.Windows.Forms.Button()
        Me.Power = New System.Windows.Forms.Button()
        Me.logview = New System.Windows.Forms.RichTextBox()
        Me.Lognone = New System.Windows.Forms.CheckBox()
        Me.ManuelCommand = New System.Windows.Forms.TextBox()
        Me.ManuelSend = New System.Windows.Forms.Button()
        Me.wheelbox = New System.Windows.Forms.PictureBox()
        Me.Configdisplay = New System.Windows.Forms.Label()
        Me.MotorID = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.setzero = New System.Windows.Forms.Button()
        Me.selmot = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Vs_TrackBar = New System.Windows.Forms.TrackBar()
        Me.VSdisplay = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ccwpctquick = New System.Windows.Forms.TextBox()
        Me.cwpctquick = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.sdquick = New System.Windows.Forms.TextBox()
        Me.suquick = New System.Windows.Forms.TextBox()
        Me.vdquick = New System.Windows.Forms.TextBox()
        Me.vuquick = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PowerBar = New System.Windows.Forms.ProgressBar()
        Me.speedbar = New System.Windows.Forms.ProgressBar()
        Me.mAbar = New System.Windows.Forms.ProgressBar()
        Me.powerinitxt = New System.Windows.Forms.Label()
        Me.Powproglabel = New System.Windows.Forms.Label()
        Me.speedlabel = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.tunerpmbox = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Poweronbar = New System.Windows.Forms.ProgressBar()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.spindel = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.endstopcal = New System.Windows.Forms.Button()
        Me.maxstrokebox = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Currentwarning = New System.Windows.Forms.Label()
        Me.Powerwarning = New System.Windows.Forms.Label()
        Me.version = New System.Windows.Forms.Label()
        Me.Motorlog = New System.Windows.Forms.CheckBox()
        Me.Sensorcalbox = New System.Windows.Forms.GroupBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.number_tp = New System.Windows.Forms.TextBox()
        Me.number_mp = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Senscurrent = New System.Windows.Forms.TextBox()
        Me.Senscal = New System.Windows.Forms.Button()
        Me.cver = New System.Windows.Forms.Label()
        Me.pontext = New System.Windows.Forms.Label()
        Me.mAlabel = New System.Windows.Forms.Label()
        Me.showmicropulse = New System.Windows.Forms.Button()
        CType(Me.wheelbox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Vs_TrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.spindel.SuspendLayout()
        Me.Sensorcalbox.SuspendLayout()
        Me.SuspendLayout()
        '
        'PortOpen
        '
        Me.PortOpen.AutoSize = True
        Me.PortOpen.Location = New System.Drawing.Point(109, 34)
        Me.PortOpen.Name = "PortOpen"
        Me.PortOpen.Size = New System.Drawing.Size(113, 13)
        Me.PortOpen.TabIndex = 2
        Me.PortOpen.Text = "Device not connected"
        '
        'Connect
        '
        Me.Connect.Location = New System.Drawing.Point(32, 25)
        Me.Connect.Name = "Connect"
        Me.Connect.Size = New System.Drawing.Size(64, 31)
        Me.Connect.TabIndex = 0
        Me.Connect.Text = "Connect"
        Me.Connect.UseVisualStyleBackColor = True
        '
        'Power
        '
        Me.Power.Location = New System.Drawing.Point(32, 62)
        Me.Power.Name = "Power"
        Me.Power.Size = New System.Drawing.Size(64, 31)
        Me.Power.TabIndex = 1
        Me.Power.Text = "Power"
        Me.Power.UseVisualStyleBackColor = True
        '
        'logview
        '
        Me.logview.Location = New System.Drawing.Point(32, 202)
        Me.logview.Name = "logview"
        Me.logview.Size = New System.Drawing.Size(486, 252)
        Me.logview.TabIndex = 6
        Me.logview.Text = ""
        '
        'Lognone
        '
        Me.Lognone.AutoSize = True
        Me.Lognone.Location = New System.Drawing.Point(419, 183)
        Me.Lognone.Name = "Lognone"
        Me.Lognone.Size = New System.Drawing.Size(61, 17)
        Me.Lognone.TabIndex = 6
        Me.Lognone.Text = "No Log"
        Me.Lognone.UseVisualStyleBackColor = True
        '
        'ManuelCommand
        '
        Me.ManuelCommand.Location = New System.Drawing.Point(32, 167)
        Me.ManuelCommand.Name = "ManuelCommand"
        Me.ManuelCommand.Size = New System.Drawing.Size(293, 20)
        Me.ManuelCommand.TabIndex = 4
        '
        'ManuelSend
        '
        Me.ManuelSend.Location = New System.Drawing.Point(340, 166)
        Me.ManuelSend.Name = "ManuelSend"
        Me.ManuelSend.Size = New System.Drawing.Size(47, 21)
        Me.ManuelSend.TabIndex = 8
        Me.ManuelSend.Text = "Send"
        Me.ManuelSend.UseVisualStyleBackColor = True
        '
        'wheelbox
        '
        Me.wheelbox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.wheelbox.Location = New System.Drawing.Point(568, 202)
        Me.wheelbox.Name = "wheelbox"
        Me.wheelbox.Size = New System.Drawing.Size(442, 252)
        Me.wheelbox.TabIndex = 20
        Me.wheelbox.TabStop = False
        '
        'Configdisplay
        '
        Me.Configdisplay.AutoSize = True
        Me.Configdisplay.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Configdisplay.Location = New System.Drawing.Point(565, 183)
        Me.Configdisplay.Name = "Configdisplay"
        Me.Configdisplay.Size = New System.Drawing.Size(46, 16)
        Me.Configdisplay.TabIndex = 24
        Me.Configdisplay.Text = "Config"
        '
        'MotorID
        '
        Me.MotorID.AutoSize = True
        Me.MotorID.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MotorID.Location = New System.Drawing.Point(746, 457)
        Me.MotorID.Name = "MotorID"
        Me.MotorID.Size = New System.Drawing.Size(99, 20)
        Me.MotorID.TabIndex = 27
        Me.MotorID.Text = "Motorname"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(29, 142)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(214, 13)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Manual Command         (Press Esc to break)"
        '
        'setzero
        '
        Me.setzero.Location = New System.Drawing.Point(957, 161)
        Me.setzero.Name = "setzero"
        Me.setzero.Size = New System.Drawing.Size(53, 26)
        Me.setzero.TabIndex = 29
        Me.setzero.Text = "Zero"
        Me.setzero.UseVisualStyleBackColor = True
        '
        'selmot
        '
        Me.selmot.FormattingEnabled = True
        Me.selmot.Items.AddRange(New Object() {"1:", "2:", "3:", "4:"})
        Me.selmot.Location = New System.Drawing.Point(568, 142)
        Me.selmot.Name = "selmot"
        Me.selmot.Size = New System.Drawing.Size(99, 21)
        Me.selmot.TabIndex = 5
        Me.selmot.Text = "Select Motor"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(565, 126)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 13)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Select Motor"
        '
        'Vs_TrackBar
        '
        Me.Vs_TrackBar.LargeChange = 100
        Me.Vs_TrackBar.Location = New System.Drawing.Point(1034, 229)
        Me.Vs_TrackBar.Maximum = 5000
        Me.Vs_TrackBar.Name = "Vs_TrackBar"
        Me.Vs_TrackBar.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.Vs_TrackBar.Size = New System.Drawing.Size(45, 225)
        Me.Vs_TrackBar.SmallChange = 50
        Me.Vs_TrackBar.TabIndex = 9
        Me.Vs_TrackBar.TickFrequency = 1000
        '
        'VSdisplay
        '
        Me.VSdisplay.AutoSize = True
        Me.VSdisplay.Location = New System.Drawing.Point(1031, 213)
        Me.VSdisplay.Name = "VSdisplay"
        Me.VSdisplay.Size = New System.Drawing.Size(21, 13)
        Me.VSdisplay.TabIndex = 33
        Me.VSdisplay.Text = "VS"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GroupBox1.Controls.Add(Me.ccwpctquick)
        Me.GroupBox1.Controls.Add(Me.cwpctquick)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.sdquick)
        Me.GroupBox1.Controls.Add(Me.suquick)
        Me.GroupBox1.Controls.Add(Me.vdquick)
        Me.GroupBox1.Controls.Add(Me.vuquick)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(461, 512)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(549, 136)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Movement Trim Control"
        '
        'ccwpctquick
        '
        Me.ccwpctquick.Location = New System.Drawing.Point(463, 84)
        Me.ccwpctquick.Name = "ccwpctquick"
        Me.ccwpctquick.Size = New System.Drawing.Size(46, 20)
        Me.ccwpctquick.TabIndex = 5
        '
        'cwpctquick
        '
        Me.cwpctquick.Location = New System.Drawing.Point(463, 47)
        Me.cwpctquick.Name = "cwpctquick"
        Me.cwpctquick.Size = New System.Drawing.Size(46, 20)
        Me.cwpctquick.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(422, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(25, 13)
        Me.Label8.TabIndex = 52
        Me.Label8.Text = "CW"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(422, 87)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 13)
        Me.Label6.TabIndex = 51
        Me.Label6.Text = "CCW"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(422, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 13)
        Me.Label4.TabIndex = 50
        Me.Label4.Text = "Voltage scaling (%)"
        '
        'sdquick
        '
        Me.sdquick.Location = New System.Drawing.Point(337, 84)
        Me.sdquick.Name = "sdquick"
        Me.sdquick.Size = New System.Drawing.Size(59, 20)
        Me.sdquick.TabIndex = 3
        '
        'suquick
        '
        Me.suquick.Location = New System.Drawing.Point(132, 84)
        Me.suquick.Name = "suquick"
        Me.suquick.Size = New System.Drawing.Size(59, 20)
        Me.suquick.TabIndex = 1
        '
        'vdquick
        '
        Me.vdquick.Location = New System.Drawing.Point(337, 47)
        Me.vdquick.Name = "vdquick"
        Me.vdquick.Size = New System.Drawing.Size(59, 20)
        Me.vdquick.TabIndex = 2
        '
        'vuquick
        '
        Me.vuquick.Location = New System.Drawing.Point(132, 47)
        Me.vuquick.Name = "vuquick"
        Me.vuquick.Size = New System.Drawing.Size(59, 20)
        Me.vuquick.TabIndex = 0
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(210, 87)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(121, 13)
        Me.Label10.TabIndex = 47
        Me.Label10.Text = "SD Steps to ramp Down"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(210, 50)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(121, 13)
        Me.Label11.TabIndex = 46
        Me.Label11.Text = "VD Step Down mV/step"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(21, 87)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(105, 13)
        Me.Label7.TabIndex = 40
        Me.Label7.Text = "SU Steps to ramp up"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(105, 13)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "VU Step up mV/step"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(1031, 464)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(21, 13)
        Me.Label5.TabIndex = 36
        Me.Label5.Text = "VS"
        '
        'PowerBar
        '
        Me.PowerBar.Location = New System.Drawing.Point(718, 50)
        Me.PowerBar.Name = "PowerBar"
        Me.PowerBar.Size = New System.Drawing.Size(180, 10)
        Me.PowerBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PowerBar.TabIndex = 37
        '
        'speedbar
        '
        Me.speedbar.Location = New System.Drawing.Point(718, 75)
        Me.speedbar.Name = "speedbar"
        Me.speedbar.Size = New System.Drawing.Size(180, 10)
        Me.speedbar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.speedbar.TabIndex = 38
        '
        'mAbar
        '
        Me.mAbar.Location = New System.Drawing.Point(718, 100)
        Me.mAbar.Name = "mAbar"
        Me.mAbar.Size = New System.Drawing.Size(180, 10)
        Me.mAbar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.mAbar.TabIndex = 39
        Me.mAbar.Visible = False
        '
        'powerinitxt
        '
        Me.powerinitxt.AutoSize = True
        Me.powerinitxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.powerinitxt.Location = New System.Drawing.Point(109, 71)
        Me.powerinitxt.Name = "powerinitxt"
        Me.powerinitxt.Size = New System.Drawing.Size(169, 16)
        Me.powerinitxt.TabIndex = 40
        Me.powerinitxt.Text = "Initialize...  Please Wait"
        Me.powerinitxt.Visible = False
        '
        'Powproglabel
        '
        Me.Powproglabel.AutoSize = True
        Me.Powproglabel.Location = New System.Drawing.Point(904, 49)
        Me.Powproglabel.Name = "Powproglabel"
        Me.Powproglabel.Size = New System.Drawing.Size(27, 13)
        Me.Powproglabel.TabIndex = 41
        Me.Powproglabel.Text = "0 W"
        '
        'speedlabel
        '
        Me.speedlabel.AutoSize = True
        Me.speedlabel.Location = New System.Drawing.Point(904, 75)
        Me.speedlabel.Name = "speedlabel"
        Me.speedlabel.Size = New System.Drawing.Size(40, 13)
        Me.speedlabel.TabIndex = 42
        Me.speedlabel.Text = "0 RPM"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.tunerpmbox)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Location = New System.Drawing.Point(32, 512)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(211, 136)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Tuning"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(157, 50)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(31, 13)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "RPM"
        '
        'tunerpmbox
        '
        Me.tunerpmbox.Location = New System.Drawing.Point(105, 47)
        Me.tunerpmbox.Name = "tunerpmbox"
        Me.tunerpmbox.Size = New System.Drawing.Size(46, 20)
        Me.tunerpmbox.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 50)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(93, 13)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Set VS for approx."
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button3)
        Me.GroupBox3.Controls.Add(Me.Button2)
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Location = New System.Drawing.Point(1101, 69)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(181, 271)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Preset Movements"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(19, 93)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(140, 24)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "Alternate 2 Motors"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(19, 64)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(140, 24)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Two Motors"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(19, 34)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(140, 24)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "1 turn and back"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Poweronbar
        '
        Me.Poweronbar.Location = New System.Drawing.Point(32, 103)
        Me.Poweronbar.Name = "Poweronbar"
        Me.Poweronbar.Size = New System.Drawing.Size(134, 10)
        Me.Poweronbar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.Poweronbar.TabIndex = 45
        Me.Poweronbar.Visible = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(381, 9)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(420, 24)
        Me.Label13.TabIndex = 46
        Me.Label13.Text = "BRIBEZA High Resolution Twin Motor Kit"
        '
        'spindel
        '
        Me.spindel.Controls.Add(Me.Label18)
        Me.spindel.Controls.Add(Me.Label17)
        Me.spindel.Controls.Add(Me.Label16)
        Me.spindel.Controls.Add(Me.Label15)
        Me.spindel.Controls.Add(Me.endstopcal)
        Me.spindel.Controls.Add(Me.maxstrokebox)
        Me.spindel.Controls.Add(Me.Label14)
        Me.spindel.Location = New System.Drawing.Point(1101, 387)
        Me.spindel.Name = "spindel"
        Me.spindel.Size = New System.Drawing.Size(181, 261)
        Me.spindel.TabIndex = 47
        Me.spindel.TabStop = False
        Me.spindel.Text = "Spindel Functions"
        Me.spindel.Visible = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(16, 216)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(155, 13)
        Me.Label18.TabIndex = 7
        Me.Label18.Text = "Leave motor 10 steps from stop"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(31, 147)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(111, 13)
        Me.Label17.TabIndex = 6
        Me.Label17.Text = "and set to Max Stroke"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(31, 134)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(113, 13)
        Me.Label16.TabIndex = 4
        Me.Label16.Text = "at Max Stroke Position"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(31, 121)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(74, 13)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Find End Stop"
        '
        'endstopcal
        '
        Me.endstopcal.Location = New System.Drawing.Point(34, 171)
        Me.endstopcal.Name = "endstopcal"
        Me.endstopcal.Size = New System.Drawing.Size(71, 26)
        Me.endstopcal.TabIndex = 2
        Me.endstopcal.Text = "Go"
        Me.endstopcal.UseVisualStyleBackColor = True
        '
        'maxstrokebox
        '
        Me.maxstrokebox.Location = New System.Drawing.Point(34, 76)
        Me.maxstrokebox.Name = "maxstrokebox"
        Me.maxstrokebox.Size = New System.Drawing.Size(81, 20)
        Me.maxstrokebox.TabIndex = 1
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(31, 50)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(90, 13)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Max Stroke (step)"
        '
        'Currentwarning
        '
        Me.Currentwarning.AutoSize = True
        Me.Currentwarning.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Currentwarning.ForeColor = System.Drawing.Color.Red
        Me.Currentwarning.Location = New System.Drawing.Point(715, 113)
        Me.Currentwarning.Name = "Currentwarning"
        Me.Currentwarning.Size = New System.Drawing.Size(110, 20)
        Me.Currentwarning.TabIndex = 48
        Me.Currentwarning.Text = "Current Warning"
        Me.Currentwarning.Visible = False
        '
        'Powerwarning
        '
        Me.Powerwarning.AutoSize = True
        Me.Powerwarning.Font = New System.Drawing.Font("Arial Narrow", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Powerwarning.ForeColor = System.Drawing.Color.Red
        Me.Powerwarning.Location = New System.Drawing.Point(715, 133)
        Me.Powerwarning.Name = "Powerwarning"
        Me.Powerwarning.Size = New System.Drawing.Size(102, 20)
        Me.Powerwarning.TabIndex = 49
        Me.Powerwarning.Text = "Power Warning"
        Me.Powerwarning.Visible = False
        '
        'version
        '
        Me.version.AutoSize = True
        Me.version.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.version.Location = New System.Drawing.Point(1117, 17)
        Me.version.Name = "version"
        Me.version.Size = New System.Drawing.Size(83, 13)
        Me.version.TabIndex = 50
        Me.version.Text = "Program version"
        '
        'Motorlog
        '
        Me.Motorlog.AutoSize = True
        Me.Motorlog.Location = New System.Drawing.Point(419, 166)
        Me.Motorlog.Name = "Motorlog"
        Me.Motorlog.Size = New System.Drawing.Size(74, 17)
        Me.Motorlog.TabIndex = 51
        Me.Motorlog.Text = "Motor Log"
        Me.Motorlog.UseVisualStyleBackColor = True
        '
        'Sensorcalbox
        '
        Me.Sensorcalbox.Controls.Add(Me.Label21)
        Me.Sensorcalbox.Controls.Add(Me.Label20)
        Me.Sensorcalbox.Controls.Add(Me.number_tp)
        Me.Sensorcalbox.Controls.Add(Me.number_mp)
        Me.Sensorcalbox.Controls.Add(Me.Label19)
        Me.Sensorcalbox.Controls.Add(Me.Senscurrent)
        Me.Sensorcalbox.Controls.Add(Me.Senscal)
        Me.Sensorcalbox.Location = New System.Drawing.Point(284, 508)
        Me.Sensorcalbox.Name = "Sensorcalbox"
        Me.Sensorcalbox.Size = New System.Drawing.Size(147, 140)
        Me.Sensorcalbox.TabIndex = 52
        Me.Sensorcalbox.TabStop = False
        Me.Sensorcalbox.Text = "Analog Sensor Calibration"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(87, 65)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(39, 13)
        Me.Label21.TabIndex = 6
        Me.Label21.Text = "# tests"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(6, 65)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(52, 13)
        Me.Label20.TabIndex = 5
        Me.Label20.Text = "Step Size"
        '
        'number_tp
        '
        Me.number_tp.Location = New System.Drawing.Point(80, 82)
        Me.number_tp.Name = "number_tp"
        Me.number_tp.Size = New System.Drawing.Size(44, 20)
        Me.number_tp.TabIndex = 4
        '
        'number_mp
        '
        Me.number_mp.Location = New System.Drawing.Point(9, 82)
        Me.number_mp.Name = "number_mp"
        Me.number_mp.Size = New System.Drawing.Size(44, 20)
        Me.number_mp.TabIndex = 3
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(6, 21)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(109, 13)
        Me.Label19.TabIndex = 2
        Me.Label19.Text = "LED Voltage (0 - 255)"
        '
        'Senscurrent
        '
        Me.Senscurrent.Location = New System.Drawing.Point(9, 38)
        Me.Senscurrent.Name = "Senscurrent"
        Me.Senscurrent.Size = New System.Drawing.Size(58, 20)
        Me.Senscurrent.TabIndex = 1
        '
        'Senscal
        '
        Me.Senscal.Location = New System.Drawing.Point(9, 108)
        Me.Senscal.Name = "Senscal"
        Me.Senscal.Size = New System.Drawing.Size(117, 26)
        Me.Senscal.TabIndex = 0
        Me.Senscal.Text = "Run Test"
        Me.Senscal.UseVisualStyleBackColor = True
        '
        'cver
        '
        Me.cver.AutoSize = True
        Me.cver.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cver.Location = New System.Drawing.Point(1117, 34)
        Me.cver.Name = "cver"
        Me.cver.Size = New System.Drawing.Size(87, 13)
        Me.cver.TabIndex = 53
        Me.cver.Text = "controller version"
        Me.cver.Visible = False
        '
        'pontext
        '
        Me.pontext.AutoSize = True
        Me.pontext.Location = New System.Drawing.Point(172, 103)
        Me.pontext.Name = "pontext"
        Me.pontext.Size = New System.Drawing.Size(42, 13)
        Me.pontext.TabIndex = 54
        Me.pontext.Text = "pontext"
        Me.pontext.Visible = False
        '
        'mAlabel
        '
        Me.mAlabel.AutoSize = True
        Me.mAlabel.Location = New System.Drawing.Point(904, 97)
        Me.mAlabel.Name = "mAlabel"
        Me.mAlabel.Size = New System.Drawing.Size(31, 13)
        Me.mAlabel.TabIndex = 55
        Me.mAlabel.Text = "0 mA"
        Me.mAlabel.Visible = False
        '
        'showmicropulse
        '
        Me.showmicropulse.Location = New System.Drawing.Point(1101, 660)
        Me.showmicropulse.Name = "showmicropulse"
        Me.showmicropulse.Size = New System.Drawing.Size(140, 24)
        Me.showmicropulse.TabIndex = 56
        Me.showmicropulse.Text = "Micropulse"
        Me.showmicropulse.UseVisualStyleBackColor = True
        '
        'Motorlab
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1276, 742)
        Me.Controls.Add(Me.showmicropulse)
        Me.Controls.Add(Me.mAlabel)
        Me.Controls.Add(Me.pontext)
        Me.Controls.Add(Me.cver)
        Me.Controls.Add(Me.Sensorcalbox)
        Me.Controls.Add(Me.Motorlog)
        Me.Controls.Add(Me.version)
        Me.Controls.Add(Me.Powerwarning)
        Me.Controls.Add(Me.Currentwarning)
        Me.Controls.Add(Me.spindel)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Poweronbar)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.speedlabel)
        Me.Controls.Add(Me.Powproglabel)
        Me.Controls.Add(Me.powerinitxt)
        Me.Controls.Add(Me.mAbar)
        Me.Controls.Add(Me.speedbar)
        Me.Controls.Add(Me.PowerBar)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.selmot)
        Me.Controls.Add(Me.setzero)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MotorID)
        Me.Controls.Add(Me.Configdisplay)
        Me.Controls.Add(Me.wheelbox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ManuelSend)
        Me.Controls.Add(Me.VSdisplay)
        Me.Controls.Add(Me.ManuelCommand)
        Me.Controls.Add(Me.Lognone)
        Me.Controls.Add(Me.Vs_TrackBar)
        Me.Controls.Add(Me.logview)
        Me.Controls.Add(Me.Power)
        Me.Controls.Add(Me.Connect)
        Me.Controls.Add(Me.PortOpen)
        Me.Name = "Motorlab"
        Me.Text = "Motorlab"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.wheelbox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Vs_TrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.spindel.ResumeLayout(False)
        Me.spindel.PerformLayout()
        Me.Sensorcalbox.ResumeLayout(False)
        Me.Sensorcalbox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PortOpen As System.Windows.Forms.Label
    Friend WithEvents Connect As System.Windows.Forms.Button
    Friend WithEvents Power As System.Windows.Forms.Button
    Friend WithEvents logview As System.Windows.Forms.RichTextBox
    Friend WithEvents Lognone As System.Windows.Forms.CheckBox
    Friend WithEvents ManuelCommand As System.Windows.Forms.TextBox
    Friend WithEvents ManuelSend As System.Windows.Forms.Button
    Friend WithEvents wheelbox As System.Windows.Forms.PictureBox
    Friend WithEvents Configdisplay As System.Windows.Forms.Label
    Friend WithEvents MotorID As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents setzero As System.Windows.Forms.Button
    Friend WithEvents selmot As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Vs_TrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents VSdisplay As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents sdquick As System.Windows.Forms.TextBox
    Friend WithEvents suquick As System.Windows.Forms.TextBox
    Friend WithEvents vdquick As System.Windows.Forms.TextBox
    Friend WithEvents vuquick As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents PowerBar As System.Windows.Forms.ProgressBar
    Friend WithEvents speedbar As System.Windows.Forms.ProgressBar
    Friend WithEvents mAbar As System.Windows.Forms.ProgressBar
    Friend WithEvents powerinitxt As System.Windows.Forms.Label
    Friend WithEvents Powproglabel As System.Windows.Forms.Label
    Friend WithEvents speedlabel As System.Windows.Forms.Label
    Friend WithEvents ccwpctquick As System.Windows.Forms.TextBox
    Friend WithEvents cwpctquick As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents tunerpmbox As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Poweronbar As System.Windows.Forms.ProgressBar
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents spindel As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents endstopcal As System.Windows.Forms.Button
    Friend WithEvents maxstrokebox As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Currentwarning As System.Windows.Forms.Label
    Friend WithEvents Powerwarning As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents version As System.Windows.Forms.Label
    Friend WithEvents Motorlog As System.Windows.Forms.CheckBox
    Friend WithEvents Sensorcalbox As System.Windows.Forms.GroupBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Senscurrent As System.Windows.Forms.TextBox
    Friend WithEvents Senscal As System.Windows.Forms.Button
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents number_tp As System.Windows.Forms.TextBox
    Friend WithEvents number_mp As System.Windows.Forms.TextBox
    Friend WithEvents cver As System.Windows.Forms.Label
    Friend WithEvents pontext As System.Windows.Forms.Label
    Friend WithEvents mAlabel As System.Windows.Forms.Label
    Friend WithEvents showmicropulse As System.Windows.Forms.Button

End Class

''' <summary>
''' Calibrates and displays the micropulse behaviour of a stepper driver reached through the
''' Motorlab form's command link. Activation and upulsecal check connection and power. upulsecal
''' then moves the motor with UN and UP commands, reads each reply count from Motorlab.AntMicropulse
''' into d2, dm and d3, and derives Micropulsesprfullstep and play from them. tegnmicropulse draws a
''' step diagram labelled with those counts, and Drawdot shows the sensor state. Slider, text-box
''' and preset handlers write driver memory with WD&lt;value&gt;@&lt;address&gt; commands and then
''' recalibrate. runmmcommand sends a typed or button-made command and sets micstate, which picks
''' the red markers in the diagram.
''' </summary>
Public Class Micropulse
    Public xpuls As Single
    ''' <summary>
    ''' Picks the red markers in tegnmicropulse: 2 and 6 come from UN commands and 3 and 5 from UP
    ''' commands, all set in runmmcommand. upulsecal and stopjoy reset it to 0, which draws no
    ''' marker.
    ''' </summary>
    Public micstate As Integer
    ''' <summary>
    ''' Set on activation to the motor position read from Motorlab.
    ''' </summary>
    Public curupstep As Integer
    Public curupos As Integer
    ''' <summary>
    ''' Copy of Motorsetup.senstype, taken on each activation after the last active motor's
    ''' configuration is loaded.
    ''' </summary>
    Public savesenstype As Integer
    ''' <summary>
    ''' Set by upulsecal to d3 - 2*d2 and clamped to 1..32000.
    ''' </summary>
    Public Micropulsesprfullstep As Integer
    ''' <summary>
    ''' Half of d2, stored as an Integer, so the Double quotient is rounded to even: d2 = 301 gives
    ''' 150, d2 = 303 gives 152.
    ''' </summary>
    Public play As Integer
    ''' <summary>
    ''' 0 until upulsecal finishes without an early exit; tegnmicropulse calibrates first while it
    ''' is 0.
    ''' </summary>
    Public iscalibrated As Integer
    ''' <summary>
    ''' The reply counts from calibration, shown as labels by tegnmicropulse after rounding to two
    ''' significant digits.
    ''' </summary>
    Public d2 As Integer
    Public d3 As Integer
    Public dm As Integer
    Public mouseactive As Integer = 0
    Public mousestart As Integer
    Public upstart As Integer
    Public upgemstart As Integer
    ''' <summary>
    ''' Set by runmmcommand from the command text: 0 after a "Q-", 1 after a "Q" without "Q-", and
    ''' unchanged otherwise.
    ''' </summary>
    Public quietmode As Integer
    ''' <summary>
    ''' While it is 1, a KeyDown on mmcommand runs the command even without Enter; the four
    ''' direction buttons set it around their call.
    ''' </summary>
    Public runmmcom As Integer
    ''' <summary>
    ''' Set to 1 by joymove when its loop starts.
    ''' </summary>
    Public joymousemove As Integer
    ''' <summary>
    ''' Rebuilds the 50x40 sensor picture. When Motorlab.qstep is 0 it draws one dot, black for
    ''' state 0 and red for any other state. Otherwise it draws dots labelled A (upper) and B
    ''' (lower), where state 1 lights B, 2 lights A and 3 lights both. A state outside 0..3 leaves
    ''' only the labels.
    ''' </summary>
    Private Sub Drawdot(ByVal state As Object)
        ' The old picture is kept so it can be disposed only after the new one has replaced it on
        ' the control.
        Dim oldpic As Image = sensordot.Image
        Dim sensorpic1 As New Bitmap(50, 40)
        Dim g As Graphics = Graphics.FromImage(sensorpic1)
        Dim Letters As Font = New Font("Microsoft Sans Serif", 8)
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
        If Motorlab.qstep = 0 Then
            If state = 0 Then
                g.FillEllipse(Brushes.Black, 25, 15, 10, 10)
            Else
                g.FillEllipse(Brushes.Red, 25, 15, 10, 10)
            End If
        Else
            g.DrawString("A", Letters, Brushes.Black, 10, 4)
            g.DrawString("B", Letters, Brushes.Black, 10, 14)

            sensordot.Image = sensorpic1
            sensordot.Update()
            Select Case state
                Case 0
                    g.FillEllipse(Brushes.Black, 25, 5, 10, 10)
                    g.FillEllipse(Brushes.Black, 25, 15, 10, 10)
                Case 1
                    g.FillEllipse(Brushes.Black, 25, 5, 10, 10)
                    g.FillEllipse(Brushes.Red, 25, 15, 10, 10)
                Case 2
                    g.FillEllipse(Brushes.Red, 25, 5, 10, 10)
                    g.FillEllipse(Brushes.Black, 25, 15, 10, 10)
                Case 3
                    g.FillEllipse(Brushes.Red, 25, 5, 10, 10)
                    g.FillEllipse(Brushes.Red, 25, 15, 10, 10)
            End Select
        End If
        g.Dispose()
        Letters.Dispose()
        sensordot.Image = sensorpic1
        sensordot.Update()
        If oldpic IsNot Nothing Then oldpic.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a fixed step diagram on Micropulsegraphic: a black trace that rises at two edges and
    ''' falls at one, blue dimension lines labelled with d2, dm and d3, and red markers chosen by
    ''' micstate. Only the counts and micstate change the picture between calls.
    ''' </summary>
    Private Sub tegnmicropulse(ByVal uprstep As Integer, ByVal upulse As Integer, ByVal count As Integer)
        ' upulsecal sets iscalibrated before it calls back here, so this does not recurse. If
        ' calibration exits early, the flag stays 0 and drawing goes on with the previous counts.
        If iscalibrated = 0 Then
            upulsecal()
        End If

        Dim uprdrawstep As Single
        Dim tabwidth As Integer
        Dim tabs(15) As Integer
        Dim uprdrawstepf As Single
        Dim grafbredde As Integer = Micropulsegraphic.Size.Width
        Dim grafhojde As Integer = Micropulsegraphic.Size.Height
        Dim basey1 As Integer
        Dim x As Integer
        Dim Bitm As New Bitmap(grafbredde, grafhojde)
        ' Ten vertical grid positions are set: a 5% margin on each side and 9 equal intervals
        ' between them. Example: width 400 gives tabs(1) = 20 and an interval of (400 - 40) / 9 =
        ' 40, so tabs(10) = 380.
        tabs(1) = 0.05 * grafbredde
        For x = 1 To 10
            tabs(x) = tabs(1) + (x - 1) * 0.1111111111111111 * (grafbredde - (2 * tabs(1)))
        Next x
        tabwidth = 0.1111111111111111 * (grafbredde - (2 * tabs(1)))
        Dim base2ystep As Integer
        ' The trace's high level is at 10% of the height and its low level at 50%.
        base2ystep = 0.1 * grafhojde 'Y-Offset for step 1 und 3
        basey1 = 0.5 * grafhojde 'Y-Offset for step 1 und 3

        Dim g As Graphics = Graphics.FromImage(Bitm)
        Dim kurvepenln As New Pen(Color.Blue, 1)
        Dim myPen3 As New Pen(Color.Black, 3)

        Dim Letters2 As Font = New Font("Microsoft Sans Serif", CInt(4 + grafhojde / 40))
        Dim Letters3 As Font = New Font("Microsoft Sans Serif", CInt(4 + grafhojde / 20))
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit


        ' The trace runs low from tabs 1 to 2, rises to high by tabs 3, stays high to tabs 5,
        ' falls to low at tabs 6, stays low to tabs 8, then rises again at tabs 9 and stays high
        ' to tabs 10.
        g.DrawLine(myPen3, tabs(1), basey1, tabs(2), basey1)
        g.DrawLine(myPen3, tabs(2), basey1, tabs(3), base2ystep)
        g.DrawLine(myPen3, tabs(3), base2ystep, tabs(5), base2ystep)
        g.DrawLine(myPen3, tabs(5), base2ystep, tabs(6), basey1)
        g.DrawLine(myPen3, tabs(6), basey1, tabs(8), basey1)
        g.DrawLine(myPen3, tabs(8), basey1, tabs(9), base2ystep)
        g.DrawLine(myPen3, tabs(9), base2ystep, tabs(10), base2ystep)

        ' These are the depths below the low level, as fractions of the height, of the three
        ' dimension lines; each line is drawn a further 2*CInt(4 + height/40), two label heights,
        ' lower.
        Dim ld1 As Single = 0.05
        Dim ld2 As Single = 0.2
        Dim ld3 As Single = 0.35
        ' Vertical witness lines are drawn only at tabs 2, 3, 5, 6, 8 and 9. They start either 6
        ' px above the low level or at 70% of the high level's offset. Each reaches down to the
        ' dimension line of its ld depth, with Case Else covering 3 and 9.
        For x = 2 To 9
            uprdrawstepf = CInt(base2ystep * 0.7)
            If x = 2 Or x = 3 Or x = 5 Or x = 6 Or x = 8 Or x = 9 Then
                Select Case x
                    Case 2
                        uprdrawstep = ld1
                        uprdrawstepf = basey1 - 6
                    Case 5
                        uprdrawstep = ld1
                    Case 6
                        uprdrawstep = ld2
                        uprdrawstepf = basey1 - 6
                    Case 8
                        uprdrawstep = ld1
                        uprdrawstepf = basey1 - 6
                    Case Else
                        uprdrawstep = ld3
                End Select

                g.DrawLine(kurvepenln, tabs(x), uprdrawstepf, tabs(x), CInt(basey1 + 3 + uprdrawstep * grafhojde) + 2 * CInt(4 + grafhojde / 40))

            End If
        Next x
        g.DrawLine(kurvepenln, tabs(2), CInt(basey1 + ld1 * grafhojde) + 2 * CInt(4 + grafhojde / 40), tabs(3), CInt(basey1 + ld1 * grafhojde) + 2 * CInt(4 + grafhojde / 40))
        g.DrawLine(kurvepenln, tabs(5), CInt(basey1 + ld1 * grafhojde) + 2 * CInt(4 + grafhojde / 40), tabs(6), CInt(basey1 + ld1 * grafhojde) + 2 * CInt(4 + grafhojde / 40))
        g.DrawLine(kurvepenln, tabs(8), CInt(basey1 + ld1 * grafhojde) + 2 * CInt(4 + grafhojde / 40), tabs(9), CInt(basey1 + ld1 * grafhojde) + 2 * CInt(4 + grafhojde / 40))

        ' The ld2 line spans tabs 3 to 6 and is labelled dm. The ld3 line spans tabs 3 to 9 and is
        ' labelled d3, which upulsecal has already increased by dm.
        g.DrawLine(kurvepenln, tabs(3), CInt(basey1 + (ld2 * grafhojde)) + 2 * CInt(4 + grafhojde / 40), tabs(6), CInt(basey1 + (ld2 * grafhojde)) + 2 * CInt(4 + grafhojde / 40))
        g.DrawLine(kurvepenln, tabs(3), CInt(basey1 + (ld3 * grafhojde)) + 2 * CInt(4 + grafhojde / 40), tabs(9), CInt(basey1 + (ld3 * grafhojde)) + 2 * CInt(4 + grafhojde / 40))

        ' Labels sit at the ld depth without the extra offset, so they appear above their line.
        ' The two-digit rounding turns d2 = 1234 into 1200.
        g.DrawString(Trim(Str(CInt(roundtotwodigits(d2)))), Letters2, Brushes.Black, CInt(tabs(2) + 0.3 * tabwidth), CInt(basey1 + ld1 * grafhojde))
        g.DrawString(Trim(Str(CInt(roundtotwodigits(d2)))), Letters2, Brushes.Black, CInt(tabs(5) + 0.3 * tabwidth), CInt(basey1 + ld1 * grafhojde))
        g.DrawString(Trim(Str(CInt(roundtotwodigits(d2)))), Letters2, Brushes.Black, CInt(tabs(8) + 0.3 * tabwidth), CInt(basey1 + ld1 * grafhojde))
        g.DrawString(Trim(Str(CInt(roundtotwodigits(dm)))), Letters2, Brushes.Black, tabs(4), CInt(basey1 + (ld2 * grafhojde)))
        g.DrawString(Trim(Str(CInt(roundtotwodigits(d3)))), Letters2, Brushes.Black, tabs(6), CInt(basey1 + (ld3 * grafhojde)))


        ' Markers are drawn 15 px above the trace at the edges named by micstate; 0 or any value
        ' not listed draws none.
        Dim ellipsoffset As Integer = 15
        Select Case micstate
            Case 2 'negative u-pulses, motor turns ccw
                g.FillEllipse(Brushes.Red, tabs(2) - 5, basey1 - ellipsoffset, 10, 10)
                g.FillEllipse(Brushes.Red, tabs(8) - 5, basey1 - ellipsoffset, 10, 10)
            Case 3 'positive u-pulses, motor turns cw
                g.FillEllipse(Brushes.Red, tabs(3) - 5, base2ystep - ellipsoffset, 10, 10)
                g.FillEllipse(Brushes.Red, tabs(9) - 5, base2ystep - ellipsoffset, 10, 10)
            Case 5 'negative u- ew pulse
                g.FillEllipse(Brushes.Red, tabs(5) - 5, base2ystep - ellipsoffset, 10, 10)
            Case 6 'new position at new pulse the motor turns ccw
                g.FillEllipse(Brushes.Red, tabs(6) - 5, basey1 - ellipsoffset, 10, 10)
        End Select

        g.DrawString("CW →", Letters3, Brushes.Black, CInt(tabs(9) + tabwidth * 0.3), CInt(basey1 + grafhojde * 0.05))
        g.DrawString("← CCW", Letters3, Brushes.Black, CInt(tabs(1) - tabwidth * 0.4), CInt(basey1 + grafhojde * 0.05))

        g.Dispose()
        kurvepenln.Dispose()
        myPen3.Dispose()
        Letters2.Dispose()
        Letters3.Dispose()
        ' The control gets the new bitmap before the old one is disposed.
        Dim oldgraphic As Image = Micropulsegraphic.Image
        Micropulsegraphic.Image = Bitm
        If oldgraphic IsNot Nothing Then oldgraphic.Dispose()
        Micropulsegraphic.Update()
    End Sub
    ''' <summary>
    ''' Runs on every activation, so the connect and power prompts and the read-back of the settings
    ''' repeat each time the form regains focus, but not while its own prompts are open, whose
    ''' closing activates the form. Without a device it ends once Motorlab is brought forward.
    ''' </summary>
    Private Sub Micropulse_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim myans As Integer
        Static asking As Boolean
        If asking Then Exit Sub
        Me.Update()
        asking = True
        If Motorlab.Isconnected = 0 Then
            myans = MsgBox("Device not Connected Do you want to connect now?", MsgBoxStyle.YesNo, "No Device")
            If myans = MsgBoxResult.Yes Then
                Motorlab.OpenCommPort()
            End If
        End If

        If Motorlab.PowerIsOn = 0 Then
            myans = MsgBox("Driver has no power. Do you want to set Power On now?", MsgBoxStyle.YesNo, "No Power")
            If myans = MsgBoxResult.Yes Then
                Motorlab.setpoweron()
            End If
        End If
        asking = False
        If Motorlab.Isconnected = 0 Or Motorlab.PowerIsOn = 0 Then
            Motorlab.Show()
            Motorlab.WindowState = FormWindowState.Normal
            Motorlab.Focus()
            Motorlab.WindowState = FormWindowState.Maximized
        End If
        If Motorlab.Isconnected = 0 Then Exit Sub
        ' Runs only with a connection. It sends Q-, then loads the last active motor's
        ' configuration and reads back the driver parameters.
        Motorlab.SendContCom("Q-")

        Motorsetup.getmotorconfig(Motorlab.lastactivemotor)
        savesenstype = Motorsetup.senstype

        micpulsmotorconfig.Text = Motorsetup.motornavn + " - " + Motorlab.Configdisplay.Text
        curupstep = Motorlab.curmotorpos()
        curupos = 0

        ' Driver memory addresses D4, D16 and D6 feed the pulse-length, voltage and interval
        ' sliders. The handlers below write these same addresses, and each assignment raises
        ' ValueChanged, which refreshes the matching text box.
        uplength.Value = Motorlab.Readmem("D", 4)
        Drivervoltage.Value = Motorlab.Readmem("D", 16)
        upinterval.Value = Motorlab.Readmem("D", 6)
        joystickspeedbar.Value = 5
    End Sub

    Private Sub upulsdistance(ByVal mr As Object)

    End Sub
    ''' <summary>
    ''' Measures the motor at its current position with a fixed series of UN and UP commands of
    ''' 15000. After each command it reads the count from AntMicropulse, then returns the motor to
    ''' its starting position. From the counts it derives the labels, the full-step count and play,
    ''' and finally draws the diagram.
    ''' </summary>
    Sub upulsecal()
        Dim myans As Integer
        Dim startpos As Integer
        Dim d1 As Integer
        Dim d1back As Integer
        ' Same connect and power prompts as on activation. The measurement below goes ahead
        ' whatever the answers.
        If Motorlab.Isconnected = 0 Then
            myans = MsgBox("Device not Connected Do you want to connect now?", MsgBoxStyle.YesNo, "No Device")
            If myans = MsgBoxResult.Yes Then
                Motorlab.OpenCommPort()
            End If
        End If
        If Motorlab.PowerIsOn = 0 Then
            myans = MsgBox("Driver has no power. Do you want to set Power On now?", MsgBoxStyle.YesNo, "No Power")
            If myans = MsgBoxResult.Yes Then
                Motorlab.setpoweron()
            End If
        End If
        If Motorlab.Isconnected = 0 Or Motorlab.PowerIsOn = 0 Then
            Motorlab.Show()
            Motorlab.WindowState = FormWindowState.Normal
            Motorlab.Focus()
            Motorlab.WindowState = FormWindowState.Maximized
        End If

        Dim ratio As Single
        Dim motpos As Integer
        ' Clears micstate so the diagram drawn at the end has no markers.
        micstate = 0
        motpos = Motorlab.curmotorpos()
        micpulsmotorconfig.Text = "Calibrating at position" + Str(motpos)
        micpulsmotorconfig.Update()
        calprogbar.Visible = True
        calprogbar.Value = 5
        calprogbar.Update()
        Motorlab.SendContCom("Q-")
        Motorlab.SendContCom("S0")
        startpos = Motorlab.curmotorpos()
        Motorlab.addtoinfo("Micropulse calibrate for position" + Str(startpos), Color.Black)
        Motorlab.addtoinfo("Start: Sensor =" + Str(Motorlab.sensorstate), Color.Black)
        ' A count equal to the requested 15000 is treated as a pulse too small to move the motor.
        ' The method then exits before iscalibrated is set, and the same check follows each
        ' measured command.
        Motorlab.SendContCom("UN-15000")
        ' d1, the count for a negative UN, is used only as the base of the upulse argument passed
        ' at the end.
        d1 = Motorlab.AntMicropulse
        If d1 = 15000 Then
            myans = MsgBox("Micropulse too small. Increase VS or pulse length.", MsgBoxStyle.OkCancel, "-")
            Exit Sub
        End If
        calprogbar.Value = 10
        calprogbar.Update()
        Motorlab.SendContCom("UP+15000")
        d2 = Motorlab.AntMicropulse
        If d2 = 15000 Then
            myans = MsgBox("Micropulse too small. Increase VS or pulse length.", MsgBoxStyle.OkCancel, "-")
            Exit Sub
        End If
        ' The second UN- count, divided by the UP+ count d2, gives the ccw/cw ratio that is shown.
        Motorlab.SendContCom("UN-15000")
        d1back = Motorlab.AntMicropulse
        calprogbar.Value = 20
        calprogbar.Update()
        ratio = d1back / d2
        mratio.Text = "Rccw/cw = " + FormatNumber(ratio, 2)
        ' An UP+ is sent first, and the following UN+ count becomes dm.
        Motorlab.SendContCom("UP+15000")
        Motorlab.SendContCom("UN+15000")
        dm = Motorlab.AntMicropulse
        If dm = 15000 Then
            myans = MsgBox("Micropulse too small. Increase VS or pulse length.", MsgBoxStyle.OkCancel, "-")
            Exit Sub
        End If
        calprogbar.Value = 50
        calprogbar.Update()
        ' The UP+ count is added to dm, so d3 covers both moves; that sum is what labels the ld3
        ' line.
        Motorlab.SendContCom("UP+15000")
        d3 = Motorlab.AntMicropulse
        If d3 = 15000 Then
            myans = MsgBox("Micropulse too small. Increase VS or pulse length.", MsgBoxStyle.OkCancel, "-")
            Exit Sub
        Else
            d3 = d3 + dm
        End If
        calprogbar.Value = 80
        calprogbar.Update()
        ' G with the position read at the start brings the motor back there before the sensor dot
        ' and position are refreshed.
        Motorlab.SendContCom("G" + Trim(Str(motpos)))
        Drawdot(Motorlab.sensorstate)
        calprogbar.Value = 90
        calprogbar.Update()
        poslabel.Text = Motorlab.curmotorpos()
        poslabel.Update()
        ' Example: d2 = 300, dm = 500 and a raw d3 of 700 give d3 = 1200, a full step of 1200 -
        ' 600 = 600 and play = 150.
        Micropulsesprfullstep = d3 - (d2 * 2)
        If Micropulsesprfullstep < 1 Then
            Micropulsesprfullstep = 1
        End If
        If Micropulsesprfullstep > 32000 Then
            Micropulsesprfullstep = 32000
        End If
        play = d2 / 2
        uppstep.Text = d3
        uppstep.Update()
        ' Set before tegnmicropulse is called so that the draw does not start another calibration.
        iscalibrated = 1
        calprogbar.Value = 100
        calprogbar.Update()
        tegnmicropulse(Micropulsesprfullstep, d1 - play, Motorlab.curmotorpos())
        micpulsmotorconfig.Update()
        micpulsmotorconfig.Text = Motorsetup.motornavn + " - " + Motorlab.Configdisplay.Text
        calprogbar.Visible = False
        calprogbar.Update()
    End Sub
    ''' <summary>
    ''' Strips every trailing "0" character: "1200" becomes "12", "100" becomes "1" and "0" becomes
    ''' an empty string. The result has no declared type, so it is an Object.
    ''' </summary>
    Private Function rtrimz(ByVal a As String)
        Do While Strings.Right(a, 1) = "0"
            a = Strings.Left(a, Len(a) - 1)
        Loop
        rtrimz = a

    End Function
    ''' <summary>
    ''' Rounds to two significant digits by finding the power of ten that puts |x| between 10 and
    ''' 100. Example: 1234 goes to pot -2 and 12.34, CInt gives 12, and 10^2 * 12 = 1200. CInt
    ''' rounds to even, so 99.5 becomes 100.
    ''' </summary>
    Private Function roundtotwodigits(ByVal x As Single)
        Dim e As Double
        Dim pot As Integer = 0
        Dim er1 As Integer
        ' Zero would never reach the 10..100 band and the loop would not end, so it returns at
        ' once.
        If x = 0 Then
            roundtotwodigits = 0
            Exit Function
        End If
        Do While er1 = 0
            e = Math.Abs(x * 10 ^ pot)
            If e < 10 Then
                pot = pot + 1
            Else
                If e > 100 Then
                    pot = pot - 1
                Else
                    er1 = 1
                End If
            End If

        Loop
        roundtotwodigits = (10 ^ -pot) * CInt(x * 10 ^ pot)
    End Function

    Private Sub uCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uCal.Click
        upulsecal()
    End Sub

    ''' <summary>
    ''' The driver is written only when the mouse is released, not on ValueChanged, so each drag
    ''' causes a single write and recalibration.
    ''' </summary>
    Private Sub uplength_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles uplength.MouseUp

        Motorlab.SendContCom("WD" + Trim(Str(uplength.Value)) + "@4")
        upulsecal()

    End Sub

    Private Sub uplength_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uplength.ValueChanged
        uplengthshow.Text = Trim(Str(uplength.Value))
        uplengthshow.Update()
    End Sub

    ''' <summary>
    ''' Enter is detected by GetAsyncKeyState, the physical key state, not by e.KeyCode.
    ''' Non-numeric text gives Val 0 and is raised to the slider Minimum of 1; text above the
    ''' Maximum of 1000 is lowered to it.
    ''' </summary>
    Private Sub uplengthshow_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles uplengthshow.KeyDown
        If Motorlab.GetAsyncKeyState(Windows.Forms.Keys.Enter) <> 0 Then
            If Val(uplengthshow.Text) < 1 Then
                uplengthshow.Text = Str(1)
            End If
            If Val(uplengthshow.Text) > 1000 Then
                uplengthshow.Text = Str(1000)
            End If
            ' This assignment raises ValueChanged, which rewrites the text box with the trimmed
            ' value.
            uplength.Value = Val(uplengthshow.Text)
            Motorlab.SendContCom("WD" + Trim(Str(uplength.Value)) + "@4")
            upulsecal()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the pulse length, clamped to 0..5000 and written to address 16; the clamped
    ''' number is written back to the text box before it is sent.
    ''' </summary>
    Private Sub Drivervoltageshow_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Drivervoltageshow.KeyDown
        If Motorlab.GetAsyncKeyState(Windows.Forms.Keys.Enter) <> 0 Then
            Dim d1 As Single
            d1 = Val(Drivervoltageshow.Text)
            If d1 < 0 Then d1 = 0
            If d1 > 5000 Then d1 = 5000
            Drivervoltageshow.Text = Trim(Str(d1))
            Drivervoltage.Value = d1
            Motorlab.SendContCom("WD" + Trim(Str(d1)) + "@16")
            upulsecal()
        End If
    End Sub

    Private Sub Drivervoltage_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Drivervoltage.MouseUp
        Motorlab.SendContCom("WD" + Trim(Str(Drivervoltage.Value)) + "@16")
        upulsecal()

    End Sub

    Private Sub Drivervoltage_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Drivervoltage.ValueChanged
        Drivervoltageshow.Text = Trim(Str(Drivervoltage.Value))
    End Sub

    Private Sub upinterval_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles upinterval.MouseUp
        Motorlab.SendContCom("WD" + Trim(Str(upinterval.Value)) + "@6")
        upulsecal()

    End Sub

    Private Sub upinterval_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles upinterval.ValueChanged
        upintervalshow.Text = Trim(Str(upinterval.Value))
    End Sub

    ''' <summary>
    ''' Enter is read with GetAsyncKeyState here too. The value is written to address 6 and the
    ''' motor is recalibrated.
    ''' </summary>
    Private Sub upintervalshow_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles upintervalshow.KeyDown
        If Motorlab.GetAsyncKeyState(Windows.Forms.Keys.Enter) <> 0 Then
            ' Clamped to the slider range 0..5000, as the voltage is.
            If Val(upintervalshow.Text) < 0 Then upintervalshow.Text = Str(0)
            If Val(upintervalshow.Text) > 5000 Then upintervalshow.Text = Str(5000)
            upinterval.Value = Val(upintervalshow.Text)
            Motorlab.SendContCom("WD" + Trim(Str(upinterval.Value)) + "@6")
            upulsecal()

        End If
    End Sub

    ''' <summary>
    ''' Sends mmcommand through Motorlab's manual-send handler, then reads the text to update
    ''' quietmode, micstate and the count label. It sends U0 and refreshes the sensor dot and
    ''' position after every command.
    ''' </summary>
    Private Sub runmmcommand(ByVal sender As Object, ByVal e As Object)

        Dim playrationstickcw As Integer
        Motorlab.ManuelCommand.Text = mmcommand.Text
        Motorlab.ManuelSend_Click(sender, e)
        ' The value passed to the drawing is play when Motorlab.lastretning is 1, and otherwise
        ' Micropulsesprfullstep - play.
        If Motorlab.lastretning = 1 Then
            playrationstickcw = play
        Else
            playrationstickcw = Micropulsesprfullstep - play
        End If
        If InStr("  " + mmcommand.Text.ToUpper, "Q-") > 0 Then
            quietmode = 0
        End If
        ' Any Q in the text counts, not only a Q command. When neither Q nor Q- appears, quietmode
        ' keeps its earlier value.
        If InStr("  " + mmcommand.Text.ToUpper, "Q") > 0 And InStr("  " + mmcommand.Text.ToUpper, "Q-") = 0 Then
            quietmode = 1
        End If
        ' While quietmode is 1, Q- is sent before the follow-up commands and Q is sent again at
        ' the end.
        If quietmode = 1 Then Motorlab.SendContCom("Q-")
        ' UN- gives 2, any other UN gives 6, UP- gives 5 and any other UP gives 3. When both UN
        ' and UP appear, the UP test runs last and wins; "UP-10000" gives 5.
        If InStr("  " + mmcommand.Text.ToUpper, "UN") > 0 Or InStr("  " + mmcommand.Text.ToUpper, "UP") > 0 Then
            antupuls.Text = Str(Motorlab.AntMicropulse) + " Micropulses in " + mmcommand.Text
            antupuls.Visible = True
            antupuls.Update()
            If InStr("  " + mmcommand.Text.ToUpper, "UN") > 0 Then
                If InStr("  " + mmcommand.Text.ToUpper, "UN-") > 0 Then
                    micstate = 2
                Else
                    micstate = 6
                End If
            End If
            If InStr("  " + mmcommand.Text.ToUpper, "UP") > 0 Then
                If InStr("  " + mmcommand.Text.ToUpper, "UP-") > 0 Then
                    micstate = 5
                Else
                    micstate = 3
                End If
            End If
            ' No redraw happens while Motorlab.nowheeldraw is not 0.
            If Motorlab.nowheeldraw = 0 Then
                tegnmicropulse(Val(uppstep.Text), playrationstickcw, Motorlab.curmotorpos())
            End If
        Else
            ' A command with no UN or UP hides the count and redraws with no markers.
            antupuls.Visible = False
            micstate = 0
            tegnmicropulse(1, 1, 1)
        End If
        Motorlab.SendContCom("U0")
        Drawdot(Motorlab.sensorstate)
        poslabel.Text = Motorlab.curmotorpos()
        poslabel.Update()
        If quietmode = 1 Then Motorlab.SendContCom("Q")
    End Sub
    ''' <summary>
    ''' Keys are read with GetAsyncKeyState: Down and Up walk comstack, Enter runs the command.
    ''' </summary>
    Private Sub mmcommand_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mmcommand.KeyDown
        If Motorlab.GetAsyncKeyState(Windows.Forms.Keys.Down) <> 0 Then
            ' The buffer has two more slots than comstack, so CopyTo fits. stackidx is kept in
            ' 0..Count, and at Count it points past the copied entries, which shows an empty box.
            Dim comstd(Motorlab.comstack.Count + 1) As String
            If Motorlab.stackidx < Motorlab.comstack.Count Then
                Motorlab.stackidx = Motorlab.stackidx + 1
            End If
            Motorlab.ManuelCommand.Text = mmcommand.Text
            Motorlab.comstack.CopyTo(comstd, 0)
            Motorlab.ManuelCommand.Text = comstd(Motorlab.stackidx)
            mmcommand.Text = Motorlab.ManuelCommand.Text
            mmcommand.Update()
        End If
        If Motorlab.GetAsyncKeyState(Windows.Forms.Keys.Up) <> 0 Then
            Dim comstd(Motorlab.comstack.Count + 1) As String
            If Motorlab.stackidx > 0 Then
                Motorlab.stackidx = Motorlab.stackidx - 1
            End If
            Motorlab.ManuelCommand.Text = mmcommand.Text
            Motorlab.comstack.CopyTo(comstd, 0)
            Motorlab.ManuelCommand.Text = comstd(Motorlab.stackidx)
            mmcommand.Text = Motorlab.ManuelCommand.Text
            mmcommand.Update()
        End If
        ' A nonzero key state, or runmmcom = 1, runs the command.
        If Motorlab.GetAsyncKeyState(Windows.Forms.Keys.Enter) Or runmmcom = 1 Then
            runmmcommand(sender, e)
        End If

    End Sub
    ''' <summary>
    ''' Sends one-step U1 or U-1 commands in an endless loop. delay = 50 - |speed - 50|, so stepping
    ''' happens only when the slider is more than 5 from 50. Each step waits 50 - delay ms: a slider
    ''' value of 80 gives delay 20, U1 and 30 ms, and the value 5 set on activation gives U-1 and 45
    ''' ms.
    ''' </summary>
    Private Sub joymove()
        joymousemove = 1
        Do While 1 = 1

            Dim delay As Integer
            Dim stepmotor As String
            delay = (50 - Math.Abs(joystickspeedbar.Value - 50))
            stepmotor = ""
            If (delay < 45) Then
                If joystickspeedbar.Value > 50 Then
                    stepmotor = "U1"
                Else
                    stepmotor = "U-1"
                End If
                Call Write_Data_String(stepmotor + vbCr)
                Sleep(40 - (delay - 10))
            End If

            joystickspeedbar.Update()
        Loop
    End Sub

    ''' <summary>
    ''' Sends one combined command whose D value is (10 - speed)^2; a speed of 5 gives D25.
    ''' </summary>
    Private Sub mpcw_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mpcw.MouseDown
        Motorlab.nowheeldraw = 0
        Call Write_Data_String("Q,U1,X10000,D" + Trim(Str(CInt((10 - joystickspeedbar.Value) ^ 2))) + vbCr)

    End Sub
    ''' <summary>
    ''' Raises DTR, waits 100 ms, clears it and purges both receive and transmit buffers. Only then
    ''' does it send Q- and U0, so bytes still pending from the running move are discarded before
    ''' these replies. It then resets the display and drawing state.
    ''' </summary>
    Private Sub stopjoy()
        Call FT_SetDtr(FT_Handle)
        Sleep(100)
        FT_Status = FT_ClrDtr(FT_Handle)
        FT_Status = FT_Purge(FT_Handle, FT_PURGE_RX + FT_PURGE_TX)
        Motorlab.SendContCom("Q-")
        Motorlab.SendContCom("U0")
        Drawdot(Motorlab.sensorstate)
        Label3.Update()
        poslabel.Text = Motorlab.curmotorpos()
        poslabel.Update()
        antupuls.Visible = False
        micstate = 0
        Motorlab.nowheeldraw = 0
    End Sub
    ''' <summary>
    ''' Leaving the button while it is held stops the motor just as releasing it does.
    ''' </summary>
    Private Sub mpcw_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mpcw.MouseLeave
        stopjoy()
    End Sub

    Private Sub mpcw_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mpcw.MouseUp
        stopjoy()
    End Sub

    ''' <summary>
    ''' Same as the cw button with U-1, but it sets nowheeldraw to 1.
    ''' </summary>
    Private Sub mpccw_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mpccw.MouseDown
        Motorlab.nowheeldraw = 1
        Call Write_Data_String("Q,U-1,X10000,D" + Trim(Str(CInt((10 - joystickspeedbar.Value) ^ 2))) + vbCr)
    End Sub
    Private Sub mpccw_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mpccw.MouseLeave
        stopjoy()
    End Sub
    Private Sub mpccw_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mpccw.MouseUp
        stopjoy()
    End Sub

    ''' <summary>
    ''' Each of the four buttons puts a fixed 10000 command in mmcommand and runs it with runmmcom
    ''' set, so the command stays in the box afterwards.
    ''' </summary>
    Private Sub posccw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles posccw.Click
        Motorlab.SendContCom("Q-")
        mmcommand.Text = "UP-10000"
        runmmcom = 1
        runmmcommand(sender, e)
        runmmcom = 0
    End Sub

    Private Sub negccw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles negccw.Click
        Motorlab.SendContCom("Q-")
        mmcommand.Text = "UN-10000"
        runmmcom = 1
        runmmcommand(sender, e)
        runmmcom = 0
    End Sub

    Private Sub poscw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles poscw.Click
        Motorlab.SendContCom("Q-")
        mmcommand.Text = "UP10000"
        runmmcom = 1
        runmmcommand(sender, e)
        runmmcom = 0
    End Sub

    Private Sub negcw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles negcw.Click
        Motorlab.SendContCom("Q-")
        mmcommand.Text = "UN10000"
        runmmcom = 1
        runmmcommand(sender, e)
        runmmcom = 0
    End Sub

    ''' <summary>
    ''' Writes a preset (pulse length 50, interval 400, voltage 2500), reads the three values back
    ''' so the sliders show what the driver stored, and recalibrates.
    ''' </summary>
    Private Sub prebasic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles prebasic.Click
        Motorlab.SendContCom("WD50@4")
        Motorlab.SendContCom("WD400@6")
        Motorlab.SendContCom("WD2500@16")
        uplength.Value = Motorlab.Readmem("D", 4)
        Drivervoltage.Value = Motorlab.Readmem("D", 16)
        upinterval.Value = Motorlab.Readmem("D", 6)
        upulsecal()
    End Sub

    ''' <summary>
    ''' Preset with pulse length 1, interval 1000 and voltage 2000, read back and recalibrated the
    ''' same way.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Motorlab.SendContCom("WD1@4")
        Motorlab.SendContCom("WD1000@6")
        Motorlab.SendContCom("WD2000@16")
        uplength.Value = Motorlab.Readmem("D", 4)
        Drivervoltage.Value = Motorlab.Readmem("D", 16)
        upinterval.Value = Motorlab.Readmem("D", 6)
        upulsecal()
    End Sub

    ''' <summary>
    ''' Preset with pulse length 200, interval 1 and voltage 2500, read back and recalibrated the
    ''' same way.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Motorlab.SendContCom("WD200@4")
        Motorlab.SendContCom("WD1@6")
        Motorlab.SendContCom("WD2500@16")
        uplength.Value = Motorlab.Readmem("D", 4)
        Drivervoltage.Value = Motorlab.Readmem("D", 16)
        upinterval.Value = Motorlab.Readmem("D", 6)
        upulsecal()
    End Sub

End Class

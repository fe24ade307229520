''' <summary>
''' Micropulse's tasks, opened from Motorlab's button and driving Motorlab as the program does.
''' </summary>
Public Class MicropulseTests
    ''' <summary>
    ''' Opens Micropulse on motor 1 with the Basic preset's pulse length, interval and voltage.
    ''' </summary>
    Private Shared Function Opened(ByVal lab As Motorlab) As Micropulse
        ' Motor leaves the adapter connected and powered, so opening Micropulse below meets
        ' neither the connect nor the power question.
        MotorlabTests.Motor(lab, 1)
        ' Pulse length at address 4, interval at 6 and VS at 16 are the words Micropulse shows on
        ' opening, so every test here starts from the same values whatever an earlier test wrote.
        lab.SendContCom("WD50@4,WD400@6,WD2500@16")
        ' This is the default instance, the same form the button shows, so the tests read the
        ' controls the program itself fills.
        Dim mp = Twindemo.My.MyProject.Forms.Micropulse
        ' Open clicks the button and returns only after Micropulse's Activated handler has run,
        ' which is where the assertions expect the settings to have been read.
        Open(mp, Sub() lab.showmicropulse.PerformClick())
        Return mp
    End Function

    ''' <summary>
    ''' Disconnecting first makes both questions come up. Answered Yes, each is asked once, and the
    ''' form then mirrors the controller: the title joins the motor name with Motorlab's config
    ''' line, and the sliders and VS field hold the words read from addresses 4, 6 and 16.
    ''' </summary>
    <Fact>
    Public Sub OpeningAsksToConnectAndPowerAndReadsTheSettings()
        Run(Sub(lab)
                If lab.Isconnected = 1 Then lab.Connect.PerformClick()
                Dim mp = Twindemo.My.MyProject.Forms.Micropulse
                ' Declined, only the two questions are asked, for each activation, and no reads follow.
                Dim declined = Answering("No", Sub() Open(mp, Sub() lab.showmicropulse.PerformClick()))
                Assert.Equal({"Device not Connected Do you want to connect now?", "Driver has no power. Do you want to set Power On now?"}, declined.Distinct())
                Dim asked = Answering("Yes", Sub() Open(mp, Sub() lab.showmicropulse.PerformClick()))
                ' Unlike the declined run, this list is compared without Distinct, so each
                ' question must come exactly once.
                Assert.Equal({"Device not Connected Do you want to connect now?", "Driver has no power. Do you want to set Power On now?"}, asked)
                Assert.Equal(Twindemo.My.MyProject.Forms.Motorsetup.motornavn & " - " & lab.Configdisplay.Text, mp.micpulsmotorconfig.Text)
                Assert.Equal(CInt(lab.curmotorpos()), mp.curupstep)
                Assert.Equal(CInt(lab.Readmem("D", 4)), mp.uplength.Value)
                Assert.Equal(CStr(lab.Readmem("D", 16)), mp.Drivervoltageshow.Text)
                Assert.Equal(CInt(lab.Readmem("D", 6)), mp.upinterval.Value)
            End Sub)
    End Sub

    ''' <summary>
    ''' Calibration ties its counts together. For instance, dm 100 and AntMicropulse 20 give d3 120,
    ''' which uppstep shows; with d2 10 a full step is 120 - 20 = 100 micropulses and the play is 5.
    ''' Afterwards the progress bar is hidden, a graphic is drawn and the motor stands where it
    ''' began.
    ''' </summary>
    <Fact>
    Public Sub CalibrateCountsTheFullStepAndPlay()
        Run(Sub(lab)
                Dim mp = Opened(lab)
                Dim start = CInt(lab.curmotorpos())
                mp.uCal.PerformClick()
                Assert.Equal(1, mp.iscalibrated)
                Assert.InRange(mp.d2, 1, mp.dm - 1)
                Assert.Equal(mp.dm + lab.AntMicropulse, mp.d3)
                Assert.Equal(CStr(mp.d3), mp.uppstep.Text)
                Assert.Equal(mp.d3 - 2 * mp.d2, mp.Micropulsesprfullstep)
                Assert.Equal(CInt(mp.d2 / 2), mp.play)
                Assert.StartsWith("Rccw/cw = ", mp.mratio.Text)
                Assert.False(mp.calprogbar.Visible)
                Assert.NotNull(mp.Micropulsegraphic.Image)
                Assert.Equal(start, CInt(lab.curmotorpos()))
            End Sub)
    End Sub

    ''' <summary>
    ''' Clearing iscalibrated and clicking Button2 takes the path where no edge is found. The single
    ''' OK box is answered, the count is left at 15000, the pulse length drops to 1, and the
    ''' progress bar stays shown until the Basic preset is chosen.
    ''' </summary>
    <Fact>
    Public Sub CalibrateSaysWhenNoEdgeIsFound()
        Run(Sub(lab)
                Dim mp = Opened(lab)
                mp.iscalibrated = 0
                Dim said = Answering("OK", Sub() mp.Button2.PerformClick())
                Assert.Equal({"Micropulse too small. Increase VS or pulse length."}, said)
                Assert.Equal(15000, lab.AntMicropulse)
                Assert.Equal(0, mp.iscalibrated)
                Assert.True(mp.calprogbar.Visible)
                Assert.Equal(1, mp.uplength.Value)
                mp.prebasic.PerformClick()
                Assert.False(mp.calprogbar.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub SettingsAreWrittenAndRecalibrated()
        Run(Sub(lab)
                Dim mp = Opened(lab)
                ' Button3 writes pulse length 200, interval 1 and VS 2500 both to memory and to
                ' the sliders.
                mp.Button3.PerformClick()
                Assert.Equal({200, 1, 2500}, {CInt(lab.Readmem("D", 4)), CInt(lab.Readmem("D", 6)), CInt(lab.Readmem("D", 16))})
                Assert.Equal({200, 1, 2500}, {mp.uplength.Value, mp.upinterval.Value, mp.Drivervoltage.Value})
                ' Values past a slider's range are written as its end.
                mp.upintervalshow.Text = "6000"
                Press(mp.upintervalshow, XK_Return)
                Assert.Equal(5000, CInt(lab.Readmem("D", 6)))
                mp.uplengthshow.Text = "2000"
                Press(mp.uplengthshow, XK_Return)
                Assert.Equal(1000, CInt(lab.Readmem("D", 4)))
                ' Button3 brings the length back to 200 and recalibrates, giving the reference d3.
                ' A shorter pulse of 60 must then need more micropulses, and a VS of 5000, written
                ' on mouse-up, must need fewer.
                mp.Button3.PerformClick()
                Dim fast = mp.d3
                mp.uplengthshow.Text = "60"
                Press(mp.uplengthshow, XK_Return)
                Assert.Equal(60, CInt(lab.Readmem("D", 4)))
                Assert.True(mp.d3 > fast)
                Dim slow = mp.d3
                mp.Drivervoltage.Value = 5000
                Mouse(mp.Drivervoltage, "OnMouseUp")
                Assert.Equal(5000, CInt(lab.Readmem("D", 16)))
                Assert.True(mp.d3 < slow)
            End Sub)
    End Sub

    <Fact>
    Public Sub MicroPulseCommandShowsCountMarkerAndPosition()
        Run(Sub(lab)
                Dim mp = Opened(lab)
                ' The history is cleared so it holds only the two commands sent here; Down then
                ' recalls the older one and Up the newer.
                lab.comstack.Clear()
                For Each c In {"UN10000", "UP10000"}
                    mp.mmcommand.Text = c
                    Press(mp.mmcommand, XK_Return)
                Next
                ' The count label names a positive count and the last command; micstate 3 and the
                ' position label follow that UP command.
                Assert.Matches("^ [1-9][0-9]* Micropulses in UP10000$", mp.antupuls.Text)
                Assert.Equal(3, mp.micstate)
                Assert.Equal(CStr(lab.curmotorpos()), mp.poslabel.Text)
                Press(mp.mmcommand, XK_Down)
                Assert.Equal("UN10000", mp.mmcommand.Text)
                Press(mp.mmcommand, XK_Up)
                Assert.Equal("UP10000", mp.mmcommand.Text)
            End Sub)
    End Sub

    ''' <summary>
    ''' Holding the mouse on the CW arrow for one second at speed 9 with pulse length 200 must move
    ''' the motor. The position read 300 ms after release must still equal the label's, so no pulses
    ''' run on once the button is up, and micstate falls back to 0.
    ''' </summary>
    <Fact>
    Public Sub JoystickJogsUntilReleased()
        Run(Sub(lab)
                Dim mp = Opened(lab)
                lab.SendContCom("WD200@4")
                mp.joystickspeedbar.Value = 9
                Dim start = CInt(lab.curmotorpos())
                Mouse(mp.mpcw, "OnMouseDown")
                Dim sw = Stopwatch.StartNew()
                Until(Function() sw.ElapsedMilliseconds > 1000)
                Mouse(mp.mpcw, "OnMouseUp")
                Dim released = CInt(mp.poslabel.Text)
                Assert.True(released > start)
                sw.Restart()
                Until(Function() sw.ElapsedMilliseconds > 300)
                Assert.Equal(released, CInt(lab.curmotorpos()))
                Assert.Equal(0, mp.micstate)
            End Sub)
    End Sub

    <Fact>
    Public Sub LocatorArrowsRunTheFourTransitions()
        Run(Sub(lab)
                Dim mp = Opened(lab)
                mp.uCal.PerformClick()
                Dim runs As New List(Of String)
                ' After calibration, each arrow is clicked in turn and its micstate is joined with
                ' the last word of the count label, which is the command it ran.
                For Each b In {mp.posccw, mp.negccw, mp.poscw, mp.negcw}
                    b.PerformClick()
                    runs.Add(mp.micstate & mp.antupuls.Text.Substring(mp.antupuls.Text.LastIndexOf(" ")))
                Next
                Assert.Equal({"5 UP-10000", "2 UN-10000", "3 UP10000", "6 UN10000"}, runs)
            End Sub)
    End Sub

    <Fact>
    Public Sub MicroPulseCommandMarkerAndQuietMode()
        Run(Sub(lab)
                Dim mp = Opened(lab)
                mp.uCal.PerformClick()
                ' UN5,UP5 ends on UP and leaves micstate 3; the plain step S1 then resets it to 0
                ' and hides the count.
                mp.mmcommand.Text = "UN5,UP5"
                Press(mp.mmcommand, XK_Return)
                Assert.Equal(3, mp.micstate)
                mp.mmcommand.Text = "S1"
                Press(mp.mmcommand, XK_Return)
                Assert.Equal(0, mp.micstate)
                Assert.False(mp.antupuls.Visible)
                ' Quiet: the read-backs still run, behind a Q-, and Q is sent again at the end.
                mp.mmcommand.Text = "Q,S2"
                Press(mp.mmcommand, XK_Return)
                Assert.Equal(1, mp.quietmode)
                Assert.Equal(CStr(lab.curmotorpos()), mp.poslabel.Text)
                ' Quiet mode is still on after Q,S2, so a direct S0 gets an empty reply; Q- then
                ' clears it, because every test shares this one program.
                lab.SendContCom("S0")
                Assert.Equal("", lab.motorrespons)
                mp.mmcommand.Text = "Q-"
                Press(mp.mmcommand, XK_Return)
                Assert.Equal(0, mp.quietmode)
            End Sub)
    End Sub
End Class

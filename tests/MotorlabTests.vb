''' <summary>
''' Motorlab's tasks, driven on the program's own forms against the stand-ins in stubs/.
''' </summary>
Public Class MotorlabTests
    ''' <summary>
    ''' Each button only toggles, so the flags are checked first; Powered can therefore be called
    ''' again and still leaves connection and power on.
    ''' </summary>
    Friend Shared Sub Powered(ByVal lab As Motorlab)
        If lab.Isconnected = 0 Then lab.Connect.PerformClick()
        If lab.PowerIsOn = 0 Then lab.Power.PerformClick()
    End Sub

    ''' <summary>
    ''' Selects motor n, then VS, the CW and CCW trims, the current and power limits and the log
    ''' boxes at their defaults.
    ''' </summary>
    Friend Shared Sub Motor(ByVal lab As Motorlab, ByVal n As Integer)
        Powered(lab)
        ' Lognone off and Motorlog on are the log boxes' defaults, which the log filter test also
        ' puts back.
        lab.Lognone.Checked = False
        lab.Motorlog.Checked = True
        lab.SendContCom("M" & n)
        ' Motor blocks start at 48 and lie 24 addresses apart: motor 1 at 48, motor 2 at 72.
        ' Offsets +8 and +9 are the CW and CCW trims and +10 the supply current limit; for motor 1
        ' these are 56, 57 and 58, the addresses the tuning and warning tests change.
        Dim b = 48 + 24 * (n - 1)
        ' VS 3000 at address 16 and power limit 2000 at address 2 complete the defaults. With
        ' these, a one-step move reads 300 mA, 0.90 W and 60 RPM in the manual command test.
        lab.SendContCom("WD3000@16,W100@" & (b + 8) & ",W100@" & (b + 9) & ",WD500@" & (b + 10) & ",WD2000@2")
        ' The trackbar is set as well, so it agrees with the VS just written.
        lab.Vs_TrackBar.Value = 3000
    End Sub

    <Fact>
    Public Sub ConnectOpensAndClosesTheAdapter()
        Run(Sub(lab)
                ' The shared program may still be connected from an earlier test, so it is
                ' disconnected first.
                If lab.Isconnected = 1 Then lab.Connect.PerformClick()
                lab.Connect.PerformClick()
                Assert.Equal("Connected:  -  BRIBEZA Twin Motor Kit - FT232 serial: BZ26080001", lab.PortOpen.Text)
                lab.Connect.PerformClick()
                Assert.Equal("Not connected", lab.PortOpen.Text)
                Assert.Equal("Power OFF", lab.Power.Text)
                ' After disconnecting, the old FT_Handle is closed, so FT_GetQueueStatus on it no
                ' longer returns FT_OK.
                Assert.NotEqual(FT_OK, FT_GetQueueStatus(FT_Handle, FT_RxQ_Bytes))
            End Sub)
    End Sub

    <Fact>
    Public Sub PowerConnectsAsksAndReadsTheSetup()
        Run(Sub(lab)
                If lab.Isconnected = 1 Then lab.Connect.PerformClick()
                ' While another program holds the adapter the connect fails, and power stays off.
                Dim held As Integer
                ' Opening the adapter by its description holds it here, so Power's connect attempt
                ' fails even after Yes; it is closed before the second try.
                Assert.Equal(FT_OK, FT_OpenByDescription("BRIBEZA Twin Motor Kit", FT_OPEN_BY_DESCRIPTION, held))
                Dim refused = Answering("Yes", Sub() lab.Power.PerformClick())
                FT_Close(held)
                Assert.Equal({"Device not connected." & vbCr & "Connect now?"}, refused)
                Assert.Equal(0, lab.PowerIsOn)
                ' Now the connect succeeds. Power turns green and shows the controller version,
                ' the four motor names, VS from 16, sdquick from 21, the selected motor from the
                ' 1-based word at address 1 (hence - 1), and that motor's CCW trim at 57 + 24 ×
                ' index.
                Dim asked = Answering("Yes", Sub() lab.Power.PerformClick())
                Assert.Equal({"Device not connected." & vbCr & "Connect now?"}, asked)
                Assert.Equal(Color.Green, lab.Power.BackColor)
                Assert.Equal("Twin Motor Controller V2.1 - 2026-08-01", lab.cver.Text)
                Assert.Equal({"1: Wheel", "2: Spindle", "3: Disc 3", "4: Disc 4"}, lab.selmot.Items.Cast(Of String)())
                Assert.Equal(CInt(lab.Readmem("D", 16)), lab.Vs_TrackBar.Value)
                Assert.Equal(CStr(lab.Readmem("", 21)), lab.sdquick.Text)
                Assert.Equal(CInt(lab.Readmem("", 1)) - 1, lab.selmot.SelectedIndex)
                Assert.Equal(CStr(lab.Readmem("", 57 + 24 * (lab.selmot.SelectedIndex))), lab.ccwpctquick.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub ManualCommandIsParsedIntoTheMeters()
        Run(Sub(lab)
                Motor(lab, 1)
                lab.ManuelCommand.Text = "s100"
                ' Lower-case s100 is accepted and logged as S100. 0.90 W is 0.3 A × 3.0 V at VS
                ' 3000. A step time of 10000 us with motor 1 in halfstep (fullcpr 50, so 100
                ' counts per turn) gives 60000000 / (10000 × 100) = 60 RPM.
                Press(lab.ManuelCommand, XK_Return)
                Assert.Equal("300 mA", lab.mAlabel.Text)
                Assert.Equal("0.90 W", lab.Powproglabel.Text)
                Assert.Equal("60 RPM", lab.speedlabel.Text)
                Assert.Equal(100, lab.lastdist)
                Assert.Contains("] S100", lab.logview.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub LogBoxesFilterTheReplies()
        Run(Sub(lab)
                Powered(lab)
                lab.Lognone.Checked = False
                lab.Motorlog.Checked = True
                ' With Motorlog checked, reading address 16 adds no log line; unchecked, it adds
                ' one ending in "RD16: " and the VS. Lognone then suppresses even the S0 reply,
                ' and the last two lines restore Motor's defaults.
                Dim before = lab.logline
                lab.Readmem("D", 16)
                Assert.Equal(before, lab.logline)
                lab.Motorlog.Checked = False
                lab.Readmem("D", 16)
                Assert.Equal(before + 1, lab.logline)
                Assert.EndsWith("RD16: " & lab.Vs_TrackBar.Value, lab.logview.Text.TrimEnd())
                lab.Lognone.Checked = True
                lab.SendContCom("S0")
                Assert.Equal(before + 1, lab.logline)
                lab.Lognone.Checked = False
                lab.Motorlog.Checked = True
            End Sub)
    End Sub

    <Fact>
    Public Sub UpAndDownWalkTheHistory()
        Run(Sub(lab)
                Powered(lab)
                ' Clearing comstack leaves only S7 and S-7 in the history; Down recalls the
                ' earlier S7 and Up moves forward to S-7.
                lab.comstack.Clear()
                For Each c In {"S7", "S-7"}
                    lab.ManuelCommand.Text = c
                    lab.ManuelSend.PerformClick()
                Next
                Press(lab.ManuelCommand, XK_Down)
                Assert.Equal("S7", lab.ManuelCommand.Text)
                Press(lab.ManuelCommand, XK_Up)
                Assert.Equal("S-7", lab.ManuelCommand.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub SelectingAMotorShowsItsSetupAndGroups()
        Run(Sub(lab)
                Motor(lab, 1)
                ' Index 1 is motor 2: it is written to address 1 as 2, shown as fullstep with CPR
                ' 50 and named Spindle.
                lab.selmot.SelectedIndex = 1
                Assert.Equal(2, CInt(lab.Readmem("", 1)))
                Assert.Equal("Motor #2 Sensor: A Fullstep CPR: 50", lab.Configdisplay.Text)
                Assert.Equal("Spindle", lab.MotorID.Text)
                ' Coming back to the window keeps the motor's fullstep count.
                Using other As New Form With {.Text = "Other"}
                    Open(other)
                End Using
                Open(lab)
                ' After another window was active, Button1 must still send motor 2's fullstep
                ' count of 50 rather than motor 1's 100.
                lab.Button1.PerformClick()
                Assert.Equal("S50,S-50", lab.comstack.Peek())
                ' Motor 2 shows the spindle group, with max stroke read as a long from 240, and
                ' hides the sensor box. Motor 3 does the reverse, reading its sensor current from
                ' 103, its block at 96 plus 7.
                Assert.True(lab.spindel.Visible)
                Assert.Equal(CStr(lab.Readmem("L", 240)), lab.maxstrokebox.Text)
                Assert.False(lab.Sensorcalbox.Visible)
                lab.selmot.SelectedIndex = 2
                Assert.Equal("Disc 3", lab.MotorID.Text)
                Assert.False(lab.spindel.Visible)
                Assert.True(lab.Sensorcalbox.Visible)
                Assert.Equal(CStr(lab.Readmem("", 103)), lab.Senscurrent.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub ZeroSetsThePositionToZero()
        Run(Sub(lab)
                Motor(lab, 1)
                lab.SendContCom("S5")
                ' After one S5 move, setzero sets the position to 0.
                lab.setzero.PerformClick()
                Assert.Equal(0, CInt(lab.curmotorpos()))
            End Sub)
    End Sub

    <Fact>
    Public Sub ReleasingTheVsTrackbarWritesIt()
        Run(Sub(lab)
                Motor(lab, 1)
                lab.Vs_TrackBar.Value = 2400
                ' Setting the trackbar only updates the display, with a thousands separator;
                ' address 16 is written on release.
                Assert.Equal("2,400", lab.VSdisplay.Text)
                Mouse(lab.Vs_TrackBar, "OnMouseUp")
                Assert.Equal(2400, CInt(lab.Readmem("D", 16)))
            End Sub)
    End Sub

    <Fact>
    Public Sub QuickParametersWriteOnEnter()
        Run(Sub(lab)
                Motor(lab, 2)
                lab.vuquick.Text = "12"
                ' vuquick writes address 18, and cwpctquick writes motor 2's CW trim at 80 (72 +
                ' 8).
                Press(lab.vuquick, XK_Return)
                Assert.Equal(12, CInt(lab.Readmem("", 18)))
                lab.cwpctquick.Text = "90"
                Press(lab.cwpctquick, XK_Return)
                Assert.Equal(90, CInt(lab.Readmem("", 80)))
                ' Address 18 is put back to 10 for the tests that follow.
                lab.SendContCom("W10@18")
            End Sub)
    End Sub

    ''' <summary>
    ''' With both trims at 100 %, speed grows by 20 RPM per 1000 of VS (3000 gives 60), so 40 RPM
    ''' lies exactly at VS 2000. That value lands in memory and on the trackbar, and the tuning
    ''' moves leave the motor at its start.
    ''' </summary>
    <Fact>
    Public Sub RpmTuningFindsTheVsAndReturns()
        Run(Sub(lab)
                Motor(lab, 1)
                Dim start = CInt(lab.curmotorpos())
                lab.tunerpmbox.Text = "40"
                Press(lab.tunerpmbox, XK_Return)
                Assert.Equal(2000, CInt(lab.Readmem("D", 16)))
                Assert.Equal(2000, lab.Vs_TrackBar.Value)
                Assert.Equal(start, CInt(lab.curmotorpos()))
            End Sub)
    End Sub

    <Fact>
    Public Sub RpmTuningInterpolatesOvershootAndStops()
        Run(Sub(lab)
                Motor(lab, 1)
                ' CW at 90 %: VS 2200 gives 39.6 RPM and VS 2300 41.4, so 40 RPM lies at VS 2222.
                lab.SendContCom("W90@56")
                lab.tunerpmbox.Text = "40"
                Press(lab.tunerpmbox, XK_Return)
                ' Linear interpolation: 2200 + 100 × (40 - 39.6) / (41.4 - 39.6) = 2200 + 22.2,
                ' which is stored as 2222.
                Assert.Equal(2222, CInt(lab.Readmem("D", 16)))
                ' A supply current limit of 150 mA is passed at VS 1600 (160 mA): the target drops to
                ' the 32 RPM reached there.
                lab.SendContCom("W100@56,WD150@58")
                lab.tunerpmbox.Text = "50"
                Press(lab.tunerpmbox, XK_Return)
                Assert.Equal("32", lab.tunerpmbox.Text)
                Assert.Equal(1600, CInt(lab.Readmem("D", 16)))
                ' With the CW trim at 0 every move times out, which ends the tuning above VS 2500.
                lab.SendContCom("WD500@58,W0@56")
                Dim said = Answering("OK", Sub() Press(lab.tunerpmbox, XK_Return))
                Assert.Equal({"Motor Time out!"}, said)
                Assert.Equal(2600, CInt(lab.Readmem("D", 16)))
                ' This restores motor 1's CW trim to Motor's 100, as the timeout case left it at
                ' 0.
                lab.SendContCom("W100@56")
            End Sub)
    End Sub

    <Fact>
    Public Sub PresetMovementsSendTheirSequences()
        Run(Sub(lab)
                Motor(lab, 2)
                ' G0 sends motor 2 to position 0 before motor 1 is selected; both start positions
                ' are then read as longs at each block's first address.
                lab.SendContCom("G0")
                Motor(lab, 1)
                Dim start1 = CInt(lab.Readmem("L", 48)), start2 = CInt(lab.Readmem("L", 72))
                lab.Button1.PerformClick()
                ' Button1 moves motor 1 out and back, and Button2 interleaves both motors and
                ' returns each.
                Assert.Equal("S100,S-100", lab.comstack.Peek())
                Assert.Equal(start1, CInt(lab.curmotorpos()))
                lab.Button2.PerformClick()
                Assert.Equal("S100,M2,S40,M1,S-100,M2,S-40,M1", lab.comstack.Peek())
                Assert.Equal(start2, CInt(lab.Readmem("L", 72)))
                ' Button3 leaves its sequence in ManuelCommand, and after it motor 1 stands 100
                ' and motor 2 200 further on.
                lab.Button3.PerformClick()
                Assert.Equal(start1 + 100, CInt(lab.Readmem("L", 48)))
                Assert.Equal(start2 + 200, CInt(lab.Readmem("L", 72)))
                Assert.Equal("Q,M1,S1,M2,S2,M1,X100", lab.ManuelCommand.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub EndStopIsFoundAndSetToTheMaxStroke()
        Run(Sub(lab)
                Motor(lab, 2)
                lab.selmot.SelectedIndex = 1
                lab.maxstrokebox.Text = "10000"
                ' With a max stroke of 10000, the hard stop is logged, the position is set 10
                ' below the stroke, and VS is back at Motor's 3000.
                lab.endstopcal.PerformClick()
                Assert.Contains("Hard stop detected", lab.logview.Text)
                Assert.Equal(10000 - 10, CInt(lab.curmotorpos()))
                Assert.Equal(3000, CInt(lab.Readmem("D", 16)))
            End Sub)
    End Sub

    <Fact>
    Public Sub EndStopNotMetIsReported()
        Run(Sub(lab)
                Motor(lab, 2)
                lab.selmot.SelectedIndex = 1
                lab.maxstrokebox.Text = "0"
                ' With a max stroke of 0, no endstop is detected, one OK box reports it, and the
                ' position stays 0.
                Dim said = Answering("OK", Sub() lab.endstopcal.PerformClick())
                Assert.Equal({"Can not detect endstop"}, said)
                Assert.Equal(0, CInt(lab.curmotorpos()))
                ' This writes the max stroke at 240 back to 10000 for later tests.
                lab.SendContCom("WD10000@240")
            End Sub)
    End Sub

    <Fact>
    Public Sub AnalogCalibrationReadsOrWritesTheLedAndPlots()
        Run(Sub(lab)
                Motor(lab, 3)
                lab.selmot.SelectedIndex = 2
                lab.Senscurrent.Text = ""
                ' With Senscurrent empty, Senscal reads address 103 into the field and fills the
                ' two counts. With 100 entered, it writes 100 to 103 and redraws the wheel box.
                lab.Senscal.PerformClick()
                Assert.Equal(CStr(lab.Readmem("", 103)), lab.Senscurrent.Text)
                Assert.Equal("10", lab.number_mp.Text)
                Assert.Equal("50", lab.number_tp.Text)
                lab.Senscurrent.Text = "100"
                Dim wheel = lab.wheelbox.Image
                lab.Senscal.PerformClick()
                Assert.Equal(100, CInt(lab.Readmem("", 103)))
                Assert.NotSame(wheel, lab.wheelbox.Image)
                ' The plot's 0.5 V grid lines, which the wheel of a quadrature motor does not have.
                Dim plot As Bitmap = lab.wheelbox.Image
                ' This counts LightGreen pixels in the column two pixels from the right edge; 9 to
                ' 11 of them are taken as the grid lines.
                Assert.InRange(Enumerable.Range(0, plot.Height).Count(Function(y) plot.GetPixel(plot.Width - 2, y).ToArgb() = Color.LightGreen.ToArgb()), 9, 11)
                ' This writes 128 back to motor 3's sensor current.
                lab.SendContCom("W128@103")
            End Sub)
    End Sub

    <Fact>
    Public Sub VersionShowsAndEscapeBreaksTheReply()
        Run(Sub(lab)
                Motor(lab, 1)
                Assert.StartsWith("Twindemo v1.2 - ", lab.version.Text)
                lab.ManuelCommand.Focus()
                Dim sw = Stopwatch.StartNew()
                ' Escape is held while a long command list runs; the reply must be cut short
                ' within 5 s and still hold at least one Micropulses line.
                Hold(XK_Escape, Sub() lab.SendContCom("U1,X1000,D10"))
                Assert.InRange(sw.ElapsedMilliseconds, 0, 5000)
                Assert.InRange(Text.RegularExpressions.Regex.Matches(lab.moverespons, "Micropulses").Count, 1, 999)
            End Sub)
    End Sub

    <Fact>
    Public Sub ClosingTheWindowEndsTheProgram()
        ' As its own process, through Micropulse's connect and power questions, after which Mono once
        ' disposed Motorlab from its finalizer at exit and the program ended with an exception.
        Dim windows = Function() Wmctrl("-l").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim button As Point
        ' The click goes to the button's screen point in the test's own Motorlab, so the new
        ' process's window has to open at the same place.
        Run(Sub(lab) button = lab.showmicropulse.PointToScreen(New Point(lab.showmicropulse.Width \ 2, lab.showmicropulse.Height \ 2)))
        ' before lists the windows already open, so appears finds only the new process's windows;
        ' it returns the first field of a wmctrl -l line, the window id used with -i.
        Dim before = windows()
        Dim appears = Function(title As String) As String
                          Dim found As String = Nothing
                          Run(Sub(lab) Until(Function()
                                                 found = windows().Except(before).FirstOrDefault(Function(l) l.EndsWith(" " & title))
                                                 Return found IsNot Nothing
                                             End Function))
                          Return found.Split(" "c)(0)
                      End Function
        Dim gone = Function(window As String) Not windows().Any(Function(l) l.StartsWith(window))
        Using program = Process.Start(New ProcessStartInfo("mono", """" & New Uri(GetType(Motorlab).Assembly.CodeBase).LocalPath & """") With {.UseShellExecute = False})
            Dim main = appears("Motorlab")
            Threading.Thread.Sleep(1000)
            Wmctrl("-i -a " & main)
            Threading.Thread.Sleep(500)
            Click(button)
            For Each question In {"No Device", "No Power"}
                Dim box = appears(question)
                Wmctrl("-i -a " & box)
                ' Return is held on the activated box until that window is gone, which answers
                ' each question in turn.
                Run(Sub(lab) Hold(XK_Return, Sub() Until(Function() gone(box))))
            Next
            Threading.Thread.Sleep(1000)
            Dim micropulse = appears("Micropulse")
            Wmctrl("-i -c " & micropulse)
            Run(Sub(lab) Until(Function() gone(micropulse)))
            Wmctrl("-i -c " & main)
            ' Closing Micropulse and then the main window with -c must end the process within 10 s
            ' with exit code 0.
            Assert.True(program.WaitForExit(10000))
            Assert.Equal(0, program.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub PowerColourFollowsTheManualPowerCommands()
        Run(Sub(lab)
                Motor(lab, 1)
                ' P- turns the button LightGray and P turns it Tomato, while the version label
                ' keeps its text.
                lab.SendContCom("P-")
                Assert.Equal(Color.LightGray, lab.Power.BackColor)
                lab.SendContCom("P")
                Assert.Equal(Color.Tomato, lab.Power.BackColor)
                Assert.Equal("Twin Motor Controller V2.1 - 2026-08-01", lab.cver.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub MoveRepliesGiveDirectionSensorAndMeters()
        Run(Sub(lab)
                Motor(lab, 1)
                ' S-3 gives direction "0" and distance -3, with a step time of 10000 us and 300
                ' mA; a G to two counts ahead gives direction "1" and distance 2.
                lab.SendContCom("S-3")
                Assert.Equal("0", lab.lastretning)
                Assert.Equal(-3, lab.lastdist)
                Dim sensor = lab.sensorstate
                Assert.Equal(10000, steptimeus)
                Assert.Equal(300, lab.curmA)
                lab.SendContCom("G" & (CInt(lab.curmotorpos()) + 2))
                Assert.Equal("1", lab.lastretning)
                Assert.Equal(2, lab.lastdist)
                ' Two steps leave sensorstate as it was, while the single step of S1 flips it; S0
                ' zeroes the step time and both meters.
                Assert.Equal(sensor, lab.sensorstate)
                lab.SendContCom("S1")
                Assert.Equal(1 - sensor, lab.sensorstate)
                lab.SendContCom("S0")
                Assert.Equal(0, steptimeus)
                Assert.Equal("0 mA", lab.mAlabel.Text)
                Assert.Equal("0 RPM", lab.speedlabel.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub CurrentAndPowerWarnings()
        Run(Sub(lab)
                Motor(lab, 1)
                lab.SendContCom("S1")
                Assert.False(lab.Currentwarning.Visible)
                Assert.False(lab.Powerwarning.Visible)
                ' One step draws 300 mA and 0.9 W, which stays under Motor's 500 mA and 2000 mW
                ' limits but exceeds 250 mA and 800 mW.
                lab.SendContCom("WD250@58,WD800@2")
                lab.SendContCom("S1")
                Assert.Equal("Exceeding Supply Current limit 250 mA", lab.Currentwarning.Text)
                Assert.True(lab.Currentwarning.Visible)
                Assert.Equal("Exceeding Power limit 800 mW", lab.Powerwarning.Text)
                Assert.True(lab.Powerwarning.Visible)
                ' The bar colour: 0.9 W of 2.5 W is ratio 0.36, green 184 and blue 71.
                Assert.Equal(Color.FromArgb(0, 184, 71).ToArgb(), lab.PowerBar.ForeColor.ToArgb())
                ' This puts back Motor's limits of 500 mA and 2000 mW.
                lab.SendContCom("WD500@58,WD2000@2")
            End Sub)
    End Sub

    <Fact>
    Public Sub SensorTypesSetTheCountingMode()
        Run(Sub(lab)
                Motor(lab, 1)
                ' By Motor's layout, 132 is motor 4's block at 120 plus 12, the offset
                ' getmotorconfig reads as senstype. In the list, the two digits are fullstep then
                ' qstep: 00 halfstep, 10 fullstep, 01 quadrature.
                lab.SendContCom("W3@132")
                Dim shown As New List(Of String)
                For m = 1 To 4
                    lab.selmot.SelectedIndex = m - 1
                    shown.Add(lab.Configdisplay.Text & " " & lab.fullstep & lab.qstep)
                Next
                Assert.Equal({"Motor #1 Sensor: A Halfstep CPR: 100 00", "Motor #2 Sensor: A Fullstep CPR: 50 10",
                              "Motor #3 Sensor A-B Quadrature CPR: 200 01", "Motor #4 Sensor: B Fullstep CPR: 50 10"}, shown)
                lab.SendContCom("W2@132")
                ' Selecting another motor and coming back rereads motor 4, which after W2 shows
                ' halfstep with twice the fullstep CPR of 50.
                lab.selmot.SelectedIndex = 2
                lab.selmot.SelectedIndex = 3
                Assert.Equal("Motor #4 Sensor: B Halfstep CPR: 100", lab.Configdisplay.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub VelocityCountsOneTurnByTheSensorMode()
        Run(Sub(lab)
                Motor(lab, 1)
                ' The shared program's values are saved here and restored at the end.
                Dim q = lab.qstep, f = lab.fullstep, st = steptimeus
                steptimeus = 10000
                lab.qstep = 0
                lab.fullstep = 0
                ' 60000000 / (10000 × 100) = 60 RPM with fullcpr × 2 = 100 counts. Fullstep halves
                ' the counts to 50, giving 120 RPM. Quadrature uses fullcpr × 4 = 200, giving 30
                ' RPM. A step time of 0 returns 0.
                Assert.Equal(60.0F, velocitycalc())
                lab.fullstep = 1
                Assert.Equal(120.0F, velocitycalc())
                lab.qstep = 1
                lab.fullstep = 0
                Assert.Equal(30.0F, velocitycalc())
                steptimeus = 0
                Assert.Equal(0.0F, velocitycalc())
                lab.qstep = q
                lab.fullstep = f
                steptimeus = st
            End Sub)
    End Sub
End Class

' Drives a motor controller attached through a USB serial device from a Windows form. It opens and
' configures the port with the FT_ driver calls, sends text commands ended by a carriage return,
' collects each reply up to the controller's > prompt, and turns fields of the reply into labels,
' bars, warnings and a drawn wheel or sensor plot. SendContCom is the hub: buttons, key handlers
' and the power-up routine build command strings for it, and Readmem and curmotorpos wrap it to
' pull the number after the first colon of a read reply. Because Readmem itself calls SendContCom,
' one command can set off nested exchanges that overwrite motorrespons, so replies are copied to
' primres and moverespons before further reads. The port must be open (Isconnected = 1) before
' commands flow, and shared fields such as lastactivemotor, fullstep, qstep, sensorstate and
' curstepus carry state between parsing, setup reading and drawing.
Imports System.Text.RegularExpressions
Imports System.Math
Imports System.IO
Public Class Motorlab
    ''' <summary>
    ''' Polls the physical key state directly, whatever control has focus. A nonzero result means
    ''' the key is down or was pressed since the last call, so the key handlers below test this
    ''' instead of the event's key code.
    ''' </summary>
    Public Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Short

    ''' <summary>
    ''' Connection flag, 0 or 1. Only OpenCommPort sets it to 1, after every port setting has
    ''' succeeded, and Connect_Click clears it on disconnect.
    ''' </summary>
    Public Isconnected As Integer
    ''' <summary>
    ''' While 0, setpoweron does its full setup read. Connect_Click clears it, so every new
    ''' connection reads the setup again.
    ''' </summary>
    Public PowerIsOn As Integer
    Public MotorIsSelected As Integer
    ''' <summary>
    ''' One-based motor number taken from the selmot list. The per-motor memory addresses below are
    ''' computed from it.
    ''' </summary>
    Public motornr As Integer
    ''' <summary>
    ''' Running number printed in front of each log entry. It only grows while logging is enabled.
    ''' </summary>
    Public logline As Integer
    ''' <summary>
    ''' Step time in microseconds, taken from the "Steptime(us)=" line of a reply. SendContCom uses
    ''' twice this value as the read timeout and substitutes 3000 when it is below 10.
    ''' </summary>
    Public curstepus As Integer
    ''' <summary>
    ''' Holds the Lognone checkbox state while logging is muted around batches of reads, so it can
    ''' be restored afterward.
    ''' </summary>
    Public gemlog As Boolean
    Public motornames(4) As String
    Public mem(4) As Integer 'stores current setup memory pointer of motor nr [1..4]
    ''' <summary>
    ''' Raw text of the most recent reply. Every SendContCom overwrites it, nested ones included.
    ''' </summary>
    Public motorrespons As String
    Public lastactivemotor As String
    ''' <summary>
    ''' Declared as a String, but assigned 0 or 1 and used in arithmetic when the wheel is drawn. It
    ''' works through Visual Basic's implicit conversion.
    ''' </summary>
    Public lastretning As String
    ''' <summary>
    ''' Copy of the reply being parsed in SendContCom. It survives the nested Readmem calls that
    ''' replace motorrespons.
    ''' </summary>
    Public primres As String
    ''' <summary>
    ''' Copy of a move reply. The RPM tuning and end-stop calibration search it for timeout text.
    ''' </summary>
    Public moverespons As String
    Public contversion As String
    Public AntMicropulse As Integer
    ''' <summary>
    ''' Digits parsed from the sensor line of a reply. In quadrature mode, values 0 to 3 choose
    ''' which of the two indicators are drawn red.
    ''' </summary>
    Public sensorstate As Integer
    Public curmA As Integer
    ''' <summary>
    ''' When nonzero, SendContCom skips the wheel redraw after a move reply.
    ''' </summary>
    Public nowheeldraw As Integer
    Public newmnr As Integer
    Public lastdist As Integer
    Public velocity As Single
    ''' <summary>
    ''' Manual command history. A text is pushed only if it is not already present, so the newest
    ''' entry is on top and there are no duplicates.
    ''' </summary>
    Public comstack As New Stack
    Public stackidx As Integer
    ''' <summary>
    ''' 1 for full-step mode and 0 for half-step, as chosen in readmotorsetup. The expression (2 -
    ''' fullstep) turns it into 1 or 2 steps per count.
    ''' </summary>
    Public fullstep As Integer
    ''' <summary>
    ''' 1 when the sensors are read as a quadrature pair, which changes both the step count per
    ''' revolution and the indicator drawing.
    ''' </summary>
    Public qstep As Integer
    ''' <summary>
    ''' Compared with the motor number before Motorsetup.getmotorconfig is called. A match skips
    ''' reading the setup again.
    ''' </summary>
    Public curmotorconfig As Integer
    ''' <summary>
    ''' Base address of the spindle values. Each motor uses a block of 5 addresses from it: motor 2,
    ''' for example, reads its maximum stroke at 240.
    ''' </summary>
    Public spinadr As Integer

    ''' <summary>
    ''' Reads the receive queue until the prompt arrives or the wait runs out, and returns the
    ''' collected text. On a driver error it returns "FT_Status=" with the code instead; on timeout
    ''' it returns a message with the partial text appended. As a side effect, it updates curstepus
    ''' from a step-time line in the reply.
    ''' </summary>
    Private Function read_data_until_hak(ByVal maxtid As Integer) As String
        Dim i As Integer
        Dim res As String = ""
        Dim t, linjeslut, steptime As Integer
        Dim prestr As Integer
        Dim sendt As Boolean
        Dim cntsec As Integer
        Dim FT_BytesRead As Integer

        cntsec = 0
        sendt = False

        res = ""
        i = 0

        Dim read_string As String
        ' i stays 0 while waiting, becomes 1 when the prompt is found and 3 on timeout.
        While i = 0
            ' Checked on every pass, so a driver failure ends the read at once, even after part of
            ' the reply has arrived.
            FT_Status = FT_GetQueueStatus(FT_Handle, FT_RxQ_Bytes)
            If FT_Status <> FT_OK Then
                res = "FT_Status=" & Str$(FT_Status)
                read_data_until_hak = res
                Exit Function
            End If
            If FT_RxQ_Bytes > 0 Then
                'Set up a string buffer space
                read_string = Space$(FT_RxQ_Bytes + 1)

                'Read FT_RxQ_Bytes of data into the string buffer [read_string]
                FT_Status = FT_Read_String(FT_Handle, read_string, FT_RxQ_Bytes, FT_BytesRead)
                If FT_Status <> FT_OK Then
                    res = "FT_Status=" & Str$(FT_Status)
                    read_data_until_hak = res
                    Exit Function
                End If

                res = res & RTrim(read_string)
                ' Restarts the idle count, so the timeout measures silence since the last data,
                ' not the total time of the reply.
                cntsec = 0
            End If
            ' After "<" shows up, each pass waits 10 ms and compares lengths. Only when the text
            ' stops growing between two passes is sendt set. Until then the ElseIf prompt test is
            ' skipped, so a ">" inside a reply still streaming in does not end the read early.
            If InStr(res, "<", CompareMethod.Binary) > 0 And sendt = False Then   ';' del string ved svar fra motor
                Sleep(10)
                If Len(res) = prestr Then
                    sendt = True
                End If
                prestr = Len(res)
            ElseIf InStr(res, ">", CompareMethod.Binary) > 0 Then   ' prompt fundet - færdig
                ' Drops the final character of the collected text. When the prompt is the last
                ' byte received, that character is the prompt itself.
                res = Microsoft.VisualBasic.Left(res, Len(res) - 1)
                i = 1
            End If

            Sleep(1)

            ' cntsec counts loop passes since data last arrived, not milliseconds. Each pass sleeps
            ' at least 1 ms, or 11 ms while waiting after "<", so the real wait is at least maxtid
            ' ms. A reply that stops before its prompt also ends with the timeout.
            cntsec = cntsec + 1

            ' else (i=0) timeout fortsætter loop
            If cntsec > maxtid Then i = 3 : res = "No response - timeout in " & Str(maxtid) & "ms :" & res
            ' Pressing Escape pulses DTR for 10 ms while waiting. The loop keeps running afterward
            ' and still ends only on the prompt or the timeout.
            If GetAsyncKeyState(Windows.Forms.Keys.Escape) Then
                FT_SetDtr(FT_Handle)
                Sleep(10)
                FT_Status = FT_ClrDtr(FT_Handle)
            End If
        End While
        ' The label "Steptime(us)=" is 13 characters long, hence the +13. The value runs up to the
        ' next line feed, so "Steptime(us)= 2500" followed by a line feed gives 2500.
        t = InStr(res, "Steptime(us)=", CompareMethod.Binary)  'find step time us  so set read timout
        If t > 0 Then
            linjeslut = InStr(t, res, vbLf, CompareMethod.Binary)
            steptime = Val(Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Mid(res, t + 13, linjeslut - t - 13)))
            ' Values of 10 or less are ignored, so curstepus keeps its previous value.
            If steptime > 10 Then
                curstepus = steptime
            End If
        End If
        read_data_until_hak = res
    End Function

    Private Sub Power_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Power.Click
        setpoweron()
    End Sub
    ''' <summary>
    ''' Brings up the controller after connecting, offering to open the port first. The full read
    ''' runs only while PowerIsOn is 0: the last active motor at address 1, the power-up banner, the
    ''' four motor setups through Motorsetup, and the system values at addresses 16 and 18 to 21.
    ''' </summary>
    Public Sub setpoweron()

        If Isconnected = 0 Then
            If MsgBoxResult.Yes <> MsgBox("Device not connected." & vbCr & "Connect now?", MsgBoxStyle.YesNo, "-") Then
                Exit Sub
            End If
            OpenCommPort()
            If Isconnected = 0 Then Exit Sub
        End If

        Dim antal As Integer
        Dim FT_BytesRead As Integer


        If PowerIsOn = 0 Then
            powerinitxt.Visible = True

            powerinitxt.ForeColor = Color.Red
            powerinitxt.Update()
            lastactivemotor = Readmem("", 1)
            Poweronbar.Value = 5
            Poweronbar.Visible = True
            Poweronbar.Update()
            pontext.Text = "Reading device setup..."
            pontext.Visible = True
            pontext.Update()
            Dim primcom As String
            Dim read_string As String
            Dim posm, posk As Integer
            read_string = ""
            ' Drains anything already queued, so the reply to P is not mixed with older bytes.
            FT_Status = FT_GetQueueStatus(FT_Handle, FT_RxQ_Bytes)

            If FT_RxQ_Bytes > 0 Then
                'Set up a string buffer space
                read_string = Microsoft.VisualBasic.Space$(FT_RxQ_Bytes + 1)

                'Read FT_RxQ_Bytes of data into the string buffer
                FT_Status = FT_Read_String(FT_Handle, read_string, FT_RxQ_Bytes, FT_BytesRead)

            End If

            primcom = "P" & vbCr
            Call Write_Data_String(primcom)


            ' The P reply is not read up to a prompt. Whatever has arrived after a fixed 100 ms is
            ' taken as the banner.
            Sleep(100)
            FT_Status = FT_GetQueueStatus(FT_Handle, FT_RxQ_Bytes)

            If FT_RxQ_Bytes > 0 Then
                'Set up a string buffer space
                read_string = Microsoft.VisualBasic.Space$(FT_RxQ_Bytes + 1)

                'Read FT_RxQ_Bytes of data into the string buffer
                FT_Status = FT_Read_String(FT_Handle, read_string, FT_RxQ_Bytes, FT_BytesRead)

            End If

            primres = Trim(read_string)
            motorrespons = RTrim(read_string)
            'Look for contoller version
            If InStr(motorrespons, "***") > 0 Then   ' readout version number
                ' Version text runs from 4 characters after "***" to just before "by", then the
                ' word after the next ". ". Traced on "*** V2 by ab. R7 x": posm = 5 and posk = 8
                ' give "V2". Then ". " is found at 13 and the next space from 16 is at 17, giving
                ' " R7". The label shows "V2 - R7".
                posm = InStr(motorrespons, "***")
                If (posm > 0) Then
                    posm = posm + 4
                    posk = InStr(posm, motorrespons, "by")
                    contversion = Mid(motorrespons, posm, posk - posm - 1)

                    posm = InStr(posk, motorrespons, ". ")
                    posk = InStr(posm + 3, motorrespons, " ")
                    contversion = contversion & " -" & Mid(motorrespons, posm + 1, posk - posm - 1)
                    cver.Text = contversion
                    cver.Visible = True
                End If
            End If
            ' A result greater than 1 is required, so a reply that begins with WARNING is not
            ' copied to the log.
            If InStr(primres.ToUpper, "WARNING") > 1 Then
                Call addtoinfo(primres, Color.Black)
            End If
            PowerIsOn = 1
            Power.BackColor = Color.Green
            Power.Text = "Power ON"
            Power.Update()
            selmot.Items.Clear()
            ' Logging is switched off for the many reads that follow and restored from gemlog once
            ' they finish.
            gemlog = Lognone.Checked
            Lognone.Checked = 1

            Poweronbar.Value = 10
            Poweronbar.Update()
            pontext.Text = "Reading motor config..."
            pontext.Update()
            Sleep(10)
            ' Each motor's setup read advances the bar to 20, 40, 60 and 80.
            For antal = 1 To 4
                pontext.Text = "Reading motor #" & Trim(Str(antal)) & " config..."
                pontext.Update()

                Call Motorsetup.getmotorconfig(antal)
                selmot.Items.Add(Trim(Str(antal)) & ": " & Motorsetup.motornavn)
                motornames(antal) = Motorsetup.motornavn
                Poweronbar.Value = antal * 20
                Poweronbar.Update()
            Next antal
            pontext.Text = "Reading System parameters..."
            pontext.Update()
            Vs_TrackBar.Value = Readmem("D", 16)
            VSdisplay.Text = Vs_TrackBar.Value
            vuquick.Text = Trim(Str(Readmem("", 18)))
            suquick.Text = Trim(Str(Readmem("", 19)))
            vdquick.Text = Trim(Str(Readmem("", 20)))
            sdquick.Text = Trim(Str(Readmem("", 21)))
            ' Per-motor values sit 24 addresses apart: the cw value of motor 1 is at 56, motor 2
            ' at 80, motor 3 at 104 and motor 4 at 128. The ccw value is the next address.
            cwpctquick.Text = Trim(Str(Readmem("", Trim(Str(56 + 24 * (lastactivemotor - 1))))))
            ccwpctquick.Text = Trim(Str(Readmem("", Trim(Str(57 + 24 * (lastactivemotor - 1))))))
            Lognone.Checked = gemlog
            Poweronbar.Value = 95
            Poweronbar.Update()
        End If
        Power.Update()
        ' A change of index raises selmot_SelectedIndexChanged, which sends an M command for that
        ' motor.
        selmot.SelectedIndex = lastactivemotor - 1
        powerinitxt.Visible = False
        Poweronbar.Visible = False
        pontext.Visible = False

    End Sub

    ''' <summary>
    ''' Appends a numbered entry, preceded by a dashed separator, to the log box and scrolls to it.
    ''' Nothing is written while Lognone is checked.
    ''' </summary>
    Public Sub addtoinfo(ByVal txt As String, ByVal col As Color)
        Dim Logtekst As String
        Dim pos As Integer
        ' Motorlog is checked when the form loads, so read replies stay out of the log by default.
        If (Motorlog.Checked = True) And (InStr(txt, "R") = 1) Then Exit Sub   ' No logging of repeated readmem of read motor commands
        If Lognone.Checked = True Then Exit Sub   '  No log
        logline = logline + 1
        Logtekst = "-------------------------------------------------------------" & vbLf
        pos = Len(logview.Text)
        ' The entry is written into the full Text, which resets the formatting of earlier text in
        ' the box.
        logview.Text = logview.Text & Logtekst & "[" & Trim(Str(logline)) & "] " & txt

        logview.HideSelection = True
        ' The colored range starts at the old end of the text, which is the start of the
        ' separator, and covers Len(txt) characters from there.
        logview.SelectionStart = pos
        logview.SelectionLength = Len(txt)

        logview.SelectionColor = col

        logview.Update()
        logview.SelectionLength = 0
        logview.ScrollToCaret()
        logview.ScrollToCaret()
        logview.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Finds the device and opens it by description, then resets it, purges both buffers, and sets
    ''' 19200 baud, 8 data bits, 1 stop bit, no parity, no flow control, and RTS and DTR low. Any
    ''' failing step writes its error code to PortOpen and returns with Isconnected unchanged.
    ''' </summary>
    Public Sub OpenCommPort()

        Dim devCount As Long
        Dim DevIdx As Long
        Dim Buffer As String
        Dim tmp As Long

        ' Check to see that the cable is connected
        FT_Status = FT_GetNumberOfDevices(devCount, vbNullChar, FT_LIST_NUMBER_ONLY)
        If FT_Status <> FT_OK Then

            PortOpen.Text = "Device not ready - Check cable - Error code " & Str(FT_Status)
            Exit Sub
        End If
        Buffer = Space$(16)
        ' tmp is still 0 here, so the serial number read is that of the first listed device.
        FT_Status = FT_GetDeviceString(tmp, Buffer, FT_LIST_BY_INDEX Or FT_OPEN_BY_SERIAL_NUMBER)
        If FT_Status <> FT_OK Then
            If devCount = 0 Then
                PortOpen.Text = "No Device - Check cable - Error code " & Str(FT_Status)
            Else
                PortOpen.Text = "Dev count = " & Str(devCount) & "Device serial no. ready - Check cable - Error code " & Str(FT_Status)
            End If

            Exit Sub
        End If
        ' The driver fills the buffer as a null-terminated string. Only the text before the first
        ' null is kept.
        FT_Serial_Number = Microsoft.VisualBasic.Left(Buffer, InStr(1, Buffer, vbNullChar) - 1)

        For DevIdx = 1 To devCount

            tmp = DevIdx - 1
            Buffer = Space$(64)
            FT_Status = FT_GetDeviceString(tmp, Buffer, FT_LIST_BY_INDEX Or FT_OPEN_BY_DESCRIPTION)
            If FT_Status <> FT_OK Then
                PortOpen.Text = "Dev count = " & Str(devCount) & "Device description not ready - Check cable - Error code " & Str(FT_Status)
                Exit Sub
            End If
            FT_Description = Microsoft.VisualBasic.Left(Buffer, InStr(1, Buffer, vbNullChar) - 1)

            ' Stops at the first device whose description contains the marker text. If none does,
            ' FT_Description keeps the last device's description and that device is opened.
            If InStr(FT_Description, "BRIBEZA") > 0 Then
                Exit For
            End If
        Next DevIdx
        FT_Status = FT_OpenByDescription(FT_Description, FT_OPEN_BY_DESCRIPTION, FT_Handle)

        If FT_Status <> FT_OK Then
            PortOpen.Text = "Device not open - Error code " & Str(FT_Status)
            Exit Sub
        End If

        FT_Status = FT_ResetDevice(FT_Handle)
        If FT_Status <> FT_OK Then
            PortOpen.Text = "Device reset failed - Error code " & Str(FT_Status)
            Exit Sub
        End If

        FT_Status = FT_Purge(FT_Handle, FT_PURGE_RX Or FT_PURGE_TX)
        If FT_Status <> FT_OK Then
            PortOpen.Text = "Purge buffers failed - Error code " & Str(FT_Status)
            Exit Sub
        End If

        FT_Status = FT_SetBaudRate(FT_Handle, 19200)
        If FT_Status <> FT_OK Then
            PortOpen.Text = "Set Baud Rate failed - Error code " & Str(FT_Status)
            Exit Sub
        End If

        FT_Status = FT_SetDataCharacteristics(FT_Handle, FT_DATA_BITS_8, FT_STOP_BITS_1, FT_PARITY_NONE)
        If FT_Status <> FT_OK Then
            PortOpen.Text = "Set data bits failed - Error code " & Str(FT_Status)
            Exit Sub
        End If


        FT_Status = FT_SetFlowControl(FT_Handle, FT_FLOW_NONE, 0, 0)
        If FT_Status <> FT_OK Then
            PortOpen.Text = "Set Flow Control failed - Error code " & Str(FT_Status)
            Exit Sub
        End If

        FT_Status = FT_ClrRts(FT_Handle)
        If FT_Status <> FT_OK Then
            PortOpen.Text = "Set TRS failed - Error code " & Str(FT_Status)
            Exit Sub
        End If

        FT_Status = FT_ClrDtr(FT_Handle)
        If FT_Status <> FT_OK Then
            PortOpen.Text = "Set DTR failed - Error code " & Str(FT_Status)
            Exit Sub
        End If


        PortOpen.Text = "Connected:  -  " & FT_Description & " - FT232 serial: " & FT_Serial_Number

        ' The only place where the connection flag is set.
        Isconnected = 1
    End Sub

    ''' <summary>
    ''' When connected, purge runs only if reset succeeded, while the port is closed and the form is
    ''' marked disconnected and powered off either way.
    ''' </summary>
    Private Sub Connect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Connect.Click

        ' The same button toggles: it closes an open port, or starts opening one.
        If Isconnected = 1 Then
            Isconnected = 0
            PortOpen.Text = "Closing port..."
            PortOpen.Update()
            FT_Status = FT_ResetDevice(FT_Handle)
            If (FT_Status = FT_OK) Then
                FT_Status = FT_Purge(FT_Handle, FT_PURGE_TX Or FT_PURGE_RX)
            End If
            FT_Status = FT_Close(FT_Handle)
            PortOpen.Text = "Not connected"
            PortOpen.Update()
            Isconnected = 0
            ' Clearing the power flag means the next connection goes through the full setup read
            ' in setpoweron again.
            PowerIsOn = 0
            Power.Text = "Power OFF"
            Power.BackColor = Color.LightGray

            Power.Update()

        Else
            PortOpen.Text = "Connecting..."
            PortOpen.Update()
            OpenCommPort()
        End If
    End Sub

    ''' <summary>
    ''' Runs each time the form gains focus. The address table and spinadr are reset each time,
    ''' fullstep until a motor's setup has been read, and when connected four reads go to the
    ''' controller.
    ''' </summary>
    Private Sub Motorlab_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim fileinformation As FileInfo
        Dim sourcefilepath As String
        Dim linkedDate As DateTime

        sourcefilepath = Application.ExecutablePath

        fileinformation = New FileInfo(sourcefilepath)


        ' The version label shows the executable's last write date.
        linkedDate = fileinformation.LastWriteTime
        version.Text = "Twindemo v1.2 - " & FormatDateTime(linkedDate, DateFormat.ShortDate)

        ' Table of position addresses used with RL reads: index 1 gives 48, 2 gives 72, 3 gives 96
        ' and 4 gives 120. Motor 1's position is therefore read with "RL48".
        For anr As Integer = 0 To 4
            mem(anr) = 24 * (anr + 1)
        Next

        If curmotorconfig = 0 Then fullstep = 0
        spinadr = 235
        If Isconnected = 1 Then
            vuquick.Text = Trim(Str(Readmem("", 18)))
            suquick.Text = Trim(Str(Readmem("", 19)))
            vdquick.Text = Trim(Str(Readmem("", 20)))
            sdquick.Text = Trim(Str(Readmem("", 21)))

        End If
        Me.Update()
    End Sub

    ''' <summary>
    ''' Resets, purges and closes the device before the process ends. A failing step leaves the
    ''' handler early, so End is reached only when not connected or after all three calls succeed.
    ''' </summary>
    Private Sub Motorlab_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Isconnected = 1 Then
            FT_Status = FT_ResetDevice(FT_Handle)
            If (FT_Status <> FT_OK) Then
                Exit Sub
            End If

            FT_Status = FT_Purge(FT_Handle, FT_PURGE_TX Or FT_PURGE_RX)
            If (FT_Status <> FT_OK) Then

                Exit Sub
            End If

            FT_Status = FT_Close(FT_Handle)
            If (FT_Status <> FT_OK) Then
                Call Sleep(10)

                Exit Sub
            End If
        End If
        ' End after the pause stops the whole process immediately.
        Sleep(100)
        End
    End Sub

    ''' <summary>
    ''' Sends one command and handles its reply. Input is drained first, the command goes out with a
    ''' carriage return, and the reply is read either after a fixed pause (commands starting with P)
    ''' or up to the prompt. Replies starting with S, G, U, M, Z, E or C then refresh the active
    ''' motor, position, sensor, current, power, speed and wheel display. Read replies start with
    ''' other letters and skip that block, which keeps the nested Readmem calls from recursing
    ''' further.
    ''' </summary>
    Public Sub SendContCom(ByVal comstring)
        Dim pos, posk, posm As Integer
        Dim read_string, replyletter As String
        Dim prestr As String
        Dim retmom As Integer
        Dim restx As String
        Dim startpos, endpos As Integer
        Dim maxwtime As Long
        Dim FT_BytesRead As Integer
        If Isconnected = 0 Then
            If MsgBoxResult.Yes <> MsgBox("Device not connected." & vbCr & "Connect now?", MsgBoxStyle.YesNo, "-") Then
                Exit Sub
            End If
            OpenCommPort()
        End If

        ' Bytes left from an earlier exchange are read and discarded, so they cannot be taken as
        ' part of this reply.
        FT_Status = FT_GetQueueStatus(FT_Handle, FT_RxQ_Bytes)
        If FT_Status <> FT_OK Then
            Exit Sub
        End If
        If FT_RxQ_Bytes > 0 Then

            'Set up a string buffer space
            read_string = Space$(FT_RxQ_Bytes + 1)

            'Read FT_RxQ_Bytes of data into the string buffer
            FT_Status = FT_Read_String(FT_Handle, read_string, FT_RxQ_Bytes, FT_BytesRead)
            If FT_Status <> FT_OK Then
                Exit Sub
            End If

        End If


        Call Write_Data_String(comstring + vbCr)
        ' With the default of 3000, the read waits up to 6000 loop passes, each of at least 1 ms.
        If curstepus < 10 Then curstepus = 3000
        maxwtime = curstepus * 2

        ' Power commands get a fixed 250 ms pause instead of a prompt wait, and their banner is
        ' checked for the version text as in setpoweron.
        If Microsoft.VisualBasic.Left(comstring, 1) = "P" Then
            Sleep(250)
            motorrespons = ""
            FT_Status = FT_GetQueueStatus(FT_Handle, FT_RxQ_Bytes)
            If FT_RxQ_Bytes > 0 Then

                read_string = Space$(FT_RxQ_Bytes + 1)
                'Read FT_RxQ_Bytes of data into the string buffer
                FT_Status = FT_Read_String(FT_Handle, read_string, FT_RxQ_Bytes, FT_BytesRead)
                motorrespons = RTrim(read_string)
                'Look for contoller version
                If InStr(motorrespons, "***") > 0 Then   ' readout version number
                    posm = InStr(motorrespons, "***")
                    If (posm > 0) Then
                        posm = posm + 4
                        posk = InStr(posm, motorrespons, "by")
                        contversion = Mid(motorrespons, posm, posk - posm - 1)

                        posm = InStr(posk, motorrespons, ". ")
                        posk = InStr(posm + 3, motorrespons, " ")
                        contversion = contversion & " -" & Mid(motorrespons, posm + 1, posk - posm - 1)
                        cver.Text = contversion
                        cver.Visible = True
                    End If
                End If

            End If
        Else
            motorrespons = read_data_until_hak(maxwtime)

        End If

        ' The first letter of the reply decides the follow-up work below.
        replyletter = Microsoft.VisualBasic.Left(motorrespons, 1)
        Call addtoinfo(motorrespons, Color.Black)
        If replyletter = "P" Then
            ' The "*" in front means the pattern matches only when the reply itself begins with
            ' "P-". That case turns the button light gray; any other P reply turns it tomato.
            If InStr("*" & Microsoft.VisualBasic.Left(motorrespons, 2), "P-") > 0 Then
                Power.BackColor = Color.LightGray
            Else
                Power.BackColor = Color.Tomato
            End If

            Power.Update()
            FT_Status = FT_GetQueueStatus(FT_Handle, FT_RxQ_Bytes)
            If FT_RxQ_Bytes > 0 Then

                read_string = Microsoft.VisualBasic.Space$(FT_RxQ_Bytes + 1)
                'Read FT_RxQ_Bytes of data into the string buffer
                FT_Status = FT_Read_String(FT_Handle, read_string, FT_RxQ_Bytes, FT_BytesRead)
                motorrespons = RTrim(read_string)
                Call addtoinfo(motorrespons, Color.Black)
            End If
            ' After a power command, the last active motor is selected again. Its M reply takes
            ' the refresh path below, and this call returns at once.
            Call SendContCom("M" & Trim(Str(lastactivemotor)))
            Exit Sub
        End If

        If replyletter = "S" Or replyletter = "G" Or replyletter = "U" Or replyletter = "M" Or replyletter = "P" Or replyletter = "Z" Or replyletter = "E" Or replyletter = "C" Then
            ' Saved before the Readmem calls below, because each of them replaces motorrespons.
            primres = motorrespons
            moverespons = primres
            retmom = lastactivemotor
            ' The active motor is read from address 1, with one retry. If it is still outside 1 to
            ' 4 after the retry, motor 1 is assumed.
            lastactivemotor = Readmem("", 1)
            If lastactivemotor < 1 Or lastactivemotor > 4 Then lastactivemotor = Readmem("", 1)
            If lastactivemotor < 1 Or lastactivemotor > 4 Then lastactivemotor = 1
            ' On a motor change, logging is muted while that motor's setup and its cw and ccw
            ' values are read.
            If retmom <> lastactivemotor Then
                gemlog = Lognone.Checked
                Lognone.Checked = True
                Call readmotorsetup()
                Lognone.Checked = gemlog
                cwpctquick.Text = Trim(Str(Readmem("", Trim(Str(56 + 24 * (lastactivemotor - 1))))))
                ccwpctquick.Text = Trim(Str(Readmem("", Trim(Str(57 + 24 * (lastactivemotor - 1))))))
            End If
            Call SendContCom("RL" & Trim(CStr(mem(lastactivemotor))))
            ' Number after the first colon of the position reply. For a reply "RL48: 123", the
            ' text right of the colon is " 123" and Val gives 123. restx is passed on as the count
            ' for the wheel.
            restx = Val(Microsoft.VisualBasic.Right(motorrespons, Len(motorrespons) - InStr(motorrespons, ":")))


            ' Matches "Sensor" in either case. The text up to the next line feed is reduced to
            ' digits and minus signs, so "Sensor: 2" yields 2.
            pos = InStr(primres, "ensor")
            If pos > 0 Then
                posk = InStr(pos, primres, vbLf)
                prestr = Microsoft.VisualBasic.Mid(primres, pos, posk - pos)
                prestr = Regex.Replace(prestr, "[^-\d]", "")
                sensorstate = Val(prestr)
            End If

            pos = InStr(primres, "(us)")
            If pos > 0 Then
                posk = InStr(pos, primres, vbLf)
                prestr = Microsoft.VisualBasic.Mid(primres, pos, posk - pos)
                prestr = Regex.Replace(prestr, "[^-\d]", "")
                steptimeus = Val(prestr)
            End If

            ' Current is forced to 0 when the step time is 0. The bar value is capped at
            ' Motorsetup.maxsupplycur, and a negative limit is first raised to 0.
            pos = InStr(primres, "mA")
            If pos > 0 Then
                posk = InStr(pos, primres, vbLf)
                prestr = Microsoft.VisualBasic.Mid(primres, pos, posk - pos)
                prestr = Regex.Replace(prestr, "[^-\d]", "")
                curmA = Val(prestr)
                If steptimeus = 0 Then curmA = 0
                If Motorsetup.maxsupplycur < 0 Then Motorsetup.maxsupplycur = 0
                If curmA > Motorsetup.maxsupplycur Then
                    mAbar.Value = Motorsetup.maxsupplycur
                Else
                    mAbar.Value = curmA
                End If
                mAlabel.Text = FormatNumber(curmA, 0) & " mA"
                mAbar.Visible = True
                mAlabel.Visible = True
            End If

            ' The first three characters of an M reply hold the motor number, e.g. "M2 ..." gives
            ' 2. Setting the list to the index it already has raises no change event, which stops
            ' this from looping back through selmot_SelectedIndexChanged.
            If replyletter = "M" Then
                newmnr = Val(Regex.Replace(Microsoft.VisualBasic.Mid(primres, 1, 3), "[^-\d]", ""))
                If newmnr > 0 Then
                    selmot.SelectedIndex = newmnr - 1
                    selmot.Update()
                    readmotorsetup()
                End If
            End If
            ' Start and end positions set the wheel direction: lastretning is 0 when start is at
            ' or past end, and 1 otherwise. lastdist is end minus start, so start 100 and end 40
            ' give 0 and -60.
            If replyletter = "G" Or replyletter = "S" Or replyletter = "E" Then '  read Start pos and End pos to specify direction

                pos = InStr(primres, "Start")
                If pos Then

                    posk = InStr(pos, primres, "for")
                    ' The span runs from 10 characters after the label through the character just
                    ' after "for". Only digits and minus signs survive the Regex.
                    prestr = Microsoft.VisualBasic.Mid(primres, pos + 10, posk - pos - 1 - 5)
                    prestr = Regex.Replace(prestr, "[^-\d]", "")
                    startpos = Val(prestr)

                    pos = InStr(primres, "End")
                    If pos Then


                        posk = InStr(pos, primres, "for")
                        prestr = Microsoft.VisualBasic.Mid(primres, pos + 10, posk - pos - 1 - 5)
                        prestr = Regex.Replace(prestr, "[^-\d]", "")

                        endpos = Val(prestr)
                        If (startpos >= endpos) Then
                            lastretning = 0
                        Else
                            lastretning = 1
                        End If
                        lastdist = endpos - startpos
                    End If

                End If
            End If
            ' For U replies, the micropulse count is taken from the text between "Micro" and
            ' "Sensor", cut the same way as the positions.
            If (replyletter = "U") And (InStr(primres, "Micro") > 0 And InStr(primres, "Sensor") > 0) Then '  read numbers of Micropulses Up when U command
                pos = InStr(primres, "Micro")
                posk = InStr(pos, primres, "Sensor")
                prestr = Microsoft.VisualBasic.Mid(primres, pos + 10, posk - pos - 1 - 5)
                prestr = Regex.Replace(prestr, "[^-\d]", "")
                AntMicropulse = Val(prestr)
            End If
            ' The power, current and speed display is updated only for replies whose first letter
            ' is not U, R, P or E.
            If Microsoft.VisualBasic.Left(primres, 1) <> "U" And Microsoft.VisualBasic.Left(primres, 1) <> "R" And
                Microsoft.VisualBasic.Left(primres, 1) <> "P" And Microsoft.VisualBasic.Left(primres, 1) <> "E" Then
                Dim powtest As Single
                ' Vs times mA divided by 1,000,000 gives watts: a Vs of 5000 with 100 mA shows
                ' 0.50 W.
                powtest = (Vs_TrackBar.Value * curmA) / 1000000
                Powproglabel.Text = FormatNumber(powtest, 2) & " W"
                Powproglabel.Update()


                Dim maxpow As Single
                maxpow = 2.5
                Dim overallPower, redgreendiff As Single
                Dim powercolor As Color
                overallPower = powtest
                If overallPower < 0 Then overallPower = 0
                If overallPower > maxpow Then overallPower = maxpow

                ' Fraction of the 2.5 W scale, clamped to 0 through 1. Up to one half, the color
                ' blends from blue to green; above, from green to red. At 0.5 W the fraction is
                ' 0.2, green is 102 and blue 153, giving "#006699".
                redgreendiff = overallPower / maxpow

                Dim red, green, blue As Byte
                Dim hexColor As String
                Select Case redgreendiff
                    Case Is <= 0.5F
                        red = 0
                        green = 255 * redgreendiff * 2
                        blue = 255 - green
                    Case Else  '   >0.5F
                        red = 255 * (redgreendiff - 0.5) * 2
                        green = 255 - red
                        blue = 0
                End Select
                hexColor = "#" +
                           Microsoft.VisualBasic.Right("00" + Hex(red), 2) +
                           Microsoft.VisualBasic.Right("00" + Hex(green), 2) +
                           Microsoft.VisualBasic.Right("00" + Hex(blue), 2)

                powercolor = System.Drawing.ColorTranslator.FromHtml(hexColor)
                PowerBar.ForeColor = powercolor
                ' Percentage of the 2.5 W scale.
                PowerBar.Value = 100 * overallPower / maxpow
                PowerBar.Update()

                Currentwarning.Visible = False
                Powerwarning.Visible = False

                Dim maxcur, maxpowsupport As Integer

                ' The supply current limit is read per motor at 58 plus 24 per motor after the
                ' first. The address uses motornr, the list selection, not lastactivemotor.
                maxcur = Readmem("D", 58 + 24 * (motornr - 1))
                If curmA > maxcur Then
                    Currentwarning.Text = "Exceeding Supply Current limit" & Str(maxcur) & " mA"
                    Currentwarning.Visible = True
                End If
                maxpowsupport = Readmem("D", 2)
                ' overallPower was clamped to 2.5 W, so this comparison uses at most 2500 mW.
                If overallPower * 1000 > maxpowsupport Then
                    Powerwarning.Text = "Exceeding Power limit" & Str(maxpowsupport) & " mW"

                    Powerwarning.Visible = True
                End If

                velocity = Pcbm_control.velocitycalc()
                speedlabel.Text = FormatNumber(velocity, 0) & " RPM"
                ' The label shows the unclamped speed; only the bar is capped at 120 RPM.
                If velocity > 120 Then velocity = 120
                speedbar.Value = 100 * velocity / 120
                speedbar.Update()
                speedlabel.Update()
            End If

            If nowheeldraw = 0 Then
                ' Direction becomes the wheel offset: lastretning 0 gives 0.9 and 1 gives 0.1.
                tegnwheel(0.9 - lastretning * 0.8, restx)
            End If
        End If

    End Sub



    ''' <summary>
    ''' Sends "R", the optional type letter and the address, then returns Val of the text after the
    ''' first colon. Readmem("D", 16) sends "RD16". A reply without a colon returns Val of the whole
    ''' reply, which is 0 when it starts with a letter.
    ''' </summary>
    Public Function Readmem(ByVal Type As String, ByVal Adr As Integer)
        Call SendContCom("R" & Trim(Type) & Trim(Str(Adr)))
        Return Val(Microsoft.VisualBasic.Right(motorrespons, Len(motorrespons) - InStr(motorrespons, ":")))
    End Function


    Public Function curmotorpos()
        ' An active motor outside 1 to 4 is reset to 1, so the mem index stays in range.
        If lastactivemotor > 4 Or lastactivemotor < 1 Then lastactivemotor = 1

        Call SendContCom("RL" & Trim(CStr(mem(lastactivemotor))))
        Return Val(Microsoft.VisualBasic.Right(motorrespons, Len(motorrespons) - InStr(motorrespons, ":")))
    End Function

    ''' <summary>
    ''' The text is stored as typed, but sent in upper case. Resetting stackidx makes the arrow keys
    ''' start again from the newest entry.
    ''' </summary>
    Public Sub ManuelSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManuelSend.Click
        If Not comstack.Contains(ManuelCommand.Text) Then
            comstack.Push(ManuelCommand.Text)
        End If
        stackidx = 0

        Call SendContCom(ManuelCommand.Text.ToUpper)

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call SendContCom("Z")
    End Sub


    Public Sub ManuelCommand_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ManuelCommand.KeyDown
        Dim tempstack() As String
        ' Enter sends the command; Down and Up browse the history.
        If GetAsyncKeyState(Windows.Forms.Keys.Enter) Then

            Call ManuelSend_Click(sender, e)
        ElseIf GetAsyncKeyState(Windows.Forms.Keys.Down) Then

            ' Stack.CopyTo copies newest first, so index 0 is the latest command. The array has
            ' one slot more than the stack, so stepping Down past the oldest entry lands on an
            ' empty slot and clears the box.
            ReDim tempstack(comstack.Count)
            If stackidx < comstack.Count Then
                stackidx = stackidx + 1
            End If
            comstack.CopyTo(tempstack, 0)
            ManuelCommand.Text = tempstack(stackidx)
            ManuelCommand.Update()
        ElseIf GetAsyncKeyState(Windows.Forms.Keys.Up) Then
            ReDim tempstack(comstack.Count)
            If stackidx > 0 Then
                stackidx = stackidx - 1
            End If
            comstack.CopyTo(tempstack, 0)
            ManuelCommand.Text = tempstack(stackidx)
            ManuelCommand.Update()
        End If

    End Sub


    ''' <summary>
    ''' Draws the visible strip of a large wheel whose center lies far above the box: tick marks
    ''' every half step angle, step-count labels around count, a red center line and the sensor
    ''' indicators. It then reads Vs from the controller again to refresh the slider. pos shifts the
    ''' ticks sideways.
    ''' </summary>
    Private Sub tegnwheel(ByVal pos As Single, ByVal count As Integer)
        Dim brede, boxhojde As Integer
        Dim cirkux, cirkuy, innerradis, radis As Long
        Dim winkelmax, startvinkel, countoffset, outerx, outery As Single
        Dim vinkel, slutvinkel As Single
        Dim innerx, innery, lockx1, locky1, lockx2, locky2 As Single
        Dim wcount As Integer
        Dim antll As Integer
        Dim lowsen As Boolean

        brede = wheelbox.Size.Width
        boxhojde = wheelbox.Size.Height

        ' A box 300 by 60 gives center (150, -360), outer radius 360 + 48 = 408 and inner radius
        ' 408 - 36 = 372. The rim therefore crosses the box as a nearly flat band.
        cirkux = brede / 2
        cirkuy = -6 * boxhojde
        radis = -cirkuy + 0.8 * boxhojde

        innerradis = radis - 0.6 * boxhojde

        ' In quadrature mode, a reading of 1 or 2 centers the wheel with pos 0.5; 0 and 3 leave
        ' pos as passed.
        If qstep = 1 Then   '   marker only when both sensors are seen as 0
            Select Case sensorstate

                Case 0  ' both sensors active (optical light interrupt)

                    lowsen = 0
                Case 1 '  first sensor interrupted
                    pos = 0.5

                Case 2 '  second sensor interrupted 
                    pos = 0.5

                Case 3 ' both sensors covered
                    lowsen = 0
            End Select
        End If

        ' 45/Atan(1) converts radians to degrees. The result is half the angle that half the box
        ' width subtends at the outer radius. For the 300 by 60 box this is about 10.1 degrees, so
        ' ticks fall roughly every 5 degrees.
        winkelmax = 45 / Atan(1) * 0.5 * Atan(brede / (2 * radis))

        ' Angles are in degrees with y flipped, so 270 points straight down from the center into
        ' the box. Half-step mode with pos 0.9 starts at 270 - 3.7 step angles, and the loop then
        ' draws 14 ticks.
        startvinkel = -pos / (2 - fullstep) * winkelmax + (270 - 3 * winkelmax) - 0.25 * winkelmax

        Dim bt As New Bitmap(brede, boxhojde)
        Dim g As Graphics = Graphics.FromImage(bt)
        ' The tick pen is about half the outer arc length of one step angle. For the example box,
        ' 408 x tan(10.1 degrees) x 0.5 is about 36 pixels.
        Dim hojdepen As New Pen(Color.Blue, CInt(0.5 * radis * Tan(Atan(1) * winkelmax / 45)))
        Dim dotpen As New Pen(Color.Blue, CInt(boxhojde / 30))
        Dim edgepen As New Pen(Color.Black, 1)
        Dim lockpen As New Pen(Color.LightGreen, 4)
        Dim orgpen As New Pen(Color.Red, 2)
        Dim font As New Font("Microsoft Sans Serif", CInt(4 + boxhojde / 40))

        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit

        ' Full circles are drawn; only the part inside the bitmap shows.
        g.DrawArc(dotpen, cirkux - innerradis, cirkuy - innerradis, 2 * innerradis, 2 * innerradis, 180, 360)
        g.DrawArc(dotpen, cirkux - radis, cirkuy - radis, 2 * radis, 2 * radis, 180, 360)

        vinkel = startvinkel
        slutvinkel = vinkel + 7 * winkelmax

        If lastretning = 0 And fullstep = 1 And lastdist <> 0 Then   '  wheel in fullpos before direction changed so move half a step
            vinkel = vinkel - 0.5 * winkelmax  '   only for halfstep or quadstep
        End If
        ' Since wcount = count + countoffset - 1, labels start 7 below count in halfstep mode and
        ' 4 below in fullstep mode.
        countoffset = -6
        If fullstep = 1 Then
            countoffset = -3
        End If
        antll = 0

        ' wheel diagram update
        While vinkel < slutvinkel
            wcount = CInt(count + countoffset - 1)
            innerx = innerradis * Cos(Atan(1) * vinkel / 45) + cirkux
            innery = (-innerradis) * Sin(Atan(1) * vinkel / 45) + cirkuy
            outerx = radis * Cos(Atan(1) * vinkel / 45) + cirkux
            outery = (-radis) * Sin(Atan(1) * vinkel / 45) + cirkuy
            ' Every other tick is drawn, and an odd sensor reading moves the pattern along by one
            ' tick.
            If (antll + sensorstate) Mod 2 = 0 Then
                g.DrawLine(hojdepen, CInt(innerx), CInt(innery), CInt(outerx), CInt(outery))
                ' In full-step mode, a green line slightly behind each drawn tick marks the locked
                ' position.
                If fullstep = 1 Then
                    lockx1 = innerradis * Cos(Atan(1) * (vinkel - 0.27 * winkelmax) / 45) + cirkux
                    locky1 = (-innerradis) * Sin(Atan(1) * (vinkel - 0.27 * winkelmax) / 45) + cirkuy
                    lockx2 = radis * Cos(Atan(1) * (vinkel - 0.27 * winkelmax) / 45) + cirkux
                    locky2 = (-radis) * Sin(Atan(1) * (vinkel - 0.27 * winkelmax) / 45) + cirkuy
                    g.DrawLine(lockpen, CInt(lockx1), CInt(locky1), CInt(lockx2), CInt(locky2))
                End If
            ElseIf qstep = 1 And (antll + sensorstate) Mod 2 = 1 Then  '   Quadrature step position un-interrupted sensor
                lockx1 = innerradis * Cos(Atan(1) * (vinkel - 0.27 * winkelmax) / 45) + cirkux
                locky1 = (-innerradis) * Sin(Atan(1) * (vinkel - 0.27 * winkelmax) / 45) + cirkuy
                lockx2 = (innerradis + radis) / 2 * Cos(Atan(1) * (vinkel - 0.27 * winkelmax) / 45) + cirkux
                locky2 = (-radis) * Sin(Atan(1) * (vinkel - 0.27 * winkelmax) / 45) + cirkuy
            End If
            ' Half-step mode labels every tick and full-step mode every second one, so in both the
            ' label rises by one per step. The full-step label uses lockx2 from the lock line just
            ' drawn.
            If fullstep = 0 Then
                countoffset = countoffset + 1
                g.DrawString(Str(wcount), font, Brushes.Black, outerx - 15, outery + 5)
            Else
                If (antll Mod 2 = 0) Then
                    countoffset = countoffset + 1
                    g.DrawString(Str(wcount), font, Brushes.Black, lockx2 + 10, outery + 15)
                End If
            End If
            antll = antll + 1
            vinkel = vinkel + 0.5 * winkelmax
        End While

        g.DrawLine(orgpen, CSng(wheelbox.Size.Width / 2), 0, CSng(wheelbox.Size.Width / 2), wheelbox.Size.Height)

        g.DrawRectangle(edgepen, 0, 0, brede - 1, boxhojde - 1)
        'plot status led
        If qstep = 0 Then
            If sensorstate = 1 Then
                g.FillEllipse(Brushes.Red, CSng(wheelbox.Size.Width / 2 - 8), 0, 16, 16)
            Else
                g.FillEllipse(Brushes.Black, CSng(wheelbox.Size.Width / 2 - 8), 0, 16, 16)
            End If
            Select Case Motorsetup.senstype
                Case 0, 1
                    g.DrawString("A", font, Brushes.Black, wheelbox.Size.Width / 2 - 20, 1)
                Case 2, 3
                    g.DrawString("B", font, Brushes.Black, wheelbox.Size.Width / 2 - 20, 1)
            End Select
            g.DrawString(Str(sensorstate), font, Brushes.Black, (wheelbox.Size.Width / 2) - 40, 1)
        Else
            g.DrawString(Str(sensorstate), font, Brushes.Black, (wheelbox.Size.Width / 2) - 40, 1)   ' quadrature
            ' Quadrature: the top (A) indicator is red for readings 2 and 3, and the bottom (B)
            ' one for 1 and 3. Bit 1 maps to A and bit 0 to B.
            Select Case sensorstate
                Case 0
                    g.FillEllipse(Brushes.Black, CSng(wheelbox.Size.Width / 2 - 8), 0, 16, 16)
                    g.DrawString("A", font, Brushes.Black, wheelbox.Size.Width / 2 - 20, 1)
                    g.FillEllipse(Brushes.Black, CSng(wheelbox.Size.Width / 2 - 8), 16, 16, 16)
                    g.DrawString("B", font, Brushes.Black, wheelbox.Size.Width / 2 - 20, 17)
                Case 1
                    g.FillEllipse(Brushes.Black, CSng(wheelbox.Size.Width / 2 - 8), 0, 16, 16)
                    g.DrawString("A", font, Brushes.Black, wheelbox.Size.Width / 2 - 20, 1)
                    g.FillEllipse(Brushes.Red, CSng(wheelbox.Size.Width / 2 - 8), 16, 16, 16)
                    g.DrawString("B", font, Brushes.Black, wheelbox.Size.Width / 2 - 20, 17)
                Case 2
                    g.FillEllipse(Brushes.Red, CSng(wheelbox.Size.Width / 2 - 8), 0, 16, 16)
                    g.DrawString("A", font, Brushes.Black, wheelbox.Size.Width / 2 - 20, 1)
                    g.FillEllipse(Brushes.Black, CSng(wheelbox.Size.Width / 2 - 8), 16, 16, 16)
                    g.DrawString("B", font, Brushes.Black, wheelbox.Size.Width / 2 - 20, 17)
                Case 3
                    g.FillEllipse(Brushes.Red, CSng(wheelbox.Size.Width / 2 - 8), 0, 16, 16)
                    g.DrawString("A", font, Brushes.Black, wheelbox.Size.Width / 2 - 20, 1)
                    g.FillEllipse(Brushes.Red, CSng(wheelbox.Size.Width / 2 - 8), 16, 16, 16)
                    g.DrawString("B", font, Brushes.Black, wheelbox.Size.Width / 2 - 20, 17)
            End Select
        End If
        ' This Readmem is a read, so its reply does not lead to another wheel redraw.
        Vs_TrackBar.Value = Readmem("D", 16)
        Vs_TrackBar.Update()
        VSdisplay.Text = FormatNumber(Vs_TrackBar.Value, 0)
        VSdisplay.Update()
        g.Dispose()
        For Each p As Pen In {hojdepen, dotpen, edgepen, lockpen, orgpen}
            p.Dispose()
        Next
        font.Dispose()
        ' The new bitmap is assigned before the old one is disposed, so the picture box never
        ' shows a disposed image.
        Dim oldwheel As Image = wheelbox.Image
        wheelbox.Image = bt
        If oldwheel IsNot Nothing Then oldwheel.Dispose()

        wheelbox.Update()
    End Sub


    Private Sub video()

    End Sub

    ''' <summary>
    ''' Makes sure the active motor's setup is loaded, then sets the current bar limit and picks the
    ''' step mode from the sensor type. The CPR shown follows the mode: with a full-step count of
    ''' 48, half step shows 96 and quadrature 192. A sensor type outside 0 to 4 leaves fullstep and
    ''' qstep unchanged and shows no definition.
    ''' </summary>
    Private Sub readmotorsetup()

        Dim motordef As String
        If curmotorconfig <> lastactivemotor Then
            Call Motorsetup.getmotorconfig(lastactivemotor)
        End If
        motordef = ""
        ' A limit of 0 or less leaves the bar maximum as it was.
        If Motorsetup.maxsupplycur > 0 Then  ' faste værdier til begrænsning af powerforbrug
            mAbar.Maximum = Motorsetup.maxsupplycur
        End If


        Select Case Motorsetup.senstype
            Case 0
                motordef = "Sensor: A Halfstep CPR:" & Str(Motorsetup.fullcpr * 2)
                fullstep = 0
                qstep = 0
            Case 1
                motordef = "Sensor: A Fullstep CPR:" & Str(Motorsetup.fullcpr)
                fullstep = 1
                qstep = 0
            Case 2
                motordef = "Sensor: B Halfstep CPR:" & Str(Motorsetup.fullcpr * 2)
                fullstep = 0
                qstep = 0
            Case 3
                motordef = "Sensor: B Fullstep CPR:" & Str(Motorsetup.fullcpr)
                fullstep = 1
                qstep = 0
            Case 4
                motordef = "Sensor A-B Quadrature CPR:" & Str(Motorsetup.fullcpr * 4)
                fullstep = 0
                qstep = 1

        End Select
        Configdisplay.Text = "Motor #" & Trim(Str(lastactivemotor)) & " " & motordef
        MotorID.Text = Trim(Motorsetup.motornavn)
    End Sub

    Private Sub setzero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles setzero.Click
        ' Sends Z0 through SendContCom, whose Z reply refreshes the position display.
        Call SendContCom("Z0")

    End Sub

    Private Sub selmot_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles selmot.SelectedIndexChanged
        ' Motors 3 and 4 show the sensor calibration panel and read their LED current at 55 plus
        ' 24 per motor after the first: motor 3 reads address 103.
        motornr = 1 + selmot.SelectedIndex
        If (motornr >= 3) Then
            Sensorcalbox.Visible = True
            Senscurrent.Text = Trim(Str(Readmem("", Trim(Str(55 + 24 * (motornr - 1))))))
        End If

        If (motornr <= 2) Then
            Sensorcalbox.Visible = False
        End If
        ' The M command makes the controller switch motors. Its reply refreshes the active motor
        ' state in SendContCom.
        Call SendContCom("M" & Trim(Str(motornr)))
        If curmotorconfig <> motornr Then
            Call Motorsetup.getmotorconfig(motornr)
        End If

        If Motorsetup.spindleapp.Checked = True Then
            spindel.Visible = True
            ' With the spindle option, the L-type maximum stroke is read from the motor's block at
            ' spinadr.
            maxstrokebox.Text = Readmem("L", spinadr + 5 * (motornr - 1))
        Else
            spindel.Visible = False
        End If

    End Sub

    Private Sub Vs_TrackBar_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Vs_TrackBar.MouseUp
        ' Written only when the mouse is released, as "WD", the value, then "@16". Scroll and
        ' ValueChanged only update the label, so dragging does not flood the port.
        Call SendContCom("WD" & Trim(Str(Vs_TrackBar.Value)) & "@16")

    End Sub

    Private Sub Vs_TrackBar_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Vs_TrackBar.Scroll
        VSdisplay.Text = FormatNumber(Vs_TrackBar.Value, 0)
        VSdisplay.Update()

    End Sub

    Private Sub vuquick_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles vuquick.KeyDown
        If GetAsyncKeyState(Windows.Forms.Keys.Enter) Then
            ' Enter writes the box text to address 18 with no type letter. The three handlers that
            ' follow do the same for addresses 19, 20 and 21.
            Call SendContCom("W" & Trim(vuquick.Text) & "@18")
        End If
    End Sub

    Private Sub suquick_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles suquick.KeyDown
        If GetAsyncKeyState(Windows.Forms.Keys.Enter) Then
            Call SendContCom("W" & Trim(suquick.Text) & "@19")
        End If
    End Sub

    Private Sub vdquick_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles vdquick.KeyDown
        If GetAsyncKeyState(Windows.Forms.Keys.Enter) Then
            Call SendContCom("W" & Trim(vdquick.Text) & "@20")
        End If
    End Sub


    Private Sub sdquick_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles sdquick.KeyDown
        If GetAsyncKeyState(Windows.Forms.Keys.Enter) Then

            Call SendContCom("W" & Trim(sdquick.Text) & "@21")

        End If
    End Sub

    Private Sub ccwpctquick_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ccwpctquick.KeyDown
        If GetAsyncKeyState(Windows.Forms.Keys.Enter) Then
            ' Writes to the active motor's ccw address, the same address setpoweron reads back.
            Call SendContCom("W" & Trim(ccwpctquick.Text) & "@" & Trim(Str(57 + 24 * (lastactivemotor - 1))))
        End If

    End Sub

    Private Sub cwpctquick_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cwpctquick.KeyDown
        If GetAsyncKeyState(Windows.Forms.Keys.Enter) Then
            Call SendContCom("W" & Trim(cwpctquick.Text) & "@" & Trim(Str(56 + 24 * (lastactivemotor - 1))))
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter tunes Vs toward a target RPM. Vs rises by 100 per step, from 100 up to at
    ''' most 5000; each step writes Vs, moves 10 steps and measures the speed. The final Vs is
    ''' interpolated between the last two steps, and the motor is then sent back to where it
    ''' started.
    ''' </summary>
    Private Sub tunerpmbox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tunerpmbox.KeyDown
        Dim dotopp, motorcurpos As Integer
        Dim voff, speedvs As Integer
        Dim value, temp, tunerpm, sensu As Single
        Dim corx As Boolean
        If GetAsyncKeyState(Windows.Forms.Keys.Enter) Then
            corx = False
            sensu = 0.01

            tunerpm = Val(tunerpmbox.Text)
            ' Targets below 1 RPM are raised to 1.
            If tunerpm < 1.0 Then tunerpm = 1.0
            voff = 5000
            speedvs = 100
            dotopp = 0
            Call addtoinfo("Speedtuning to" & Str(tunerpm) & " RPM", Color.Black)
            ' The starting position is read before logging is muted, so the motor can be returned
            ' to it at the end.
            motorcurpos = curmotorpos()

            gemlog = Lognone.Checked
            Lognone.Checked = True
            Currentwarning.Visible = False
            While value < tunerpm And speedvs < 4950

                temp = value
                dotopp = dotopp + 1
                speedvs = dotopp * 100

                Call SendContCom("WD" & Trim(Str(speedvs)) & "@16") ' Set VS
                Call SendContCom("S10")

                value = Pcbm_control.velocitycalc()
                If value > 3 Then
                    corx = True
                End If
                Vs_TrackBar.Value = speedvs
                If value < 100 And value > 0 Then
                    speedbar.Value = value
                End If
                VSdisplay.Text = Vs_TrackBar.Value
                Vs_TrackBar.Update()
                VSdisplay.Update()

                ' A timeout reply above Vs 2500 aborts the tuning. Vs stays at its last value and
                ' the motor is not moved back.
                If InStr(moverespons, "out!") > 0 And speedvs > 2500 Then
                    MsgBox("Motor Time out!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "RPM tuning")
                    Lognone.Checked = gemlog
                    Exit Sub
                End If
                ' A current warning raised during the test move lowers the target to the speed
                ' just measured, so the loop ends at its next check.
                If Currentwarning.Visible = True Then
                    tunerpm = value
                    tunerpmbox.Text = Trim(Str(Int(value)))
                    Currentwarning.Visible = False
                End If
            End While
            ' Linear interpolation between the last two steps: with 40 RPM at Vs 1100, 60 RPM at
            ' 1200 and a target of 50, Vs becomes 1100 + 100 x 10 / 20 = 1150. If the speed did
            ' not rise at the last step, the last Vs is kept.
            If value > temp Then
                If value > tunerpm Then
                    If Not value - temp = 0 Then
                        speedvs = (dotopp - 1) * 100 + 100 * (tunerpm - temp) / (value - temp)
                    End If
                End If
            Else
                speedvs = 100 * dotopp
            End If

            Call SendContCom("WD" & Trim(Str(speedvs)) & "@16") ' Set VS
            Vs_TrackBar.Value = speedvs
            VSdisplay.Text = Vs_TrackBar.Value
            Vs_TrackBar.Update()
            VSdisplay.Update()
            ' G with the saved position moves the selected motor back.
            Call SendContCom("G" & Trim(Str(motorcurpos))) ' move selected motor back to its start position
            Lognone.Checked = gemlog
        End If
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim comstr As String
        If qstep = 0 Then
            ' One revolution forward and back: with a full-step count of 24, half step sends
            ' "S48,S-48", full step "S24,S-24" and quadrature "S96,S-96".
            comstr = Trim(Str(Motorsetup.fullcpr * (2 - fullstep)))

        Else
            comstr = Trim(Str(Motorsetup.fullcpr * 4))
        End If

        comstr = "S" & comstr & ",S-" & comstr
        ManuelCommand.Text = Trim(comstr)
        ManuelCommand.Update()
        Call ManuelSend_Click(sender, e)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim comstr As String
        Dim steps, motormul As Integer
        Dim stepmotor, tomotor As String
        stepmotor = ""
        tomotor = ""
        comstr = ""


        ' Only motors 1 and 2 are handled. For others nothing is read, so the command is built
        ' from empty parts and zero steps.
        Select Case lastactivemotor
            Case 1
                comstr = Trim(Str(Motorsetup.fullcpr * (2 - fullstep)))
                steps = Readmem("D", 77)
                motormul = Readmem("", 76)
                stepmotor = "M1"
                tomotor = "M2"
            Case 2
                comstr = Trim(Str(Motorsetup.fullcpr * (2 - fullstep)))
                steps = Readmem("D", 53)
                motormul = Readmem("", 52)
                stepmotor = "M2"
                tomotor = "M1"
        End Select
        Dim sub1, sub2 As Integer
        sub1 = 0
        ' Mode values 1 and 3 use the stored step count as is; any other value doubles it.
        Select Case motormul
            Case 1
                sub1 = 1
            Case 3
                sub1 = 1
        End Select

        sub2 = steps * (2 - sub1)
        ' With motor 1 active, a half-step count of 24, 10 stored steps and mode 0, the result is
        ' "S48,M2,S20,M1,S-48,M2,S-20,M1".
        comstr = "S" & comstr & "," & tomotor & ",S" & Trim(Str(sub2)) & "," & stepmotor & ",S-" & comstr
        comstr = comstr & "," & tomotor & ",S-" & Trim(Str(sub2)) & "," & stepmotor

        ManuelCommand.Text = Trim(comstr)
        ManuelCommand.Update()
        Call ManuelSend_Click(sender, e)
    End Sub

    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim comstr As String

        ' Sends this sequence, then "Q-", and leaves the first sequence in the box so it can be
        ' sent again by hand.
        comstr = "Q,M1,S1,M2,S2,M1,X100"
        ManuelCommand.Text = Trim(comstr)
        ManuelCommand.Update()
        Call ManuelSend_Click(sender, e)
        comstr = "Q-"
        ManuelCommand.Text = Trim(comstr)
        ManuelCommand.Update()
        Call ManuelSend_Click(sender, e)
        comstr = "Q,M1,S1,M2,S2,M1,X100"
        ManuelCommand.Text = Trim(comstr)

    End Sub

    Private Sub Vs_TrackBar_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Vs_TrackBar.ValueChanged
        VSdisplay.Text = FormatNumber(Vs_TrackBar.Value, 0)
        VSdisplay.Update()
    End Sub

    ''' <summary>
    ''' Calibrates the spindle end stop. It stores the maximum stroke in two parts, drives toward
    ''' ten times the stored stroke, and expects a timeout as the sign of the hard stop. It then
    ''' sets the position to the stroke, backs off 10 steps at a time with raised torque while moves
    ''' still time out, and restores the speed.
    ''' </summary>
    Private Sub endstopcal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles endstopcal.Click
        Dim comstr, resm As String
        Dim ndx, mdx As Integer
        Dim maxstroke As Long
        Dim stopskridt, speed As Integer
        Call SendContCom("Q-")
        maxstroke = Val(maxstrokebox.Text)
        ' The stroke is split at 65536: 70000 is stored as high part 1 at the block's address + 2
        ' and low part 4464 at its base address.
        mdx = Int(maxstroke / 65536)
        If mdx < 0 Then mdx = 0
        ndx = maxstroke - mdx * 256 * 256
        Call SendContCom("WD" & Trim(Str(ndx)) & "@" & Trim(Str(spinadr + 5 * (motornr - 1))))
        Call SendContCom("WD" & Trim(Str(mdx)) & "@" & Trim(Str(spinadr + 2 + 5 * (motornr - 1))))

        Dim maxstep As Long

        maxstep = Readmem("L", spinadr + 5 * (motornr - 1))
        comstr = "G" & Trim(Str(maxstep * 10))
        Call SendContCom(comstr)
        ' No timeout text in the move reply means no stop was hit, and calibration stops there.
        If InStr(1, moverespons, "Time out") = 0 Then
            MsgBox("Can not detect endstop", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Motor calibration")
            Exit Sub
        End If
        Call addtoinfo("Hard stop detected", Color.Black)
        resm = moverespons
        comstr = "Z" & Trim(Str(maxstep))
        Call SendContCom(comstr)
        stopskridt = 0
        ' The timeout text is put back after the Z command replaced it, so the back-off loop runs
        ' at least once.
        moverespons = resm
        speed = Readmem("D", 16)

        Dim vstally As Integer

        vstally = speed * 1.4

        ' Vs is raised by 40 percent for the back-off, up to 4500.
        If vstally > 4500 Then vstally = 4500
        Call SendContCom("WD" & Trim(Str(vstally)) & "@16")   '  Set VS turqe to high
        While InStr(1, moverespons, "Time out") > 0 And stopskridt < 15
            Call SendContCom("S-10")  '  10 step retur
            stopskridt = stopskridt + 1
        End While

        Call SendContCom("WD" & Trim(Str(speed)) & "@16")    '  reset speed
        Vs_TrackBar.Value = speed
        Vs_TrackBar.Update()
        Call SendContCom("S0")
        ' Fourteen or more back-off steps are reported as a stuck motor.
        If stopskridt >= 14 Then
            MsgBox("Motor stuck - push ", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Motor calibration")

        End If

    End Sub

    Private Sub Motorlab_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With Motorlog checked, replies starting with R are left out of the log.
        Motorlog.Checked = True
    End Sub

    Private Sub showmicropulse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showmicropulse.Click
        Micropulse.Show()
    End Sub

    ''' <summary>
    ''' Sets or reads the sensor LED current, runs a sampling sequence and plots the mV values it
    ''' returns. A box value above 0 is written to the motor's address 55 plus 24 per motor after
    ''' the first; otherwise the stored value is read back into the box.
    ''' </summary>
    Private Sub Senscal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Senscal.Click
        Dim restx() As Integer
        Dim temp As Integer = 0
        Dim pos, posk, schangeno, change, currentled As Integer
        Dim linestart As Integer
        Dim fvalue As String
        Dim voltstep, numsample As Integer
        Dim comms As String
        change = 0
        currentled = Val(Senscurrent.Text)
        If currentled > 0 Then
            comms = "W" & Trim(Str(currentled)) & "@" & Trim(Str(55 + 24 * (motornr - 1))) & ",M" & Trim(Str(motornr))
            Call SendContCom(comms)
        Else
            Senscurrent.Text = Trim(Str(Readmem("", Trim(Str(55 + 24 * (motornr - 1))))))
            Senscurrent.Update()
        End If
        voltstep = Val(number_tp.Text)
        numsample = Val(number_mp.Text)
        ' A count below 2 falls back to 50 samples, and a sample number below 1 to 10. The
        ' corrected values are written back to the boxes.
        If voltstep < 2 Then
            voltstep = 50
            schangeno = 0
            number_tp.Text = Trim(Str(voltstep))
            number_tp.Update()
        End If
        If numsample < 1 Then
            numsample = 10
            number_mp.Text = Trim(Str(numsample))
            number_mp.Update()
        End If


        ' Indices 0 to voltstep exist; samples are stored from index 1, so index 0 stays 0.
        ReDim restx(voltstep)

        comms = "Q-,A" & Trim(Str(motornr)) & ",Q,U" & Trim(Str(numsample)) & ",X" & Trim(Str(voltstep))
        Call SendContCom(comms)

        pos = InStr(motorrespons, "mV:")  ' find first sample line in the response
        posk = 1
        ' Each sample runs from an "mV:" label to the next "ensor". Digits and minus signs give
        ' the value, and a change of sign from the previous sample is counted in change.
        While pos > 0
            linestart = InStr(pos, motorrespons, "ensor")  'find start of next detail line
            fvalue = Mid(motorrespons, pos, linestart - pos)
            fvalue = Regex.Replace(fvalue, "[^-\d]", "")
            restx(posk) = Val(fvalue)
            pos = InStr(linestart + 1, motorrespons, "mV:")
            If temp * restx(posk) < 0 Then
                change = change + 1
            End If
            If change > 3 And schangeno = 1 Then
                pos = 0
            End If
            temp = restx(posk)
            posk = posk + 1
        End While
        comms = "Q-"
        Call SendContCom(comms)
        If (schangeno = 1) Then
            number_tp.Text = Trim(Str(posk - 1))
            number_tp.Update()
        End If
        drawsenscal(restx)
    End Sub
    ''' <summary>
    ''' Plots the samples in the wheel box. Values are in mV on a 6 V scale centered on 0, with grid
    ''' lines every 0.5 V from -2.5 to 2.5 V. Dashed red lines mark the highest and lowest sample,
    ''' and a red bar at the right spans them, with a tick at their midpoint.
    ''' </summary>
    Private Sub drawsenscal(ByVal sensval As Array)
        Dim brede, boxhojde, prev_y, prev_x, radis As Integer
        Dim i, totsteps, tickDist As Integer
        Dim point_x, point_y, cur_x As Long
        Dim Smax As Integer = -150000
        Dim Smin As Integer = 150000
        Dim g As Graphics
        brede = wheelbox.Size.Width
        boxhojde = wheelbox.Size.Height
        Dim bt As New Bitmap(brede, boxhojde)
        g = Graphics.FromImage(bt)

        Dim linepen As New Pen(Color.Blue, 1)   '   plot line between samples
        Dim mainpen As New Pen(Color.Black, 3)  '   main vertical line
        Dim linepen0 As New Pen(Color.LightGreen, 1)    '   skala line 0.5V
        Dim linepen1 As New Pen(Color.Red, 2)   '   main line
        Dim linepen3 As New Pen(Color.Red, 1)    '   lines Smax and Smin
        Dim font As New Font("Microsoft Sans Serif", CInt(4 + boxhojde / 40))

        linepen3.DashStyle = Drawing2D.DashStyle.DashDot

        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit

        point_y = boxhojde / 2
        Dim Vmax, Vmin, VertStep As Integer
        Vmax = 6000
        ' mV per pixel, rounded to an integer: a box 60 high gives 100. A value of 1000 mV is then
        ' drawn 20 pixels from the top, the same row as its grid line.
        VertStep = Vmax / boxhojde
        Vmin = -(Vmax / 2)
        Vmax = Vmax / 2
        point_x = brede * 0.1
        For i = -2500 To 2500 Step 500
            g.DrawLine(linepen0, point_x, CSng(boxhojde - (i - Vmin) / VertStep), brede, CSng(boxhojde - (i - Vmin) / VertStep))
            g.DrawString(FormatNumber(i / 1000, 2) & "V", font, Brushes.Black, 1, -CInt(boxhojde * 0.03) + CInt(boxhojde - (i - Vmin) / VertStep))
        Next
        g.DrawLine(mainpen, point_x, point_y, brede - 10, point_y)




        ' Counts from index 1 to UBound, so index 0 of the array is not plotted.
        totsteps = UBound(sensval) - LBound(sensval)
        ' Horizontal space after the 10 percent label margin, spread evenly and rounded to whole
        ' pixels: width 300 and 50 samples give 270 / 50, stored as 5.
        tickDist = (brede - point_x) / totsteps
        radis = 2
        prev_y = 0
        prev_x = -1
        ' The extremes start at the edges of the 6000 mV scale, so the first sample replaces both.
        Smax = -6000
        Smin = 6000
        For i = 1 To totsteps
            point_y = (boxhojde / 2) - (sensval(i) / VertStep)
            cur_x = point_x + tickDist * (i - 1)
            g.FillEllipse(Brushes.Red, CSng(cur_x - radis), CSng(point_y - radis), CSng(radis * 2), CSng(radis * 2))
            If (i > 1) Then
                g.DrawLine(linepen, prev_x, prev_y, cur_x, point_y)
            End If
            If sensval(i) > Smax Then
                Smax = sensval(i)
            End If
            If sensval(i) < Smin Then
                Smin = sensval(i)
            End If
            prev_x = cur_x
            prev_y = point_y
        Next i

        g.DrawLine(linepen3, point_x, CSng(boxhojde - (Smax - Vmin) / VertStep), brede, CSng(boxhojde - (Smax - Vmin) / VertStep))
        g.DrawLine(linepen3, point_x, CSng(boxhojde - (Smin - Vmin) / VertStep), brede, CSng(boxhojde - (Smin - Vmin) / VertStep))
        g.DrawLine(linepen1, brede - 5, CSng(boxhojde - (Smax - Vmin) / VertStep), brede - 5, CSng(boxhojde - (Smin - Vmin) / VertStep))
        g.DrawLine(linepen1, brede - 8, CSng(boxhojde - (((Smin + Smax) / 2) - Vmin) / VertStep), brede, CSng(boxhojde - (((Smin + Smax) / 2) - Vmin) / VertStep))
        g.Dispose()
        For Each p As Pen In {linepen, mainpen, linepen0, linepen1, linepen3}
            p.Dispose()
        Next
        font.Dispose()
        Dim oldwheel As Image = wheelbox.Image
        wheelbox.Image = bt
        If oldwheel IsNot Nothing Then oldwheel.Dispose()

        wheelbox.Update()


    End Sub
End Class

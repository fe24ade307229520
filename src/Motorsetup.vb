''' <summary>
''' Holds the setup of one motor as read from the controller's memory.
''' </summary>
Public Class Motorsetup
    Public motornavn As String
    Public senstype As Integer
    Public fullcpr As Integer
    Public maxsupplycur As Integer

    ''' <summary>
    ''' Reads the block of motor 1..4, which starts at Motorlab.mem(motor), and makes it the current config.
    ''' </summary>
    Public Sub getmotorconfig(ByVal motor As Integer)
        Dim b, i As Integer
        b = Motorlab.mem(motor)
        maxsupplycur = Motorlab.Readmem("D", b + 10)
        senstype = Motorlab.Readmem("", b + 12)
        fullcpr = Motorlab.Readmem("D", b + 13)
        spindleapp.Checked = (Motorlab.Readmem("", b + 15) = 1)
        motornavn = ""
        For i = 16 To 23
            motornavn = motornavn & Chr(Motorlab.Readmem("", b + i))
        Next
        motornavn = Trim(motornavn)
        Motorlab.curmotorconfig = motor
    End Sub
End Class

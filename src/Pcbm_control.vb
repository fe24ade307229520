''' <summary>
''' FTDI D2XX link to the controller, with the shared state the forms use, and the program's start.
''' </summary>
Module Pcbm_control
    Public Declare Function FT_GetNumberOfDevices Lib "FTD2XX.DLL" Alias "FT_ListDevices" (ByRef arg1 As Integer, ByVal arg2 As String, ByVal dwFlags As Integer) As Integer
    Public Declare Function FT_GetDeviceString Lib "FTD2XX.DLL" Alias "FT_ListDevices" (ByVal arg1 As Integer, ByVal arg2 As String, ByVal dwFlags As Integer) As Integer
    Public Declare Function FT_OpenByDescription Lib "FTD2XX.DLL" Alias "FT_OpenEx" (ByVal arg1 As String, ByVal arg2 As Integer, ByRef lngHandle As Integer) As Integer
    Public Declare Function FT_Close Lib "FTD2XX.DLL" (ByVal lngHandle As Integer) As Integer
    Public Declare Function FT_ResetDevice Lib "FTD2XX.DLL" (ByVal lngHandle As Integer) As Integer
    Public Declare Function FT_Purge Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByVal lngMask As Integer) As Integer
    Public Declare Function FT_SetBaudRate Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByVal lngBaudRate As Integer) As Integer
    Public Declare Function FT_SetDataCharacteristics Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByVal byWordLength As Byte, ByVal byStopBits As Byte, ByVal byParity As Byte) As Integer
    Public Declare Function FT_SetFlowControl Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByVal intFlowControl As Short, ByVal byXonChar As Byte, ByVal byXoffChar As Byte) As Integer
    Public Declare Function FT_ClrRts Lib "FTD2XX.DLL" (ByVal lngHandle As Integer) As Integer
    Public Declare Function FT_ClrDtr Lib "FTD2XX.DLL" (ByVal lngHandle As Integer) As Integer
    Public Declare Function FT_SetDtr Lib "FTD2XX.DLL" (ByVal lngHandle As Integer) As Integer
    Public Declare Function FT_GetQueueStatus Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByRef lngRxBytes As Integer) As Integer
    Public Declare Function FT_Read_String Lib "FTD2XX.DLL" Alias "FT_Read" (ByVal lngHandle As Integer, ByVal lpvBuffer As String, ByVal lngBufferSize As Integer, ByRef lngBytesRead As Integer) As Integer
    Public Declare Function FT_Write_String Lib "FTD2XX.DLL" Alias "FT_Write" (ByVal lngHandle As Integer, ByVal lpvBuffer As String, ByVal lngBufferSize As Integer, ByRef lngBytesWritten As Integer) As Integer

    Public Const FT_OK As Integer = 0
    Public Const FT_LIST_NUMBER_ONLY As Integer = &H80000000
    Public Const FT_LIST_BY_INDEX As Integer = &H40000000
    Public Const FT_OPEN_BY_SERIAL_NUMBER As Integer = 1
    Public Const FT_OPEN_BY_DESCRIPTION As Integer = 2
    Public Const FT_DATA_BITS_8 As Byte = 8
    Public Const FT_STOP_BITS_1 As Byte = 0
    Public Const FT_PARITY_NONE As Byte = 0
    Public Const FT_FLOW_NONE As Short = &H0
    Public Const FT_PURGE_RX As Integer = 1
    Public Const FT_PURGE_TX As Integer = 2

    Public FT_Status As Integer
    Public FT_Handle As Integer
    Public FT_RxQ_Bytes As Integer
    Public FT_Serial_Number As String
    Public FT_Description As String
    ''' <summary>
    ''' Step time in us of the last move reply, set by SendContCom from "Steptime(us)=".
    ''' </summary>
    Public steptimeus As Integer

    Public Sub Write_Data_String(ByVal s As String)
        Dim written As Integer
        FT_Status = FT_Write_String(FT_Handle, s, Len(s), written)
    End Sub

    Public Sub Sleep(ByVal ms As Integer)
        System.Threading.Thread.Sleep(ms)
    End Sub

    ''' <summary>
    ''' Speed of the active motor in RPM from the last step time: one turn is fullcpr counts in
    ''' fullstep, twice that in halfstep and four times in quadrature. 0 when the motor stands.
    ''' </summary>
    Public Function velocitycalc() As Single
        Dim countsprturn As Integer
        If steptimeus = 0 Then Return 0
        If Motorlab.qstep = 1 Then
            countsprturn = Motorsetup.fullcpr * 4
        Else
            countsprturn = Motorsetup.fullcpr * (2 - Motorlab.fullstep)
        End If
        Return 60000000 / (steptimeus * countsprturn)
    End Function

    ''' <summary>
    ''' Runs Motorlab's default instance, through which Micropulse reads and drives it.
    ''' </summary>
    Public Sub Main()
        ' Motorlab ends the program with End, which skips disposing it; Mono would then dispose it from
        ' its finalizer after its fonts are gone and fail laying it out, so it is disposed at exit.
        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf My.Forms.Motorlab.Dispose
        Application.Run(Motorlab)
    End Sub
End Module

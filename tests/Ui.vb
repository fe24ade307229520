<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program as Sub Main does, on one UI thread that all tests share, and drives its forms
''' there: message boxes are answered from a timer, keys are held down through the X server's XTEST
''' extension so that GetAsyncKeyState sees them, mouse events are raised on the control.
''' </summary>
Friend Module Ui
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XKeysymToKeycode Lib "libX11.so.6" (ByVal display As IntPtr, ByVal keysym As IntPtr) As Byte
    Private Declare Function XAutoRepeatOff Lib "libX11.so.6" (ByVal display As IntPtr) As Integer
    Private Declare Function XSync Lib "libX11.so.6" (ByVal display As IntPtr, ByVal discard As Boolean) As Integer
    Private Declare Function XTestFakeKeyEvent Lib "libXtst.so.6" (ByVal display As IntPtr, ByVal keycode As Integer, ByVal press As Boolean, ByVal delay As IntPtr) As Integer
    Private Declare Function XTestFakeMotionEvent Lib "libXtst.so.6" (ByVal display As IntPtr, ByVal screen As Integer, ByVal x As Integer, ByVal y As Integer, ByVal delay As IntPtr) As Integer
    Private Declare Function XTestFakeButtonEvent Lib "libXtst.so.6" (ByVal display As IntPtr, ByVal button As Integer, ByVal press As Boolean, ByVal delay As IntPtr) As Integer

    Public Const XK_Return As Integer = &HFF0D
    Public Const XK_Escape As Integer = &HFF1B
    Public Const XK_Up As Integer = &HFF52
    Public Const XK_Down As Integer = &HFF54

    Private lab As Twindemo.Motorlab
    Private display As IntPtr

    ''' <summary>
    ''' Runs body on the UI thread with the program's Motorlab, starting the program on first use and
    ''' closing Micropulse afterwards, so that no test leaves it to the next.
    ''' </summary>
    Public Sub Run(ByVal body As Action(Of Twindemo.Motorlab))
        If lab Is Nothing Then
            Dim t As New Threading.Thread(AddressOf Twindemo.Pcbm_control.Main)
            t.IsBackground = True
            t.SetApartmentState(Threading.ApartmentState.STA)
            t.Start()
            Dim sw = Stopwatch.StartNew()
            Do Until Application.OpenForms.Count > 0 AndAlso Application.OpenForms(0).IsHandleCreated
                Assert.True(sw.ElapsedMilliseconds < 20000, "Motorlab did not open")
                Threading.Thread.Sleep(50)
            Loop
            lab = Application.OpenForms(0)
            display = XOpenDisplay(IntPtr.Zero)
            XAutoRepeatOff(display)
            lab.Invoke(Sub() Until(Function() lab.version.Text.StartsWith("Twindemo")))
        End If
        lab.Invoke(Sub()
                       Try
                           body(lab)
                       Finally
                           For Each f In Application.OpenForms.OfType(Of Twindemo.Micropulse)().ToList()
                               f.Close()
                           Next
                       End Try
                   End Sub)
    End Sub

    ''' <summary>
    ''' Lets the program handle its events until done returns True; fails after 20 s.
    ''' </summary>
    Public Sub Until(ByVal done As Func(Of Boolean))
        Dim sw = Stopwatch.StartNew()
        Do Until done()
            Assert.True(sw.ElapsedMilliseconds < 20000, "timed out")
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Shows a form as the active window, through show where given, and waits until its Activated
    ''' handler has run.
    ''' </summary>
    Public Sub Open(ByVal f As Form, Optional ByVal show As Action = Nothing)
        Dim seen As Boolean = show Is Nothing AndAlso Form.ActiveForm Is f
        Dim mark As EventHandler = Sub(s, e) seen = True
        AddHandler f.Activated, mark
        Try
            If show Is Nothing Then f.Show() Else show()
            Dim sw = Stopwatch.StartNew()
            Until(Function()
                      ' As the user's click does, through the window manager, which refuses a
                      ' program's own requests once the user has typed.
                      If sw.ElapsedMilliseconds Mod 1000 < 20 Then Wmctrl("-a " & f.Text)
                      Return seen
                  End Function)
        Finally
            RemoveHandler f.Activated, mark
        End Try
    End Sub

    ''' <summary>
    ''' Runs wmctrl, which asks the window manager as a user's pager does, and returns its output.
    ''' </summary>
    Public Function Wmctrl(ByVal args As String) As String
        Using p = Process.Start(New ProcessStartInfo("wmctrl", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

    ''' <summary>
    ''' Runs body and answers every message box it shows by clicking button; returns their texts.
    ''' </summary>
    Public Function Answering(ByVal button As String, ByVal body As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If f.GetType().Name = "MessageBoxForm" And f.Visible Then
                                           texts.Add(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                                           f.Controls.OfType(Of Button)().First(Function(b) b.Text = button).PerformClick()
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            body()
        Finally
            timer.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>
    ''' Holds a key down while the program handles it on target, as a user presses it: the X server
    ''' sends the key to the focused control, and its KeyDown handlers run while the key is down.
    ''' </summary>
    Public Sub Press(ByVal target As Control, ByVal keysym As Integer)
        Dim seen As Boolean
        Dim mark As KeyEventHandler = Sub(s, e) seen = True
        Open(target.FindForm())
        target.Focus()
        AddHandler target.KeyDown, mark
        Try
            Hold(keysym, Sub() Until(Function() seen))
        Finally
            RemoveHandler target.KeyDown, mark
        End Try
    End Sub

    ''' <summary>
    ''' Runs body while the key is held down.
    ''' </summary>
    Public Sub Hold(ByVal keysym As Integer, ByVal body As Action)
        Dim code As Integer = XKeysymToKeycode(display, New IntPtr(keysym))
        XTestFakeKeyEvent(display, code, True, IntPtr.Zero)
        XSync(display, False)
        Try
            body()
        Finally
            XTestFakeKeyEvent(display, code, False, IntPtr.Zero)
            XSync(display, False)
            Application.DoEvents()
        End Try
    End Sub

    ''' <summary>
    ''' Clicks the left mouse button at a point on the screen, through the X server as a user does.
    ''' </summary>
    Public Sub Click(ByVal p As Point)
        XTestFakeMotionEvent(display, -1, p.X, p.Y, IntPtr.Zero)
        XTestFakeButtonEvent(display, 1, True, IntPtr.Zero)
        XTestFakeButtonEvent(display, 1, False, IntPtr.Zero)
        XSync(display, False)
    End Sub

    ''' <summary>
    ''' Raises a mouse event on a control, e.g. "OnMouseUp", as a click or release there does.
    ''' </summary>
    Public Sub Mouse(ByVal target As Control, ByVal handler As String)
        GetType(Control).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(target, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
    End Sub
End Module

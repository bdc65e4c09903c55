' The program keeps its state in Module1 and uses fixed file numbers, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Working folders for the tests: a copy of the test output, which holds the program, the stand-ins,
''' the files the program ships and the sample inputs.
''' </summary>
Friend Module Work

    Public ReadOnly Data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
    Private ReadOnly Made As New List(Of String)

    Public Function NewFolder(ByVal Copy As Boolean) As String
        Dim Dir As String = Path.Combine(Path.GetTempPath(), "gc2test_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dir)
        Made.Add(Dir)
        If Copy Then
            For Each Name As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
                IO.File.Copy(Name, Path.Combine(Dir, Path.GetFileName(Name)))
            Next
        End If
        ChDir(Dir)
        Return Dir
    End Function

    ''' <summary>
    ''' The state Load leaves for the sample batch file in a copied folder, after the window of the
    ''' previous test exits (which closes the files left open): the names Load sets around its call
    ''' of Geninit (the program folder is the current folder), and Geninit.
    ''' </summary>
    Public Function Start() As fGencalc
        Dim Previous As New fGencalc
        Previous.MenuItem4.PerformClick()
        Olddir = CurDir()
        Appdir = NewFolder(True)
        Configdir = Appdir
        Genlogfile = Appdir & "\GENCALC2.LOG"
        Gcrules = Appdir & "\GENCALC2.RUL"
        Gcsimctr = Appdir & "\DSCSM045_GC2.CTR"
        Module1.File(1) = "SAMPLE.MZB"
        Geninit()
        GENCALC2REX = Gcddir & "GENCALC2.REX"
        GENCALC2RSU = Gcddir & "GENCALC2.RSU"
        GENCALC2TMP = Gcddir & "GENCALC2.TMP"
        GENCALC2RMN = Gcddir & "GENCALC2.RMN"
        GENCALC2RSR = Gcddir & "GENCALC2.RSR"
        GENCALC2RDE = Gcddir & "GENCALC2.RDE"
        GENCALC2RCM = Gcddir & "GENCALC2.RCM"
        Return New fGencalc
    End Function

    ''' <summary>
    ''' Starts the program itself with the sample batch file in Dir and returns its log once it holds
    ''' Text, or after 60 seconds; the program is left running.
    ''' </summary>
    Public Function Launch(ByVal Dir As String, ByVal Text As String, ByRef Program As Process) As String
        Program = Process.Start(New ProcessStartInfo(Path.Combine(Dir, "WindowsApplication1.exe"), "SAMPLE.MZB") With {.WorkingDirectory = Dir, .UseShellExecute = False})
        Dim Log As String = ""
        For Wait As Integer = 1 To 120
            Threading.Thread.Sleep(500)
            If IO.File.Exists(Path.Combine(Dir, "GENCALC2.LOG")) Then
                Using Reader As New StreamReader(New FileStream(Path.Combine(Dir, "GENCALC2.LOG"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                    Log = Reader.ReadToEnd()
                End Using
            End If
            If Log.Contains(Text) Or Program.HasExited Then Exit For
        Next
        Return Log
    End Function

    ' The X library calls that let the test, as the user at the screen, press a key in a box of
    ' the program started by Launch, which shows on the same (Xvfb) display.
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal Name As IntPtr) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal Display As IntPtr) As Integer
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (ByVal Display As IntPtr) As IntPtr
    Private Declare Function XQueryTree Lib "libX11.so.6" (ByVal Display As IntPtr, ByVal Window As IntPtr, ByRef Root As IntPtr, ByRef Parent As IntPtr, ByRef Children As IntPtr, ByRef Count As Integer) As Integer
    Private Declare Function XFetchName Lib "libX11.so.6" (ByVal Display As IntPtr, ByVal Window As IntPtr, ByRef Name As IntPtr) As Integer
    Private Declare Function XGetWindowAttributes Lib "libX11.so.6" (ByVal Display As IntPtr, ByVal Window As IntPtr, ByVal Attributes() As Byte) As Integer
    Private Declare Function XKeysymToKeycode Lib "libX11.so.6" (ByVal Display As IntPtr, ByVal Keysym As IntPtr) As Byte
    Private Declare Function XSendEvent Lib "libX11.so.6" (ByVal Display As IntPtr, ByVal Window As IntPtr, ByVal Propagate As Integer, ByVal Mask As IntPtr, ByVal XEvent() As Long) As Integer
    Private Declare Function XFlush Lib "libX11.so.6" (ByVal Display As IntPtr) As Integer
    Private Declare Function XFree Lib "libX11.so.6" (ByVal Data As IntPtr) As Integer
    Private Declare Function XSetErrorHandler Lib "libX11.so.6" (ByVal Handler As IntPtr) As IntPtr
    Private Delegate Function XErrorHandler(ByVal Display As IntPtr, ByVal XErrorEvent As IntPtr) As Integer
    ' A box may close between two calls; the error that gives is ignored instead of ending the test.
    Private ReadOnly Ignore As XErrorHandler = Function(Display, XErrorEvent) 0

    ''' <summary>
    ''' Presses a key (an X keysym, e.g. &amp;HFF0D Return) in the message box of the started program:
    ''' waits up to 10 s for a shown window titled Gencalc2, sends it the key and waits until it closes.
    ''' </summary>
    Public Sub Press(ByVal Keysym As Integer)
        Dim Display As IntPtr = XOpenDisplay(IntPtr.Zero)
        Dim Previous As IntPtr = XSetErrorHandler(Runtime.InteropServices.Marshal.GetFunctionPointerForDelegate(Ignore))
        Dim Box As IntPtr = Shown(Display)
        For Wait As Integer = 1 To 100
            If Box <> IntPtr.Zero Then Exit For
            Threading.Thread.Sleep(100)
            Box = Shown(Display)
        Next
        ' An XKeyEvent: type, serial, send_event, display, window, root, subwindow, time, x and y,
        ' x_root and y_root, state and keycode, same_screen.
        Dim Key(23) As Long
        Key(3) = Display.ToInt64() : Key(4) = Box.ToInt64() : Key(5) = XDefaultRootWindow(Display).ToInt64()
        Key(10) = CLng(XKeysymToKeycode(Display, New IntPtr(Keysym))) << 32 : Key(11) = 1
        For Each Type As Integer In {2, 3} ' KeyPress, KeyRelease
            Key(0) = Type
            XSendEvent(Display, Box, 1, New IntPtr(Type - 1), Key)
        Next
        XFlush(Display)
        For Wait As Integer = 1 To 100
            If Shown(Display) <> Box Then Exit For
            Threading.Thread.Sleep(100)
        Next
        XSetErrorHandler(Previous)
        XCloseDisplay(Display)
    End Sub

    ' The top window titled Gencalc2 that is shown (map_state, at byte 92 of XWindowAttributes, is
    ' IsViewable), or zero.
    Private Function Shown(ByVal Display As IntPtr) As IntPtr
        Dim Root, Parent, Children, Name As IntPtr, Count As Integer, Attributes(135) As Byte
        Shown = IntPtr.Zero
        If XQueryTree(Display, XDefaultRootWindow(Display), Root, Parent, Children, Count) = 0 Then Exit Function
        For k As Integer = 0 To Count - 1
            Dim Window As IntPtr = Runtime.InteropServices.Marshal.ReadIntPtr(Children, k * IntPtr.Size)
            If XFetchName(Display, Window, Name) = 0 Then Continue For
            If Runtime.InteropServices.Marshal.PtrToStringAnsi(Name) = "Gencalc2" AndAlso XGetWindowAttributes(Display, Window, Attributes) <> 0 AndAlso BitConverter.ToInt32(Attributes, 92) = 2 Then Shown = Window
            XFree(Name)
        Next
        If Children <> IntPtr.Zero Then XFree(Children)
    End Function

    ''' <summary>Leaves the working folders and deletes them.</summary>
    Public Sub Cleanup()
        ChDir(AppDomain.CurrentDomain.BaseDirectory)
        For Each Dir As String In Made
            Try
                Directory.Delete(Dir, True)
            Catch
            End Try
        Next
        Made.Clear()
    End Sub

    Public Function ReadLog() As String
        Return IO.File.ReadAllText(Genlogfile)
    End Function

    ''' <summary>
    ''' Does Click while a user answers each message box the program shows: a timer finds the open
    ''' box among the open forms, keeps its text and closes it with the next of Replies (the last one
    ''' for any further boxes). Returns the texts of the boxes in the order shown.
    ''' </summary>
    Public Function Answering(ByVal Click As Action, ByVal ParamArray Replies() As Windows.Forms.DialogResult) As List(Of String)
        Dim Texts As New List(Of String)
        Dim User As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler User.Tick, Sub()
                                  For Each Box As Windows.Forms.Form In Windows.Forms.Application.OpenForms
                                      If Box.GetType().Name <> "MessageBoxForm" OrElse Box.DialogResult <> Windows.Forms.DialogResult.None Then Continue For
                                      Texts.Add(Box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Box))
                                      Box.DialogResult = Replies(Math.Min(Texts.Count, Replies.Length) - 1)
                                      Exit For
                                  Next
                              End Sub
        User.Start()
        Click()
        User.Dispose()
        Return Texts
    End Function

End Module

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

End Module

Imports System.Windows.Forms

''' <summary>
''' The jobs of the main window, on the sample inputs: the program started as a user starts it, the
''' other jobs through the window's menu items.
''' </summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' Runs after each test, so every test starts again from Cleanup's state.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Cleanup()
    End Sub

    <Fact>
    Public Sub StartInitializesFromTheSampleInputs()
        Dim Program As Process = Nothing
        ' Program is passed in as Nothing and used afterwards, so Launch hands back the started
        ' process through this argument along with the log text.
        Dim Log As String = Launch(NewFolder(True), "INITIALIZATION completed.", Program)
        ' Read before Kill, because a killed process would report HasExited as True.
        Dim Running As Boolean = Not Program.HasExited
        If Running Then Program.Kill()
        Assert.True(Running)
        Assert.Contains("INITIALIZATION completed.", Log)
        Assert.Contains("Argument 1  SAMPLE.MZB", Log)
        Assert.Contains("Cultivar name      MCCURDY 84AA", Log)
        Assert.Contains("Total experiments: 2", Log)
        Assert.Contains("Runs per set       10", Log)
    End Sub

    <Fact>
    Public Sub StartStopsAtAnEmptyRulesFile()
        Dim Program As Process = Nothing
        Dim Dir As String = NewFolder(True)
        IO.File.WriteAllText(Path.Combine(Dir, "GENCALC2.RUL"), "")
        ' Waits until the program has started on the empty rules file, then answers its message
        ' box.
        Launch(Dir, "Opening file 20", Program)
        ' The user closes the message with Return and answers N(o) to the offer of the log.
        Press(&HFF0D)
        ' Declines the offer of the log, so the program can go on to exit.
        Press(Asc("n"))
        ' Waits at most 10 seconds; a process still running is killed, so it does not outlive the
        ' test.
        Dim Closed As Boolean = Program.WaitForExit(10000)
        If Not Closed Then Program.Kill()
        Assert.True(Closed)
        Dim Log As String = IO.File.ReadAllText(Path.Combine(Dir, "GENCALC2.LOG"))
        ' The empty file is reported with the same "not found" message as a file that is absent,
        ' and initialization never starts.
        Assert.Contains("    Rules file " & Dir & "\GENCALC2.RUL not found!", Log)
        Assert.DoesNotContain("Initialization subroutine started.", Log)
        ' The empty file is deleted.
        Assert.False(IO.File.Exists(Path.Combine(Dir, "GENCALC2.RUL")))
    End Sub

    <Fact>
    Public Sub CheckRunsTheModelForEachBatchEntry()
        Dim Form As fGencalc = Start()
        Form.MenuItem27.PerformClick()
        Assert.Contains("Check runs completed successfully.", ReadLog())
        ' The sample batch gives 3 experiment/treatment combinations, and each gets a model run.
        Assert.Contains("experiment/treatment combinations (3)", ReadLog())
        ' First row of Evaluate.out: entry 1, experiment UFGA8201MZ, treatment 1.
        Assert.Contains("   1 UFGA8201MZ     1  0 MZ   140   149   215   229", IO.File.ReadAllText("Evaluate.out"))
        ' A clean check run leaves no Error.out.
        Assert.False(IO.File.Exists("Error.out"))
    End Sub

    <Fact>
    Public Sub CheckReportsAndLogsAModelFailure()
        Dim Form As fGencalc = Start()
        ' A cultivar file whose header lacks P1, which the model needs.
        IO.File.WriteAllText(Genfile, IO.File.ReadAllText(Genfile).Replace("    P1 ", "    Q1 "))
        ' Each message box is answered with OK, and Boxes collects their texts.
        Dim Boxes As List(Of String) = Answering(Sub() Form.MenuItem27.PerformClick(), DialogResult.OK)
        Assert.StartsWith("Some error in running the model during check runs!", Assert.Single(Boxes))
        ' The model's own error text is copied into the log after the fixed lead-in line.
        Assert.Contains("   The model error messages were: " & vbCrLf & "    Model stand-in failed: Coefficients P1 and P5 not found", ReadLog())
        Assert.DoesNotContain("Check runs completed", ReadLog())
    End Sub

    <Fact>
    Public Sub EditorMenuSaysAMissingFileIsNotPresent()
        Dim Form As fGencalc = Start()
        ' No check or final run has been done, so Evaluate.out does not exist yet.
        Dim Boxes As List(Of String) = Answering(Sub() Form.MenuItem82.PerformClick(), DialogResult.OK)
        Assert.Equal({"Evaluate.out not present"}, Boxes)
        Assert.Contains("    File not present", ReadLog())
        Assert.Contains("  Attempt to load EVALUATE.OUT file from check or final run completed", ReadLog())
    End Sub

    <Fact>
    Public Sub FileMenusOpenTheirFilesInTheEditor()
        Dim Form As fGencalc = Start()
        For Each Item As MenuItem In {Form.MenuItem5, Form.MenuItem12, Form.MenuItem11, Form.MenuItem14, Form.MenuItem84, Form.MenuItem6, Form.MenuItem40, Form.MenuItem42}
            Item.PerformClick()
        Next
        Dim Log As String = ReadLog()
        For Each Done As String In {"Loading of CONFIGURATION file completed.", "Loading of CONTROL file completed.", "Loading of BATCH file completed.",
                                    "Loading of CULTIVAR file completed.", "Loading of RULES file completed.", "Loading of the ABOUT file completed.",
                                    "Loading ./UFGA8201.MZX", "Loading ./UFGA8202.MZA completed."}
            Assert.Contains(Done, Log)
        Next
    End Sub

    <Fact>
    Public Sub ExperimentsListOpensDetailsAndData()
        Dim Main As fGencalc = Start()
        ' The eleven-entry batch replaces SAMPLE.MZB, and the next line reinitializes from it.
        IO.File.Copy(Path.Combine(Data, "ELEVEN.MZB"), "SAMPLE.MZB", True)
        Main.MenuItem86.PerformClick()
        ' With more entries than the experiment menu shows, MenuItem68 (the list) is offered and
        ' MenuItem36 is hidden.
        Assert.True(Main.MenuItem68.Visible)
        Assert.False(Main.MenuItem36.Visible)
        Dim Names As New List(Of String)
        Dim Responses As New List(Of Object)
        ' Acts as the user in the modal list: highlights the last experiment, edits its details and
        ' data, then closes the list.
        Dim User As New Timer With {.Interval = 200}
        AddHandler User.Tick, Sub()
                                  For Each Open As Form In Application.OpenForms
                                      Dim List As Form2 = TryCast(Open, Form2)
                                      If List Is Nothing Then Continue For
                                      ' Stopped first, so no further tick re-enters while the list
                                      ' is being worked.
                                      User.Stop()
                                      For Each Name As Object In List.ListBox1.Items
                                          Names.Add(Name)
                                      Next
                                      ' Index 10 is the last of the 11 entries.
                                      List.ListBox1.SelectedIndex = 10
                                      List.MenuItem1.PerformClick()
                                      ' Response is recorded after each item, and both are
                                      ' expected to be 0.
                                      Responses.Add(Response)
                                      List.MenuItem2.PerformClick()
                                      Responses.Add(Response)
                                      List.Close()
                                      Exit For
                                  Next
                              End Sub
        User.Start()
        Main.MenuItem68.PerformClick()
        Assert.Equal(11, Names.Count)
        Assert.Equal("./EXPT0011MZ", Names(10))
        Assert.Equal(New List(Of Object) From {0, 0}, Responses)
    End Sub

    <Fact>
    Public Sub ReinitializeRereadsTheBatchFileAndExitRestoresTheFolder()
        Dim Form As fGencalc = Start()
        Dim Batch() As String = IO.File.ReadAllLines("SAMPLE.MZB")
        ' Dropping the last batch line leaves one experiment, so the second experiment item is
        ' hidden.
        IO.File.WriteAllLines("SAMPLE.MZB", Batch.Take(Batch.Length - 1))
        Form.MenuItem86.PerformClick()
        Assert.False(Form.MenuItem38.Visible)
        IO.File.WriteAllLines("SAMPLE.MZB", Batch)
        Form.MenuItem86.PerformClick()
        Assert.True(Form.MenuItem38.Visible)
        Assert.Equal("UFGA8201MZ", Form.MenuItem37.Text)
        Assert.Equal("UFGA8202MZ", Form.MenuItem38.Text)
        Assert.Equal("MCCURDY 84AA", Form.Text1.Text)
        Assert.Equal("SAMPLE.MZB", Form.Text2.Text)
        ' With both entries back, the run count returns to "30".
        Assert.Equal("30", Form.tbxRuns.Text)
        Assert.Contains("RE-INITIALIZATION completed.", ReadLog())
        ' Saved before Exit, which is expected to change back to this folder.
        Dim Folder As String = Olddir
        Form.MenuItem4.PerformClick()
        Assert.Equal(Folder, CurDir())
    End Sub

    ' The batch file left without its @ line, then emptied, in the editor.
    <Fact>
    Public Sub ReinitializeTakesABatchFileWithoutEntries()
        Dim Form As fGencalc = Start()
        ' Without the @ header line no entry is read, so no experiment is counted and the run
        ' count is "0".
        IO.File.WriteAllLines("SAMPLE.MZB", IO.File.ReadAllLines("SAMPLE.MZB").Where(Function(L) Left(L, 1) <> "@"))
        Form.MenuItem86.PerformClick()
        Assert.Equal(0, Xfilenum)
        Assert.Equal("0", Form.tbxRuns.Text)
        ' An empty batch file is treated as a missing batch file.
        IO.File.WriteAllText("SAMPLE.MZB", "")
        Form.MenuItem86.PerformClick()
        Assert.Equal("Y", Batchfilemissing)
    End Sub

    ' The user raises P1 from 200.0 to 240.0 in the editor and closes it.
    <Fact>
    Public Sub EditCultivarRereadsTheFileTheEditorLeaves()
        Dim Form As fGencalc = Start()
        ' The script waits a second, then replaces " 200.0 " with " 240.0 " in the file it is
        ' given.
        IO.File.WriteAllText("edit.sh", "sleep 1; sed -i 's/ 200.0 / 240.0 /' ""$1""")
        ' The file name is added after the trailing space, so the script gets it as $1.
        Ieditor = "/bin/sh " & Path.Combine(CurDir(), "edit.sh") & " "
        Form.MenuItem8.PerformClick()
        ' After the editor exits, the cultivar line is read again, with P1 now 240.0.
        Assert.Contains(". IB0001 240.0 0.300", Gcoeffstr)
    End Sub

    ' An editor that cannot be started: each item fails, and leaves the log free for the next one.
    <Fact>
    Public Sub EditorMenusFreeTheLogWhenTheEditorCannotStart()
        Dim Form As fGencalc = Start()
        ' Gives those items a file to open, so each one gets as far as starting the editor.
        IO.File.WriteAllText("GENCALC2.RSR", "x")
        IO.File.WriteAllText("Backup.eco", "x")
        ' A path to a program that does not exist, so starting the editor fails.
        Ieditor = Path.Combine(CurDir(), "NoEditor.exe") & " "
        For Each Item As MenuItem In {Form.MenuItem5, Form.MenuItem14, Form.MenuItem16, Form.MenuItem29, Form.MenuItem40, Form.MenuItem41}
            Assert.ThrowsAny(Of Exception)(Sub() Item.PerformClick())
            ' If a failed item still held the log open, this open on channel 11 would fail.
            FileOpen(11, Genlogfile, OpenMode.Append)
            FileClose(11)
        Next
    End Sub

End Class

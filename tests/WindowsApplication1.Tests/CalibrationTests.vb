''' <summary>
''' The calibration run and the jobs that follow it (cancel, add default, graph), through the form's
''' menu items on the sample inputs, and the scoring and sorting rules the calibration rests on.
''' </summary>
Public Class CalibrationTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Cleanup()
    End Sub

    ' The value of a coefficient in a cultivar line: the 6 columns ending under its name in Atline.
    Private Shared Function Coefficient(ByVal Line As String, ByVal Abv As String) As Double
        Return Val(Mid(Line, InStr(Atline & " ", " " & Abv & " ") + Len(Abv) - 5, 6))
    End Function

    <Fact>
    Public Sub RunCalibratesTowardsTheMeasuredData()
        Dim Form As fGencalc = Start()
        fGencalc.DefInstance = Form
        Form.MenuItem28.PerformClick()

        ' 2 rules of 5 runs each on 3 batch entries.
        Assert.Equal("30", Form.lblTo.Text)
        Assert.Equal("30", Form.lblAt.Text)
        Assert.Contains("CALIBRATION runs completed.", ReadLog())
        For Each Name As String In {"GENCALC2.REX", "GENCALC2.RSU", "GENCALC2.RMN", "GENCALC2.RSR", "GENCALC2.RDE", "GENCALC2.RCM", "Evaluate(Old).out"}
            Assert.True(New FileInfo(Name).Length > 0, Name)
        Next
        Assert.True(Form.MenuItem74.Visible)
        For Each Item As Windows.Forms.MenuItem In {Form.MenuItem74, Form.MenuItem16, Form.MenuItem18, Form.MenuItem17, Form.MenuItem7}
            Item.PerformClick()
        Next
        For Each Done As String In {"Loading of GENCALC2.REX file completed", "Loading of SORTED RESULTS file completed.", "Loading of MINIMA RESULTS file completed",
                                    "Loading of DETAILS RESULTS file completed.", "Loading of RESULTS COMPARISON file completed"}
            Assert.Contains(Done, ReadLog())
        Next
        ' Each run is scored by its RMSE over the 3 entries; the best run of a rule has the lowest, and
        ' the sorted results list the runs of each rule from the lowest up.
        Dim Runs() As String = IO.File.ReadAllLines("GENCALC2.REX").Where(Function(L) Left(L, 1) = " ").ToArray()
        Assert.Equal(10, Runs.Length)
        Assert.All(Runs, Sub(L) Assert.Equal(3, CInt(Mid(L, 23, 5))))
        For Each Best As String In IO.File.ReadAllLines("GENCALC2.RMN").Where(Function(L) Left(L, 1) = " ")
            Assert.Equal(Runs.Where(Function(L) Left(L, 5) = Left(Best, 5)).Min(Function(L) Val(Mid(L, 17, 6))), Val(Mid(Best, 17, 6)))
        Next
        Dim Sorted() As String = IO.File.ReadAllLines("GENCALC2.RSR").Where(Function(L) Left(L, 1) = " ").ToArray()
        Assert.Equal(10, Sorted.Length)
        For k As Integer = 1 To Sorted.Length - 1
            If Left(Sorted(k), 5) = Left(Sorted(k - 1), 5) Then Assert.True(Val(Mid(Sorted(k), 17, 6)) >= Val(Mid(Sorted(k - 1), 17, 6)))
        Next
        ' The sample's measured days fit P1 = 5 x (ADAT - PDOY) = 235 to 245 and P5 = 10 x (MDAT - ADAT)
        ' = 800 to 810; the cultivar starts at P1 = 200 and P5 = 750.
        Assert.True(Math.Abs(Coefficient(Gcoeffstrbest, "P1") - 241.7) < Math.Abs(Coefficient(Gcoeffstrini, "P1") - 241.7))
        Assert.True(Math.Abs(Coefficient(Gcoeffstrbest, "P5") - 803.3) < Math.Abs(Coefficient(Gcoeffstrini, "P5") - 803.3))
        ' The final run is on the best coefficients.
        Assert.Contains(Gcoeffstrbest, IO.File.ReadAllText("Gencalc2.cul"))
    End Sub

    ' Treatment 2 of UFGA8201 planted on day 180 and measured mature on day 298, so that the model
    ' puts maturity on either side of day 300 of the same year.
    <Fact>
    Public Sub RunScoresMaturityLateInTheYear()
        Dim Form As fGencalc = Start()
        fGencalc.DefInstance = Form
        IO.File.WriteAllText("UFGA8201.MZX", IO.File.ReadAllText("UFGA8201.MZX").Replace(" 2  130 ", " 2  180 "))
        IO.File.WriteAllText("UFGA8201.MZA", IO.File.ReadAllText("UFGA8201.MZA").Replace("    2   177   258", "    2   228   298"))
        Form.MenuItem28.PerformClick()
        ' Errors of a few days, none of a year.
        Dim Runs() As String = IO.File.ReadAllLines("GENCALC2.REX").Where(Function(L) Left(L, 1) = " ").ToArray()
        Assert.Equal(10, Runs.Length)
        Assert.All(Runs, Sub(L) Assert.InRange(Val(Mid(L, 17, 6)), 0, 30))
    End Sub

    <Fact>
    Public Sub CancelStopsTheRuns()
        Dim Form As fGencalc = Start()
        fGencalc.DefInstance = Form
        ' Presses Cancel once the first run is counted.
        Dim Clock As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler Clock.Tick, Sub()
                                   If Form.lblAt.Text <> "0" Then
                                       Clock.Stop()
                                       GetType(fGencalc).GetMethod("cbCancel_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Form, {Form.cbCancel, EventArgs.Empty})
                                   End If
                               End Sub
        Clock.Start()
        Form.MenuItem28.PerformClick()
        Clock.Dispose()

        Assert.Contains("CALIBRATION runs cancelled.", ReadLog())
        Assert.True(Val(Form.lblAt.Text) < 30)
        Assert.False(IO.File.Exists("GENCALC2.RCM"))
    End Sub

    <Fact>
    Public Sub UpgradeReplacesTheCultivarLineAndKeepsTheOldOne()
        Dim Form As fGencalc = Start()
        fGencalc.DefInstance = Form
        Dim Old() As String = IO.File.ReadAllLines(Genfile)
        Form.MenuItem28.PerformClick()
        Dim Boxes As List(Of String) = Answering(Sub() Form.MenuItem15.PerformClick(), Windows.Forms.DialogResult.Yes)
        Assert.StartsWith("Will attempt to upgrade coefficients for cultivar IB0035 MCCURDY 84AA in file ", Assert.Single(Boxes))

        ' IB0035 MCCURDY 84AA, the last line: the best line, then the old one commented out.
        Dim Lines() As String = IO.File.ReadAllLines(Genfile)
        Assert.Equal(Old.Take(Old.Length - 1), Lines.Take(Old.Length - 1))
        Assert.Equal({Gcoeffstrbest, "!" & Mid(Old.Last(), 2)}, Lines.Skip(Old.Length - 1))
        Assert.NotEqual(Old.Last(), Gcoeffstrbest)
        Assert.Equal({"$CULTIVARS(BACKUP)" & Mid(Old(0), 11, 30)}.Concat(Old.Skip(1)), IO.File.ReadAllLines(Genfileb))
        Assert.Contains("   Cultivar coefficients upgraded with run results", ReadLog())
    End Sub

    ' The checks before a run, each with the message box it shows; no model run follows.
    <Theory>
    <InlineData("No runs", "The run number required is zero! Maybe the rules for the crop were not found.")>
    <InlineData("No cultivar", "Cultivar and/or ecotype file(s) not yet corrected and/or checked.")>
    <InlineData("No model", "Model not found! Please check the configuration file")>
    Public Sub RunStopsBeforeRunningWhenItCannotRun(ByVal Fault As String, ByVal Message As String)
        Dim Form As fGencalc = Start()
        Select Case Fault
            Case "No runs" ' the crop's rules section holds no rule
                IO.File.WriteAllLines(Gcrules, IO.File.ReadAllLines(Gcrules).TakeWhile(Function(L) Left(L, 5) <> "@RULE").Concat({"@RULE TARGET          STEPS"}))
            Case "No cultivar" ' the batch cultivar is not in the cultivar file
                IO.File.WriteAllText("SAMPLE.MZB", IO.File.ReadAllText("SAMPLE.MZB").Replace("MZIB0035", "MZIB0099"))
            Case "No model"
                IO.File.Delete(Simulator)
        End Select
        Dim Boxes As List(Of String) = Answering(Sub() Form.MenuItem28.PerformClick(), Windows.Forms.DialogResult.OK)
        Assert.StartsWith(Message, Assert.Single(Boxes))
        Assert.EndsWith("  CALIBRATION runs aborted." & vbCrLf, ReadLog())
        Assert.False(IO.File.Exists("Evaluate.out"))
        Assert.False(IO.File.Exists("Gencalc2.cul"))
    End Sub

    ' The ecotype menu item, finding no ecotype file, leaves an empty one behind, which still counts
    ' as no ecotype file.
    <Fact>
    Public Sub RunIsNotStoppedByTheEmptyEcotypeFileTheEcotypeMenuLeaves()
        Dim Form As fGencalc = Start()
        fGencalc.DefInstance = Form
        Assert.Equal({Ecofile & " not present"}, Answering(Sub() Form.MenuItem20.PerformClick(), Windows.Forms.DialogResult.OK))
        Form.MenuItem86.PerformClick()
        Assert.Empty(Answering(Sub() Form.MenuItem28.PerformClick(), Windows.Forms.DialogResult.OK))
        Assert.Contains("CALIBRATION runs completed.", ReadLog())
    End Sub

    <Fact>
    Public Sub AddDefaultWritesTheNewCultivar()
        Dim Form As fGencalc = Start()
        ' A cultivar the cultivar file lacks.
        IO.File.WriteAllText("SAMPLE.MZB", IO.File.ReadAllText("SAMPLE.MZB").Replace("MZIB0035 MCCURDY 84AA", "MZIB0099 NEW HYBRID"))
        Geninit()
        Assert.Equal("Y", Culfileculmissing)
        ' The defaults Load then offers in ListBox1: the lines after the @ line, those starting 99 counted.
        Dim Lines() As String = IO.File.ReadAllLines(Genfile)
        Dim Defaults() As String = Lines.SkipWhile(Function(L) Left(L, 1) <> "@").Where(Function(L) Len(Trim(L)) > 5 And Left(L, 1) <> "!" And Left(L, 1) <> "@").ToArray()
        For k As Integer = 1 To Defaults.Length
            Examplecul(k) = Defaults(k - 1)
            Form.ListBox1.Items.Add(Mid(Defaults(k - 1), 8, 16))
        Next
        Linecul99 = Defaults.Count(Function(L) Left(L, 2) = "99")
        ' 990001 LONG SEASON
        Form.ListBox1.SelectedIndex = 2
        Form.MenuItem67.PerformClick()

        Lines = IO.File.ReadAllLines(Genfile)
        Assert.Equal("! The following was added following choice of a default cultivar.", Lines(6))
        Assert.StartsWith("IB0099 NEW HYBRID      ", Lines(7))
        Assert.Equal(Mid(Lines(5), 24), Mid(Lines(7), 24))
        Assert.Equal("$CULTIVARS(BACKUP):IB0099", IO.File.ReadAllLines(Genfileb)(0))
        ' Re-initialized with the new line.
        Assert.Equal("N", Culfileculmissing)
        Assert.Equal(Lines(7), Gcoeffstr)
        Assert.Equal("NEW HYBRID", Form.Text1.Text)
    End Sub

    <Fact>
    Public Sub GraphStartsTheGrapherWithTheEvaluateOutput()
        Dim Form As fGencalc = Start()
        Form.MenuItem27.PerformClick()
        IO.File.Copy("Evaluate.out", "Evaluate(Old).out")
        ' The argument of part 001: the root folder with Data.CDE, the data folder and the file.
        Assert.Equal(CurDir() & "," & CurDir() & ",Evaluate.out", Graphcfgev)
        Assert.True(IO.File.Exists("Data.CDE"))
        ' Evaluate.out, then Evaluate(Old).out of the original coefficients.
        For Each Item As Windows.Forms.MenuItem In {Form.MenuItem83, Form.MenuItem81}
            Item.PerformClick()
            Dim Argument As String = If(Item Is Form.MenuItem83, Graphcfgev, CurDir() & "," & CurDir() & ",Evaluate(Old).out")
            ' Shell returns the process id; the command line shows once the new process has started.
            Dim Command As String = ""
            For Wait As Integer = 1 To 50
                Threading.Thread.Sleep(100)
                Command = IO.File.ReadAllText("/proc/" & Response & "/cmdline").Replace(vbNullChar, " ")
                If Command.Contains("App.exe") Then Exit For
            Next
            Process.GetProcessById(CInt(Response)).Kill()
            Assert.Contains(Path.Combine(CurDir(), "App.exe") & " " & Argument, Command.Replace("/./", "/"))
        Next
        Assert.Contains("Loading of plotting programme completed", ReadLog())
        Assert.Contains("Loading plotting programme completed.", ReadLog())
    End Sub

    <Fact>
    Public Sub BubblesortOrdersByTheNumberAtTheSortColumn()
        Dim Runs() As Object = {Nothing, "  1  12.50", "  2   3.00", "  3  no   ", "  4 -99.00"}
        bubblesort(Runs, 4, 4)
        ' Text with no number there counts as 0.
        Assert.Equal({"  4 -99.00", "  3  no   ", "  2   3.00", "  1  12.50"}, Runs.Skip(1).ToArray())
    End Sub

End Class

Imports Excel = Microsoft.Office.Interop.Excel
Imports G = EasyGrapherVS2005

''' <summary>
''' Graph jobs: a file picked in the start window, variables and runs checked in frm8Select, Graph;
''' then what the stand-in workbook holds (modData.g_objWorkBook). After Graph, frm8Select hides,
''' so under Mono its modal dialog ends with Cancel and the start window closes it.
''' </summary>
Public Class GraphTests
    ''' <summary>
    ''' Looks a chart sheet up by name in the workbook that the last Graph left in
    ''' modData.g_objWorkBook. The sheet comes back as a plain Object and is converted to the chart
    ''' interface on return.
    ''' </summary>
    Private Shared Function Chart(ByVal name As String) As Excel._Chart
        Return G.modData.g_objWorkBook.Sheets(name)
    End Function

    <Fact>
    Public Sub TimeSeries_OneChartPerCheckedYWithOneSeriesPerCheckedRun()
        ' Data copies only PlantGro.OUT into a fresh temporary folder, so no T file lies beside
        ' it; compare the next test, which copies one.
        Dim file As String = Data("PlantGro.OUT")
        UiThread.Run(Sub()
                         ' These locals are filled inside the callback while frm8Select is up and
                         ' are asserted only after PickFile returns.
                         Dim x As Object = Nothing, ys As String() = Nothing, runs As String() = Nothing
                         PickFile(file, Sub(sel)
                                            x = sel.cboXbox1.SelectedItem
                                            ' The variable texts are trimmed, as Check trims them
                                            ' when it matches. The run texts at the next line are
                                            ' kept untrimmed, because they must equal the series
                                            ' names exactly.
                                            ys = sel.chkVALUEbox.Items.Cast(Of Object).Select(Function(o) o.ToString.Trim).ToArray()
                                            runs = sel.chkRUNbox.Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray()
                                            ' Check ticks only the items whose trimmed text
                                            ' matches, so a misspelt name leaves the item unticked
                                            ' without any error.
                                            Check(sel.chkVALUEbox, "Leaf area index (m2/m2)", "Tops weight (kg dm/ha)")
                                            sel.btnSelectAllRun.PerformClick()
                                            sel.btnGraph.PerformClick()
                                        End Sub)

                         ' The x box preselects DAS for this daily output file.
                         Assert.Equal("DAS", x)
                         Assert.Equal({"YEAR", "Day of year (d)", "DAS", "DAP", "Leaf area index (m2/m2)", "Tops weight (kg dm/ha)"}, ys)
                         ' Runs are named after their treatments ("RUN_n " goes before a name an
                         ' earlier file of the session already used).
                         Assert.EndsWith("LOW N RAINFED", runs(0))
                         ' Runs keep the order of the file, so run 2 is the high N irrigated
                         ' treatment.
                         Assert.EndsWith("HIGH N IRRIGATED", runs(1))
                         ' Each checked variable gets its own chart sheet, and the later one is
                         ' listed first. Chart3 holds Tops weight (see the values below), and
                         ' Chart2 holds LAI. With no T file there are no Measured or XY sheets.
                         Assert.Equal({"Chart3", "Chart2", "Time-Graph", "Simulated", "CDE", "Note"}, SheetNames())
                         Dim lai As Excel.SeriesCollection = Chart("Chart2").SeriesCollection()
                         ' There is one series per checked run: two runs give two series.
                         Assert.Equal(2, lai.Count)
                         ' A series takes the run's text exactly as it appears in chkRUNbox.
                         Assert.Equal(runs(0), lai(1).Name)
                         ' With x:=True the helper reads XValues, here the DAS values 10, 50 and
                         ' 95 of run 1's rows.
                         Assert.Equal({10.0, 50, 95}, Numbers(lai(1), x:=True))
                         Assert.Equal({0.5, 2.1, 3.0}, Numbers(lai(1)))
                         ' Series 2 of the Tops weight chart is run 2, with values 150, 1900 and
                         ' 5200.
                         Assert.Equal({150.0, 1900, 5200}, Numbers(Chart("Chart3").SeriesCollection()(2)))
                         ' Time-Graph holds one embedded chart per checked variable, so two
                         ' charts.
                         Assert.Equal(2, G.modData.g_objWorkBook.Sheets("Time-Graph").ChartObjects().Count)
                         Assert.StartsWith("EasyGrapher output notes:", CStr(Cell("Note", "A1")))
                     End Sub)
    End Sub

    <Fact>
    Public Sub TFileBesideOutput_AddsMeasuredSeriesXyGraphAndStatistics()
        ' Data returns the path of its first name, but it copies both files into the same folder,
        ' so the T file sits beside the output.
        Dim file As String = Data("PlantGro.OUT", "UFGA8201.MZT")
        UiThread.Run(Sub()
                         PickFile(file, Sub(sel)
                                            Check(sel.chkVALUEbox, "Leaf area index (m2/m2)")
                                            sel.btnSelectAllRun.PerformClick()
                                            sel.btnGraph.PerformClick()
                                        End Sub)

                         ' Compared with the test without a T file, the workbook gains
                         ' Statistics-All-Run, XY-Graph, XY-Graph-Data and Measured.
                         Assert.Equal({"Chart2", "Statistics-All-Run", "Time-Graph", "XY-Graph", "XY-Graph-Data", "Measured", "Simulated", "CDE", "Note"}, SheetNames())
                         Assert.False(CBool(G.modData.g_objWorkBook.Sheets("Statistics-All-Run").Visible))
                         ' C4 of Measured holds run 1's first measured LAI, 0.45.
                         Assert.Equal(0.45, Cell("Measured", "C4"))
                         ' Simulated run 1, measured run 1, simulated run 2, measured run 2; the 1983
                         ' measured date 83020 lands at DAS 95 like the simulated row of that day.
                         Dim lai As Excel.SeriesCollection = Chart("Chart2").SeriesCollection()
                         ' Each of the two runs has measured data, so each run contributes one
                         ' simulated and one measured series.
                         Assert.Equal(4, lai.Count)
                         ' A measured series is named "measured " followed by the name of its
                         ' simulated series.
                         Assert.Equal("measured " & lai(1).Name, lai(2).Name)
                         ' Only the first three x values are compared. They equal the simulated
                         ' days 10, 50 and 95.
                         Assert.Equal({10.0, 50, 95}, Numbers(lai(2), x:=True).Take(3))
                         Assert.Equal({0.45, 2.0, 3.1}, Numbers(lai(2)))
                         ' XY-Graph-Data: 8 rows of pairs, then the statistics of LAI in B:C.
                         Dim sim As Double() = {0.5, 2.1, 3.0, 0.6, 2.9, 4.2}
                         ' Observations are paired with the simulations in the same order: run 1's
                         ' three dates, then run 2's three.
                         Dim obs As Double() = {0.45, 2.0, 3.1, 0.7, 2.8, 4.0}
                         ' The differences o-p are -0.05, -0.1, 0.1, 0.1, -0.1 and -0.2. Their
                         ' squares sum to 0.0825, which divided by 6 gives 0.01375, so RMSE ≈
                         ' 0.1173.
                         Dim rmse As Double = Math.Sqrt(sim.Zip(obs, Function(p, o) (o - p) ^ 2).Sum / 6)
                         Assert.Equal("RMSE=", Cell("XY-Graph-Data", "B10"))
                         ' The comparison is to 9 decimal places, so the sheet's value need not
                         ' match the locally computed double bit for bit.
                         Assert.Equal(rmse, CDbl(Cell("XY-Graph-Data", "C10")), 9)
                         Assert.Equal({"MAE =", "E =", "EF =", "EF1 =", "C =", "D =", "N ="},
                                      Enumerable.Range(11, 7).Select(Function(r) Cell("XY-Graph-Data", "B" & r)))
                         ' N in C17 counts the pairs, 6 for two runs of three dates.
                         Assert.Equal(6.0, CDbl(Cell("XY-Graph-Data", "C17")))
                         Assert.Equal(2, G.modData.g_objWorkBook.Sheets("XY-Graph").ChartObjects().Count)
                     End Sub)
    End Sub

    <Fact>
    Public Sub TFileWithoutRun1_EachMeasuredSeriesReadsItsOwnCellsAndStatisticsSkipOnlyRun1()
        ' PlantGro3.OUT has three runs, and its T file UFGA8202.MZT has data for runs 2 and 3
        ' only.
        Dim file As String = Data("PlantGro3.OUT", "UFGA8202.MZT")
        UiThread.Run(Sub()
                         PickFile(file, Sub(sel)
                                            Check(sel.chkVALUEbox, "Leaf area index (m2/m2)", "Tops weight (kg dm/ha)")
                                            sel.btnSelectAllRun.PerformClick()
                                            sel.btnGraph.PerformClick()
                                        End Sub)

                         ' Run 1 has no measured data: it gets no measured series, and the
                         ' statistics of the first variable count the other two runs.
                         Dim cwad As Excel.SeriesCollection = Chart("Chart3").SeriesCollection()
                         ' Run 1 has no measured series, so the series go: run 1 simulated, run 2
                         ' simulated, run 2 measured, run 3 simulated, run 3 measured. That is why
                         ' the measured series here are 3 and 5.
                         Assert.Equal("measured " & cwad(2).Name, cwad(3).Name)
                         Assert.Equal({160.0, 1850, 5000}, Numbers(cwad(3)))
                         ' Series 5 is run 3's measured CWAD, read from its own cells and not from
                         ' run 2's.
                         Assert.Equal({200.0, 2300, 6100}, Numbers(cwad(5)))
                         ' Only the pairs of runs 2 and 3 enter the statistics.
                         Dim sim As Double() = {0.6, 2.9, 4.2, 0.8, 3.4, 5.0}
                         Dim obs As Double() = {0.7, 2.8, 4.0, 0.9, 3.3, 4.8}
                         ' The variable's name sits in C9, just above the statistics block.
                         Assert.Equal("LAI", Cell("XY-Graph-Data", "C9"))
                         ' The differences are 0.1, -0.1, -0.2, 0.1, -0.1 and -0.2. Their squares
                         ' sum to 0.12, which divided by 6 gives 0.02, so RMSE ≈ 0.1414.
                         Assert.Equal(Math.Sqrt(sim.Zip(obs, Function(p, o) (o - p) ^ 2).Sum / 6), CDbl(Cell("XY-Graph-Data", "C10")), 9)
                         ' N is still 6, because skipping run 1 leaves two runs of three dates.
                         Assert.Equal(6.0, CDbl(Cell("XY-Graph-Data", "C17")))
                     End Sub)
    End Sub

    <Fact>
    Public Sub TFileBlocksOfUnequalLength_XyGraphDataKeepsEveryPairAndPlotsMeasuredAgainstSimulated()
        Dim file As String = Data("PlantGro.OUT")
        ' The T file is written beside the output with two "@" blocks. LAID has three dates per
        ' treatment, while CWAD has one, so the two blocks differ in length.
        IO.File.WriteAllLines(Path.Combine(Path.GetDirectoryName(file), "UFGA8201.MZT"), {
            "*EXP.DATA (T): UFGA8201MZ", "", "@TRNO DATE  LAID",
            "    1 82300  0.45", "    1 82340  2.00", "    1 83020  3.10",
            "    2 82300  0.70", "    2 82340  2.80", "    2 83020  4.00",
            "@TRNO DATE  CWAD", "    1 83020  4100", "    2 83020  5000"})
        UiThread.Run(Sub()
                         PickFile(file, Sub(sel)
                                            Check(sel.chkVALUEbox, "Leaf area index (m2/m2)")
                                            sel.btnSelectAllRun.PerformClick()
                                            sel.btnGraph.PerformClick()
                                        End Sub)

                         ' LAI's six pairs run to row 8, below the last variable's (CWAD) two.
                         Assert.Equal(4.0, Cell("XY-Graph-Data", "C8"))
                         ' This is the first series of the first chart object on XY-Graph, which
                         ' plots LAI's pairs.
                         Dim lai As Excel.Series = G.modData.g_objWorkBook.Sheets("XY-Graph").ChartObjects(1).Chart.SeriesCollection()(1)
                         ' Simulated values are on the x axis, for run 1 and then run 2.
                         Assert.Equal({0.5, 2.1, 3.0, 0.6, 2.9, 4.2}, Numbers(lai, x:=True))
                         ' Measured values are on the y axis, in the same pair order as the x
                         ' values.
                         Assert.Equal({0.45, 2.0, 3.1, 0.7, 2.8, 4.0}, Numbers(lai))
                     End Sub)
    End Sub

    <Fact>
    Public Sub Summary_GraphsNewOutAgainstTreatAndDeletesItOnTheNextPick()
        ' PlantGro.OUT is copied into the same folder so that the second pick below can use it.
        ' The variable made is where Summary_new.OUT is expected beside the summary.
        Dim file As String = Data("Summary.OUT", "PlantGro.OUT")
        Dim made As String = file.Replace("Summary.OUT", "Summary_new.OUT")
        UiThread.Run(Sub()
                         Dim x As Object = Nothing, existed As Boolean
                         PickFile(file, Sub(sel)
                                            ' The file's existence is checked while frm8Select is
                                            ' up, that is, after picking Summary.OUT and before
                                            ' Graph.
                                            existed = IO.File.Exists(made)
                                            x = sel.cboXbox1.SelectedItem
                                            Check(sel.chkVALUEbox, "HWAM")
                                            sel.btnSelectAllRun.PerformClick()
                                            sel.btnGraph.PerformClick()
                                        End Sub)
                         Assert.True(existed)
                         ' For a summary file the x box preselects TREAT.
                         Assert.Equal("TREAT", x)
                         Dim hwam As Excel.Series = Chart("Chart2").SeriesCollection()(1)
                         ' The series takes the experiment code as its name.
                         Assert.Equal("UFGA8201MZ", hwam.Name)
                         ' Treatments 1 and 2 on x; their HWAM values 5000 and 7000 on y.
                         Assert.Equal({1.0, 2}, Numbers(hwam, x:=True))
                         Assert.Equal({5000.0, 7000}, Numbers(hwam))

                         ' A second pick in the same folder presses Back without graphing. The
                         ' assert then shows that this pick removed Summary_new.OUT.
                         PickFile(file.Replace("Summary.OUT", "PlantGro.OUT"), Sub(sel) sel.btnBack.PerformClick())
                         Assert.False(IO.File.Exists(made))
                     End Sub)
    End Sub

    <Fact>
    Public Sub Evaluate_PlotsSimulatedAgainstMeasuredWithOneToOneLineAndStatisticsBlock()
        Dim file As String = Data("Evaluate.OUT")
        UiThread.Run(Sub()
                         Dim simulated As String() = Nothing, measured As String() = Nothing
                         PickFile(file, Sub(sel)
                                            simulated = sel.chkVALUEbox.Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray()
                                            ' Simulated columns, whose names end in S, fill
                                            ' chkVALUEbox. Measured columns, ending in M, fill
                                            ' chkVALUEbox2.
                                            measured = sel.chkVALUEbox2.Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray()
                                            ' An evaluation file has no run list to select, so
                                            ' btnSelectAll is used instead of btnSelectAllRun.
                                            sel.btnSelectAll.PerformClick()
                                            sel.btnGraph.PerformClick()
                                        End Sub)

                         Assert.Equal({"ADATS", "HWAMS"}, simulated)
                         Assert.Equal({"ADATM", "HWAMM"}, measured)
                         ' An Evaluate sheet takes the place of Time-Graph and Simulated.
                         Assert.Equal({"Chart3", "Chart2", "XY-Graph", "Evaluate", "CDE", "Note"}, SheetNames())
                         ' The third row's experiment UFGA0501 is of 2005.
                         Assert.Equal({1982.0, 1982, 2005}, Enumerable.Range(8, 3).Select(Function(r) CDbl(Cell("Evaluate", "A" & r))))
                         ' The ADAT pairs (96, 98), (100, 101) and (90, 94) give squares 4 + 1 +
                         ' 16 = 21. Dividing by 3 gives 7, and the square root is about 2.6458,
                         ' which rounds to 2.65.
                         Dim rmse As Double = Math.Round(Math.Sqrt(((96 - 98) ^ 2 + (100 - 101) ^ 2 + (90 - 94) ^ 2) / 3), 2)
                         ' The labels are in E13:E16 and their values in column F.
                         Assert.Equal({"RMSE =", "E =", "EF =", "D ="}, Enumerable.Range(13, 4).Select(Function(r) Cell("Evaluate", "E" & r)))
                         Assert.Equal(rmse, CDbl(Cell("Evaluate", "F13")))
                         ' The first chart on XY-Graph is the ADAT chart.
                         Dim adat As Excel.ChartObject = G.modData.g_objWorkBook.Sheets("XY-Graph").ChartObjects(1)
                         ' The title starts with the rounded RMSE and breaks the line before E.
                         Assert.StartsWith("RMSE =" & rmse & vbLf & "E =", adat.Chart.ChartTitle.Text)
                         Dim series As Excel.SeriesCollection = adat.Chart.SeriesCollection()
                         ' Simulated ADAT is on x and measured on y.
                         Assert.Equal({96.0, 100, 90}, Numbers(series(1), x:=True))
                         Assert.Equal({98.0, 101, 94}, Numbers(series(1)))
                         ' The 1:1 helper series runs from (0, 0) to (max, max).
                         Assert.Equal(Numbers(series(2), x:=True), Numbers(series(2)))
                         ' The 1:1 line must reach at least the largest plotted value, the
                         ' measured 101.
                         Assert.True(Numbers(series(2)).Max >= 101)
                     End Sub)
    End Sub

    <Fact>
    Public Sub Prov_GraphsClusteredColumnsPerProvince()
        Dim file As String = Data("Prov.OUT")
        UiThread.Run(Sub()
                         Dim x As Object = Nothing
                         PickFile(file, Sub(sel)
                                            x = sel.cboXbox1.SelectedItem
                                            Check(sel.chkVALUEbox, "HWAM")
                                            sel.btnSelectAllRun.PerformClick()
                                            sel.btnGraph.PerformClick()
                                        End Sub)

                         Assert.Equal("PROV", x)
                         Dim hwam As Excel._Chart = Chart("Chart2")
                         ' For a province file the chart is a clustered column chart, not a line
                         ' chart.
                         Assert.Equal(Excel.XlChartType.xlColumnClustered, hwam.ChartType)
                         Assert.Equal(2, hwam.SeriesCollection().Count)
                         ' Items is used instead of Numbers, because the x values are province
                         ' names and not numbers.
                         Assert.Equal({"NORTH", "SOUTH"}, Items(hwam.SeriesCollection()(1), x:=True))
                         ' Series 2 holds the second run's HWAM for NORTH and SOUTH.
                         Assert.Equal({7000.0, 8000}, Numbers(hwam.SeriesCollection()(2)))
                     End Sub)
    End Sub

    <Fact>
    Public Sub ReGraph_GraphsTheSameFileAgainInANewWorkbook()
        Dim file As String = Data("PlantGro.OUT")
        UiThread.Run(Sub()
                         PickFile(file, Sub(sel)
                                            Check(sel.chkVALUEbox, "Leaf area index (m2/m2)")
                                            sel.btnSelectAllRun.PerformClick()
                                            sel.btnGraph.PerformClick()
                                        End Sub)
                         ' This keeps the first workbook so the assert can prove that ReGraph
                         ' opens a new one.
                         Dim first As Object = G.modData.g_objWorkBook

                         ' The ReGraph button shows on the start window once a graph has been
                         ' made.
                         Assert.True(Splash.btnReGraph.Visible)
                         ' The callback is registered before the click, because ReGraph shows
                         ' frm8Select modally again. WhenSelectShown removes its handler after the
                         ' first call, so the callback runs only this once.
                         WhenSelectShown(Sub(sel)
                                             Check(sel.chkVALUEbox, "Tops weight (kg dm/ha)")
                                             sel.btnSelectAllRun.PerformClick()
                                             sel.btnGraph.PerformClick()
                                         End Sub)
                         Splash.btnReGraph.PerformClick()

                         Assert.NotSame(first, G.modData.g_objWorkBook)
                         ' The new workbook holds only the second job. Its single variable, Tops
                         ' weight, becomes Chart2 again.
                         Assert.Equal({"Chart2", "Time-Graph", "Simulated", "CDE", "Note"}, SheetNames())
                         ' Run 1's Tops weight, 120, 1500 and 4000, is now series 1 of Chart2.
                         Assert.Equal({120.0, 1500, 4000}, Numbers(Chart("Chart2").SeriesCollection()(1)))
                     End Sub)
    End Sub
End Class

' Builds Excel charts through COM interop from run data held in module-wide hash tables.
' Plot_Simulation_Charts makes one chart sheet per checked variable, with a series for each
' checked run, and calls Plot_MeasuredPointsSeries to overlay measured points. In evaluate mode it
' also calls Plot_OneToOne to add a 1:1 line. Plot_CorrelatedDataOn first fills the XY-Graph-Data
' sheet, then builds one measured-against-simulated chart per header and embeds each in a 2 by 2
' grid on a destination sheet, titled with fit statistics. Chart_Copy pastes every chart sheet
' into a three-column grid on one worksheet. The routines share g_objExcel, g_objWorkBook,
' g_colorarray and the frm5Splash mode flags. Plot_OneToOne and Plot_TrendLine edit the legend of
' the active chart, so the chart they extend must be active when they run.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlBorderWeight
Imports System.Text.RegularExpressions

Namespace EasyGrapherVS2005
Module modGraphics

    ''' <summary>
    ''' Raise_Excel uses this to find the Excel main window by its class name and caption.
    ''' FindWindow returns a zero handle when no top-level window matches both.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    Private Declare Function BringWindowToTop Lib "user32" (ByVal hwnd As IntPtr) As Integer

    '============================================================================
    ' Function Num2Let: convert a long number into an upcase letter
    '                    string
    '============================================================================

#Region " Num2Let "
    ''' <summary>
    ''' Builds spreadsheet column letters from a 1-based column number, working from the highest
    ''' letter down. For example, L=28 gives Int(1/26)=0, so the second letter is A, and (27 Mod
    ''' 26)=1 gives B, so the result is AB. L=703 gives AAA.
    ''' </summary>
    Public Function Num2Let(ByVal L As Long) As String
        Dim strNum2Let As String = ""
        Dim strLetter1 As String = ""
        Dim strLetter2 As String = ""
        Dim strLetter3 As String = ""
        Dim strLetter4 As String = ""
        ' Each threshold is the largest number reachable with fewer letters: 26 (Z), 702 (ZZ) and
        ' 18278 (ZZZ). Above a threshold, one more leading letter is computed from what remains
        ' after the shorter ranges.
        If L > 18278 Then
            strLetter1 = Chr((Int((L - 18279) / 17576) Mod 26) + 65)
        End If
        If L > 702 Then
            strLetter2 = Chr((Int((L - 703) / 676) Mod 26) + 65)
        End If
        If L > 26 Then
            ' Joining the empty strNum2Let only turns the quotient into a string before CInt. For
            ' L=53, Int(26/26)=1 gives B, and the last letter is A, so the result is BA.
            strLetter3 = Chr(CInt(strNum2Let & Int((L - 27) / 26)) Mod 26 + 65)
        End If
        ' The last letter always exists: (L - 1) Mod 26 maps 1 to A and 26 to Z, so input starts
        ' at 1 for column A.
        strLetter4 = Chr(((L - 1) Mod 26) + 65)
        strNum2Let = strLetter1 & strLetter2 & strLetter3 & strLetter4
        Return strNum2Let
    End Function
#End Region

#Region "Scatter Annotation"

    '============================================================================
    ' Subroutine Plot_CorrelatedDataOn: plots measured against simulated values
    '               on the destination sheet
    '============================================================================
    Sub Plot_CorrelatedDataOn(ByRef objDestinationWorkSheet As Worksheet)

        Dim objExcelChartObject As ChartObject
        Dim objExcelSeries As Series
        Dim objExcelSeriesCollection As SeriesCollection
        Dim objVerticalAxis As Axis
        Dim objHorizontalAxis As Axis

        Dim empirical_coords As String
        Dim simulated_coords As String
        Dim x_start As String
        Dim y_start As String
        Dim csx_end As String
        Dim csy_end As String
        Dim strNumber As String
        Dim series_counter As Integer = 0
        Dim header As String
        Dim objChartTitle As ChartTitle


        Dim objPageSetup As PageSetup

        objPageSetup = objDestinationWorkSheet.PageSetup
        objPageSetup.TopMargin = g_objExcel.CentimetersToPoints(1.5)
        objPageSetup.BottomMargin = g_objExcel.CentimetersToPoints(1)
        objPageSetup.RightMargin = g_objExcel.CentimetersToPoints(1)
        objPageSetup = Nothing

        ' The left header carries the sheet name and the time of this run. &P is Excel's
        ' page-number code, so every printed page is numbered on the right.
        objDestinationWorkSheet.PageSetup.LeftHeader = "EasyGrapher Output: " & objDestinationWorkSheet.Name & " on " & DateTime.Now.ToString
        objDestinationWorkSheet.PageSetup.RightHeader = "&P"
        objDestinationWorkSheet.PageSetup.Orientation = XlPageOrientation.xlLandscape


        ' Both calls run before the loop because the series ranges below are read from the
        ' XY-Graph-Data sheet passed to them.
        Get_CoorelateData(g_objWorkBook, "XY-Graph-Data")
        PlaceStatsOn(g_objWorkBook.Worksheets("XY-Graph-Data"))


        Dim ColorIndex As Integer
        ' chart_counter counts charts within a block of four. row_counter is the top of the
        ' current block in points, and row_page_offset is a small upward shift applied to later
        ' blocks.
        Dim chart_counter As Integer = 1
        Dim row_counter As Integer = 1
        Dim row_page_offset As Integer = 0


        Dim chkRUNbox As CheckedListBox
        ' The runs checked in the selection form decide which rows of each header's correlated
        ' data are plotted.
        chkRUNbox = frm8Select.getCheckBox()


        Dim objXYGraphDataWorkSheet As Worksheet
        objXYGraphDataWorkSheet = g_objExcel.Worksheets("XY-Graph-Data")
        Dim strConvert As String
        Dim strEndNumber As String
        Dim ChartObjectCount As Integer
        ' Each header gets its own chart. The keys compworksheet and order_list hold no plottable
        ' data and are skipped.
        For Each header In lst_measured_headers

            ' DoEvents lets the form repaint and respond during this long series of COM calls.
            System.Windows.Forms.Application.DoEvents()

            If header = "compworksheet" Then
                Continue For
            ElseIf header = "order_list" Then
                Continue For
            End If
            strNumber = ""
            x_start = ""
            y_start = ""
            csx_end = ""
            csy_end = ""
            ' Only the first and last checked runs matter. The first gives the start row from its
            ' simulated reference, and the last gives the column letters and end rows. The plotted
            ' range therefore spans every run between them in the same columns.
            For k As Integer = 1 To chkRUNbox.CheckedIndices.Count
                simulated_coords = g_Correlated_hash(header)(g_inv_run_to_label(chkRUNbox.CheckedItems(k - 1).ToString()).ToString())("simulated_coords").ToString
                empirical_coords = g_Correlated_hash(header)(g_inv_run_to_label(chkRUNbox.CheckedItems(k - 1).ToString()).ToString())("measured_coords").ToString

                csx_end = simulated_coords
                csy_end = empirical_coords
                If k = 1 Then


                    ' A column reference has one or two letters. If the second character is not a
                    ' digit, the column is two letters wide: AB12:AB40 gives AB, and B2:B10 gives
                    ' B.
                    If Not Char.IsDigit(simulated_coords, 1) Then
                        x_start = simulated_coords(0) & simulated_coords(1)
                    Else
                        x_start = simulated_coords(0)
                    End If

                    ' After the column letters, the leading digits are the start row, e.g. 12 from
                    ' 12:AB40. Only the first run's start row is kept in strNumber.
                    csx_end = csx_end.Substring(x_start.Length)
                    For l As Integer = 0 To csx_end.Length - 1
                        If Char.IsDigit(csx_end(l)) Then
                            strNumber = strNumber & csx_end(l)
                        Else
                            Exit For
                        End If
                    Next

                End If
                csx_end = simulated_coords
                csy_end = empirical_coords
                If k = chkRUNbox.CheckedIndices.Count Then


                    ' The last run supplies the column letters for both ranges, measured as well
                    ' as simulated.
                    If Not Char.IsDigit(simulated_coords, 1) Then
                        x_start = simulated_coords(0) & simulated_coords(1)
                    Else
                        x_start = simulated_coords(0)
                    End If
                    If Not Char.IsDigit(empirical_coords, 1) Then
                        y_start = empirical_coords(0) & empirical_coords(1)
                    Else
                        y_start = empirical_coords(0)
                    End If

                    csx_end = csx_end.Substring(x_start.Length)
                    csy_end = csy_end.Substring(y_start.Length)
                    strEndNumber = ""
                    strConvert = ""
                    For l As Integer = 0 To csx_end.Length - 1
                        If Char.IsDigit(csx_end(l)) Then
                            strEndNumber = strEndNumber & csx_end(l)
                        Else
                            Exit For
                        End If
                    Next
                    For l As Integer = 0 To csy_end.Length - 1
                        If Char.IsDigit(csy_end(l)) Then
                            strConvert = strConvert & csy_end(l)
                        Else
                            Exit For
                        End If
                    Next
                    ' Skips the start row, the colon and the second column reference to leave only
                    ' the end row. For B2:B10, csx_end is 2:B10, strEndNumber is 2, and
                    ' Substring(1 + 1 + 1) leaves 10. For AB12:AB40 it is Substring(2 + 1 + 2),
                    ' giving 40. This relies on both column references in a string having the same
                    ' width.
                    csx_end = csx_end.Substring(strEndNumber.Length + 1 + x_start.Length)
                    csy_end = csy_end.Substring(strConvert.Length + 1 + y_start.Length)

                End If

            Next


            Dim ChartObj As Chart
            ' Charts.Add makes a new chart sheet that may already hold series. Up to three of them
            ' are deleted, highest index first so each index stays valid, leaving only the series
            ' built here.
            ChartObj = g_objWorkBook.Charts.Add
            objExcelSeriesCollection = ChartObj.SeriesCollection
            'Loop through the Series collection for this chart

            If objExcelSeriesCollection.Count = 1 Then
                objExcelSeriesCollection.Item(1).Delete()
            End If
            If objExcelSeriesCollection.Count = 2 Then
                objExcelSeriesCollection.Item(2).Delete()
                objExcelSeriesCollection.Item(1).Delete()
            End If
            If objExcelSeriesCollection.Count = 3 Then
                objExcelSeriesCollection.Item(3).Delete()
                objExcelSeriesCollection.Item(2).Delete()
                objExcelSeriesCollection.Item(1).Delete()
            End If
            If frm5Splash.BARPLOT Then
                ChartObj.ChartType = XlChartType.xlColumnClustered
            Else
                ChartObj.ChartType = XlChartType.xlXYScatter
            End If


            ' Measured values go on the vertical axis and simulated values on the horizontal. Both
            ' ranges start at strNumber, the first run's simulated start row.
            objExcelSeries = objExcelSeriesCollection.NewSeries
            objExcelSeries.Values = objXYGraphDataWorkSheet.Range(y_start & strNumber & ":" & y_start & csy_end)
            objExcelSeries.XValues = objXYGraphDataWorkSheet.Range(x_start & strNumber & ":" & x_start & csx_end)

            series_counter += 1
            With objExcelSeries
                ' The palette index wraps by the array's upper bound. With an upper bound of 10,
                ' the 11th header uses index 1.
                ColorIndex = g_colorarray(series_counter Mod g_colorarray.GetUpperBound(0))
                .Border.ColorIndex = ColorIndex
                .Border.LineStyle = XlLineStyle.xlLineStyleNone
                .MarkerBackgroundColorIndex = ColorIndex
                .MarkerForegroundColorIndex = ColorIndex
                .MarkerStyle = XlMarkerStyle.xlMarkerStyleCircle
                .Smooth = True
                .MarkerSize = 6
                .Shadow = False
            End With

            ' The 1:1 line is added after the data series so it reads the axis maximum set by the
            ' data. The legend entry it touches is hidden anyway on the next line.
            Plot_OneToOne(ChartObj, XlBorderWeight.xlHairline)
            ChartObj.HasLegend = False
            objVerticalAxis = ChartObj.Axes(XlAxisType.xlValue)

            With objVerticalAxis

                .TickLabels.Font.Size = 8
                .HasTitle = True
                .HasMajorGridlines = False
                Try
                    ' A header with no entry in g_CDE_hash makes the lookup throw, and the raw
                    ' header is used instead.
                    .AxisTitle.Characters.Text = g_CDE_hash(header).ToString & "   measured "
                Catch ex As Exception
                    .AxisTitle.Characters.Text = header & "   measured "
                End Try
                .AxisTitle.Characters.Font.FontStyle = "Regular"
                .AxisTitle.Font.Name = "Tahoma"
                .AxisTitle.Font.Size = 10
                .MinimumScale = 0
                With .AxisTitle
                    ' Characters(start, length) starting at Length - 9 covers the space before
                    ' "measured" and the word itself, so only that suffix is set to size 7. For a
                    ' 13-character title "X   measured ", it starts at position 4.
                    .Characters(.Text.Length - 9, .Text.Length).Font.Size = 7
                    .Characters(.Text.Length - 9, .Text.Length).Font.FontStyle = "Regular"
                End With

            End With
            objHorizontalAxis = ChartObj.Axes(XlAxisType.xlCategory)
            With objHorizontalAxis

                .TickLabels.Font.Size = 8
                .HasTitle = True
                .AxisTitle.Font.Name = "Tahoma"
                .AxisTitle.Font.Size = 10

                Try
                    .AxisTitle.Characters.Text = g_CDE_hash(header).ToString & "  simulated "
                Catch ex As Exception
                    .AxisTitle.Characters.Text = header & "  simulated "
                End Try

                With .AxisTitle.Characters
                    .Font.FontStyle = "Regular"

                End With
                With .AxisTitle
                    ' The simulated suffix is one character longer than the measured one, hence
                    ' Length - 10.
                    .Characters(.Text.Length - 10, .Text.Length).Font.Size = 7
                    .Characters(.Text.Length - 10, .Text.Length).Font.FontStyle = "Regular"
                End With

                .MinimumScale = 0

            End With
            With ChartObj.PlotArea
                .Top = 1
                .Width = ChartObj.ChartArea.Width
                .Interior.ColorIndex = XlColorIndex.xlColorIndexNone
            End With

            With ChartObj.ChartArea

                .AutoScaleFont = False
                'This option allows the font be resized like a picture
                'to avoid items separating too far.

            End With
            ' Location moves the chart sheet onto the destination sheet as an embedded chart,
            ' which becomes the last item in its Shapes collection.
            ChartObj.Location(XlChartLocation.xlLocationAsObject, objDestinationWorkSheet.Name)
            Dim ShapeCount As Integer = objDestinationWorkSheet.Shapes.Count

            'Modify for 2007 Classic

            If CInt(g_objExcel.Version) > 11 Then
                ' Version numbers above 11 are Excel 2007 and later, which get a narrower chart of
                ' the same height.
                objDestinationWorkSheet.Shapes.Item(ShapeCount).Width = 305
                objDestinationWorkSheet.Shapes.Item(ShapeCount).Height = 266
            Else
                objDestinationWorkSheet.Shapes.Item(ShapeCount).Width = 328
                objDestinationWorkSheet.Shapes.Item(ShapeCount).Height = 266
            End If


            ' Charts fill a 2 by 2 grid in each block. (ShapeCount - 1) \ 2 Mod 2 gives rows 0, 0,
            ' 1, 1 for shapes 1 to 4 and starts over at shape 5, while (ShapeCount - 1) Mod 2
            ' alternates the columns. Every shape on the sheet is counted, so the layout assumes
            ' the sheet starts with none.
            objDestinationWorkSheet.Shapes.Item(ShapeCount).Top = row_counter - row_page_offset + ((ShapeCount - 1) \ 2 Mod 2) * (objDestinationWorkSheet.Shapes.Item(ShapeCount).Height + 8)
            objDestinationWorkSheet.Shapes.Item(ShapeCount).Left = 1 + ((ShapeCount - 1) Mod 2) * (objDestinationWorkSheet.Shapes.Item(ShapeCount).Width + 8)
            ' After each fourth chart, the next block moves down a page. On Excel 11 and earlier,
            ' row_counter goes 1, 554, 1107, so at the third block row_page_offset becomes 5 and
            ' then doubles to 10, 20 on later blocks. On newer versions row_counter goes 1, 559,
            ' 1117, never equals 1107, and the offset stays 0.
            If chart_counter = 4 Then
                If CInt(g_objExcel.Version) > 11 Then
                    chart_counter = 0
                    row_counter += 558
                    If row_page_offset = 0 And row_counter = 1107 Then
                        row_page_offset = 5
                    Else
                        row_page_offset = 2 * row_page_offset
                    End If
                Else
                    chart_counter = 0
                    row_counter += 553
                    If row_page_offset = 0 And row_counter = 1107 Then
                        row_page_offset = 5
                    Else
                        row_page_offset = 2 * row_page_offset
                    End If


                End If

            End If
            chart_counter += 1

            'Put text on top or bottom of 1+ j series
            ChartObjectCount = objDestinationWorkSheet.ChartObjects.Count
            ' The chart just placed is the last ChartObject on the sheet. Its title serves as a
            ' text box for the fit statistics.
            objExcelChartObject = objDestinationWorkSheet.ChartObjects(ChartObjectCount)
            objExcelSeriesCollection = objExcelChartObject.Chart.SeriesCollection
            objExcelSeries = objExcelSeriesCollection.Item(1)
            With objExcelChartObject.Chart
                .HasTitle = True

                objChartTitle = .ChartTitle
                With objChartTitle
                    .HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .VerticalAlignment = XlVAlign.xlVAlignBottom
                    .Characters.Font.FontStyle = "Regular"
                    .Font.Name = "Tahoma"
                    .Font.Size = 10

                    .Left = objExcelChartObject.Chart.ChartArea.Left + 175
                    If CInt(g_objExcel.Version) > 11 Then
                        .Top = objExcelChartObject.Chart.ChartArea.Height / 12
                    Else
                        .Top = objExcelChartObject.Chart.ChartArea.Height / 12
                    End If

                    ' Each statistic is rounded to two places and right-aligned in a
                    ' five-character field, one per line. For example, an RMSE of 1.23456 shows as
                    ' "RMSE=   1.23".
                    .Characters.Text = System.String.Format("RMSE=  {0,5}" & vbLf & "EF=  {1,5}" & vbLf & "E=  {2,5}" & vbLf & "D=  {3,5}", Math.Round(CDbl(g_Statistics_hash(header)("RMSE")), 2), Math.Round(CDbl(g_Statistics_hash(header)("EF")), 2), Math.Round(CDbl(g_Statistics_hash(header)("E")), 2), Math.Round(CDbl(g_Statistics_hash(header)("D")), 2))

                End With
                .PlotArea.Top = 1
                .PlotArea.Height = .ChartArea.Height - 12 - 10

            End With
        Next

        objDestinationWorkSheet.Activate()
        objDestinationWorkSheet.PageSetup.Zoom = 100


        ' Moving both sheets before Measured, in this order, leaves the destination sheet, then
        ' XY-Graph-Data, then Measured.
        objDestinationWorkSheet.Move(before:=g_objExcel.Worksheets("Measured"))
        objXYGraphDataWorkSheet.Move(before:=g_objExcel.Worksheets("Measured"))

    End Sub

    '============================================================================
    'Subroutine for interface to graph 1 to 1 line
    '============================================================================
    Sub Plot_OneToOne(ByRef objNewChart As Excel.Chart, ByVal line_thickness As XlBorderWeight)
        Dim objNewChartSeries As Excel.Series
        Dim objLegendEntries As Excel.LegendEntries
        Dim objTrendlines As Excel.Trendlines
        Dim objTrendline As Excel.Trendline

        Dim objAxis As Axis

        ' The helper series runs from (0,0) to (max,max) of the value axis. The maximum is read
        ' before this series has values, so it reflects only the data already on the chart.
        ' values(2) has three elements, and the third stays 0, which adds a point at the origin
        ' that still lies on y = x.
        objNewChartSeries = objNewChart.SeriesCollection.NewSeries()
        objAxis = objNewChart.Axes(XlAxisType.xlValue)
        Dim values(2) As Double
        With objNewChartSeries
            values(0) = 0

            values(1) = objAxis.MaximumScale
            .XValues = values
            .Values = values
            .MarkerBackgroundColorIndex = (XlColorIndex.xlColorIndexNone)
            .MarkerForegroundColorIndex = (XlColorIndex.xlColorIndexNone)
            .MarkerStyle = (XlMarkerStyle.xlMarkerStyleNone)

            .Border.ColorIndex = 2

            .Border.Weight = XlBorderWeight.xlHairline
            .Border.LineStyle = XlLineStyle.xlContinuous

        End With

        objTrendlines = objNewChartSeries.Trendlines
        ' A linear trendline with intercept 0 through points on y = x is the line y = x. The
        ' trendline draws the visible line, and its data label text replaces the equation with the
        ' 1:1 caption.
        objTrendline = objTrendlines.Add(XlTrendlineType.xlLinear)

        With objTrendline
            .DisplayEquation = True
            .Intercept = 0
            With .Border
                .ColorIndex = 1
                .Weight = line_thickness
                .LineStyle = XlLineStyle.xlContinuous
            End With
            With .DataLabel

                .Characters.Text = "1:1 line " & vbLf
                .Top = 85

                With .Font

                    .Name = "Verdana"
                    .FontStyle = "Regular"
                    .Size = 10
                    .ColorIndex = 1

                End With

                With .Interior
                    .ColorIndex = XlColorIndex.xlColorIndexNone
                End With

            End With

        End With


        ' The chart is reached only through ActiveChart, so the target chart must be active when
        ' this runs. Its last legend entry is the one deleted.
        objLegendEntries = g_objExcel.ActiveChart.Legend.LegendEntries
        objLegendEntries.Item(objLegendEntries.Count).Delete()


        objNewChartSeries = Nothing
        objAxis = Nothing
        objTrendlines = Nothing
        objTrendline = Nothing

    End Sub

#End Region

    '============================================================================
    ' Subroutine Plot_Simulation_Charts: this function will do all of the plotting
    '===============================================================
    Sub Plot_Simulation_Charts(ByRef chkRUNbox As Windows.Forms.CheckedListBox, ByRef chkVALUEbox As CheckedListBox, ByVal x_var As String, ByRef objSimulatedWorkSheet As Excel.Worksheet)

        Dim objCurrentChart As Excel.Chart
        Dim objSeriesCollection As Excel.SeriesCollection
        Dim objVerticalAxis As Excel.Axis, objHorizontalAxis As Excel.Axis
        Dim y_var As String, run_name As String
        Dim coord_x As String
        Dim coord_y As String
        Dim objCurrentSeries As Excel.Series
        Dim ColorIndex As Integer

        ' Time has no series of its own here; it is mapped to the DOY or DAS label. The DAS label
        ' later switches on the date conversion in Plot_MeasuredPointsSeries.
        If x_var = "Time" And frm5Splash.HARROW Then
            x_var = MakeLabel("DOY")
        ElseIf x_var = "Time" Then
            x_var = MakeLabel("DAS")
        End If

        ' One chart sheet per checked variable. Each checked run adds a simulated series and
        ' possibly a measured one.
        For Each y_label As String In chkVALUEbox.CheckedItems

            y_var = g_transCDE_hash(y_label).ToString

            System.Windows.Forms.Application.DoEvents()
            objCurrentChart = g_objWorkBook.Charts.Add
            If frm5Splash.BARPLOT Then
                objCurrentChart.ChartType = XlChartType.xlColumnClustered
            Else
                objCurrentChart.ChartType = XlChartType.xlXYScatter
            End If

            objSeriesCollection = objCurrentChart.SeriesCollection()
            ' Count is read once when the loop starts, and each pass deletes the current first
            ' series, so every default series is removed whatever their number.
            If objSeriesCollection.Count > 0 Then
                For i As Integer = 1 To objSeriesCollection.Count
                    objSeriesCollection.Item(1).Delete()
                Next
            End If

            Dim sim_counter As Integer = 0
            For Each header As String In chkRUNbox.CheckedItems
                run_name = g_inv_run_to_label(header).ToString

                'Rules the skipping out of notes in the multi-line databoxes.
                Try

                    ' A run with no coords for either variable throws here and is skipped, so the
                    ' chart simply lacks that run.
                    coord_x = g_Simulation_hash(x_var)(run_name)("coords")
                    coord_y = g_Simulation_hash(y_var)(run_name)("coords")
                Catch
                    Continue For

                End Try

                Try
                    objCurrentSeries = objSeriesCollection.NewSeries()
                Catch ex As Exception
                    Continue For
                End Try
                objCurrentSeries.XValues = objSimulatedWorkSheet.Range(coord_x)

                objCurrentSeries.Values = objSimulatedWorkSheet.Range(coord_y)


                ' The first group of digits in run_name picks the palette slot: digits 12 use
                ' index 12 Mod the upper bound. run_name must contain a digit, since CInt of an
                ' empty match fails.
                ColorIndex = CInt(Regex.Match(run_name, "\d+", RegexOptions.Compiled).Value)
                ColorIndex = g_colorarray(ColorIndex Mod g_colorarray.GetUpperBound(0))
                objCurrentSeries.Name = g_run_to_label(run_name).ToString
                objCurrentSeries.Border.Weight = XlBorderWeight.xlHairline
                ' The style depends on the mode. SUMMARY draws blue lines with squares, EVALUATE
                ' draws blue circles without lines, and other non-bar charts draw palette-coloured
                ' lines without markers. Bar charts keep Excel's default look.
                If frm5Splash.SUMMARY Then
                    With objCurrentSeries
                        .Border.Color = RGB(0, 0, 255)
                        .MarkerStyle = XlMarkerStyle.xlMarkerStyleSquare
                        .MarkerBackgroundColor = RGB(0, 0, 255)
                        .MarkerForegroundColor = RGB(0, 0, 255)
                        .MarkerSize = 4
                    End With
                ElseIf frm5Splash.EVALUATE Then
                    With objCurrentSeries
                        .Border.Color = RGB(0, 0, 255)
                        .Border.LineStyle = XlLineStyle.xlLineStyleNone
                        .MarkerStyle = XlMarkerStyle.xlMarkerStyleCircle

                        .MarkerBackgroundColor = RGB(0, 0, 255)
                        .MarkerForegroundColor = RGB(0, 0, 255)
                        .MarkerSize = 6
                    End With
                ElseIf frm5Splash.BARPLOT = False Then

                    objCurrentSeries.Border.ColorIndex = ColorIndex
                    objCurrentSeries.MarkerStyle = XlMarkerStyle.xlMarkerStyleNone
                End If


                ' Measured points are added in two cases. The first is when both variables have
                ' measured data and this run has y data. The second is when x is the DAS label:
                ' there x values are computed from dates and only the y variable must exist. On
                ' that path, a run missing from the measured data is removed again by the callee's
                ' error handler.
                If Not g_Empirical_hash Is Nothing Then
                    If g_Empirical_hash.ContainsKey(x_var) And g_Empirical_hash.ContainsKey(y_var) Then
                        If g_Empirical_hash(y_var).ContainsKey(run_name) Then
                            Plot_MeasuredPointsSeries(objSeriesCollection, x_var, y_var, run_name, run_name)



                        End If
                    ElseIf x_var.Equals(MakeLabel("DAS")) And g_Empirical_hash.ContainsKey(y_var) Then
                        Plot_MeasuredPointsSeries(objSeriesCollection, x_var, y_var, run_name, run_name)

                    End If
                End If

                objCurrentSeries = Nothing
            Next

            objCurrentChart.ChartArea.AutoScaleFont = False
            objVerticalAxis = objCurrentChart.Axes(XlAxisType.xlValue)
            With objVerticalAxis

                .TickLabels.Font.Size = 6
                .HasTitle = True
                .MinimumScale = 0
                With .AxisTitle
                    .Font.Size = 8
                    .Font.Name = "Tahoma"
                    Try
                        .Characters.Text = g_CDE_hash(y_var).ToString
                    Catch
                        .Characters.Text = y_var
                    End Try

                End With

            End With


            objHorizontalAxis = objCurrentChart.Axes(XlAxisType.xlCategory)
            With objHorizontalAxis

                .TickLabels.Font.Size = 6
                .HasTitle = True
                With .AxisTitle
                    .Font.Size = 8
                    .Font.Name = "Tahoma"
                    Try
                        .Characters.Text = g_CDE_hash(x_var).ToString & " "
                    Catch
                        .Characters.Text = x_var & " "
                    End Try
                    .Top += -6

                End With
                If Not frm5Splash.BARPLOT Then
                    .MinimumScale = 0
                End If

            End With

            With objCurrentChart
                With .Legend
                    .Position = XlLegendPosition.xlLegendPositionBottom
                    .Left = 1
                    .Width = objCurrentChart.ChartArea.Width
                    ' Legend height grows 11 points for every seven series, measured ones
                    ' included. For example, 10 series give (10 \ 7 + 1) * 11 = 22 points. The
                    ' legend sits 3 points above the chart bottom, and the plot area ends 20
                    ' points above the legend.
                    .Height = (objSeriesCollection.Count \ 7 + 1) * 11
                    .Top = objCurrentChart.ChartArea.Height - .Height - 3
                    With .Border
                        .Weight = XlBorderWeight.xlHairline
                        .LineStyle = XlLineStyle.xlContinuous
                    End With
                    With .Font
                        .Name = "Courier New"
                        .FontStyle = "Regular"
                        .Size = 7
                    End With
                End With
                With .PlotArea
                    .Top = 1
                    .Width = objCurrentChart.ChartArea.Width
                    .Height = objCurrentChart.Legend.Top - 8 - 6 - 6
                End With

            End With
            ' In evaluate mode both axes get the larger of the two maxima, so they share one
            ' scale. The 1:1 line is added only afterwards, because Plot_OneToOne reads the value
            ' axis maximum.
            If frm5Splash.EVALUATE Then
                Dim DoubleMaxi As Double
                DoubleMaxi = Math.Max(objHorizontalAxis.MaximumScale, objVerticalAxis.MaximumScale)
                objHorizontalAxis.MaximumScale = DoubleMaxi
                objVerticalAxis.MaximumScale = DoubleMaxi
                Plot_OneToOne(objCurrentChart, XlBorderWeight.xlThin)
                objCurrentChart.HasLegend = False

            End If
            objCurrentChart.ChartArea.Select()
            g_objWorkBook.Windows(1).Zoom = g_zoom_level


            objVerticalAxis = Nothing
            objHorizontalAxis = Nothing
            objCurrentChart = Nothing
            objSeriesCollection = Nothing
        Next

    End Sub

    ''' <summary>
    ''' This adds one measured series for run_name. header is the y variable, and color must contain
    ''' digits to pick the palette index. The series is added first, and deleted again if a later
    ''' step on the DAS path fails.
    ''' </summary>
    Sub Plot_MeasuredPointsSeries(ByRef objSeriesCollection As Excel.SeriesCollection, ByVal x_var As String, ByVal header As String, ByVal run_name As String, ByVal color As String)

        Dim ColorIndex As Integer
        Dim objcurrentseries As Excel.Series

        objcurrentseries = objSeriesCollection.NewSeries


        Dim DasLabel As String = MakeLabel("DAS")
        If x_var.Equals(DasLabel) Then

            ' Only the DAS path sets this handler. Any later error jumps to L0, which deletes the
            ' series added above and returns. On the other path, errors reach the caller.
            On Error GoTo L0

            Dim start_das As String
            Dim date_list As List(Of String)
            date_list = g_Empirical_hash(header)(run_name)("date_list")

            ' Each date in date_list is turned into a day count on the same scale as the simulated
            ' DAS series.
            Dim DAS_list(date_list.Count) As Double
            Dim start_date As String
            Dim decadeYear As String
            Dim start_yy As String
            Dim start_doy As String
            Dim measured_doy As String
            ' With YEAR "1995" and DAY OF YEAR "120", start_date is "1995120", start_yy is "95" and
            ' start_doy is "120". This needs a four-digit year and a three-digit day.
            start_date = g_Simulation_hash("YEAR")(run_name)("value_list")(0) & g_Simulation_hash("DAY OF YEAR")(run_name)("value_list")(0)
            start_das = g_Simulation_hash(DasLabel)(run_name)("value_list")(0)
            start_yy = start_date.Substring(2, 2)
            start_doy = start_date.Substring(4, 3)
            'For Measured and Predicted
            For j As Integer = 0 To date_list.Count - 1
                ' Measured dates come as YYDDD, or as YDDD when the year's leading zero is
                ' dropped. For example, 6045 becomes year 06, day 045.
                If date_list(j).Length = 4 Then
                    decadeYear = "0" & date_list(j).Substring(0, 1)
                    measured_doy = date_list(j).Substring(1, 3)

                Else
                    decadeYear = date_list(j).Substring(0, 2)
                    measured_doy = date_list(j).Substring(2, 3)
                End If


                ' Day count = whole years times 365, plus the day difference, plus the simulated
                ' DAS on the first day. With start date 1995120 and start DAS 5, measured 95150
                ' gives 0 * 365 + 30 + 5 = 35, and 96010 gives 1 * 365 - 110 + 5 = 260.
                DAS_list(j) = ((Val(decadeYear) - Val(start_yy)) Mod 100) * 365 + (Val(measured_doy) - Val(start_doy)) + Val(start_das)

            Next
            objcurrentseries.XValues = DAS_list
        Else
            Dim x_coords As String
            x_coords = g_Empirical_hash(x_var)(run_name)("coords")
            ' Off the DAS path, the measured x values come from the Measured sheet, like the y
            ' values.
            objcurrentseries.XValues = g_objWorkBook.Sheets("Measured").Range(x_coords)
        End If

        Dim y_coords As String = g_Empirical_hash(header)(run_name)("coords")

        objcurrentseries.Values = g_objWorkBook.Sheets("Measured").Range(y_coords)


        objcurrentseries.Name = header
        ' This is the same digit-to-palette rule as the palette-coloured simulated lines. Passing
        ' run_name as color therefore gives the measured points the same colour as their run's
        ' line.
        Dim int_color As Integer = CInt(Regex.Match(color, "\d+", RegexOptions.Compiled).Value)


        ColorIndex = g_colorarray(int_color Mod g_colorarray.GetUpperBound(0))

        With objcurrentseries
            'Allows picks to be displayed in the key together
            .Border.LineStyle = XlLineStyle.xlLineStyleNone
            .MarkerBackgroundColorIndex = ColorIndex
            .MarkerForegroundColorIndex = ColorIndex
            .MarkerSize = 6

            .MarkerStyle = XlMarkerStyle.xlMarkerStyleCircle

            ' This replaces the name set from header, so the legend shows "measured" followed by
            ' the run's label.
            .Name = "measured " & g_run_to_label(run_name).ToString
        End With

        ' Clearing the reference before L0 is what keeps a successful series: the check at L0 then
        ' finds Nothing and deletes nothing.
        objcurrentseries = Nothing
L0:
        If objcurrentseries IsNot Nothing Then objcurrentseries.Delete()

    End Sub


#Region "Chart Copy"
    Sub Chart_Copy(ByRef objDestinationWorkSheet As Excel.Worksheet)


        Dim objCurrentChart As Excel.Chart
        Dim objCurrentSeries As Excel.Series
        Dim objSeriesCollection As Excel.SeriesCollection
        Dim ChartObjectCount, ShapeCount As Integer
        Dim objRange As Range

        'This function copies the charts onto a single sheet and arranges the charts
        'in a grid pattern


        objDestinationWorkSheet.PageSetup.Zoom = 50
        Dim columnwidth As Integer = 1
        Dim banner = 0
        ' Chart sheets are taken from last to first. Each is pasted onto the destination sheet as
        ' an embedded chart, which becomes its last shape and last ChartObject.
        For i As Integer = g_objExcel.Charts.Count To 1 Step -1
            System.Windows.Forms.Application.DoEvents()

            'copying and pasting the Charts onto the integrated worksheet
            objCurrentChart = g_objExcel.Charts(i)
            objCurrentChart.ChartArea.Copy()
            objDestinationWorkSheet.Paste()

            ShapeCount = objDestinationWorkSheet.Shapes.Count
            ' Scaling from the bottom-right corner shrinks the copy to about 42 percent of its
            ' width and 60 percent of its height. The copy is then placed in a three-column grid:
            ' shape 5 lands in row 1, column 1, both counted from 0.
            objDestinationWorkSheet.Shapes.Item(ShapeCount).ScaleWidth(0.4186, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoScaleFrom.msoScaleFromBottomRight)
            objDestinationWorkSheet.Shapes.Item(ShapeCount).ScaleHeight(0.6048, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoScaleFrom.msoScaleFromBottomRight)
            objDestinationWorkSheet.Shapes.Item(ShapeCount).Top = columnwidth - banner + ((ShapeCount - 1) \ 3) * (objDestinationWorkSheet.Shapes.Item(ShapeCount).Height + 6)
            objDestinationWorkSheet.Shapes.Item(ShapeCount).Left = 1 + (((ShapeCount - 1) Mod 3) * (objDestinationWorkSheet.Shapes.Item(ShapeCount).Width + 6))

            ChartObjectCount = objDestinationWorkSheet.ChartObjects.Count
            Dim objExcelChartObject As ChartObject

            Dim objChart As Chart
            objExcelChartObject = objDestinationWorkSheet.ChartObjects(ChartObjectCount)
            objChart = objExcelChartObject.Chart
            objSeriesCollection = objChart.SeriesCollection
            Dim counts As Integer = objSeriesCollection.Count

            Dim objExcelAxis As Axis

            objExcelAxis = objChart.Axes(XlAxisType.xlValue)

            ' yaxis is the room left for the plot after 24 points, minus 10 points per legend row
            ' of three series. For example, 4 series make two rows, so yaxis = height - 44.
            Dim yaxis As Double = objExcelChartObject.Chart.ChartArea.Height - 13 - 11 - (((counts - 1) \ 3 + 1) * 10)

            With objExcelAxis

                .TickLabels.Font.Size = 10
                .HasMajorGridlines = False

                ' Failures here, such as a missing axis title, are ignored, and the copy keeps its
                ' original title font.
                Try
                    .AxisTitle.Font.Name = "Arial"
                Catch ex As Exception
                End Try

                Try
                    .AxisTitle.Font.Size = 10
                Catch ex As Exception
                End Try

            End With

            objExcelAxis = objChart.Axes(XlAxisType.xlCategory)
            With objExcelAxis

                .TickLabels.Font.Size = 10
                .AxisTitle.Font.Name = "Arial"
                .AxisTitle.Font.Size = 10

                ' On Excel 2007 and later, the category title is placed at yaxis but never above
                ' 200 points. On older versions, only the first chart copied (i = Charts.Count) is
                ' pushed down to 335 when yaxis is smaller.
                If CInt(g_objExcel.Version) > 11 Then
                    If yaxis > 200 Then
                        .AxisTitle.Top = yaxis
                    Else
                        .AxisTitle.Top = 200
                    End If

                Else
                    If i = g_objExcel.Charts.Count Then
                        If yaxis < 335 Then
                            .AxisTitle.Top = 335
                        End If
                    End If

                End If


            End With

            objChart = objExcelChartObject.Chart
            Dim counts2 As Integer = 0

            ' counts2 ends equal to the series count. With more than five series, the legend font
            ' drops to 6.
            For Each objCurrentSeries In objChart.SeriesCollection

                counts2 = counts2 + 1
            Next


            With objChart

                .HasTitle = True

                With .ChartArea
                    .Border.Weight = XlBorderWeight.xlHairline
                    .Border.ColorIndex = 1
                    .Interior.ColorIndex = 2
                End With

                With .PlotArea
                    .Interior.ColorIndex = XlColorIndex.xlColorIndexNone
                    .Border.ColorIndex = 15
                    .Top = 1
                    ' Plot-area height uses the same floors as the axis title: 200 points on newer
                    ' Excel. On older Excel the floor is 335 for the first chart copied and 150
                    ' for the rest.
                    If CInt(g_objExcel.Version) > 11 Then
                        If yaxis > 200 Then
                            .Height = yaxis

                        Else
                            .Height = 200
                        End If
                    Else
                        .Height = yaxis
                        If i = g_objExcel.Charts.Count Then
                            If yaxis < 335 Then
                                .Height = 335
                            End If
                        Else

                            If yaxis < 150 Then
                                .Height = 150

                            End If
                        End If
                    End If


                End With

                If Not frm5Splash.EVALUATE Then

                    ' Evaluate-mode charts get no legend settings, since they were drawn with the
                    ' legend hidden. Other charts get a legend under the category title, 11 points
                    ' tall per three series plus one row: 7 series give 33 points.
                    With .Legend
                        .Font.Size = 7
                        If counts2 > 5 Then
                            .Font.Size = 6
                        End If

                        .Border.LineStyle = XlLineStyle.xlLineStyleNone
                        .Left = 1
                        If CInt(g_objExcel.Version) > 11 Then

                            .Width = objExcelChartObject.Chart.ChartArea.Width
                            .Top = objExcelAxis.AxisTitle.Top + 10 + 5

                        Else

                            If i = g_objExcel.Charts.Count Then
                                .Width = 282
                                If yaxis < 335 Then
                                    .Top = 350
                                Else
                                    .Top = objExcelAxis.AxisTitle.Top + 10 + 10
                                End If
                            Else
                                .Width = objChart.ChartArea.Width
                                .Top = objExcelAxis.AxisTitle.Top + 10 + 7
                            End If
                        End If
                        'The height is related to the number of series
                        .Height = (counts \ 3 + 1) * 11

                    End With

                End If

                With .ChartTitle

                    With .Font
                        .FontStyle = "Bold"

                        .Size = 10
                    End With
                    ' The title shows the name of the chart sheet the copy came from.
                    .Characters.Text = objCurrentChart.Name

                    .Left = 6
                    If CInt(g_objExcel.Version) > 11 Or i <> g_objExcel.Charts.Count Then
                        .Top = objExcelAxis.AxisTitle.Top
                    Else

                        If yaxis < 335 Then
                            .Top = 250
                        Else
                            If frm5Splash.EVALUATE Then
                                .Top = objExcelChartObject.Chart.PlotArea.Height
                            Else
                                .Top = objExcelChartObject.Chart.PlotArea.Height - (0.6 * objExcelChartObject.Chart.Legend.Height + 15)
                            End If


                        End If
                    End If
                End With
            End With


        Next

        ' With three chart sheets, the combined sheet goes after the workbook's fourth sheet.
        objDestinationWorkSheet.Move(After:=g_objWorkBook.Sheets(g_objExcel.Charts.Count + 1))

        objRange = objDestinationWorkSheet.Range("A1")
        objRange.Select()
        g_objExcel.Windows(1).DisplayGridlines = True

        objCurrentChart = Nothing
        objCurrentSeries = Nothing
        objSeriesCollection = Nothing
    End Sub

#End Region

    Public Sub Raise_Excel(Optional ByVal handle As Long = 0)
        ' Errors from the caption or window calls are ignored, so a failure to raise the window
        ' passes silently.
        On Error Resume Next
        Dim hwnd As IntPtr
        If handle = 0 Then
            ' A caption made unique with a new GUID lets FindWindow match this Excel instance's
            ' XLMAIN window rather than another open Excel window. The caption is cleared right
            ' after the lookup.
            g_objExcel.Caption = "EasyGrapherVS4.5  " & Guid.NewGuid.ToString.ToUpper
            hwnd = FindWindow("XLMAIN", g_objExcel.Caption)
            g_objExcel.Caption = ""
            BringWindowToTop(hwnd)
        End If
        ' A nonzero handle is raised directly, without any window lookup.
        If IsNumeric(handle) And handle <> 0 Then
            BringWindowToTop(New IntPtr(handle))
        End If
    End Sub

#Region "TrendLine"
    'Renamed 06-14-2004
    Sub Plot_TrendLine(ByRef objSeries As Excel.Series, ByVal line_thickness As XlBorderWeight, Optional ByRef objChart As Excel.Chart = Nothing)
        Dim objLegendEntries As Excel.LegendEntries
        Dim objTrendlines As Excel.Trendlines
        Dim objTrendline As Excel.Trendline

        ' Adds a linear fit to the given series that shows its equation and R squared. Setting
        ' InterceptIsAuto after Intercept = 0 lets Excel fit the intercept instead of forcing it
        ' to zero.
        objTrendlines = objSeries.Trendlines()
        objTrendline = objTrendlines.Add(XlTrendlineType.xlLinear)

        With objTrendline

            .DisplayEquation = True
            .DisplayRSquared = True
            .Intercept = 0
            .InterceptIsAuto = True
            With .Border
                .ColorIndex = 1
                .Weight = line_thickness
                .LineStyle = XlLineStyle.xlContinuous
            End With
            With .DataLabel
                ' The label's existing text, which holds the equation and R squared, is kept below
                ' a heading line. Blank lines are added after it.
                .Characters.Text = "Least Squares Regression" & vbLf & .Characters.Text & vbLf & vbLf

                .Left = 45
                .Top = 10

                With .Font

                    .Name = "Verdana"
                    .FontStyle = "Regular"
                    .Size = 8
                    .ColorIndex = XlColorIndex.xlColorIndexAutomatic

                End With

                With .Interior
                    .ColorIndex = XlColorIndex.xlColorIndexNone
                End With

            End With

        End With

        ' As in Plot_OneToOne, the last legend entry of the active chart is removed, so the chart
        ' holding objSeries must be active when this runs.
        objLegendEntries = g_objExcel.ActiveChart.Legend.LegendEntries
        objLegendEntries.Item(objLegendEntries.Count).Delete()
        objLegendEntries = Nothing


        objTrendlines = Nothing
        objTrendline = Nothing

    End Sub
#End Region

End Module
End Namespace

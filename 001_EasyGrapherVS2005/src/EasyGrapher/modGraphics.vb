' Builds and arranges Excel charts through COM interop: scatter charts of simulated values per
' variable, with optional measured points and a 1:1 reference line, plus a sheet of
' simulated-versus-measured correlation charts with fit statistics. It also pastes every chart
' sheet onto one summary worksheet. Plot_Simulation_Charts adds one chart sheet per checked
' variable and calls Plot_MeasuredPointsSeries and Plot_OneToOne. Plot_CorrelatedDataOn embeds its
' charts on a destination sheet and also calls Plot_OneToOne. Chart_Copy runs once the chart
' sheets exist and tiles them onto a worksheet. All of them share module-level globals: the
' workbook and application objects, the simulation, empirical, correlated and statistics
' hashtables, the run-to-label maps, the colour array and the Excel version number.
Imports System.Text.RegularExpressions

Namespace EasyGrapher
Module modGraphics

#Region "WinAPI"

    ''' <summary>
    ''' FindWindowA is the ANSI form of the user32 lookup, and it matches a top-level window by
    ''' class name and exact caption. Raise_Excel uses it with a caption it has just made unique.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    Private Declare Function BringWindowToTop Lib "user32" (ByVal hwnd As IntPtr) As Integer

#End Region

#Region "Chart_Copy"
    '-----------------------------------------------------------------------------------------------------------------------------------------------------
    '[Chart_Copy: copies every chart sheet onto the destination worksheet, scaled down and laid out three per row]
    '-----------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Chart_Copy(ByRef objDestinationWorkSheet As Microsoft.Office.Interop.Excel.Worksheet)
        ' Pasting at half zoom leaves room for the tiled grid built below. Each chart sheet's
        ' chart area is copied and pasted, so the newest shape is always the last one on the
        ' destination sheet, and the loop positions and restyles it there.
        objDestinationWorkSheet.PageSetup.Zoom = 50
        Dim series_count As Integer
        Dim objChart, objChartCopy As Microsoft.Office.Interop.Excel.Chart
        Dim c_axis_val As Microsoft.Office.Interop.Excel.Axis
        Dim plot_height As Double
        Dim offset As Integer
        Dim iter As Integer = 1
        offset = 0
        Dim shape_count As Integer
        Dim chart_height As Double

        ' The loop walks the chart sheets backwards. With four chart sheets, index 4 is pasted
        ' first and named "Chart 1", and index 1 is pasted last as "Chart 4". The grid therefore
        ' reads Chart 1, 2, 3 … from the top left.
        For chart_index As Integer = g_objExcel.Charts.Count To 1 Step -1
            Dim c_axis_cat As Microsoft.Office.Interop.Excel.Axis
            Dim chart_width, title_top As Double

            'advance the progress bar
            With frmProgress.prgsbrLoad
                ' Each chart adds Maximum/Count, rounded, but never more than what is left to
                ' Maximum. For example, with Maximum 100 and 3 charts the bar steps 33, 33, 33,
                ' and the value cannot overflow.
                .Value = .Value + Math.Min(Math.Round(frmProgress.prgsbrLoad.Maximum / g_objExcel.Charts.Count), frmProgress.prgsbrLoad.Maximum - frmProgress.prgsbrLoad.Value)
            End With
            Application.DoEvents()

            objChart = g_objExcel.Charts.Item(chart_index)
            ' The chart sheet is renamed before copying, and the same name becomes the pasted
            ' chart's title further down.
            objChart.Name = "Chart " & (g_objExcel.Charts.Count - (chart_index - 1))
            objChart.ChartArea.Copy()
            objDestinationWorkSheet.Paste()

            ' The shape count is both the index of the just-pasted shape and its 1-based position
            ' in the grid.
            shape_count = objDestinationWorkSheet.Shapes.Count
            ' Scaling is anchored at the bottom-right corner. Top and Left are set explicitly
            ' right afterwards, so the anchor does not affect the final position.
            objDestinationWorkSheet.Shapes.Item(shape_count).ScaleWidth(0.4186, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoScaleFrom.msoScaleFromBottomRight)
            objDestinationWorkSheet.Shapes.Item(shape_count).ScaleHeight(0.6048, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoScaleFrom.msoScaleFromBottomRight)
            ' The row is (shape_count-1)\3 and the column is (shape_count-1) Mod 3, with a 6-point
            ' gap between tiles. iter stays 1 and offset stays 0. For example, shape 5 lands in
            ' row 1, column 1: Top = 1 + (Height+6) and Left = 1 + (Width+6).
            objDestinationWorkSheet.Shapes.Item(shape_count).Top = iter - offset + ((shape_count - 1) \ 3) * (objDestinationWorkSheet.Shapes.Item(shape_count).Height + 6)
            objDestinationWorkSheet.Shapes.Item(shape_count).Left = 1 + ((shape_count - 1) Mod 3) * (objDestinationWorkSheet.Shapes.Item(shape_count).Width + 6)

            ' This indexes ChartObjects by the shape count, so it only lines up while every shape
            ' on the sheet is a pasted chart.
            objChartCopy = objDestinationWorkSheet.ChartObjects(shape_count).Chart
            series_count = objChartCopy.SeriesCollection.Count
            chart_width = objChartCopy.ChartArea.Width
            chart_height = objChartCopy.ChartArea.Height
            c_axis_val = objChartCopy.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
            ' Space is reserved for the title, the axis and ten points per legend row, at three
            ' series per row. For example, height 200 with 4 series gives 200 − 13 − 11 − 2×10 =
            ' 156. The plot area and axis title then clamp this to at least 200.
            plot_height = chart_height - 13 - 11 - ((series_count - 1) \ 3 + 1) * 10

            With c_axis_val
                .HasMajorGridlines = False
                .Border.Color = 1
                With .AxisTitle
                    .Font.Name = "Arial"
                    .Left = 1
                End With
            End With

            c_axis_cat = objChartCopy.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
            With c_axis_cat
                With .AxisTitle
                    ' The category-axis title sits at the bottom of the plot area, and its top is
                    ' recorded so the legend and chart title can be placed relative to it.
                    .Top = Math.Max(200, plot_height)
                    title_top = .Top
                End With
                .Border.Color = 1
            End With

            With objChartCopy
                .HasTitle = True
                With .ChartArea
                    .Border.ColorIndex = 1
                End With
                With .PlotArea
                    .Border.ColorIndex = 1
                    .Top = 0
                    .Height = Math.Max(200, plot_height)
                End With
                ' In evaluate mode the source charts have their legend hidden by
                ' Plot_Simulation_Charts, so .Legend is only touched otherwise.
                If Not frm5Splash.EVALUATE Then
                    With .Legend
                        ' The legend fills everything from 15 points below the axis title down to
                        ' the bottom of the chart area, across its full width. Above five series
                        ' the font drops to 6 points so the entries fit.
                        .Height = chart_height - (title_top + 10 + 5)
                        .Left = 0
                        If series_count > 5 Then .Font.Size = 6
                        .Width = chart_width
                        .Top = title_top + 10 + 5
                    End With
                End If
                With .ChartTitle
                    With .Font
                        .FontStyle = "Bold"
                        .Size = 10
                    End With
                    .Characters.Text = objChart.Name
                    .Left = 15
                    ' Every chart except the first one pasted (chart_index = Count) takes the axis
                    ' title's top, and so does every chart when the version number is above 11.
                    ' Only that first chart on older versions uses the special placements below.
                    If g_excelVersion > 11 Or chart_index <> g_objExcel.Charts.Count Then
                        .Top = title_top
                    ElseIf plot_height < 335 Then
                        .Top = 250
                    ElseIf frm5Splash.EVALUATE Then
                        .Top = objChartCopy.PlotArea.Height
                    Else
                        .Top = objChartCopy.PlotArea.Height - (0.6 * objChartCopy.Legend.Height + 15)
                    End If
                End With
            End With

            c_axis_cat = Nothing
            c_axis_val = Nothing
            objChartCopy = Nothing
        Next chart_index

        ' The destination sheet goes after the sheet at position Charts.Count+1 in the workbook's
        ' sheet order.
        objDestinationWorkSheet.Move(, g_objWorkBook.Sheets.Item(g_objExcel.Charts.Count + 1)) 'move sheet after the chart sheets
        objDestinationWorkSheet.Range("A1").Select()
        g_objExcel.Windows(1).DisplayGridlines = True

        objChart = Nothing
        ' Forcing a collection after the references are set to Nothing lets the interop wrappers
        ' for the released chart objects be finalised now.
        GC.Collect()

    End Sub
#End Region

#Region "Plot data"

#Region "Plot_CorrelatedDataOn"
    '-----------------------------------------------------------------------------------------------------------------------------------------------------
    '[Plot_CorrelatedDataOn: sheet containing the correlated data]
    '-----------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Plot_CorrelatedDataOn(ByRef objDestinationWorkSheet As Microsoft.Office.Interop.Excel.Worksheet)

        ' The run counter only picks the marker colour, so consecutive charts cycle through
        ' g_colorarray.
        Dim run_count As Integer = 0 'counts runs
        Dim iter As Integer = 1
        With objDestinationWorkSheet.PageSetup
            .TopMargin = g_objExcel.CentimetersToPoints(1.5)
            .BottomMargin = g_objExcel.CentimetersToPoints(1)
            .RightMargin = g_objExcel.CentimetersToPoints(1)
        End With

        Dim objSourceWorksheet As Microsoft.Office.Interop.Excel.Worksheet = g_Correlated_hash.Item("compworksheet")
        ' h counts charts within a block of four, and j is subtracted from iter when computing
        ' Top. Together they move each new block of four charts down one page.
        Dim h As Integer = 1
        Dim j As Integer = 0

        ' The statistics must be written onto XYGraphData before the chart ranges below are read
        ' from that same sheet.
        PlaceStatsOn(g_objWorkBook.Worksheets("XYGraphData")) 'puts stats info on "XYGraphData" worksheet

        Dim clbRuns As System.Windows.Forms.CheckedListBox = frm8Select.getCheckBox 'get checked runs

        Dim srcSheet As Microsoft.Office.Interop.Excel.Worksheet = g_objExcel.Worksheets("XYGraphData")

        ' The keys "compworksheet" and "order_list" are skipped because they hold the worksheet
        ' and ordering entries, not per-variable run tables.
        For Each variable_name As String In lst_measured_headers
            Application.DoEvents() 'keep the UI responsive
            If variable_name <> "compworksheet" And variable_name <> "order_list" Then

                Dim xVar As String = ""
                Dim xColumn As String = ""
                Dim x_val As String = ""
                Dim yColumn As String = ""
                Dim y_val As String = ""
                Dim selected_clbRuns As List(Of String) = New List(Of String)

                'populate clbRuns sturucture
                Dim runSnapshot As Hashtable = g_Correlated_hash(variable_name)

                ' Checked list items are display labels, so each one is mapped back to its run
                ' key. Only runs that have data for this variable are kept, in list order.
                For Each item As String In clbRuns.CheckedItems

                    If runSnapshot.ContainsKey(g_inv_run_to_label(item.ToString).ToString) Then
                        selected_clbRuns.Add(g_inv_run_to_label(item.ToString).ToString)
                    End If

                Next item
                ' A variable with no checked run that has data produces no chart.
                If selected_clbRuns.Count = 0 Then Continue For

                'get x-values for first series
                'tweeking of source data block
                Dim measured_coords As String = runSnapshot(selected_clbRuns.Item(0))("measured_coords")
                Dim simulated_coords As String = runSnapshot(selected_clbRuns.Item(0))("simulated_coords")
                x_val = simulated_coords
                y_val = measured_coords

                ' The column is one letter, or two when the second character is not a digit. For
                ' example, "AB12:AB40" gives "AB" and "B5:B40" gives "B". The string must have at
                ' least two characters.
                If Not Char.IsDigit(simulated_coords, 1) Then
                    xColumn = simulated_coords(0) + simulated_coords(1)
                Else
                    xColumn = simulated_coords(0)
                End If
                x_val = x_val.Substring(xColumn.Length)

                ' The leading digits after the column form the start row, such as "12" from
                ' "12:AB40".
                For i = 0 To x_val.Length - 1
                    If Char.IsDigit(x_val(i)) Then
                        xVar = xVar & x_val(i)
                    Else
                        Exit For
                    End If
                Next i
                'tweeking of source data block

                'get x-values for last series
                'tweeking of source data block
                measured_coords = runSnapshot(selected_clbRuns.Item(selected_clbRuns.Count - 1))("measured_coords")
                simulated_coords = runSnapshot(selected_clbRuns.Item(selected_clbRuns.Count - 1))("simulated_coords")
                x_val = simulated_coords
                y_val = measured_coords

                If Not Char.IsDigit(simulated_coords, 1) Then
                    xColumn = simulated_coords(0) + simulated_coords(1)
                Else
                    xColumn = simulated_coords(0)
                End If

                If Not Char.IsDigit(measured_coords, 1) Then
                    yColumn = measured_coords(0) + measured_coords(1)
                Else
                    yColumn = measured_coords(0)
                End If

                x_val = x_val.Substring(xColumn.Length)
                y_val = y_val.Substring(yColumn.Length)

                Dim xVar1 As String = ""
                Dim yVar As String = ""

                For i = 0 To x_val.Length - 1
                    If Char.IsDigit(x_val(i)) Then
                        xVar1 = xVar1 & x_val(i)
                    Else
                        Exit For
                    End If
                Next i

                For i = 0 To y_val.Length - 1
                    If Char.IsDigit(y_val(i)) Then
                        yVar = yVar & y_val(i)
                    Else
                        Exit For
                    End If
                Next i

                ' This skips the start row, the colon and the repeated column letters to leave the
                ' end row. For example, "12:AB40" with start row "12" and column "AB" gives
                ' Substring(2+1+2) = "40". The end column is assumed to have as many letters as
                ' the start column.
                x_val = x_val.Substring(xVar1.Length + 1 + xColumn.Length)
                y_val = y_val.Substring(yVar.Length + 1 + yColumn.Length)
                'tweeking of source data block

                Dim objNewChart As Microsoft.Office.Interop.Excel.Chart
                objNewChart = g_objWorkBook.Charts.Add

                Dim oSC As Microsoft.Office.Interop.Excel.SeriesCollection
                oSC = objNewChart.SeriesCollection
                ' A new chart can arrive with series already filled in from the current selection,
                ' so up to three of them are removed before the single scatter series is built.
                If oSC.Count = 1 Then
                    oSC.Item(1).Delete()
                ElseIf oSC.Count = 2 Then
                    oSC.Item(2).Delete()
                    oSC.Item(1).Delete()
                ElseIf oSC.Count = 3 Then
                    oSC.Item(3).Delete()
                    oSC.Item(2).Delete()
                    oSC.Item(1).Delete()
                End If

                objNewChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlXYScatter

                Dim ss As Microsoft.Office.Interop.Excel.Series = oSC.NewSeries
                With ss
                    ' Values, the vertical axis, come from the simulated column and XValues from
                    ' the measured column. This matches the axis titles set below, and both ranges
                    ' start at the first run's start row.
                    .Values = srcSheet.Range(xColumn & xVar & ":" & xColumn & x_val)
                    .XValues = srcSheet.Range(yColumn & xVar & ":" & yColumn & y_val)
                End With

                run_count += 1 'increment run counter

                With ss
                    ' The colour cycles through g_colorarray using the run counter modulo the
                    ' array's upper bound.
                    Dim nColor As Integer = g_colorarray(run_count Mod g_colorarray.GetUpperBound(0))
                    .Border.ColorIndex = 1
                    .Border.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone
                    .MarkerBackgroundColorIndex = nColor
                    .MarkerForegroundColorIndex = nColor
                    .MarkerStyle = Microsoft.Office.Interop.Excel.XlMarkerStyle.xlMarkerStyleCircle
                    .Smooth = True
                    .MarkerSize = 6
                    .Shadow = False
                End With

                With objNewChart
                    .PlotArea.Border.ColorIndex = 1
                    ' The 1:1 line reads the value axis's current maximum, so it is added after
                    ' the data series is in place.
                    Plot_OneToOne(objNewChart, Microsoft.Office.Interop.Excel.XlBorderWeight.xlHairline)
                    .HasLegend = False
                End With

                Dim c_axis_val As Microsoft.Office.Interop.Excel.Axis = objNewChart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
                With c_axis_val
                    .Border.Color = 1
                    .TickLabels.Font.Size = 8
                    .HasTitle = True
                    .HasMajorGridlines = False
                    .AxisTitle.Text = variable_name & "   simulated "
                    .AxisTitle.Font.FontStyle = "Regular"
                    With .AxisTitle.Font
                        .Name = "Tahoma"
                        .Size = 10
                    End With
                    ' The minimum is pinned at zero except when the opened data file's name
                    ' contains SOILTEMP, whose values are not clamped at zero.
                    If Not UCase(frm5Splash.ofdDataSelect.FileName).Contains("SOILTEMP") Then
                        .MinimumScale = 0
                    End If
                    With .AxisTitle
                        ' The range from position Length−9 onward covers the trailing word
                        ' "simulated ", which is drawn smaller than the variable name. The
                        ' category title below does the same with Length−10 for "measured ".
                        .Characters(.Text.Length - 9, .Text.Length).Font.Size = 7
                        .Characters(.Text.Length - 9, .Text.Length).Font.FontStyle = "Regular"
                    End With
                End With

                Dim c_axis_cat As Microsoft.Office.Interop.Excel.Axis = objNewChart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
                With c_axis_cat
                    .Border.Color = 1
                    .TickLabels.Font.Size = 8
                    .HasTitle = True
                    .AxisTitle.Font.Name = "Tahoma"
                    .AxisTitle.Font.Size = 10
                    .AxisTitle.Text = variable_name & "  measured "
                    .AxisTitle.Font.FontStyle = "Regular"
                    With .AxisTitle
                        .Characters(.Text.Length - 10, .Text.Length).Font.Size = 7
                        .Characters(.Text.Length - 10, .Text.Length).Font.FontStyle = "Regular"
                    End With
                    If Not UCase(frm5Splash.ofdDataSelect.FileName).Contains("SOILTEMP") Then
                        .MinimumScale = 0
                    End If
                End With

                With objNewChart.PlotArea
                    .Top = 1
                    .Width = objNewChart.ChartArea.Width
                    .Interior.ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexNone
                    ' On version numbers above 12 the plot area is narrowed and shifted right by
                    ' the value axis and its title, so they are not overlapped.
                    If g_excelVersion > 12 Then
                        .Width = objNewChart.ChartArea.Width - (c_axis_val.AxisTitle.Width + c_axis_val.Width)
                        .Left = c_axis_val.AxisTitle.Width + c_axis_val.Width
                    End If
                End With

                With objNewChart.ChartArea
                    .AutoScaleFont = False
                End With

                ' The chart sheet is moved onto the destination sheet as an embedded object, so it
                ' becomes the last shape there.
                objNewChart.Location(Microsoft.Office.Interop.Excel.XlChartLocation.xlLocationAsObject, objDestinationWorkSheet.Name)

                Dim shape_count As Integer = objDestinationWorkSheet.Shapes.Count

                If g_excelVersion > 11 Then
                    objDestinationWorkSheet.Shapes.Item(shape_count).Width = 274 'graph width
                    objDestinationWorkSheet.Shapes.Item(shape_count).Height = 266 'graph height
                Else
                    objDestinationWorkSheet.Shapes.Item(shape_count).Width = 297 'graph width
                    objDestinationWorkSheet.Shapes.Item(shape_count).Height = 266 'graph height
                End If

                ' Two charts go per row, with (shape_count-1) Mod 2 as the column. The row within
                ' a block alternates 0,0,1,1 via ((shape_count-1)\2) Mod 2, and iter − j offsets
                ' the whole block.
                objDestinationWorkSheet.Shapes.Item(shape_count).Top = (iter - j + (((shape_count - 1) \ 2) Mod 2) * (objDestinationWorkSheet.Shapes.Item(shape_count).Height + 8))
                objDestinationWorkSheet.Shapes.Item(shape_count).Left = 1 + ((shape_count - 1) Mod 2) * (objDestinationWorkSheet.Shapes.Item(shape_count).Width + 8)

                ' h is 4 on the fourth chart of each block, so after it iter jumps one page. On
                ' older versions iter goes 1 → 554 → 1107, which sets j to 5, and j doubles after
                ' each later block. On newer versions iter steps by 558 and never reaches 1107, so
                ' j stays 0.
                If h = 4 Then
                    If g_excelVersion > 11 Then
                        h = 0
                        iter = iter + 558
                        If j = 0 And iter = 1107 Then
                            j = 5
                        Else
                            j = 2 * j
                        End If
                    Else
                        h = 0
                        iter = iter + 553
                        If j = 0 And iter = 1107 Then
                            j = 5
                        Else
                            j = 2 * j
                        End If
                    End If
                End If

                h = h + 1 'width/height counter

                Dim chart_object_count As Integer = objDestinationWorkSheet.ChartObjects.Count
                Dim objCO As Microsoft.Office.Interop.Excel.ChartObject = objDestinationWorkSheet.ChartObjects(chart_object_count)
                oSC = objCO.Chart.SeriesCollection
                ss = oSC.Item(1)

                ' The statistics box is anchored at 72% of the chart's width and 55% of its
                ' height. It shows RMSE, EF, E and D for this variable, each rounded to two
                ' decimals and right-aligned in five characters.
                Dim stats As Microsoft.Office.Interop.Excel.Shape = objCO.Chart.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, objCO.Width * 0.72, objCO.Height * 0.55, 100, 80)
                stats.TextFrame.Characters.Text = String.Format("RMSE=  {0,5}" & vbLf & "EF=  {1,5}" & vbLf & "E=  {2,5}" & vbLf & "D=  {3,5}", Math.Round(g_Statistics_hash(variable_name)("RMSE"), 2), Math.Round(g_Statistics_hash(variable_name)("EF"), 2), Math.Round(g_Statistics_hash(variable_name)("E"), 2), Math.Round(g_Statistics_hash(variable_name)("D"), 2))
                With objCO.Chart
                    .PlotArea.Top = 1
                    ' The plot area fills the chart height minus 22 points for the bottom axis
                    ' labels and title.
                    .PlotArea.Height = .ChartArea.Height - 12 - 10
                End With

                selected_clbRuns = Nothing

            End If

        Next

        objDestinationWorkSheet.Activate()
        objDestinationWorkSheet.PageSetup.Zoom = 100 'reset page setup zoom

        objSourceWorksheet = Nothing

        ' Both sheets end up just before "Measured". The data sheet is moved after the chart
        ' sheet, so it sits between the chart sheet and "Measured".
        objDestinationWorkSheet.Move(g_objExcel.Worksheets("Measured")) 'move newly created sheet before "Measured" sheet
        srcSheet.Move(g_objExcel.Worksheets("Measured")) 'move data sheet before "Measured" sheet

        ' The measured header list and the statistics table are cleared, so a second call needs
        ' both rebuilt first.
        lst_measured_headers = Nothing
        g_Statistics_hash = Nothing

    End Sub

#End Region

#Region "Plot_MeasuredPointSeries"
    '-----------------------------------------------------------------------------------------------------------------------------------------------------
    '[Plot_MeasuredPointsSeries: plots measured points series on graph]
    '-----------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Plot_MeasuredPointsSeries(ByRef objSS As Microsoft.Office.Interop.Excel.Series, ByVal x_var As String, ByVal header As String, ByVal run_name As String, ByVal color As String)
        'adds X series
        Dim clr As Integer

        'Msg coords with date IF x_var not empirical and header is empirical
        If Not g_Empirical_hash.ContainsKey(x_var) And g_Empirical_hash.ContainsKey(header) Then

            ' This branch handles an x variable that has no measured data. Its simulated values
            ' are matched to the measured header values by date.
            Dim dic_simulation_hash As Dictionary(Of String, Double) = New Dictionary(Of String, Double)
            Dim msg_date_list As List(Of String) = New List(Of String)
            Dim msg_doy_list As List(Of String) = g_Simulation_hash("Day of year")(run_name)("value_list")
            Dim msg_year_list As List(Of String) = g_Simulation_hash("Year (4 digits)")(run_name)("value_list")
            Dim msg_x_value_list As List(Of String)
            For i = 0 To msg_doy_list.Count - 1
                ' The date key is the two-digit year followed by the day of year. For example,
                ' year "1998" and day "150" give "98150", which must match the form used in the
                ' measured date_list.
                msg_date_list.Add(msg_year_list(i).Substring(2) + msg_doy_list(i))
            Next i
            msg_x_value_list = g_Simulation_hash(x_var)(run_name)("value_list")

            For i = 0 To msg_x_value_list.Count - 1
                ' Dictionary.Add throws on a repeated date key, so the simulated run must have one
                ' value per date.
                dic_simulation_hash.Add(msg_date_list(i), CDbl(msg_x_value_list(i)))
            Next i
            Dim x As List(Of String) = g_Empirical_hash(header)(run_name)("value_list")
            Dim y As List(Of String) = g_Empirical_hash(header)(run_name)("date_list")
            Dim yvals As List(Of Double) = New List(Of Double)
            Dim xvals As List(Of String) = New List(Of String)
            For i = 0 To x.Count - 1
                ' A measured point is kept only when a simulated value exists for its date, the
                ' text contains a digit and its value is not −99.
                If dic_simulation_hash.ContainsKey(y(i)) And Text.RegularExpressions.Regex.IsMatch(x(i), "\d+") And Not Val(x(i)).Equals(-99.0) Then
                    yvals.Add(dic_simulation_hash(y(i)))
                    xvals.Add(x(i))
                End If

            Next i
            ' When nothing matches, the series is left without assigned values.
            If Not xvals.Count = 0 Then

                Dim dVal(0 To xvals.Count - 1) As Double
                Dim xVals2(0 To yvals.Count - 1) As Double

                For i = 0 To xvals.Count - 1
                    dVal(i) = Val(xvals(i))
                    xVals2(i) = yvals(i)
                Next i
                ' The horizontal values are the simulated x values and the vertical values are the
                ' measured header values, taken pair by pair.
                objSS.XValues = xVals2
                objSS.Values = dVal

                Console.WriteLine(objSS.XValues)
                Console.WriteLine(objSS.Values)
            End If

            dic_simulation_hash = Nothing
            msg_date_list = Nothing
            yvals = Nothing
            xvals = Nothing

        Else

            ' Here both variables are taken from measured data and paired by date. x_var's values
            ' are looked up by date for each header value.
            Dim x As List(Of String) = g_Empirical_hash(x_var)(run_name)("value_list")
            Dim z As List(Of String) = g_Empirical_hash(header)(run_name)("value_list")
            Dim p As List(Of String) = g_Empirical_hash(x_var)(run_name)("date_list")
            Dim q As List(Of String) = g_Empirical_hash(header)(run_name)("date_list")

            Dim dic_z_hash As Dictionary(Of String, String) = New Dictionary(Of String, String)
            ' Measured x values are keyed by date, and a duplicate date in x_var's date list
            ' throws on Add.
            For i = 0 To p.Count - 1
                dic_z_hash.Add(p(i), x(i))
            Next i

            Dim xvals As List(Of String) = New List(Of String)
            Dim yvals As List(Of String) = New List(Of String)
            For i = 0 To q.Count - 1
                ' A pair is kept only when the date exists for both variables and both values
                ' contain a digit and are not −99.
                If dic_z_hash.ContainsKey(q(i)) AndAlso (Text.RegularExpressions.Regex.IsMatch(dic_z_hash(q(i)), "\d+") And Not Val(dic_z_hash(q(i))).Equals(-99.0) And Text.RegularExpressions.Regex.IsMatch(z(i), "\d+") And Not Val(z(i)).Equals(-99.0)) Then
                    yvals.Add(dic_z_hash(q(i)))
                    xvals.Add(z(i))
                End If
            Next i

            If Not xvals.Count = 0 Then

                Dim dVal(0 To xvals.Count - 1) As Double
                Dim xVals2(0 To yvals.Count - 1) As Double

                For i = 0 To xvals.Count - 1
                    dVal(i) = Val(xvals(i))
                    xVals2(i) = Val(yvals(i))
                Next i

                objSS.XValues = xVals2
                objSS.Values = dVal

            End If
            xvals = Nothing
            yvals = Nothing
            dic_z_hash = Nothing
        End If

        objSS.Name = header

        ' The colour comes from the digits in the colour argument; the caller passes the run key.
        ' For example, a key with run number 3 uses g_colorarray(3 Mod upper bound).
        Dim run_count As Integer = Text.RegularExpressions.Regex.Match(color, "\d+", Text.RegularExpressions.RegexOptions.Compiled).Value

        ' series options, hard-coded from a predefined style
        clr = g_colorarray(run_count Mod g_colorarray.GetUpperBound(0))
        With objSS
            .Border.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone
            .MarkerBackgroundColorIndex = clr
            .MarkerForegroundColorIndex = clr
            .MarkerSize = 6
            .MarkerStyle = Microsoft.Office.Interop.Excel.XlMarkerStyle.xlMarkerStyleCircle
            ' This overwrites the header name set above, so the legend shows "measured" plus the
            ' run's label.
            .Name = "measured " & g_run_to_label(run_name).ToString
        End With

        ' objSS is passed ByRef, so this also clears the caller's variable.
        objSS = Nothing

    End Sub
#End Region

#Region "Plot_OneToOneLine"
    '-----------------------------------------------------------------------------------------------------------------------------------------------------
    '[Plot_OneToOnes: creates a 1:1 line in an XY graph with specified line thickness (usually 1)]
    '-----------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Plot_OneToOne(ByRef objNewChart As Microsoft.Office.Interop.Excel.Chart, ByVal line_thickness As Microsoft.Office.Interop.Excel.XlBorderWeight)

        Dim objNewSeries As Microsoft.Office.Interop.Excel.Series
        Dim objNewTrend As Microsoft.Office.Interop.Excel.Trendline
        With objNewChart
            ' The helper series runs from 0 to the value axis's current maximum on both axes.
            ' Callers that want the line to span the chart must set the scales before calling.
            objNewSeries = .SeriesCollection.NewSeries
            Dim objAxis As Microsoft.Office.Interop.Excel.Axis = objNewChart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
            Dim x_y_val(0 To 2) As Double
            x_y_val(0) = 0
            ' The upper end is read once at call time; later autoscaling does not move it.
            x_y_val(1) = objAxis.MaximumScale
            With objNewSeries
                .XValues = x_y_val
                .Values = x_y_val
                .MarkerBackgroundColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexNone
                .MarkerForegroundColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexNone
                .MarkerStyle = Microsoft.Office.Interop.Excel.XlMarkerStyle.xlMarkerStyleNone
                ' The helper series' own line uses palette index 2, while the visible reference
                ' line comes from the trendline drawn with index 1 and the requested weight.
                .Border.ColorIndex = 2
                .Border.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlHairline
                .Border.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            End With

            ' A linear trend forced through intercept 0 over points with X = Y gives the y = x
            ' line.
            objNewTrend = objNewSeries.Trendlines.Add(Microsoft.Office.Interop.Excel.XlTrendlineType.xlLinear)
            With objNewTrend
                .DisplayEquation = True
                .Intercept = 0
                With .Border
                    .ColorIndex = 1
                    .Weight = line_thickness
                    .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                End With
                With .DataLabel
                    ' Turning on the equation creates the trendline's data label, and its text is
                    ' then replaced with the "1:1 line" caption.
                    .Text = "1:1 line " & vbLf
                    .Top = 85
                    With .Font
                        .Name = "Verdana"
                        .FontStyle = "Regular"
                        .Size = 10
                        .ColorIndex = 1
                    End With
                    With .Interior
                        .ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexNone
                    End With
                End With
            End With

        End With

        'release objects
        objNewSeries = Nothing
        objNewTrend = Nothing

    End Sub
#End Region

#Region "Plot_Simulation_Charts"
    Public Sub Plot_Simulation_Charts(ByRef runBox As System.Windows.Forms.CheckedListBox, ByRef valueBox As System.Windows.Forms.CheckedListBox, ByVal x_var As String, ByRef objSimulatedWorkSheet As Microsoft.Office.Interop.Excel.Worksheet)
        ' "Time" is replaced by the day-of-year label in the HARROW mode and by the
        ' days-after-start label otherwise, both built by MakeLabel.
        If x_var = "Time" And frm5Splash.HARROW Then
            x_var = MakeLabel("DOY")
        ElseIf x_var = "Time" Then
            x_var = MakeLabel("DAS")
        End If
        ' There is one flag per checked variable, indexed by h in the same order as CheckedItems
        ' in both loops below.
        Dim isCharts(valueBox.CheckedItems.Count) As Boolean
        Dim h As Integer = 0
        For Each v As String In valueBox.CheckedItems
            isCharts(h) = False
            For Each rs As String In runBox.CheckedItems
                Try
                    ' Each run's values are scanned from the end, and the first non-zero value
                    ' marks the variable as worth charting. A variable whose values are all zero
                    ' in every checked run gets no chart.
                    For i As Integer = g_Simulation_hash(v)(g_inv_run_to_label(rs).ToString)("value_list").count - 1 To 0 Step -1
                        Try
                            If Not g_Simulation_hash(v)(g_inv_run_to_label(rs).ToString)("value_list").Item(i) = 0.0 Then
                                isCharts(h) = True
                                Exit For
                            End If
                        Catch exc_arg As ArgumentException
                            Debug.WriteLine(exc_arg.Message)
                        Catch exc_null As NullReferenceException
                            Debug.WriteLine(exc_null.Message)
                        Catch exc As InvalidCastException

                        End Try
                    Next i
                Catch exc_arg As ArgumentException
                    Debug.WriteLine(exc_arg.Message)
                Catch exc_null As NullReferenceException
                    Debug.WriteLine(exc_null.Message)
                Catch exc As InvalidCastException

                End Try
            Next rs
            h = h + 1
        Next v

        h = 0
        Dim rcCount As Integer
        For Each v As String In valueBox.CheckedItems
            ' Unflagged variables are skipped, but h is still advanced so it stays aligned with
            ' the flags.
            If Not isCharts(h) Then
                h = h + 1
                Continue For
            Else
                ' c is the 1-based index in the series collection of the current run's measured
                ' placeholder. It is Static, so it keeps its value across calls and is reset to 2
                ' after each chart.
                Static c As Integer = 2

                Application.DoEvents()
                Dim objNewChart As Microsoft.Office.Interop.Excel.Chart
                objNewChart = g_objWorkBook.Charts.Add
                objNewChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlXYScatter

                Dim oSC As Microsoft.Office.Interop.Excel.SeriesCollection
                oSC = objNewChart.SeriesCollection
                ' Item(1) is deleted Count times because each deletion shifts the remaining series
                ' down.
                If oSC.Count > 0 Then
                    For i As Integer = 1 To oSC.Count
                        oSC.Item(1).Delete()
                    Next
                    oSC = Nothing
                    oSC = objNewChart.SeriesCollection
                End If

                For Each rs As String In runBox.CheckedItems
                    rs = g_inv_run_to_label(rs).ToString
                    Dim xVals As String
                    Dim yVals As String
                    ' A run missing coordinates for either variable adds no series, so c stays
                    ' correct.
                    Try
                        xVals = g_Simulation_hash(x_var)(rs)("coords")
                        yVals = g_Simulation_hash(v)(rs)("coords")
                    Catch exc As Exception
                        Debug.WriteLine(exc.Message)
                        Continue For
                    End Try
                    'to speed up, add correlated series here
                    Dim ss As Microsoft.Office.Interop.Excel.Series = oSC.NewSeries
                    ' Every run first adds a simulated series and an empty measured placeholder,
                    ' which is then either filled or deleted below.
                    Dim ssMsmtPt As Microsoft.Office.Interop.Excel.Series = oSC.NewSeries
                    ss.XValues = objSimulatedWorkSheet.Range(xVals)
                    ss.Values = objSimulatedWorkSheet.Range(yVals)

                    ' The series colour comes from the digits in the run key modulo the colour
                    ' array's upper bound. It is only used in the default style.
                    rcCount = CInt(System.Text.RegularExpressions.Regex.Match(rs, "\d+").Value)
                    Dim nColor As Integer = g_colorarray(rcCount Mod g_colorarray.GetUpperBound(0))
                    ss.Name = g_run_to_label(rs).ToString 'set series name to corresponding label for run
                    ss.Border.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlHairline
                    ' The styles apply in priority order: SUMMARY with "SEQUENCE" in the output
                    ' file name gives black circles with no line, other SUMMARY output gives blue
                    ' squares, EVALUATE gives unjoined blue circles, and otherwise a coloured line
                    ' without markers is drawn.
                    If frm5Splash.SUMMARY Then

                        If UCase(frm5Splash.dssatOutFile).Contains("SEQUENCE") Then
                            With ss
                                .Border.Color = RGB(0, 0, 0)
                                .MarkerStyle = Microsoft.Office.Interop.Excel.XlMarkerStyle.xlMarkerStyleCircle
                                .Border.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone
                                .MarkerBackgroundColor = RGB(255, 255, 255)
                                .MarkerForegroundColor = RGB(0, 0, 0)
                                .MarkerSize = 4
                            End With
                        Else
                            With ss
                                .Border.Color = RGB(0, 0, 255)
                                .MarkerStyle = Microsoft.Office.Interop.Excel.XlMarkerStyle.xlMarkerStyleSquare
                                .MarkerBackgroundColor = RGB(0, 0, 255)
                                .MarkerForegroundColor = RGB(0, 0, 255)
                                .MarkerSize = 4
                            End With
                        End If
                    ElseIf frm5Splash.EVALUATE Then
                        With ss
                            .Border.Color = RGB(0, 0, 255)
                            .Border.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone
                            .MarkerStyle = Microsoft.Office.Interop.Excel.XlMarkerStyle.xlMarkerStyleCircle
                            .MarkerBackgroundColor = RGB(0, 0, 255)
                            .MarkerSize = 6
                        End With
                    Else
                        ss.Border.ColorIndex = nColor
                        ss.MarkerStyle = Microsoft.Office.Interop.Excel.XlMarkerStyle.xlMarkerStyleNone
                    End If
                    'add measured points series
                    If IsNothing(g_Empirical_hash) = False Then
                        If g_Empirical_hash.ContainsKey(v) Then
                            If g_Empirical_hash(v).ContainsKey(rs) Then
                                Plot_MeasuredPointsSeries(ssMsmtPt, x_var, v, rs, rs)
                                c = c + 2
                            Else
                                oSC.Item(c).Delete()
                                c = c + 1
                            End If
                        Else
                            oSC.Item(c).Delete()
                            c = c + 1
                        End If
                    Else
                        oSC.Item(c).Delete()
                        c = c + 1
                    End If

                    ss = Nothing
                    ssMsmtPt = Nothing

                Next

                objNewChart.ChartArea.AutoScaleFont = False
                Dim c_axis As Microsoft.Office.Interop.Excel.Axis = objNewChart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
                With c_axis
                    .HasTitle = True
                    If Not UCase(frm5Splash.ofdDataSelect.FileName).Contains("SOILTEMP") Then
                        .MinimumScale = 0
                    End If
                    .AxisTitle.Text = v.ToString
                End With
                Dim c_axis_cat As Microsoft.Office.Interop.Excel.Axis = objNewChart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
                With c_axis_cat
                    .HasTitle = True
                    .AxisTitle.Text = x_var & " "
                    If Not UCase(frm5Splash.ofdDataSelect.FileName).Contains("SOILTEMP") Then
                        .MinimumScale = 0
                    End If
                End With

                With objNewChart.Legend
                    .Font.Size = 7
                    ' The legend gets 22 points for every seven series, plus one block. For
                    ' example, 9 series give (1+1)×22 = 44 points, and the legend is placed flush
                    ' with the chart's bottom.
                    .Height = ((oSC.Count \ 7) + 1) * 11 * 2
                    .Top = objNewChart.ChartArea.Height - .Height
                    .Position = Microsoft.Office.Interop.Excel.XlLegendPosition.xlLegendPositionBottom
                End With
                If frm5Splash.EVALUATE = True Then
                    ' Both axes take the larger maximum so the 1:1 line runs corner to corner, and
                    ' the legend is hidden because Chart_Copy skips legend layout in this mode.
                    Dim maxScale As Double = Math.Max(c_axis_cat.MaximumScale, c_axis.MaximumScale)
                    c_axis_cat.MaximumScale = maxScale
                    c_axis.MaximumScale = maxScale
                    Plot_OneToOne(objNewChart, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin)
                    objNewChart.HasLegend = False
                End If
                objNewChart.ChartArea.Select()
                g_objWorkBook.Windows(1).Zoom = g_zoom_level 'reset zoom level (usually 85% for Excel 2000/2003 and 100% for Excel 2007, also saves graphic)

                ' Data in hidden rows or columns of the source sheet is still plotted.
                objNewChart.PlotVisibleOnly = False

                'clean up
                c_axis = Nothing
                c_axis_cat = Nothing
                objNewChart = Nothing
                oSC = Nothing
                ' c is reset here, so the next chart's first placeholder is again series 2.
                c = 2 'reset counter

            End If

            h = h + 1
        Next

    End Sub

#End Region
#End Region


    ''' <summary>
    ''' Any non-zero handle returns at once. Only the default call searches for the Excel window and
    ''' raises it.
    ''' </summary>
    Public Sub Raise_Excel(Optional ByVal handle As Long = 0I)
        If Not handle = 0 Then
            Exit Sub
        End If
        Dim w_Excel As IntPtr
        Dim c As String
        Dim h As IntPtr
        'give the window a unique caption so we can find it
#If DEBUG Then
        ' A GUID in the caption makes it unique, so FindWindow matches this Excel instance and not
        ' another open one.
        g_objExcel.Caption = "EasyGrapherVS4.7  " & Guid.NewGuid.ToString.ToUpper
#Else
        g_objExcel.Caption = "EasyGrapher  (EG 4.0)   " & Guid.NewGuid().ToString.ToUpper
#End If

        'call FindWindow to obtain the window's handle
        c = "XLMAIN"
        With g_objExcel
            ' The caption is cleared straight after the lookup, so the window handle is the only
            ' thing kept from it.
            h = FindWindow(c, .Caption)
            w_Excel = h
            'reset the window caption
            .Caption = ""
        End With

        'bring the window to the top
        BringWindowToTop(w_Excel)

    End Sub

End Module
End Namespace

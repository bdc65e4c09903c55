' Lets the user pick run and Y variables, then drives Excel through the whole graphing pass and
' hands the finished workbook back to the user. The Graph handler follows a fixed order. It
' validates the selections, starts Excel, writes the Excel globals and builds the simulation hash
' tables. It then plots either time graphs against a chosen X variable or, in evaluation mode,
' each Y variable against its paired variable with fit statistics, and finishes by adding chart
' and note sheets, restoring Excel and clearing the shared hash tables. State moves between steps
' only through module-level globals (g_objExcel, g_objWorkBook, g_Simulation_hash,
' g_Correlated_hash, rmse_Hash and the other statistic tables) and the frm5Splash flags EVALUATE,
' SUMMARY and RZ. In evaluation mode the two Y lists are kept index-aligned by their mirrored
' ItemCheck handlers.
Imports Microsoft.Office.Interop
Imports System.IO

Namespace EasyGrapher
Public Class frm8Select

    ''' <summary>
    ''' Returns the run list control itself, so a caller reads and changes the live checked state
    ''' shown on this form.
    ''' </summary>
    Public Function getCheckBox() As CheckedListBox
        Dim bx As CheckedListBox
        bx = Me.chkRUNbox
        Return bx
    End Function

    ''' <summary>
    ''' Each later step reads globals filled by an earlier one, so the order StartExcel,
    ''' WriteExcelGlobals, Build_HashGlobals, plotting, Chart_Copy must be kept.
    ''' </summary>
    Private Sub btnGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGraph.Click
        ' Use StopWatch to record the program running time
        Dim timer As Stopwatch = Stopwatch.StartNew()
        GC.Collect()


        ' In evaluation mode the Load handler hides the run list, so the first run is ticked here
        ' to pass the run check below; the list must hold at least one item or SetItemChecked
        ' raises an out-of-range exception.
        If frm5Splash.EVALUATE = True Then Me.chkRUNbox.SetItemChecked(0, True)

        ' Any empty selection only shows a message and leaves this form open with nothing built.
        If chkRUNbox.CheckedIndices.Count = 0 And chkVALUEbox.CheckedIndices.Count = 0 Then
            MessageBox.Show("You have not selected any Y or Run Variables")
        ElseIf chkRUNbox.CheckedIndices.Count = 0 Then
            MessageBox.Show("You have not selected any Run Variables")
        ElseIf chkVALUEbox.CheckedIndices.Count = 0 Then
            MessageBox.Show("You have not selected any Y  Variables")
        Else

            ' g_ExcelExist is tested right after StartExcel; when it is False the form closes and
            ' End stops the whole process.
            StartExcel()
            '
            'Test to see if excel file was selected
            If g_ExcelExist Then
                ' The status bar is switched off while charts are built and switched back on near
                ' the end of this handler.
                g_objExcel.Application.DisplayStatusBar = False
                g_objExcel.Application.EnableEvents = False
            Else
                MessageBox.Show("Excel not detected. Please ensure it is installed.", _
                    "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
                End
            End If
            ' The progress form is placed at g_Top and g_Left and owned by the splash form so it
            ' stays above it, and this form is only hidden, not closed, because its lists are
            ' still read further down.
            frm5Splash.btnReGraph.Enabled = True
            frm5Splash.Show()
            frm5Splash.ShowInTaskbar = True
            frmProgress.Top = g_Top
            frmProgress.Left = g_Left
            frm5Splash.AddOwnedForm(frmProgress)
            frmProgress.TopMost = True
            frmProgress.Show()
            Me.Hide()


            ' WriteExcelGlobals is followed by a test of g_SimFail, which decides whether the run
            ' can go on.
            WriteExcelGlobals(str_CDEDir)


            'Test to see if simulation globals could be made
            If g_SimFail Then

                ' No is the default button; on Yes the file named by frm5Splash.dssatOutFile opens
                ' in a text editor, and a launch failure is logged and reported without stopping
                ' the exit below.
                If MessageBox.Show("Empty entries in .OUT file." & Environment.NewLine & Environment.NewLine & _
                                   "Would you like to view the .OUT file before exiting?", _
                                    "Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Try
                        Process.Start("Notepad.Exe", frm5Splash.dssatOutFile)
                    Catch ex As Exception
                        Debug.WriteLine(ex.Message)
                        MessageBox.Show("Could not open .OUT file.")
                    End Try
                End If
                ' On this path Excel is released and quit and the application exits whatever the
                ' user answered.
                ReleaseExcel(g_objExcel)
                Me.Close()
                g_objExcel.Quit()
                Application.Exit()
                End
            End If

            ' Disabling these buttons prevents a second graphing pass or a change of selection
            ' while this one runs.
            btnGraph.Enabled = False
            btnSelectAll.Enabled = False ' Added May 6, 2011
            btnReset.Enabled = False ' Added May 6, 2011

            'The following code section was integrated from frm2Simulation code
            Build_HashGlobals()
            GC.Collect()

            'Get the "Simulated" worksheet stored in the hash table
            Dim wksSimulatedData As Excel.Worksheet
            ' The simulated worksheet is taken from the "simworksheet" entry of g_Simulation_hash,
            ' so Build_HashGlobals must already have run.
            wksSimulatedData = CType(g_Simulation_hash("simworksheet"), Excel.Worksheet)

            ' If not EVALUATION then plot Time-graphs  --------------- 30 MAY 2010
            If frm5Splash.EVALUATE <> True Then

                '******** PLOTTING TIME-GRAPHS HERE ******************************

                Dim x_Var As String
                ' An item must be selected in cboXbox1; SelectedItem is Nothing otherwise and
                ' ToString would raise an exception.
                x_Var = cboXbox1.SelectedItem.ToString ' X-axis variable

                ' =================================================================================
                ' Plot_Simulation_Charts is for plotting time-series (vs. day) chart for each variable. (PlantGro.out file)
                ' =================================================================================
                Plot_Simulation_Charts(chkRUNbox, chkVALUEbox, x_Var, wksSimulatedData)

            Else

                ' Plot each selected simulated variable against its measured counterpart
                Dim checkedIndices As CheckedListBox.CheckedIndexCollection
                ' Each checked index becomes its own plot: a throwaway one-item list holds the
                ' chkVALUEbox2 entry at the same index, checked at position 0, and the chkVALUEbox
                ' entry at that index is passed as the variable name.
                checkedIndices = chkVALUEbox.CheckedIndices
                Dim tempBox As CheckedListBox
                tempBox = New CheckedListBox
                Dim y_Var As String

                ' Pairing by index needs chkVALUEbox2 to have at least as many items as
                ' chkVALUEbox; the mirrored ItemCheck handlers rely on the same alignment.
                For Each ind As Integer In checkedIndices
                    tempBox.Items.Insert(0, chkVALUEbox2.Items(ind))
                    tempBox.SetItemChecked(0, True)
                    y_Var = chkVALUEbox.Items(ind).ToString
                    Plot_Simulation_Charts(chkRUNbox, tempBox, y_Var, wksSimulatedData)
                    ' Removing the entry after each call leaves the temporary list holding exactly
                    ' one item on the next pass.
                    tempBox.Items.RemoveAt(0)
                Next
                tempBox = Nothing

                ' Plotting RMSE for simulated data----- Modified on 08/25/2010
                ' -----------------------------------------------------------------------
                Dim K As Integer
                Dim n_data As Integer

                ' Go through each variable and print the RMS, E, EF, and D values to the simulation worksheet
                For index = 0 To chkVALUEbox.Items.Count - 1
                    ' Statistic tables are keyed by twice the one-based position, e.g. index 0
                    ' gives key 2 and index 2 gives key 6; the evaluation textbox loop below uses
                    ' the same keys.
                    K = (index + 1) * 2
                    ' The four statistics fill rows simRows+3 to simRows+6, e.g. rows 53 to 56
                    ' when simRows is 50, with labels in column 2*index+5 and values in column
                    ' 2*index+6, one column pair per item of the list, checked or not.
                    n_data = simRows + 3

                    ' =======   Based on data.table.Rows.Count
                    wksSimulatedData.Range(ToAlpha(2 * index + 5) & n_data).Value = "RMSE ="
                    wksSimulatedData.Range(ToAlpha(2 * index + 6) & n_data).Value = rmse_Hash.Item(K)
                    n_data = n_data + 1
                    wksSimulatedData.Range(ToAlpha(2 * index + 5) & n_data).Value = "E ="
                    wksSimulatedData.Range(ToAlpha(2 * index + 6) & n_data).Value = e_Hash.Item(K)
                    n_data = n_data + 1
                    wksSimulatedData.Range(ToAlpha(2 * index + 5) & n_data).Value = "EF ="
                    wksSimulatedData.Range(ToAlpha(2 * index + 6) & n_data).Value = ef_Hash.Item(K)
                    n_data = n_data + 1
                    wksSimulatedData.Range(ToAlpha(2 * index + 5) & n_data).Value = "D ="
                    wksSimulatedData.Range(ToAlpha(2 * index + 6) & n_data).Value = d_hash.Item(K)
                    n_data = n_data + 1
                Next

                ' E3 to end of the last row for column ' added 2/22/2010
                With wksSimulatedData.Range("E" & simRows + 3, ToAlpha((chkVALUEbox2.Items.Count * 2) + 4) & simRows + 6)
                    .Borders.Weight = Excel.XlBorderWeight.xlThin
                    .Interior.Color = RGB(255, 255, 150)
                End With

            End If


            ' Empirical XY charts are built only when the workbook has no XYGraph sheet yet and
            ' neither EVALUATE nor SUMMARY is set.
            If (WorkSheetNameIn(g_objWorkBook, "XYGraph") = True OrElse (frm5Splash.EVALUATE = True Or frm5Splash.SUMMARY = True)) = False Then

                '******** PLOTTING EMPIRICAL RELATIONSHIPS HERE ******************************

                ' Test to see if correlated data is loaded (g_Correlated_hash) 
                Get_CorrelateData(g_objWorkBook, "XYGraphData")

                ' Test to see if data is correlated in the XYGraphData worksheet
                If g_Correlated_hash Is Nothing OrElse g_Correlated_hash("order_list").Count <= 0 Then GoTo 333
                'Create a new worksheet for charts
                Dim wksChart As Excel.Worksheet
                ' The XYGraph sheet exists only when correlated data with a non-empty "order_list"
                ' was found; the same test is repeated below before TimeGraph is moved in front of
                ' it.
                wksChart = CType(g_objWorkBook.Sheets.Add, Excel.Worksheet)
                wksChart.Name = "XYGraph"

                'Plot the charts
                Plot_CorrelatedDataOn(wksChart)

            End If

            '=============== Create a new worksheet for Charts  ====================

333:
            ' In evaluation mode the block above is always skipped, so this sheet takes the name
            ' XYGraph and receives the evaluation charts; otherwise it becomes TimeGraph.
            Dim wksChart2 As Excel.Worksheet
            wksChart2 = CType(g_objWorkBook.Sheets.Add, Excel.Worksheet)
            If frm5Splash.EVALUATE <> True Then wksChart2.Name = "TimeGraph" Else wksChart2.Name = "XYGraph"

            '=============== Copy charts to this worksheet ====================
            Chart_Copy(wksChart2)

            If frm5Splash.EVALUATE Then
                Dim indeces As CheckedListBox.CheckedIndexCollection
                indeces = Me.chkVALUEbox.CheckedIndices
                Dim w As Excel.Worksheet
                ' The i-th chart object (Excel counts from 1) is paired with the i-th checked
                ' variable, and i advances even when no textbox is added, so the pairing stays in
                ' step.
                w = CType(g_objWorkBook.Worksheets("XYGraph"), Excel.Worksheet)
                Dim chtObj As Excel.ChartObject
                Dim shape As Excel.Shape
                Dim i As Integer = 1
                Dim x As Integer

                'This was created to correct an issue in older versions of excel where they 
                'didn't appropriately copy the charts to the worksheet. It is a simple cut-down version of
                'the function used to insert the textbox for rmse e ef and d.
                For Each ind As Integer In indeces
                    x = (ind + 1) * 2
                    chtObj = CType(w.ChartObjects(i), Excel.ChartObject)

                    ' A single space in rmse_Hash marks a variable without statistics, and no
                    ' textbox is drawn for it.
                    If rmse_Hash.Item(x).ToString <> " " Then
                        ' The 100 by 80 point textbox sits at 57% of the chart width and 55% of
                        ' its height.
                        shape = chtObj.Chart.Shapes.AddTextbox( _
                                     Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, _
                                     chtObj.Width * 0.57, _
                                     chtObj.Height * 0.55, _
                                     100, _
                                     80)
                        shape.TextFrame.Characters().Text = _
                            "RMSE =" & rmse_Hash.Item(x).ToString & vbLf & _
                            "E =" & e_Hash.Item(x).ToString & vbLf & _
                            "EF =" & ef_Hash.Item(x).ToString & vbLf & _
                            "D =" & d_hash.Item(x).ToString
                    End If
                    i += 1
                Next
            End If

            ' Adding a Note, May 23, 2010
            ' Note is in a separated worksheet
            Dim wksNote As Excel.Worksheet
            ' The notes sheet is appended after the last worksheet; because Sheets.Add makes the
            ' new sheet active, the Range and ActiveCell writes below land on it.
            wksNote = CType(g_objExcel.ActiveWorkbook.Sheets.Add( _
                    After:=g_objExcel.Worksheets(g_objExcel.Worksheets.Count)), Excel.Worksheet)
            wksNote.Name = "Note"
            wksNote.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
            wksNote.PageSetup.Zoom = 90

            g_objExcel.Range("A1").Select()
            With g_objExcel.ActiveCell
                ' The heading carries the current date in the local short date format.
                .FormulaR1C1 = "EasyGrapher output notes:  " & Now.ToShortDateString
            End With
            g_objExcel.Range("A3").Select()
            With g_objExcel.ActiveCell
                .FormulaR1C1 = "EasyGrapher plots two types of graphs: Time-graph and XY-Graph, depending on case 1 and 2 below:"
            End With
            g_objExcel.Range("A5").Select()
            With g_objExcel.ActiveCell
                .Font.Bold = True
                .FormulaR1C1 = "Case 1: The measured data(T file) is available in the output file folder."
            End With
            g_objExcel.Range("A6").Select()
            With g_objExcel.ActiveCell
                ' Doubled quotes inside the literal become plain quote marks in the cell text.
                .FormulaR1C1 = """Time-Graph"" was plotted based on data from  ""Simulated"" and ""Measured"" data. Only selected Y-variables were plotted. "
            End With
            g_objExcel.Range("A7").Select()
            With g_objExcel.ActiveCell
                .FormulaR1C1 = """XY-Graph"" was plotted based on data from ""XY-Graph-Data"". All Y-variables in the ""Measured"" data and the selected RUNs in the ""Simulated"" data were plotted."
            End With
            g_objExcel.Range("A8").Select()
            With g_objExcel.ActiveCell
                .FormulaR1C1 = """Simulated"" data is from DSSAT outputs (i.e. PlantGro.out)."
            End With
            g_objExcel.Range("A9").Select()
            With g_objExcel.ActiveCell
                .FormulaR1C1 = """Measured"" data is from a DSSAT measured T file (i.e. xxxxxxxx.xxT)."
            End With
            g_objExcel.Range("A10").Select()
            With g_objExcel.ActiveCell
                .FormulaR1C1 = """CDE"" data is the DSSAT ""DATA.CDE"" label file."
            End With
            g_objExcel.Range("A11").Select()
            With g_objExcel.ActiveCell
                .FormulaR1C1 = """Chart 1"" to ""Chart n"" were intermediate graph outputs."
            End With
            ' Rows 13 to 17 repeat the explanation for runs with no measured file, mirroring rows
            ' 5 to 11.
            g_objExcel.Range("A13").Select()
            With g_objExcel.ActiveCell
                .Font.Bold = True
                .FormulaR1C1 = "Case 2: No measured data (T file) in the output file folder."
            End With
            g_objExcel.Range("A14").Select()
            With g_objExcel.ActiveCell
                .FormulaR1C1 = """Time-graph"" was plotted based on data from  ""Simulated"" data. "
            End With
            g_objExcel.Range("A15").Select()
            With g_objExcel.ActiveCell
                .FormulaR1C1 = """Simulated"" data is from DSSAT outputs (i.e. PlantGro.out)."
            End With
            g_objExcel.Range("A16").Select()
            With g_objExcel.ActiveCell
                .FormulaR1C1 = """CDE"" data is the DSSAT ""DATA.CDE"" label file."
            End With
            g_objExcel.Range("A17").Select()
            With g_objExcel.ActiveCell
                .FormulaR1C1 = """Chart 1"" to ""Chart n"" were intermediate graph outputs."
            End With

            ' The progress form is released from the splash form before it is closed.
            frm5Splash.RemoveOwnedForm(frmProgress)


            ' The workbook opens on XYGraph in evaluation mode; otherwise TimeGraph is selected
            ' and moved before XYGraph only when the correlated-data test shows that XYGraph was
            ' created.
            If frm5Splash.EVALUATE Then
                g_objWorkBook.Sheets("XYGraph").select()
            Else
                g_objWorkBook.Sheets("TimeGraph").Select()
                If Not (g_Correlated_hash Is Nothing OrElse g_Correlated_hash("order_list").Count <= 0) Then
                    g_objWorkBook.Sheets("TimeGraph").Move(Before:=g_objExcel.Worksheets("XYGraph"))
                End If
            End If

            frm5Splash.TopMost = False
            frmProgress.lblTfileMissing.Visible = False
            frmProgress.Close() ' Closing this form to kill the beep's

            'come back to EasyGrapher and continue
            g_objExcel.Interactive = True
            g_objExcel.WindowState = Excel.XlWindowState.xlMaximized ' testing slidebar may jury rig
            g_objExcel.ActiveWindow.WindowState = Excel.XlWindowState.xlMaximized
            g_objExcel.Calculation = Excel.XlCalculation.xlCalculationAutomatic
            g_objExcel.DisplayStatusBar = True
            g_objExcel.Visible = True
            g_objExcel.Application.ScreenUpdating = True
            Raise_Excel(g_hwndXL)
            frm5Splash.dir = ""

            'Make sure global hash table variables are nothed 
            g_Correlated_hash = Nothing  'Added 9/07/2016 to insure correct graphing of empirical data when evaluate = true
            ' Clearing these tables after each successful pass forces the next Graph click to
            ' rebuild them from the current files.
            g_Simulation_hash = Nothing
            g_inv_run_to_label = Nothing
            g_run_to_label = Nothing
            rmse_Hash = Nothing
            e_Hash = Nothing
            ef_Hash = Nothing
            d_hash = Nothing
            g_Empirical_hash = Nothing

        End If

        ' RZ is reset on every path that reaches here, including a failed selection check.
        frm5Splash.RZ = False
        GC.Collect()

        timer = Nothing ' reset the timer 
    End Sub

    ''' <summary>
    ''' The third loop clears the second Y list directly in evaluation mode, independent of the
    ''' mirroring ItemCheck handlers.
    ''' </summary>
    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Dim index As Integer

        For index = 0 To chkRUNbox.Items.Count - 1
            chkRUNbox.SetItemChecked(index, False)
        Next

        For index = 0 To chkVALUEbox.Items.Count - 1
            chkVALUEbox.SetItemChecked(index, False)
        Next

        If frm5Splash.EVALUATE Then
            For index = 0 To chkVALUEbox2.Items.Count - 1
                chkVALUEbox2.SetItemChecked(index, False)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Ticks every run and Y item; in evaluation mode the second Y list is ticked as well.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim index As Integer

        For index = 0 To chkRUNbox.Items.Count - 1
            chkRUNbox.SetItemChecked(index, True)
        Next

        For index = 0 To chkVALUEbox.Items.Count - 1
            chkVALUEbox.SetItemChecked(index, True)
        Next

        If frm5Splash.EVALUATE Then

            For index = 0 To chkVALUEbox2.Items.Count - 1
                chkVALUEbox2.SetItemChecked(index, True)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Closing this form brings the splash form back into view.
    ''' </summary>
    Private Sub frm8Select_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        frm5Splash.Show()
    End Sub

    ''' <summary>
    ''' Evaluation mode hides the X-axis choice and the run list, relabels the two list headings and
    ''' shows the second Y list used for pairing.
    ''' </summary>
    Private Sub frm8Select_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If frm5Splash.EVALUATE Then
            With Me
                .lblEvaluate.Visible = True
                .cboXbox1.Hide()
                .lblXaxis.Hide()
                .chkRUNbox.Hide()
                .btnSelectAllRun.Hide()
                .lblTreatment.Text = "Measured"
                .lblYaxis.Text = "Simulated"
                .chkVALUEbox2.Show()
            End With
        End If
    End Sub

    ''' <summary>
    ''' All help commands open the file named by HelpProvider1.HelpNamespace; the next two open
    ''' keyword-index topics and Search opens the find page.
    ''' </summary>
    Private Sub mnuHelpContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpContents.Click
        Help.ShowHelp(Me, HelpProvider1.HelpNamespace)
    End Sub

    Private Sub mnuHelpIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpIndex.Click
        Help.ShowHelpIndex(Me, HelpProvider1.HelpNamespace)
    End Sub

    Private Sub mnuHelpTechnicalSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpTechnicalSupport.Click
        Help.ShowHelp(Me, HelpProvider1.HelpNamespace, HelpNavigator.KeywordIndex, "Technical support")
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        Help.ShowHelp(Me, HelpProvider1.HelpNamespace, HelpNavigator.KeywordIndex, "About EasyGrapher")
    End Sub

    Private Sub mnuHelpSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpSearch.Click
        Help.ShowHelp(Me, HelpProvider1.HelpNamespace, HelpNavigator.Find, "")
    End Sub

    ''' <summary>
    ''' Ticks only the runs and leaves both Y lists unchanged; the Load handler hides this button in
    ''' evaluation mode.
    ''' </summary>
    Private Sub btnSelectAllRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAllRun.Click

        Dim index As Integer

        For index = 0 To chkRUNbox.Items.Count - 1
            chkRUNbox.SetItemChecked(index, True)
        Next

    End Sub
    ''' <summary>
    ''' Guards against echoing: when one list's handler sets the other list, that list's ItemCheck
    ''' sees checkFlag False and does not write back.
    ''' </summary>
    Dim checkFlag As Boolean = True
    ''' <summary>
    ''' ItemCheck fires before the change, so e.NewValue is the state about to apply; any value
    ''' other than Unchecked is copied to the other list as Checked.
    ''' </summary>
    Private Sub chkVALUEbox_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles chkVALUEbox.ItemCheck
        If frm5Splash.EVALUATE And checkFlag Then
            checkFlag = False
            If e.NewValue = CheckState.Unchecked Then
                chkVALUEbox2.SetItemCheckState(e.Index, CheckState.Unchecked)
            Else
                chkVALUEbox2.SetItemCheckState(e.Index, CheckState.Checked)
            End If
        End If
        checkFlag = True
    End Sub

    Private Sub chkVALUEbox2_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles chkVALUEbox2.ItemCheck
        If frm5Splash.EVALUATE And checkFlag Then
            checkFlag = False
            If e.NewValue = CheckState.Unchecked Then
                chkVALUEbox.SetItemCheckState(e.Index, CheckState.Unchecked)
            Else
                chkVALUEbox.SetItemCheckState(e.Index, CheckState.Checked)
            End If
        End If
        checkFlag = True
    End Sub

    Private Sub frm8Select_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub
End Class
End Namespace

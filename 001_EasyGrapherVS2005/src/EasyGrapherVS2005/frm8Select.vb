' A selection form that drives an Excel workbook to build charts from the runs and Y-variables the
' user checks in its list boxes. The Graph button checks that something is selected and locks the
' buttons, then calls Build_HashGlobals before anything reads the shared hash tables. After that
' it plots either one chart set against the chosen X-axis code, or, when frm5Splash.EVALUATE is
' set, one chart per checked Y-variable with RMSE, E, EF and D statistics. It then adds the graph,
' XY-Graph and Note sheets, hands control back to the user and shows Excel. Two frm5Splash flags
' steer every branch: EVALUATE picks the layout and plotting path, and testPressed decides whether
' the splash screen, progress form and Excel window are shown.
Namespace EasyGrapherVS2005
Public Class frm8Select

    ''' <summary>
    ''' Returns the run list box itself, not a copy, so the caller can read or change its checks
    ''' directly.
    ''' </summary>
    Public Function getCheckBox() As CheckedListBox
        getCheckBox = chkRUNbox
    End Function

    Private Sub btnGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGraph.Click
        Dim xyGraphSheet As Excel.Worksheet
        Dim sim_ws As Excel.Worksheet
        Dim statsRange As Excel.Range

        ' Nothing in this handler turns Timer1 back on.
        Timer1.Enabled = False

        ' Excel is hidden and screen redraw is switched off while sheets and charts are added;
        ' both are restored at the end only when testPressed is false.
        g_objExcel.Visible = False
        g_objExcel.ScreenUpdating = False

        ' In evaluate mode the run list is hidden (see Load), so its first item is checked here to
        ' get past the run check below; the list needs at least one item, or SetItemChecked(0)
        ' throws.
        If frm5Splash.EVALUATE Then chkRUNbox.SetItemChecked(0, True)

        ' The combined test comes first so that an empty form gets one message about both lists
        ' instead of only the run message.
        If (chkRUNbox.CheckedIndices.Count = 0 And chkVALUEbox.CheckedIndices.Count = 0) Then
            MessageBox.Show("You have not selected any Y or Run Variables")
            Exit Sub
        End If


        If chkRUNbox.CheckedIndices.Count = 0 Then
            MessageBox.Show("You have not selected any Run Variables")
            Exit Sub
        End If

        'if no dependent variable then message and exit 
        If chkVALUEbox.CheckedIndices.Count = 0 Then
            MessageBox.Show("You have not selected any Y  Variables")
            Exit Sub
        End If

        ' The buttons stay disabled until the workbook is finished, so a second click cannot start
        ' another build on the same workbook; they are re-enabled near the end.
        Me.btnGraph.Enabled = False
        Me.btnSelectAll.Enabled = False
        Me.btnReset.Enabled = False
        frm5Splash.btnNext.Enabled = False
        frm5Splash.btnReGraph.Enabled = frm5Splash.testPressed

        ' The splash and progress forms are shown only when testPressed is false; the progress
        ' form is owned by the splash until RemoveOwnedForm is called further down.
        If Not frm5Splash.testPressed Then
            frm5Splash.Show()
            frm5Splash.ShowInTaskbar = True
        End If

        Me.Hide()

        If Not frm5Splash.testPressed Then
            frmProgress.Top = g_Top
            frmProgress.Left = g_Left
            frm5Splash.AddOwnedForm(frmProgress)
            frm5Splash.btnReGraph.Visible = Not frm5Splash.testPressed
            frmProgress.Show()
        End If

        ' Must run before g_Simulation_hash is read on the next line, because that table supplies
        ' the simulation worksheet.
        Build_HashGlobals()

        sim_ws = g_Simulation_hash.Item("simworksheet")

        If Not frm5Splash.EVALUATE Then

            ' Time mode: the X-axis text is translated through g_transCDE_hash into a code key;
            ' cboXbox1 must have a selection, otherwise SelectedItem is Nothing and ToString
            ' fails.
            Dim key As String = g_transCDE_hash.Item(cboXbox1.SelectedItem.ToString).ToString
            Call Plot_Simulation_Charts(chkRUNbox, chkVALUEbox, key, sim_ws)

        Else
            'THIS CAN BE A FAIRLY LARGE ARRAY WITH MANY ENTRIES DEPENDING ON THE NUMBER OF Y-VARS.

            'A USUAL CHKVALUE WOULD BE:
            'chkVALUE
            'chkVALUE2

            'GET CHECKED ITEMS

            Dim chkVALUECPY As CheckedListBox.CheckedIndexCollection = chkVALUEbox.CheckedIndices
            ' A temporary list that holds exactly one checked item per pass: the item from
            ' chkVALUEbox2 at the checked index, plotted against the key taken from chkVALUEbox at
            ' that same index. This means the two lists must stay in the same order.
            Dim chkVALUE As New CheckedListBox
            For Each key As Integer In chkVALUECPY
                chkVALUE.Items.Insert(0, chkVALUEbox2.Items.Item(key))
                chkVALUE.SetItemChecked(0, True)
                Dim key2 As String = g_transCDE_hash.Item(chkVALUEbox.Items.Item(key).ToString).ToString
                Call Plot_Simulation_Charts(chkRUNbox, chkVALUE, key2, sim_ws)
                ' Removing the item leaves the temporary list empty, so the next pass again plots
                ' one variable only.
                chkVALUE.Items.RemoveAt(0)
            Next
            Dim num_Val As Integer
            Dim rmse_array_position As Integer
            ' Writes a four-row statistics block for every item in chkVALUEbox, checked or not.
            ' Statistic slot (num_Val+1)*2 gives 2 for the first item and 4 for the second, and
            ' labels and values go to column numbers 2*num_Val+5 and +6 (5/6, then 7/8).
            For num_Val = 0 To chkVALUEbox.Items.Count - 1

                rmse_array_position = (num_Val + 1) * 2

                ' The block covers rows num_Rows+10 through num_Rows+13, one row each for RMSE, E,
                ' EF and D.
                Dim row As Integer = num_Rows + 10 'rows start from this number
                sim_ws.Range(ToAlpha(2 * num_Val + 5) & row).Value = "RMSE ="
                sim_ws.Range(ToAlpha(2 * num_Val + 6) & row).Value = rmse_Hash(rmse_array_position)
                row = row + 1
                sim_ws.Range(ToAlpha(2 * num_Val + 5) & row).Value = "E ="
                sim_ws.Range(ToAlpha(2 * num_Val + 6) & row).Value = e_Hash(rmse_array_position)
                row = row + 1
                sim_ws.Range(ToAlpha(2 * num_Val + 5) & row).Value = "EF ="
                sim_ws.Range(ToAlpha(2 * num_Val + 6) & row).Value = ef_Hash(rmse_array_position)
                row = row + 1
                sim_ws.Range(ToAlpha(2 * num_Val + 5) & row).Value = "D ="
                sim_ws.Range(ToAlpha(2 * num_Val + 6) & row).Value = d_hash(rmse_array_position)
                row = row + 1
            Next
            ' Thin borders and a yellow fill cover the block, starting at column E and running to
            ' column number chkVALUEbox2 count*2+4; with two items that is column number 8, the
            ' value column of the second pair.
            statsRange = sim_ws.Range("E" & num_Rows + 10, ToAlpha(chkVALUEbox2.Items.Count * 2 + 4) & num_Rows + 13)
            statsRange.Borders.Weight = Excel.XlBorderWeight.xlThin
            statsRange.Interior.Color = RGB(255, 255, 150)

        End If

        ' XY-Graph is built from the correlated data only if no sheet of that name exists yet, the
        ' order list is non-empty, and the output file name either lacks SOILNI or contains MAIZE.
        If WorkSheetNameIn(g_objWorkBook, "XY-Graph") = False Then

            If Not g_Correlated_hash Is Nothing Then
                'This graph is plotted from "XY-Worksheet" and "Measured" data.
                If DirectCast(g_Correlated_hash.Item("order_list"), List(Of String)).Count > 0 And _
                (Not frm5Splash.txtDotOut_FileName.ToUpper.Contains("SOILNI") Or frm5Splash.txtDotOut_FileName.ToUpper.Contains("MAIZE")) Then
                    xyGraphSheet = g_objWorkBook.Sheets.Add
                    xyGraphSheet.Name = "XY-Graph"

                    Call Plot_CorrelatedDataOn(xyGraphSheet)
                End If

            End If


        End If

        If (chkVALUEbox.CheckedIndices.Count > 0 And chkRUNbox.CheckedIndices.Count > 0) Then

            Dim graphSheet As Excel.Worksheet

            ' The new sheet is named for the mode: Time-Graph in time mode, XY-Graph in evaluate
            ' mode; Chart_Copy then fills it.
            graphSheet = g_objWorkBook.Sheets.Add
            If Not frm5Splash.EVALUATE Then
                graphSheet.Name = "Time-Graph"
            Else
                graphSheet.Name = "XY-Graph"
            End If

            Call Chart_Copy(graphSheet)
        End If

        ' Pairs the i-th chart on XY-Graph with the i-th checked Y-variable, so it relies on
        ' Chart_Copy placing the charts in checked-index order.
        If frm5Splash.EVALUATE Then


            Dim variable As CheckedListBox.CheckedIndexCollection = chkVALUEbox.CheckedIndices

            Dim sheet As Excel.Worksheet = g_objWorkBook.Worksheets("XY-Graph")
            Dim i As Integer
            Dim rmse_array_position As Integer
            i = 1

            For Each key As Integer In variable

                ' Same slot rule as the worksheet block: checked index 1 reads slot 4.
                rmse_array_position = (key + 1) * 2
                Dim chartO As Excel.ChartObject = sheet.ChartObjects(i)

                ' A single-space RMSE value marks a variable with no statistics; that chart loses
                ' its title instead of showing empty numbers.
                If rmse_Hash(rmse_array_position).ToString <> " " Then
                    With chartO.Chart.ChartTitle
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        .VerticalAlignment = Excel.XlVAlign.xlVAlignBottom
                        .Left = chartO.Chart.ChartArea.Left + 80
                        .Top = chartO.Chart.ChartArea.Height / 12
                        .Font.Bold = False
                        .Text = "RMSE =" & rmse_Hash(rmse_array_position).ToString & _
                        vbLf & "E =" & e_Hash(rmse_array_position).ToString & _
                        vbLf & "EF =" & ef_Hash(rmse_array_position).ToString & _
                        vbLf & "D =" & d_hash(rmse_array_position).ToString
                    End With
                Else
                    chartO.Chart.HasTitle = False
                End If

                i += 1
            Next
        End If

        'Create a note

        Dim noteSheet As Excel.Worksheet
        ' Sheets.Add makes the new sheet active, which the Select/ActiveCell writes below depend
        ' on; the sheet is placed after the last worksheet.
        noteSheet = CType(g_objExcel.ActiveWorkbook.Sheets.Add(After:= _
        g_objExcel.Worksheets(g_objExcel.Worksheets.Count)),  _
        Excel.Worksheet)
        noteSheet.Name = "Note"
        noteSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
        noteSheet.PageSetup.Zoom = 90
        g_objExcel.Range("A1").Select()
        g_objExcel.ActiveCell.FormulaR1C1 = "EasyGrapher output notes:  " & Now.ToShortDateString
        g_objExcel.Range("A3").Select()
        g_objExcel.ActiveCell.FormulaR1C1 = "EasyGrapher plots two types of graphs: Time-graph and XY-Graph, depending on case 1 and 2 below:"
        g_objExcel.Range("A5").Select()
        g_objExcel.ActiveCell.Font.Bold = True
        g_objExcel.ActiveCell.FormulaR1C1 = "Case 1: The measured data(T file) is available in the output file folder."
        g_objExcel.Range("A6").Select()
        g_objExcel.ActiveCell.FormulaR1C1 = """Time-Graph"" was ploted based on data from  ""Simulated"" and ""Measured"" data. Only selected Y-variables were ploted. "
        g_objExcel.Range("A7").Select()
        g_objExcel.ActiveCell.FormulaR1C1 = """XY-Graph"" was ploted based on data from ""XY-Graph-Data"". All Y-variables in the ""Measured"" data and the selected RUNs in the ""Simulated"" data were ploted."
        g_objExcel.Range("A8").Select()
        g_objExcel.ActiveCell.FormulaR1C1 = """Simulated"" data is from DSSAT outputs (i.e. PlantGro.out)."
        g_objExcel.Range("A9").Select()
        g_objExcel.ActiveCell.FormulaR1C1 = """Measured"" data is from a DSSAT measured T file (i.e. xxxxxxxx.xxT)."
        g_objExcel.Range("A10").Select()
        g_objExcel.ActiveCell.FormulaR1C1 = """CDE"" data is the DSSAT ""DATA.CDE"" label file."
        g_objExcel.Range("A11").Select()
        g_objExcel.ActiveCell.FormulaR1C1 = """Chart 1"" to ""Chart n"" were intermediate graph outputs."
        g_objExcel.Range("A13").Select()
        g_objExcel.ActiveCell.Font.Bold = True
        g_objExcel.ActiveCell.FormulaR1C1 = "Case 2: No measured data (T file) in the output file folder."
        g_objExcel.Range("A14").Select()
        g_objExcel.ActiveCell.FormulaR1C1 = """Time-graph"" was ploted based on data from  ""Simulated"" data. "
        g_objExcel.Range("A15").Select()
        g_objExcel.ActiveCell.FormulaR1C1 = """Simulated"" data is from DSSAT outputs (i.e. PlantGro.out)."
        g_objExcel.Range("A16").Select()
        g_objExcel.ActiveCell.FormulaR1C1 = """CDE"" data is the DSSAT ""DATA.CDE"" label file."
        g_objExcel.Range("A17").Select()
        g_objExcel.ActiveCell.FormulaR1C1 = """Chart 1"" to ""Chart n"" were intermediate graph outputs."


        ' Ends the splash screen's ownership of the progress form that was set up when it was
        ' shown.
        If Not frm5Splash.testPressed Then
            frm5Splash.RemoveOwnedForm(frmProgress)
        End If

        ' Hides the internal statistics sheet; if the workbook has no such sheet, the error is
        ' swallowed and the build continues.
        Try
            g_objWorkBook.Sheets("Statistics-All-Run").Visible = False
        Catch ex As Exception
            'do not show this worksheet, it is for internal use only and will
            'soon be deleted (I think).
        End Try

        ' Brings the main result sheet for the current mode to the front.
        If Not frm5Splash.EVALUATE Then

            g_objWorkBook.Sheets("Time-Graph").select()
        Else

            g_objWorkBook.Sheets("XY-Graph").select()
        End If

        frm5Splash.btnNext.Enabled = True
        frm5Splash.btnReGraph.Enabled = True



        frm5Splash.TopMost = False
        Me.btnGraph.Enabled = True
        Me.btnSelectAll.Enabled = True
        Me.btnReset.Enabled = True

        If Not frm5Splash.testPressed Then
            frmProgress.lblTfileMissing.Visible = False
            frmProgress.Hide()
        End If

        ' Hides the progress form in both modes, including runs where it was never shown.
        frmProgress.Hide()

        ' Only a run without testPressed gives Excel back to the user: it becomes interactive,
        ' maximized, visible and redrawing, then is raised through its window handle.
        If Not frm5Splash.testPressed Then
            g_objExcel.Interactive = True

            g_objExcel.WindowState = Excel.XlWindowState.xlMaximized
            g_objExcel.Visible = True
            g_objExcel.Application.ScreenUpdating = True

            'Bring excel into focus
            Call Raise_Excel(g_hwndXL)
        End If

    End Sub

    ''' <summary>
    ''' Clears both main lists; chkVALUEbox2 is cleared only in evaluate mode, the only mode in
    ''' which it is shown.
    ''' </summary>
    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Dim i As Integer
        For i = 0 To chkRUNbox.Items.Count - 1
            chkRUNbox.SetItemChecked(i, False)
        Next

        For i = 0 To chkVALUEbox.Items.Count - 1
            chkVALUEbox.SetItemChecked(i, False)
        Next
        If frm5Splash.EVALUATE Then
            For i = 0 To chkVALUEbox2.Items.Count - 1
                chkVALUEbox2.SetItemChecked(i, False)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Checks every run and Y-variable; chkVALUEbox2 follows only in evaluate mode.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click

        Dim i As Integer
        For i = 0 To chkRUNbox.Items.Count - 1
            chkRUNbox.SetItemChecked(i, True)
        Next

        For i = 0 To chkVALUEbox.Items.Count - 1
            chkVALUEbox.SetItemChecked(i, True)
        Next

        If frm5Splash.EVALUATE Then
            For i = 0 To chkVALUEbox2.Items.Count - 1
                chkVALUEbox2.SetItemChecked(i, True)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Closing this form quits Excel with alerts off, so there are no save prompts, and returns to
    ''' the splash screen unless testPressed is set.
    ''' </summary>
    Private Sub frm8Select_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        g_objExcel.DisplayAlerts = False
        g_objExcel.Quit()

        If Not frm5Splash.testPressed Then
            frm5Splash.Show()
        End If
    End Sub

    ''' <summary>
    ''' In evaluate mode, hides the X-axis and run controls, shows the second value list, relabels
    ''' the two columns Measured and Simulated, moves the reset button and makes both lists 30
    ''' pixels taller.
    ''' </summary>
    Private Sub frm8Select_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If (frm5Splash.EVALUATE) Then
            With Me
                .lblEvaluate.Visible = True
                .cboXbox1.Hide()
                .lblXaxis.Hide()
                .chkRUNbox.Hide()
                .btnSelectAllRun.Hide()
                .btnReset.Location = New Point(btnSelectAllRun.Location.X + 11, btnReset.Location.Y)
                .lblTreatment.Text = "Measured"
                .lblTreatment.Location = New Point(lblTreatment.Location.X + 20, lblTreatment.Location.Y)
                .lblYaxis.Text = "Simulated"
                .lblYaxis.Location = New Point(80, lblTreatment.Location.Y)
                .chkVALUEbox2.Show()
                .chkVALUEbox.Size = New Size(chkVALUEbox.Size.Width, chkVALUEbox.Height + 30)
                .chkVALUEbox2.Size = New Size(chkVALUEbox2.Size.Width, chkVALUEbox2.Height + 30)
            End With
        End If


    End Sub
    
    ''' <summary>
    ''' All help items open the file named by HelpProvider1.HelpNamespace; the keyword items jump
    ''' straight to a named index entry.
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


    Private Sub cboXbox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboXbox1.SelectedIndexChanged

    End Sub

  
    ''' <summary>
    ''' Checks only the runs; the Y-variable lists are left as they are.
    ''' </summary>
    Private Sub btnSelectAllRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAllRun.Click
        Dim i As Integer
        For i = 0 To chkRUNbox.Items.Count - 1
            chkRUNbox.SetItemChecked(i, True)
        Next
    End Sub

    ''' <summary>
    ''' In evaluate mode, copies the check state of the selected item to the same index in
    ''' chkVALUEbox2, keeping the lists aligned for the per-variable plotting loop; setting a check
    ''' state does not change the other list's selection, so the two handlers do not trigger each
    ''' other.
    ''' </summary>
    Private Sub chkVALUEbox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVALUEbox.SelectedIndexChanged
        If frm5Splash.EVALUATE Then
            If chkVALUEbox.GetItemChecked(chkVALUEbox.SelectedIndex) Then
                chkVALUEbox2.SetItemCheckState(chkVALUEbox.SelectedIndex, CheckState.Checked)
            Else
                chkVALUEbox2.SetItemCheckState(chkVALUEbox.SelectedIndex, CheckState.Unchecked)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The mirror image of the previous handler: a change in chkVALUEbox2 is copied into
    ''' chkVALUEbox at the same index.
    ''' </summary>
    Private Sub chkVALUEbox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVALUEbox2.SelectedIndexChanged
        If frm5Splash.EVALUATE Then
            If chkVALUEbox2.GetItemChecked(chkVALUEbox2.SelectedIndex) Then
                chkVALUEbox.SetItemCheckState(chkVALUEbox2.SelectedIndex, CheckState.Checked)
            Else
                chkVALUEbox.SetItemCheckState(chkVALUEbox2.SelectedIndex, CheckState.Unchecked)
            End If
        End If
    End Sub

    Private Sub chkVALUEboxCPY_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub


End Class
End Namespace

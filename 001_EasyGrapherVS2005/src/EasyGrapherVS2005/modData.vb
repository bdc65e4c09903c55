' Reads three kinds of fixed-column text files (a code table, a simulated output file and a
' measured data file) and parses each with regular expressions into nested hashtables held in this
' module's globals. Each file is also written to its own sheet of a hidden Excel workbook, and
' simulated values are then paired with measured ones by date, per variable and run, on a further
' sheet. StartExcel must run first to create g_objExcel and set the thread culture. BuildGlobals
' then adds the workbook and loads the code table before the simulated file, because MakeLabel
' translates column codes through g_CDE_hash, and it derives the measured file's path.
' Build_HashGlobals reads the measured file and calls Get_CoorelateData, which fills
' g_Correlated_hash from g_Simulation_hash and g_Empirical_hash, while Load_frm8Select_Checklists
' fills the selection form from g_headerList, g_CDE_hash and the run label tables.
#Region "Imports"
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Text
#End Region

Namespace EasyGrapherVS2005
Module modData

#Region "Variables"

    Public g_Excel_appname As String = "EasyGrapher VS4.5"
    Public str_CDEDir As String
    ''' <summary>
    ''' Created by StartExcel; every routine here that touches Excel goes through this instance, so
    ''' StartExcel must have run before BuildGlobals.
    ''' </summary>
    Public g_objExcel As Excel.ApplicationClass
    ''' <summary>
    ''' The single workbook BuildGlobals adds; the code table, simulated, measured and paired sheets
    ''' are all added to it.
    ''' </summary>
    Public g_objWorkBook As Excel.Workbook
    ''' <summary>
    ''' Keyed by variable label, each entry a Hashtable from run key such as RUN_3 to a Hashtable
    ''' holding coords and value_list. Get_SimulatedData also stores the non-variable keys
    ''' frm4Summary_listbox, expfile_name and simworksheet here, and BuildGlobals adds
    ''' long_expfile_name.
    ''' </summary>
    Public g_Simulation_hash As Hashtable
    ''' <summary>
    ''' Keyed by variable label, each entry a SortedList from run key to a Hashtable with coords,
    ''' date_list and value_list; the key empworksheet holds the Measured sheet.
    ''' </summary>
    Public g_Empirical_hash As Hashtable
    ''' <summary>
    ''' Filled by Get_CDEdata with two kinds of pairs: code to description, and description to the
    ''' text of the line's third field when that description is not already a key.
    ''' </summary>
    Public g_CDE_hash As Hashtable
    ''' <summary>
    ''' Inverse of the first kind of pair, description back to code; a later line with the same
    ''' description overwrites the earlier code.
    ''' </summary>
    Public g_InvCDE_hash As Hashtable
    ''' <summary>
    ''' Built by Get_CoorelateData: variable label to a Hashtable from run key, and from the key
    ''' all, to the sheet ranges and value lists of the paired data; it also holds order_list and
    ''' compworksheet.
    ''' </summary>
    Public g_Correlated_hash As Hashtable
    Public g_Statistics_hash As Hashtable
    ''' <summary>
    ''' Set by GetExcelZoomLevel from the window's zoom and its usable-to-total size ratios.
    ''' </summary>
    Public g_zoom_level As Double
    Public g_Top, g_Left As Integer
    ''' <summary>
    ''' Excel's window handle from StartExcel, or 0 when the version number is below 10.
    ''' </summary>
    Public g_hwndXL As Long
    ''' <summary>
    ''' Overwritten for each run by Get_CoorelateData with the measured dates of that run.
    ''' Get_EmpiricalData declares a local of the same name, which hides this one there.
    ''' </summary>
    Public date_list As List(Of String)
    ''' <summary>
    ''' Full path of the measured file: the directory of the simulated file joined with the
    ''' experiment file name found inside it.
    ''' </summary>
    Public exp_data_filename As String
    Public g_colorarray() As Integer = New Int32() {16, 3, 4, 1, 5, 7, 8, 12, 11, 10, 9, 13, 14}
    ''' <summary>
    ''' Set at the end of Get_EmpiricalData by converting the last run label it read to an integer.
    ''' </summary>
    Public g_num_measured_runs As Integer
    ''' <summary>
    ''' Measured variable labels in the order their columns appear. Get_CoorelateData narrows it to
    ''' the labels it kept and appends order_list.
    ''' </summary>
    Public lst_measured_headers As New List(Of String)
    ''' <summary>
    ''' Row count of the last simulated data block that has a fifth column, set by
    ''' Get_SimulatedData.
    ''' </summary>
    Public num_Rows As Integer = 0


    ''' <summary>
    ''' Captured when the module is first touched, so it is whichever thread did so; StartExcel
    ''' changes this thread's culture.
    ''' </summary>
    Public thisThread As System.Threading.Thread = System.Threading.Thread.CurrentThread
    ''' <summary>
    ''' The thread's culture as it was when the module was first touched, before StartExcel switches
    ''' it to en-US.
    ''' </summary>
    Public originalCulture As System.Globalization.CultureInfo = thisThread.CurrentCulture
    ''' <summary>
    ''' Filled by Load_frm8Select_Checklists: the text shown in the form's lists, mapped back to the
    ''' header label it came from.
    ''' </summary>
    Public g_transCDE_hash As New Hashtable
    ''' <summary>
    ''' Run key such as RUN_3 to the label shown for that run; g_inv_run_to_label maps back.
    ''' Get_SimulatedData rebuilds this table but only adds to the inverse, so the inverse also
    ''' keeps labels from earlier loads.
    ''' </summary>
    Public g_run_to_label As New Hashtable
    Public g_inv_run_to_label As New Hashtable
    ''' <summary>
    ''' Labels of the first simulated block's columns in column order; Get_SimulatedData appends to
    ''' it without clearing it first.
    ''' </summary>
    Public g_headerList As New LinkedList(Of String)
    Friend g_frm7InputFile_dirpathtemp As String


#End Region

#Region "Functions"

    ''' <summary>
    ''' Builds the workbook, the code-table sheet and the simulated sheet, in an order that matters:
    ''' GetExcelZoomLevel needs g_objWorkBook, and Get_CDEdata must fill g_CDE_hash before
    ''' Get_SimulatedData labels its columns through MakeLabel. Each splash update is followed by
    ''' DoEvents so the label repaints during the long reads.
    ''' </summary>
    Public Sub BuildGlobals(ByVal CDE_data_filname As String, _
                            ByVal sim_data_filename As String)

        frm5Splash.lblCurrent.Text = "Opening Excel"
        Application.DoEvents()
        g_objWorkBook = g_objExcel.Workbooks.Add
        GetExcelZoomLevel()

        Dim objWorkSheet1 As Excel.Worksheet


        frm5Splash.lblCurrent.Text = "Writing Data.CDE file to Excel"
        Application.DoEvents()
        ' StartExcel sets SheetsInNewWorkbook to 1, so the new workbook's only sheet becomes the
        ' code-table sheet.
        objWorkSheet1 = g_objWorkBook.Sheets(1)
        Get_CDEdata(objWorkSheet1, CDE_data_filname)
        objWorkSheet1.Name = "CDE"
        objWorkSheet1 = Nothing
        frm5Splash.lblCurrent.Text = "Writing Simulated data to Excel"
        Application.DoEvents()
        Get_SimulatedData(g_objWorkBook, sim_data_filename)

        ' Group 1 takes everything up to the last slash, group 2 the final name with a
        ' three-character extension. For C:\runs\PLANT.OUT group 1 is C:\runs\, so with
        ' expfile_name ABCD8001.SBT the measured path becomes C:\runs\ABCD8001.SBT. If the name
        ' does not match, group 1 is empty and only the bare experiment file name is kept.
        Dim m As Match = Regex.Match(sim_data_filename, "(?<1>.*)(?<2>(?<=[\\/])\w+\.\w\w\w$)", RegexOptions.Compiled)
        exp_data_filename = m.Groups(1).Value & g_Simulation_hash("expfile_name").ToString

        frm5Splash.lblCurrent.Text = "Writing Measured data to Excel"
        g_Simulation_hash.Item("long_expfile_name") = exp_data_filename
        frm5Splash.lblCurrent.Text = ""


    End Sub

    ''' <summary>
    ''' Reads the measured file only when it exists at the path BuildGlobals derived, and only in
    ''' the plain mode where neither SUMMARY nor EVALUATE is set. The pairing step still runs in
    ''' those modes, but does nothing unless g_Empirical_hash has been filled.
    ''' </summary>
    Public Sub Build_HashGlobals()
        If File.Exists(exp_data_filename) Then

            If frm5Splash.SUMMARY = False And frm5Splash.EVALUATE = False Then
                Get_EmpiricalData(g_objWorkBook, exp_data_filename)

            End If
            Get_CoorelateData(g_objWorkBook, "Statistics-All-Run")
        End If


    End Sub

    ''' <summary>
    ''' Returns the trailing name made of word characters and underscores, a dot and three
    ''' characters: C:\x\my_file.OUT gives my_file.OUT, a-b.OUT gives only b.OUT, and a name without
    ''' such an ending gives an empty string.
    ''' </summary>
    Public Function ExtractShortNameFrom(ByVal longname As String) As String

        Dim match_obj As Match
        match_obj = Regex.Match(longname, "(?<=\\)?[_\w]+\.\w\w\w$", RegexOptions.Compiled)

        Return match_obj.Value
    End Function


    ''' <summary>
    ''' Lists every file named DATA.CDE found anywhere under each directory in the root list. When
    ''' none is found, it lists and selects the bundled example file, adds and selects the Example
    ''' directory if no root is selected and that directory is not listed yet, and returns False; it
    ''' returns True when a real file was found.
    ''' </summary>
    Public Function FetchDataCDEpathsTo(ByRef lstDATAcdeFilePaths As ListBox, _
                                        ByRef lstDSSATRootChoices As ListBox) As Boolean

        Dim retval As Boolean
        Dim iteratorDir As String
        Dim i As Integer
        Dim j As Integer
        retval = True

        lstDATAcdeFilePaths.Items.Clear()

        For Each iteratorDir In lstDSSATRootChoices.Items
            SearchFor_FILE_Fill_ListBox(lstDATAcdeFilePaths, iteratorDir, "DATA.CDE", True)
        Next

        If lstDATAcdeFilePaths.Items.Count < 1 Then
            lstDATAcdeFilePaths.Items.Add(Application.StartupPath & "\Example\Example_DATA.CDE")
            i = lstDATAcdeFilePaths.Items.IndexOf(Application.StartupPath & "\Example\Example_DATA.CDE")
            lstDATAcdeFilePaths.SelectedIndex = i
            If lstDSSATRootChoices.SelectedIndex = -1 Then

                If lstDSSATRootChoices.Items.Contains(Application.StartupPath & "\Example") = False Then
                    lstDSSATRootChoices.Items.Add(Application.StartupPath & "\Example")
                    j = lstDSSATRootChoices.Items.IndexOf(Application.StartupPath & "\Example")
                    lstDSSATRootChoices.SelectedIndex = j
                End If


            End If
            retval = False

        End If

        Return retval


    End Function

    ''' <summary>
    ''' Looks for directories matching the fixed name mask in widening passes and stops after the
    ''' first pass that finds any. The passes are: the direct children of the current directory; the
    ''' direct children of each drive root except A: and B:; a full recursive search of the current
    ''' directory's drive; then a full recursive search of every other drive except A: and B:. With
    ''' nothing found, it lists and selects the Example directory and returns False.
    ''' </summary>
    Public Function FetchDSSATdirsTo(ByRef lstDSSATRootChoices As ListBox) As Boolean


        Dim StrArry() As String
        Dim i, j, Maxloops As Integer
        Dim retval As Boolean = True

        lstDSSATRootChoices.Items.Clear()


        Dim app_start As String = Directory.GetCurrentDirectory
        Dim test_root As String = Directory.GetDirectoryRoot(app_start)
        ' BeginUpdate suspends redrawing while the passes add items; EndUpdate comes before the
        ' fallback item is added.
        lstDSSATRootChoices.BeginUpdate()
        SearchFor_DIR_Fill_ListBox(lstDSSATRootChoices, app_start, "DSSAT4", False)
        If lstDSSATRootChoices.Items.Count = 0 Then
            StrArry = Directory.GetLogicalDrives()
            Maxloops = StrArry.GetUpperBound(0)

            For i = 0 To Maxloops

                ' The empty branches skip the A: and B: drives.
                If StrArry(i) = "A:\" Then
                ElseIf StrArry(i) = "B:\" Then
                Else
                    SearchFor_DIR_Fill_ListBox(lstDSSATRootChoices, StrArry(i), "DSSAT4", False)
                End If
            Next

        End If

        'check current
        'check each drive except A:, B: & test_root
        'check test_root

        If lstDSSATRootChoices.Items.Count = 0 Then
            ' Only the deep passes recurse; the shallow passes above look one level down.
            SearchFor_DIR_Fill_ListBox(lstDSSATRootChoices, test_root, "DSSAT4", True)
        End If

        If lstDSSATRootChoices.Items.Count = 0 Then
            StrArry = Directory.GetLogicalDrives()
            Maxloops = StrArry.GetUpperBound(0)
            For i = 0 To Maxloops
                If StrArry(i) = "A:\" Then
                ElseIf StrArry(i) = "B:\" Then
                ElseIf StrArry(i) = test_root Then
                Else
                    SearchFor_DIR_Fill_ListBox(lstDSSATRootChoices, StrArry(i), "DSSAT4", True)
                End If
            Next
        End If
        lstDSSATRootChoices.EndUpdate()

        If lstDSSATRootChoices.Items.Count < 1 Then
            lstDSSATRootChoices.Items.Add(Application.StartupPath & "\Example")


            j = lstDSSATRootChoices.Items.IndexOf(Application.StartupPath & "\Example")

            lstDSSATRootChoices.SelectedIndex = j
            retval = False
        End If


        Return retval
    End Function
    ''' <summary>
    ''' Parses the code table into g_CDE_hash and g_InvCDE_hash and writes every matched line to the
    ''' given sheet, one row per match. Data lines fill three columns; blank, star and exclamation
    ''' lines fill only the first.
    ''' </summary>
    Public Sub Get_CDEdata(ByRef objWorkSheet1 As Excel.Worksheet, _
                           ByVal file_name As String)

        Dim query_string, index_string, file_contents As String
        'see http://www.codeproject.com/Articles/9099/The-Minute-Regular-Expression-Tutorial
        'for explanation of index expression below
        query_string = "(?<8>^\@)?" 'Title == "@\s+TITLE"
        ' Four alternatives. The first takes a code of 2 to 6 characters, optionally led by @,
        ' which stays part of it; then, after 1 to 4 spaces, exactly 16 characters of description
        ' and the rest of the line, all three as captures of group 2. The others match a blank
        ' line, a line starting with *, or a line starting with !, and leave group 2 empty;
        ' Multiline makes ^ match at each line start.
        index_string = "(?<2>" & query_string & "[^ *!@\r\n]{2,6}\b)[ ]{1,4}(?<2>\b[^\n\r]{16})(?<2>[^\n\r]*)|^[ \f\t\v]*(?=[\r\n])|(?<6>^\*[^\n\r]*)|(?<7>^\![^\n\r]*)"
        Dim _compRegX As New Regex(index_string, RegexOptions.Compiled Or RegexOptions.CultureInvariant Or RegexOptions.Multiline)
        ' Scoop returns an empty string when the file is missing, in which case there are no
        ' matches.
        file_contents = Scoop(file_name)
        Dim AllMatches As MatchCollection = _compRegX.Matches(file_contents)
        file_contents = Nothing
        Dim i As Integer = 0
        Dim i_column As Integer = 0
        Dim _MaxNumCols As Integer = 0
        ' Both tables are replaced on every call.
        g_CDE_hash = New Hashtable
        g_InvCDE_hash = New Hashtable
        Dim j As Integer = 0
        Dim _temp_hash As New Hashtable


        ' Each match is stored as a column-number-to-text Hashtable under its 1-based match number
        ' j, so the array built afterwards keeps file order.
        For Each m As Match In AllMatches
            j += 1

            'CDE hash
            Dim temp_comp As System.Text.RegularExpressions.CaptureCollection = m.Groups(2).Captures
            ' Data lines have three captures and other lines none, so _MaxNumCols ends at 3
            ' whenever any data line matched.
            _MaxNumCols = Math.Max(_MaxNumCols, temp_comp.Count)
            Dim _Line_temp_hash As New Hashtable

            'reset loop variable
            i_column = 1
            If temp_comp.Count <> 0 Then
                For Each g As Capture In temp_comp
                    _Line_temp_hash(i_column) = g.Value

                    i_column += 1
                Next
                ' The trimmed code maps to the trimmed description and back; a repeated code or
                ' description keeps the last line's value.
                modData.g_CDE_hash(Trim(temp_comp(0).Value)) = Trim(temp_comp(1).Value)
                modData.g_InvCDE_hash(Trim(temp_comp(1).Value)) = Trim(temp_comp(0).Value)
                ' The description key is set only when no code already uses that text, so a code
                ' entry is never overwritten here.
                If g_CDE_hash.ContainsKey(Trim(temp_comp(1).Value)) = False Then
                    ' Takes the third field up to its last dot and drops the spaces before the
                    ' dot. The greedy match backtracks to the final dot, so Leaf count (no.) .
                    ' gives Leaf count (no.). Leading spaces are kept, and a field with no dot
                    ' gives an empty string.
                    g_CDE_hash(Trim(temp_comp(1).Value)) = Regex.Match(temp_comp(2).Value, "(?<1>[^\r\n]+)(?<=\S)\s*\.", RegexOptions.Compiled).Groups(1).Value

                End If
            Else
                ' A line without captures keeps its whole matched text in column 1.
                _Line_temp_hash(i_column) = m.Value
            End If
            _temp_hash(j) = _Line_temp_hash
            _Line_temp_hash = Nothing

        Next

        ' Sized to j rows by _MaxNumCols columns, from the counts gathered in the loop above.
        Dim final_cde_array(j - 1, _MaxNumCols - 1) As String
        For i = 1 To j
            For i_column = 1 To _MaxNumCols
                final_cde_array(i - 1, i_column - 1) = DirectCast(DirectCast(_temp_hash(i), Hashtable).Item(i_column), String)
                ' A shorter row leaves Nothing from the Hashtable lookup; VB string comparison
                ' treats Nothing as an empty string, so such cells become a single space, which
                ' WriteToSheet later clears.
                If final_cde_array(i - 1, i_column - 1) = "" Then
                    final_cde_array(i - 1, i_column - 1) = " "
                End If
            Next
        Next

        _temp_hash = Nothing

        ' WriteToSheet converts numeric text to numbers and empties the single-space cells.
        WriteToSheet(objWorkSheet1, final_cde_array)
        objWorkSheet1.Columns.AutoFit()
        final_cde_array = Nothing

    End Sub
    ''' <summary>
    ''' Pairs each variable's simulated and measured values by date, run by run. It builds
    ''' g_Correlated_hash with the sheet ranges and value lists for every run and for all runs
    ''' together, and writes the pairs to a new sheet named worksheetName, five columns per
    ''' variable. Variables with no usable pair are dropped again, and nothing happens when
    ''' g_Empirical_hash is Nothing.
    ''' </summary>
    Public Sub Get_CoorelateData(ByRef objWorkbook As Excel.Workbook, _
                                 ByVal worksheetName As String)

        Dim all_data As New LinkedList(Of Array)
        Dim list_time_headers As List(Of Integer)
        Dim ws_range_string As String
        Dim i_global_col As Integer
        Dim list_rm_time_headers As List(Of Integer)
        Dim _MaxRows As Integer
        Dim mmAND_mxzero_flag As Boolean
        Dim temp_array(,), final_array(,) As String
        Dim enum_all_array As LinkedList(Of Array).Enumerator
        Dim lst_true_headers, current_DictEntry, InBoth, SimulatedOnly As List(Of String)
        Dim index As Integer
        Dim all_Comp_worksheet As Excel.Worksheet
        Dim order_list As List(Of String)
        Dim run_ctr, row, max_row As Integer
        Dim write_flag, address_flag As Boolean
        Dim transfer_array(,) As String
        Dim transfer_array2(,) As String
        Dim var_name As String
        Dim ordered_vars As List(Of String)
        Dim _title As String
        Dim measured_vals, simulated_vals As List(Of Double)
        Dim title_hash, all_hash, ind_run_hash As Hashtable
        Dim sim_index, val_ctr, i_measure_row As Integer
        Dim se_mx_mxzero_array(,) As Boolean
        Dim mxzero_flag As Boolean
        Dim sim_year, sim_final_list, sim_val_list As List(Of String)
        Dim cell_zero, cell_one, cell_label As String
        Dim year_hash, sim_year_hash, day_hash, sim_dayOfyear_hash, date_hash As Hashtable
        Dim emp_run_list As SortedList
        Dim run_measured, run_simulated As List(Of Double)

        If g_Empirical_hash Is Nothing Then

        Else

            ' Fixed-size scratch grids: transfer_array spans all variables side by side, while
            ' transfer_array2 holds one variable's five columns. A variable's rows must fit within
            ' 5001, and transfer_array's columns within 501.
            transfer_array = New String(5000, 500) {}
            order_list = New List(Of String)
            transfer_array2 = New String(5000, 5) {}
            list_time_headers = New List(Of Integer)
            list_rm_time_headers = New List(Of Integer)
            g_Correlated_hash = New Hashtable
            ' Column pointer for the current variable; it starts at 1 and moves by 5, so column 0
            ' of each five-column block is left for run labels.
            i_global_col = 1
            row = 0
            run_ctr = 0
            ' _MaxRows becomes the first row with a usable pair for the variable; it starts at 3,
            ' the first row below the two header rows.
            _MaxRows = 3
            write_flag = True
            address_flag = True
            mmAND_mxzero_flag = False
            InBoth = New List(Of String)
            SimulatedOnly = New List(Of String)
            ' InBoth holds the variables present in both files. SimulatedOnly
            ' holds the rest, which pass through the loop without output because the block below
            ' needs a measured entry.
            For Each var_name In g_Simulation_hash.Keys
                If g_Empirical_hash.ContainsKey(var_name) Then
                    InBoth.Add(var_name)
                Else
                    SimulatedOnly.Add(var_name)
                End If
            Next
            ' For this sheet, the shared variables follow the measured file's column order instead
            ' of the hashtable's.
            If worksheetName = "XY-Graph-Data" Then
                ordered_vars = New List(Of String)
                For Each hdr As String In lst_measured_headers
                    If InBoth.Contains(hdr) Then
                        ordered_vars.Add(hdr)
                    End If
                Next
                InBoth = New List(Of String)
                InBoth = ordered_vars

            End If

            ' Simulated-only variables come last; they reach the loop but fail the measured check,
            ' so they add no columns.
            current_DictEntry = New List(Of String)
            For Each var_name In InBoth
                current_DictEntry.Add(var_name)
            Next

            For Each var_name In SimulatedOnly
                current_DictEntry.Add(var_name)
            Next

            For Each _title In current_DictEntry

                Application.DoEvents()

                'reset loop variables for each constituent
                mmAND_mxzero_flag = True
                ' The whole scratch grid is blanked for every variable, so only the last
                ' variable's cells remain in it when the loop ends.
                For i_row As Integer = 0 To transfer_array.GetUpperBound(0)
                    For i_col As Integer = 0 To transfer_array.GetUpperBound(1)
                        transfer_array(i_row, i_col) = " "

                    Next
                Next

                ' Only variables present in the measured data are paired; the rest go straight to
                ' the removal check, which also requires a measured entry.
                If g_Empirical_hash.ContainsKey(_title) Then
                    'init to fill with blank spaces
                    transfer_array2 = New String(5000, 5) {}
                    For i_row As Integer = 0 To transfer_array2.GetUpperBound(0)
                        For i_col As Integer = 0 To transfer_array2.GetUpperBound(1)
                            transfer_array2(i_row, i_col) = " "

                        Next
                    Next

                    measured_vals = New List(Of Double)
                    simulated_vals = New List(Of Double)
                    title_hash = New Hashtable
                    row = 0
                    write_flag = True

                    If row = 0 Then

                        'character string of  constituent in X_data(_title coming from the listbox in frm8Select)
                        transfer_array(row, i_global_col) = _title 'this writes to constituent row
                        transfer_array(row, i_global_col + 1) = " " 'empty column
                        transfer_array(row + 1, i_global_col) = "simulated" 'these label the columns below
                        transfer_array(row + 1, i_global_col + 1) = "measured"
                        transfer_array(row + 1, i_global_col + 2) = "date"

                        ' i_global_col is always 1 plus a multiple of 5, so these Mod 5 indexes
                        ' are always 1, 2 and 3; for the second variable, i_global_col is 6 and 6
                        ' Mod 5 is 1. Column 0 takes run labels and column 4 stays blank as a gap.
                        transfer_array2(row, i_global_col Mod 5) = _title 'this writes to constituent row
                        transfer_array2(row, (i_global_col + 1) Mod 5) = " " 'empty column
                        transfer_array2(row + 1, i_global_col Mod 5) = "simulated" 'these label the columns below
                        transfer_array2(row + 1, (i_global_col + 1) Mod 5) = "measured"
                        transfer_array2(row + 1, (i_global_col + 2) Mod 5) = "date"
                        ' Data rows start at zero-based row 2, which is Excel row 3.
                        row += 2
                    End If


                    ' In plain mode on the statistics sheet, every measured run is paired;
                    ' otherwise, including for XY-Graph-Data, only the runs checked on the
                    ' selection form are used.
                    If worksheetName = "Statistics-All-Run" And frm5Splash.SUMMARY = False And frm5Splash.EVALUATE = False Then


                        ' Runs come in the SortedList's key order, so RUN_10 comes before RUN_2.
                        ' row is not reset between runs, so each run is stacked below the previous
                        ' one in the same columns.
                        For Each _run As String In DirectCast(g_Empirical_hash(_title), SortedList).Keys
                            ' YEAR and DAY OF YEAR are the labels MakeLabel gave the simulated
                            ' date columns; each holds per-run value lists aligned row by row with
                            ' the variable's own list.
                            year_hash = g_Simulation_hash("YEAR")
                            sim_year_hash = year_hash(_run)
                            ' A run with no simulated year list, for example one present only in
                            ' the measured file, makes this lookup throw and is skipped.
                            Try
                                sim_year = sim_year_hash("value_list")
                            Catch ex As Exception

                                Continue For
                            End Try
                            i_measure_row = 3
                            day_hash = g_Simulation_hash("DAY OF YEAR")
                            sim_dayOfyear_hash = day_hash(_run)
                            sim_final_list = sim_dayOfyear_hash("value_list")
                            emp_run_list = DirectCast(g_Empirical_hash(_title), SortedList)
                            date_hash = emp_run_list.Item(_run)
                            date_list = date_hash("date_list")
                            run_measured = New List(Of Double)
                            run_simulated = New List(Of Double)
                            sim_index = 0
                            val_ctr = 0
                            ' se_mx_mxzero_array(0, 0) stays True until a pair has a usable
                            ' simulated value and a measured value not written as zero.
                            ' mxzero_flag stays True until the run has one fully usable pair.
                            se_mx_mxzero_array = New Boolean(1, 2) {}
                            se_mx_mxzero_array(0, 0) = True
                            se_mx_mxzero_array(0, 1) = True
                            mxzero_flag = True
                            ind_run_hash = New Hashtable


                            ' This is a single forward merge: sim_index walks the simulated rows
                            ' and val_ctr the measured dates, so measured dates must be in
                            ' simulated order. A measured date that never matches stops all later
                            ' pairing for this run.
                            For sim_index = 0 To sim_year.Count - 1

                                If val_ctr < date_list.Count Then


                                    ' Pairing is a substring test on year followed by day of year.
                                    ' For example "1998" & "120" gives "1998120", which contains a
                                    ' measured date "98120". The day is zero-padded to three
                                    ' digits, so day "45" gives "1998045".
                                    If (sim_year(sim_index) & sim_final_list(sim_index).PadLeft(3, "0"c)).Contains(date_list(val_ctr)) Then

                                        cell_zero = DirectCast(DirectCast(DirectCast(g_Simulation_hash(_title), Hashtable).Item(_run), Hashtable).Item("value_list"), List(Of String))(sim_index)
                                        cell_one = DirectCast(DirectCast(DirectCast(g_Empirical_hash(_title), SortedList).Item(_run), Hashtable).Item("value_list"), List(Of String))(val_ctr)
                                        ' Zero-like, dot, star and minus-99 style simulated values
                                        ' turn both cells of the pair into -99. Such a pair is
                                        ' still written to the sheet but adds to neither value
                                        ' list.
                                        Select Case cell_zero
                                            Case "0.00"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "00.00"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "0"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "0."
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "-99"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "."
                                                cell_zero = "-99"
                                                cell_one = "-99"

                                            Case "*.*"
                                                cell_zero = "-99"
                                                cell_one = "-99"

                                            Case "-99.0"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "-999"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "****"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "*****.**"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case Else

                                                ' A measured value written as zero leaves the flag
                                                ' set, so a pair against a measured zero does not
                                                ' count as usable.
                                                If cell_one.Equals("0.00") Or cell_one.Equals("0") Or cell_one.Equals("00.00") Or cell_one.Equals("0.") Then
                                                    'do nothing

                                                Else
                                                    se_mx_mxzero_array(0, 0) = False

                                                End If
                                        End Select
                                        ' Measured values are checked the same way, plus the empty
                                        ' string. When the first Select already forced the pair to
                                        ' -99, this one matches its -99 case again.
                                        Select Case cell_one
                                            Case "0.00"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "00.00"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "0"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "0."
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "-99"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "."
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "*.*"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "-99.0"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "-999"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "****"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "*****.**"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case ""
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case Else

                                                ' This branch is reached only when both values are
                                                ' usable. A bad simulated value would already have
                                                ' forced the measured one to -99, and a usable
                                                ' simulated value with a non-zero measured one has
                                                ' just cleared se_mx_mxzero_array(0, 0). So the test
                                                ' always passes here, and one usable pair keeps both
                                                ' the run and the variable.
                                                If Not se_mx_mxzero_array(0, 0) Then
                                                    mmAND_mxzero_flag = False
                                                    mxzero_flag = False

                                                End If

                                                se_mx_mxzero_array(0, 1) = False
                                                ' CDbl parses with the current thread culture, which
                                                ' StartExcel sets to en-US.
                                                run_measured.Add(CDbl(cell_one))

                                        End Select


                                        ' After both Selects, cell_zero is -99 exactly when
                                        ' cell_one is, so run_simulated and run_measured always
                                        ' grow together and stay aligned index by index.
                                        If cell_zero <> "-99" Then
                                            run_simulated.Add(CDbl(cell_zero))
                                        End If


                                        ' The first pair of a run writes the run key in column 0
                                        ' and records its 1-based Excel row for a top border. It
                                        ' also records, for shading, the 1-based Excel column of
                                        ' the simulated values; for the first variable,
                                        ' i_global_col + 1 is 2, column B.
                                        If val_ctr = 0 Then
                                            transfer_array(row, i_global_col - 1) = _run
                                            list_time_headers.Add(row + 1)
                                            list_rm_time_headers.Add(i_global_col + 1)
                                            transfer_array2(row, (i_global_col - 1) Mod 5) = _run
                                        End If
                                        transfer_array(row, i_global_col) = cell_zero
                                        transfer_array(row, i_global_col + 1) = cell_one
                                        transfer_array(row, i_global_col + 2) = date_list(val_ctr)
                                        transfer_array2(row, i_global_col Mod 5) = cell_zero
                                        transfer_array2(row, (i_global_col + 1) Mod 5) = cell_one
                                        transfer_array2(row, (i_global_col + 2) Mod 5) = date_list(val_ctr)
                                        ' After this step, row is the 1-based Excel row of the
                                        ' pair just written.
                                        row += 1
                                        val_ctr += 1
                                        ' Cancels the loop's step, so the same simulated row is
                                        ' tested against the next measured date; two measured
                                        ' values on one date both pair with it.
                                        sim_index -= 1

                                        If write_flag = True Then
                                            'write flag will only move down if there is a measured and simulated value at the beginning of the run.
                                            If cell_zero <> "-99" Or cell_one <> "-99" Then
                                                ' _MaxRows marks the first usable row of the whole
                                                ' variable and becomes the top of the all range
                                                ' below.
                                                _MaxRows = Math.Max(_MaxRows, row)
                                                i_measure_row = Math.Max(i_measure_row, row)

                                                write_flag = False
                                            End If

                                        End If

                                        ' address_flag is reset after each run, so i_measure_row
                                        ' is the first non-empty pair row of each run. It is at
                                        ' least 3, the first row below the two header rows.
                                        If address_flag = True Then
                                            If cell_zero <> "-99" Or cell_one <> "-99" Then

                                                i_measure_row = Math.Max(i_measure_row, row)
                                                address_flag = False

                                            End If

                                        End If


                                    End If

                                End If


                            Next

                            ' Ranges run from the run's first usable row to its last written row.
                            ' For the first variable, with its first usable pair at Excel row 5
                            ' and its last at 12, the simulated range is B5:B12 and the measured
                            ' one C5:C12.
                            ind_run_hash("simulated_coords") = ToAlpha(i_global_col + 1) & i_measure_row & ":" & ToAlpha(i_global_col + 1) & row
                            ind_run_hash("measured_coords") = ToAlpha(i_global_col + 2) & i_measure_row & ":" & ToAlpha(i_global_col + 2) & row
                            ind_run_hash("simulated_list") = run_simulated
                            ind_run_hash("measured_list") = run_measured


                            'These two lists intentionally extends
                            simulated_vals.AddRange(run_simulated)
                            measured_vals.AddRange(run_measured)
                            title_hash(_run) = ind_run_hash
                            run_ctr += 1
                            address_flag = True
                            ' When no measured value in this run paired with a simulated one, the
                            ' shading entry this run added, if any, is dropped again.
                            If mxzero_flag = True And val_ctr > 0 Then
                                index = list_rm_time_headers.Count
                                If index > 0 Then
                                    list_rm_time_headers.RemoveAt(index - 1)
                                End If
                            End If

                        Next

                    Else


                        ' Checked items are display labels; g_inv_run_to_label turns each one back
                        ' into its run key.
                        For Each _run As String In frm8Select.chkRUNbox.CheckedItems
                            _run = g_inv_run_to_label(_run).ToString

                            year_hash = g_Simulation_hash("YEAR")
                            sim_year_hash = year_hash(_run)
                            ' Unlike in the branch above, a missing year list here is not caught.
                            sim_year = sim_year_hash("value_list")
                            i_measure_row = 3
                            day_hash = g_Simulation_hash("DAY OF YEAR")
                            ' A failure on the day-of-year lookup ends the run loop for this
                            ' variable, while a missing date_list below skips only this run.
                            Try
                                sim_dayOfyear_hash = day_hash(_run)
                            Catch ex As Exception

                                Exit For

                            End Try
                            sim_val_list = sim_dayOfyear_hash("value_list")
                            emp_run_list = DirectCast(g_Empirical_hash(_title), SortedList)
                            date_hash = emp_run_list.Item(_run)
                            Try
                                date_list = date_hash("date_list")
                            Catch ex As Exception
                                Continue For
                            End Try
                            run_measured = New List(Of Double)
                            run_simulated = New List(Of Double)


                            sim_index = 0
                            val_ctr = 0
                            se_mx_mxzero_array = New Boolean(1, 2) {}
                            se_mx_mxzero_array(0, 0) = True
                            se_mx_mxzero_array(0, 1) = True
                            mxzero_flag = True
                            ind_run_hash = New Hashtable
                            For sim_index = 0 To sim_year.Count - 1

                                ' Pads the day of year to three digits, as PadLeft does in the
                                ' branch above: 7 becomes 007 and 45 becomes 045; longer values
                                ' are used as they are.
                                Dim tmp_string As String = ""
                                Select Case sim_val_list(sim_index).Length
                                    Case 1
                                        tmp_string = "00"
                                    Case 2
                                        tmp_string = "0"
                                    Case 3
                                        tmp_string = ""
                                End Select

                                'loop thru both date_list.values & sim_dayOfyear list to fined if_date match occurs
                                If val_ctr < date_list.Count Then


                                    ' Same containment test as above: year 2001 with day 007 gives
                                    ' 2001007, which contains the measured date 01007.
                                    If (sim_year(sim_index) & tmp_string & sim_val_list(sim_index)).Contains(date_list(val_ctr)) Then

                                        cell_zero = DirectCast(DirectCast(DirectCast(g_Simulation_hash(_title), Hashtable).Item(_run), Hashtable).Item("value_list"), List(Of String))(sim_index)

                                        cell_one = DirectCast(DirectCast(DirectCast(g_Empirical_hash(_title), SortedList).Item(_run), Hashtable).Item("value_list"), List(Of String))(val_ctr)


                                        ' The same two Selects and bookkeeping as in the branch
                                        ' above, with the same outcome: a pair counts only when
                                        ' both values are usable.
                                        Select Case cell_zero
                                            Case "0.00"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "00.00"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "0"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "0."
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "-99"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "."
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "*.*"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "-99.0"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "-999"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "****"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "*****.**"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case Else
                                                If cell_one.Equals("0.00") Or cell_one.Equals("0") Or cell_one.Equals("00.00") Or cell_one.Equals("0.") Then
                                                    'do nothing

                                                Else
                                                    se_mx_mxzero_array(0, 0) = False
                                                End If
                                        End Select
                                        Select Case cell_one
                                            Case "0.00"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "00.00"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "0"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "0."
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "-99"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "."
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "*.*"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "-99.0"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "-999"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "****"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case "*****.**"
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case ""
                                                cell_zero = "-99"
                                                cell_one = "-99"
                                            Case Else
                                                ' As above, se_mx_mxzero_array(0, 0) is always False
                                                ' by the time this branch is reached.
                                                If Not se_mx_mxzero_array(0, 0) Then
                                                    mmAND_mxzero_flag = False
                                                    mxzero_flag = False

                                                End If
                                                se_mx_mxzero_array(0, 1) = False
                                                run_measured.Add(CDbl(cell_one))
                                        End Select


                                        If cell_zero <> "-99" Then
                                            run_simulated.Add(CDbl(cell_zero))
                                        End If


                                        If val_ctr = 0 Then
                                            transfer_array(row, i_global_col - 1) = _run
                                            list_time_headers.Add(row + 1)
                                            list_rm_time_headers.Add(i_global_col + 1)
                                            transfer_array2(row, (i_global_col - 1) Mod 5) = _run
                                        End If
                                        transfer_array(row, i_global_col) = cell_zero
                                        transfer_array(row, i_global_col + 1) = cell_one
                                        transfer_array(row, i_global_col + 2) = date_list(val_ctr)
                                        transfer_array2(row, i_global_col Mod 5) = cell_zero
                                        transfer_array2(row, (i_global_col + 1) Mod 5) = cell_one
                                        transfer_array2(row, (i_global_col + 2) Mod 5) = date_list(val_ctr)
                                        row += 1
                                        val_ctr += 1
                                        sim_index -= 1
                                        If write_flag = True Then
                                            'write flag will only move down if there is a measured and simulated value at the beginning of the run.
                                            If cell_zero <> "-99" Or cell_one <> "-99" Then
                                                _MaxRows = Math.Max(_MaxRows, row)
                                                i_measure_row = Math.Max(i_measure_row, row)

                                                write_flag = False
                                            End If

                                        End If



                                        If address_flag = True Then
                                            If cell_zero <> "-99" Or cell_one <> "-99" Then
                                                i_measure_row = Math.Max(i_measure_row, row)
                                                address_flag = False
                                            End If

                                        End If

                                    End If
                                End If

                            Next

                            ind_run_hash("simulated_coords") = ToAlpha(i_global_col + 1) & i_measure_row & ":" & ToAlpha(i_global_col + 1) & row
                            ind_run_hash("measured_coords") = ToAlpha(i_global_col + 2) & i_measure_row & ":" & ToAlpha(i_global_col + 2) & row
                            ind_run_hash("simulated_list") = run_simulated
                            ind_run_hash("measured_list") = run_measured

                            simulated_vals.AddRange(run_simulated)
                            measured_vals.AddRange(run_measured)
                            title_hash(_run) = ind_run_hash
                            run_ctr += 1
                            address_flag = True
                            ' As above, a run with no usable pair gives back the shading entry it
                            ' added.
                            If mxzero_flag = True And val_ctr > 0 Then
                                index = list_rm_time_headers.Count
                                If index > 0 Then
                                    list_rm_time_headers.RemoveAt(index - 1)
                                End If

                            End If


                        Next


                    End If

                    'addressing final column issued and transfering stats data
                    all_hash = New Hashtable

                    ' The all range spans from the variable's first usable row to its last written
                    ' row; its lists are the runs' lists joined in run order.
                    all_hash("measured_coords") = ToAlpha(i_global_col + 2) & _MaxRows & ":" & ToAlpha(i_global_col + 2) & row
                    all_hash("simulated_coords") = ToAlpha(i_global_col + 1) & _MaxRows & ":" & ToAlpha(i_global_col + 1) & row
                    all_hash("measured_list") = measured_vals
                    all_hash("simulated_list") = simulated_vals
                    title_hash("all") = all_hash
                    ' The variable is recorded before the removal check below, which undoes these
                    ' steps if no pair was usable.
                    order_list.Add(_title)
                    g_Correlated_hash(_title) = title_hash
                    _MaxRows = 3
                    ' Each kept variable takes five columns: run, simulated, measured, date and a
                    ' blank gap.
                    i_global_col += 5

                    all_data.AddLast(transfer_array2)
                    ' max_row tracks the tallest variable so the output array is tall enough for
                    ' all of them.
                    max_row = Math.Max(max_row, row)
                End If


                'Below is the code to remove constituent coordinates that do not apply to any valid runs
                If mmAND_mxzero_flag = True And g_Empirical_hash.ContainsKey(_title) Then
                    ' Dropping the variable hands its five columns to the next one. Its shading
                    ' entries were already removed run by run, since every run kept mxzero_flag
                    ' True.
                    i_global_col -= 5
                    'remove key and array
                    order_list.Remove(_title)
                    all_data.RemoveLast()
                    g_Correlated_hash.Remove(_title)

                End If


            Next

            ' The order_list key holds the kept variables in processing order, next to the
            ' variable entries.
            g_Correlated_hash("order_list") = order_list
            lst_true_headers = New List(Of String)
            ' Keeps the measured headers that survived, in measured-file order.
            For Each hdr As String In lst_measured_headers
                If g_Correlated_hash.Contains(hdr) Then
                    lst_true_headers.Add(hdr)
                End If
            Next
            lst_measured_headers = New List(Of String)
            lst_measured_headers = lst_true_headers
            ' order_list is appended as the list's last entry.
            lst_measured_headers.Add("order_list")

            ' With no variable kept, no sheet is added.
            If order_list.Count = 0 Then
                Exit Sub
            End If

            ' temp_array only sets the output size, taken from the largest variable's row count
            ' and the column pointer. The cell text comes from all_data below.
            ReDim temp_array(max_row, i_global_col)

            For i_row As Integer = 0 To temp_array.GetUpperBound(0)
                For i_col As Integer = 0 To temp_array.GetUpperBound(1)
                    temp_array(i_row, i_col) = transfer_array(i_row, i_col)

                Next
            Next

            ' final_array has five columns per kept variable plus one; the extra last column stays
            ' empty, because the loop below stops when the variables run out.
            ReDim final_array(max_row, i_global_col)
            enum_all_array = all_data.GetEnumerator

            index = -1

            ' Every fifth column moves to the next variable's array in all_data, and i_col Mod 5
            ' picks the column within it; for i_col 7 the second variable's array is current and
            ' its column 2, measured, is read.
            For i_col As Integer = 0 To temp_array.GetUpperBound(1)
                If i_col Mod 5 = 0 Then
                    enum_all_array.MoveNext()
                    index += 1

                    If index = all_data.Count Then
                        Exit For
                    End If

                End If

                For i_row As Integer = 0 To temp_array.GetUpperBound(0)
                    cell_label = CStr(enum_all_array.Current.GetValue(i_row, i_col Mod 5))
                    ' Labels are translated twice: through g_CDE_hash, which turns a variable
                    ' description into its third-field text, then through g_run_to_label, which
                    ' turns a run key into its display label. Comparing with Nothing also skips
                    ' empty strings.
                    If cell_label <> Nothing Then
                        If g_CDE_hash.ContainsKey(cell_label) Then
                            cell_label = g_CDE_hash(cell_label).ToString
                        End If
                    End If
                    If cell_label <> Nothing Then
                        If g_run_to_label.ContainsKey(cell_label) Then

                            cell_label = g_run_to_label(cell_label).ToString


                        End If
                    End If
                    final_array(i_row, i_col) = cell_label

                Next

            Next


            transfer_array = Nothing

            ' The new sheet is stored in g_Correlated_hash under compworksheet.
            all_Comp_worksheet = DirectCast(objWorkbook.Sheets.Add(), Excel.Worksheet)
            g_Correlated_hash("compworksheet") = all_Comp_worksheet

            WriteToSheet(all_Comp_worksheet, final_array)
            all_Comp_worksheet.Name = worksheetName

            all_Comp_worksheet.Columns.AutoFit()
            temp_array = Nothing


            ' The sheet is activated first because DisplayGridlines below acts on the active
            ' window.
            DirectCast(all_Comp_worksheet, Excel._Worksheet).Activate()

            ' Merging a range can make Excel ask for confirmation; with alerts off, it proceeds
            ' without asking.
            g_objExcel.DisplayAlerts = False

            g_objExcel.ActiveWindow.DisplayGridlines = False
            ' There is one entry per run that had a usable pair, so a variable's columns may be
            ' formatted several times, and each pass uses the final value of row as the bottom.
            ' For __col 2, the title cells B1:C1 are merged, B1:C<row> is shaded with inner
            ' borders, and D2:D<row>, the dates, gets a small font.
            For Each __col As Integer In list_rm_time_headers

                ws_range_string = ToAlpha(__col) & "1:" & ToAlpha(__col + 1) & "1"

                all_Comp_worksheet.Range(ws_range_string).MergeCells = True
                ws_range_string = ToAlpha(__col) & "1:" & ToAlpha(__col + 1) & row

                all_Comp_worksheet.Range(ws_range_string).Interior.ColorIndex = 40
                With all_Comp_worksheet.Range(ws_range_string).Borders


                    .Item(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
                    .Item(Excel.XlBordersIndex.xlInsideVertical).Weight = Excel.XlBorderWeight.xlThin
                    .Item(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
                    .Item(Excel.XlBordersIndex.xlInsideHorizontal).Weight = Excel.XlBorderWeight.xlThin

                End With


                ws_range_string = ToAlpha(__col + 2) & "2:" & ToAlpha(__col + 2) & row

                all_Comp_worksheet.Range(ws_range_string).Font.Size = 6
                all_Comp_worksheet.Range(ws_range_string).Font.FontStyle = "Regular"

                ws_range_string = "1:2"
                all_Comp_worksheet.Range(ws_range_string).Font.FontStyle = "Bold"
                all_Comp_worksheet.Range(ws_range_string).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Next
            g_objExcel.DisplayAlerts = True

            ' Each run's first row gets a medium top border across the whole sheet row.
            For Each row_pos As Integer In list_time_headers
                ws_range_string = row_pos & ":" & row_pos
                all_Comp_worksheet.Range(ws_range_string).Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                all_Comp_worksheet.Range(ws_range_string).Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlMedium
            Next

            all_Comp_worksheet.UsedRange.Columns.AutoFit()
            all_Comp_worksheet = Nothing


        End If
    End Sub
    ''' <summary>
    ''' Copies the file's lines, up to the first line containing !TRNO and at most the first 106
    ''' lines, into a copy named with _cpy.txt added, and returns the copy's text. Once either limit
    ''' is hit no later line is copied, since valid_line never turns back on; the copy is left on
    ''' disk.
    ''' </summary>
    Public Function FilterComments(ByVal file_name As String) As String

        ' File.Delete does nothing when the copy does not exist, so the append-mode writer below
        ' always starts from an empty file.
        File.Delete(file_name & "_cpy.txt")


        Dim reader As New StreamReader(file_name)
        Dim writer As New StreamWriter(file_name & "_cpy.txt", True)
        Dim valid_line As Boolean
        Dim i As Integer = 0

        valid_line = True

        While Not reader.EndOfStream

            Dim str_line As String = reader.ReadLine

            ' Contains is case-sensitive, so only the exact !TRNO text stops copying.
            If str_line.Contains("!TRNO") = True Or i >= 106 Then
                valid_line = False

            End If

            If valid_line = True Then
                writer.WriteLine(str_line)
            End If
            i += 1

        End While


        writer.Close()
        reader.Close()
        reader.Dispose()

        ' The returned text is the copy on disk, read back by Scoop.
        FilterComments = Scoop(file_name & "_cpy.txt")


    End Function
    ''' <summary>
    ''' Reads the measured file into a grid and splits it into data blocks under each @ header line.
    ''' For every measured column and run, it stores the values, dates and sheet range in
    ''' g_Empirical_hash, then writes the grid to a sheet named Measured. In a data row, column 1
    ''' holds the run number, column 2 the date, and columns 3 onward the values.
    ''' </summary>
    Public Sub Get_EmpiricalData(ByRef objWorkBook As Excel.Workbook, _
                                 ByVal file_name As String)

        Dim query_string, index_string, file_contents As String
        Dim AllMatches As MatchCollection
        Dim field_ctr, col_ctr As Integer
        Dim row_ctr As Integer = 0


        ' A file whose name contains this fixed text is read through FilterComments, which keeps
        ' only the lines before the first !TRNO line.
        If file_name.ToUpper.Contains("FABABEAN") Then
            file_contents = FilterComments(file_name)
        Else
            file_contents = Scoop(file_name)
        End If

        ' Each line is one match whose group 2 captures are its space-separated tokens. A token
        ' starting with ! or * takes the rest of the line with it, and a token starting with @
        ' also captures group 8, which marks a header line; the second alternative matches blank
        ' lines.
        query_string = "((?<6>\!.*)|(?<7>\*.*)|(?<8>\@))?"
        index_string = "(?<1>(?<2>" & query_string & "[^ \r\n]+)[ ]*)+|^\s*$"
        Dim _compRegX As Regex
        _compRegX = New Regex(index_string, RegexOptions.Multiline)
        AllMatches = _compRegX.Matches(file_contents)
        file_contents = Nothing

        col_ctr = 0
        row_ctr = 0

        Dim hash_line As New Hashtable
        Dim field_ctr_max As New List(Of Integer)
        Dim bottom_line As Integer = 0
        Dim return_flag As Boolean = False
        Dim header_rows As New List(Of Integer)
        Dim block_end_rows As New List(Of Integer)


        For Each m As Match In AllMatches




            Application.DoEvents()


            ' row_ctr is the 1-based row of this line in the grid, which is also its Excel row.
            row_ctr += 1
            Dim temp_comp As System.Text.RegularExpressions.CaptureCollection = m.Groups(2).Captures
            col_ctr = Math.Max(col_ctr, temp_comp.Count)
            ' The end-of-block test runs before bottom_line and return_flag are updated for this line.
            ' This way the header line cannot end its own block, and bottom_line still holds the
            ' previous non-blank row.
            If return_flag = True And (Regex.IsMatch(m.Value, "[a-zA-Z%$#+]", RegexOptions.Compiled) Or row_ctr = AllMatches.Count) Then
                block_end_rows.Add(bottom_line)
                return_flag = False
            End If
            ' A header line opens a block, and its token count fixes how many columns that block
            ' has.
            If m.Groups(8).Captures.Count <> 0 Then
                header_rows.Add(row_ctr)
                field_ctr_max.Add(temp_comp.Count)
                return_flag = True
            End If

            ' bottom_line tracks the last line that had tokens, which becomes the block's end row.
            If m.Groups(1).Captures.Count <> 0 Then

                bottom_line = row_ctr
            End If

            field_ctr = 0


            Dim _temp_hash As New Hashtable
            For Each g As Capture In temp_comp
                field_ctr += 1
                _temp_hash(field_ctr) = g.Value

            Next g

            hash_line(row_ctr) = _temp_hash

        Next m

        ' One spare column beyond col_ctr is left as Nothing, since the fill loop stops at
        ' col_ctr.
        Dim final_array(row_ctr - 1, col_ctr) As String

        For row As Integer = 1 To row_ctr
            For col As Integer = 1 To col_ctr
                final_array(row - 1, col - 1) = DirectCast(DirectCast(hash_line(row), Hashtable).Item(col), String)
                ' Missing or empty cells become a single space; WriteToSheet clears them on the
                ' sheet, and Trim turns them back into empty strings when values are read below.
                If final_array(row - 1, col - 1) = "" Then
                    final_array(row - 1, col - 1) = " "
                End If

            Next
        Next


        g_Empirical_hash = New Hashtable
        Dim DictString As New Text.StringBuilder()
        Dim HasDataFlag As Boolean = False

        'loop through assembled fields.
        Dim last_array_index As Integer = header_rows.Count
        lst_measured_headers = New List(Of String)
        Dim _col_edge_label As String = ""
        ' Blocks are taken in file order, the j-th header pairing with the j-th end row.
        For _j As Integer = 0 To last_array_index - 1
            'header_rows(j) is an enumerator for the rows
            'in the excel data containing column names.
            Dim k As Integer

            k = header_rows(_j)
            Dim i_end As Integer = block_end_rows(_j)
            Dim i_begin As Integer = header_rows(_j) + 1
            ' HasDataFlag becomes True when any block has at least one data row. Without one, no
            ' Measured sheet is written.
            If i_end >= i_begin Then
                HasDataFlag = True
            End If

            'reset loop variables

            Dim val_list, date_list As New List(Of String)

            'reset existing dictionary
            Dim ind_run_hash As New SortedList

            ' Columns 1 and 2 hold the run number and date, so values start at column 3.
            For col As Integer = 3 To field_ctr_max(_j)
                Dim label As String
                Dim ind_run_dict As New Hashtable
                ' Each column starts afresh, so its first block holds no coordinates left from the
                ' column or block before it.
                DictString = New StringBuilder(ToAlpha(col) & i_begin.ToString & ":")
                ' Rows are walked in order, and a run ends where the run-number cell differs from
                ' the next row's; final_array(row, 0) is the next row because the array is
                ' zero-based. For run numbers 1, 1, 2 on Excel rows 5 to 7 in column C, RUN_1 gets
                ' C5:C6 and RUN_2 gets C7:C7.
                For row As Integer = i_begin To i_end

                    val_list.Add(Trim(final_array(row - 1, col - 1)))
                    date_list.Add(Trim(final_array(row - 1, 1)))

                    'for inclusive data end data block insert
                    If final_array(row - 1, 0) <> final_array(row, 0) Then
                        DictString.Append(ToAlpha(col) & row.ToString)
                        _col_edge_label = Trim(final_array(row - 1, 0))
                        ' Only run labels containing a digit are stored; other segments are
                        ' dropped, but they still reset the lists.
                        If Regex.IsMatch(_col_edge_label, "[0-9]+", RegexOptions.Compiled) Then
                            ind_run_dict("coords") = DictString.ToString


                            ind_run_dict("date_list") = date_list
                            ind_run_dict("value_list") = val_list
                            ' MakeLabel turns an all-digit run number into RUN_n, the same form
                            ' Get_SimulatedData uses, so measured and simulated runs share keys.
                            ind_run_hash(MakeLabel(_col_edge_label)) = ind_run_dict
                            ind_run_dict = New Hashtable

                        End If
                        'reset loop counters
                        date_list = New List(Of String)
                        val_list = New List(Of String)
                        DictString = New StringBuilder
                        DictString.Append(ToAlpha(col) & (row + 1).ToString & ":")

                    End If

                Next

                ' The header token gives the variable label; a label repeated in a later block
                ' replaces the earlier entry, while lst_measured_headers lists it again.
                label = MakeLabel(final_array(k - 1, col - 1))

                g_Empirical_hash(label) = ind_run_hash

                ind_run_hash = New SortedList

                lst_measured_headers.Add(label)


            Next

        Next
        ' Without any header block, or without any data row, no sheet is written and
        ' g_num_measured_runs keeps its old value.
        If g_Empirical_hash.Count = 0 Or HasDataFlag = False Then
            Exit Sub
        End If
        'copy the empirical data to a new worksheet
        Dim empiricalworksheet As Excel.Worksheet = DirectCast(objWorkBook.Sheets.Add(), Excel.Worksheet)
        ' The Measured sheet is stored in g_Empirical_hash under empworksheet, next to the
        ' variable entries.
        g_Empirical_hash("empworksheet") = empiricalworksheet
        WriteToSheet(empiricalworksheet, final_array)
        empiricalworksheet.Columns.AutoFit()
        empiricalworksheet.Name = "Measured"
        empiricalworksheet = Nothing

        final_array = Nothing
        ' Converts the last run label read, from the last column of the last block, to an integer:
        ' a final run 12 gives 12.
        g_num_measured_runs = CInt(_col_edge_label)

    End Sub

    Public Sub getMoreEmpiricalData()


        Dim filenames(10) As String
        filenames(0) = "O:\AlveNo\Garnono Valrotro\JOB 10- MORE TEST FILE 2008.12.9\UFGA7801.SBT"
        filenames(1) = "O:\AlveNo\Garnono Valrotro\JOB 10- MORE TEST FILE 2008.12.9\UFGA7901.SBT"

        Dim line_array(,) As String
        Dim mx_cols As Integer
        Dim char_ln As String
        Dim mystreamR As New StreamReader(filenames(0))
        ' Create an instance of StreamWriter to write text to a file.
        Dim mystreamw As New StreamWriter("C:\Documents and Settings\simardm\Desktop\txt\thismightwork.txt")

        char_ln = mystreamR.ReadLine
        Dim word As String
        Dim cdeList As New LinkedList(Of String)
        Dim splt_lines_list(cdeList.Count - 1) As LinkedList(Of String)
        mx_cols = 0
        Dim i, j As Integer


        Do Until char_ln Is Nothing
            Console.WriteLine(char_ln)
            mystreamw.WriteLine(char_ln)

            char_ln = mystreamR.ReadLine


            If char_ln <> "" Then
                If char_ln(0) = "@" Then
                    Console.WriteLine(char_ln)
                    Exit Do
                End If
            End If
        Loop


        MessageBox.Show(char_ln)

        word = ""
        For i = 1 To char_ln.Length - 1
            If char_ln(i) <> " " Then
                word = word & char_ln(i)
            End If

            If char_ln(i) = " " And word <> "" Then

                cdeList.AddLast(word)
                word = ""

            End If

            If word = " " Then
                word = ""
            End If

            If i = char_ln.Length - 1 Then
                cdeList.AddLast(word)
                word = ""

            End If

        Next
        ReDim splt_lines_list(0 To cdeList.Count - 1)

        For j = 0 To cdeList.Count - 1
            splt_lines_list(j) = New LinkedList(Of String)
        Next
        char_ln = mystreamR.ReadLine
        Do Until char_ln = Nothing
            j = 0

            For i = 0 To char_ln.Length - 1

                If char_ln(i) <> " " Then
                    word = word & char_ln(i)
                End If

                If char_ln(i) = " " And word <> "" Then

                    splt_lines_list(j).AddLast(word)
                    word = ""
                    j = j + 1
                End If

                If word = " " Then
                    word = ""

                End If

                If i = char_ln.Length - 1 Then
                    splt_lines_list(j).AddLast(word)
                    word = ""
                    mx_cols = j
                End If

            Next

            char_ln = mystreamR.ReadLine
        Loop
        mystreamR.Close()
        mystreamR = New StreamReader(filenames(1))

        Do Until mystreamR.EndOfStream
            Console.WriteLine(char_ln)

            char_ln = mystreamR.ReadLine

            If char_ln <> "" Then
                If char_ln(0) = "@" Then
                    Console.WriteLine(char_ln)
                    Exit Do
                End If
            End If

        Loop

        MessageBox.Show(char_ln)

        Dim cdeList2 As New LinkedList(Of String)
        Dim int_list As New LinkedList(Of Integer)
        Dim index As Integer = -1
        Dim i_find() As Integer

        For i = 1 To char_ln.Length - 1
            If char_ln(i) <> " " Then
                word = word & char_ln(i)
            End If

            If char_ln(i) = " " And word <> "" And cdeList.Contains(word) = False Then
                cdeList2.AddLast(word)
                word = ""
                index += 1
                int_list.AddLast(index)
            End If

            If word = " " Then
                word = ""
            End If

            If cdeList.Contains(word) And (char_ln(i) = " ") = True Then
                word = ""
                index += 1
            End If

            If i = char_ln.Length - 1 And Not cdeList.Contains(word) Then
                cdeList2.AddLast(word)
                index += 1
                int_list.AddLast(index)
                word = ""

            End If

        Next

        ReDim i_find(0 To cdeList2.Count - 1)
        int_list.CopyTo(i_find, 0)

        Dim all_lines_list2(0 To cdeList2.Count - 1) As LinkedList(Of String)

        For j = 0 To cdeList2.Count - 1
            all_lines_list2(j) = New LinkedList(Of String)

        Next

        ReDim line_array(cdeList.Count + cdeList2.Count - 1, all_lines_list2(0).Count + splt_lines_list(0).Count)
        mystreamw.Close()
        char_ln = mystreamR.ReadLine

        Do Until char_ln = Nothing
            j = 0

            For i = 0 To char_ln.Length - 1

                If char_ln(i) <> " " Then
                    word = word & char_ln(i)
                End If

                If char_ln(i) = " " And word <> "" Then
                    splt_lines_list(j).AddLast(word)
                    word = ""
                    j = j + 1


                End If

                If word = " " Then
                    word = ""

                End If

                If i = char_ln.Length - 1 Then
                    splt_lines_list(j).AddLast(word)
                    word = ""
                End If


            Next

            char_ln = mystreamR.ReadLine
        Loop

        mystreamw.Close()
        mystreamR.Close()


    End Sub

    ''' <summary>
    ''' Returns the run line's title: the characters from index 18 on, cut to at most 26 and
    ''' trimmed. Replace also removes any earlier copy of the cut-off text. When 26 or fewer
    ''' characters follow index 18, Replace or Substring throws, the error is ignored, and the whole
    ''' rest is kept; a line shorter than 18 characters throws to the caller.
    ''' </summary>
    Public Function formatTRTN(ByVal line As String) As String
        line = line.Substring(18)

        Try
            line = line.Replace(line.Substring(26), "")
        Catch ex As Exception
        End Try

        line = line.Trim

        Return line



    End Function

    Public Sub Get_SimulatedData(ByRef objWorkBook As Excel.Workbook, _
                                 ByVal file_name As String)


        Dim queryString, index_string, file_contents As String
        Dim AllMatches As MatchCollection
        Dim col_ctr, row_ctr As Integer
        Dim header_rows As List(Of Integer)
        Dim block_end_rows As List(Of Integer)
        Dim last_data_row, first_data_row, bottom_line, value_counter As Integer
        Dim field_ctr_max As List(Of Integer)
        Dim midList_hash As Hashtable
        Dim label, runckey As String
        Dim intercepting_array(,) As String
        Dim DataLabels As New ListBox
        Dim set_m_cnt, size_list, block_row_count As Integer
        Dim SimWorksheet As Excel.Worksheet
        Dim run_number As String
        Dim hash_line As New Hashtable
        Dim index_flag As Boolean
        Dim eval_row, eval_col As Integer
        Dim exp_captures As CaptureCollection
        ' Group 6 marks a run line, group 7 a line with the experiment name, and group 8 a block's
        ' column header line; as in Get_EmpiricalData, each line is one match whose group 2
        ' captures are its tokens.
        queryString = "((?<6>\*RU)|(?<7>EXPERIMEN)|(?<8>\@YEA))?"
        index_string = "(?<1>(?<2>" & queryString & "[^ \r\n]+)[ ]*)+|^\s*$"
        Dim _compRegX As Regex
        _compRegX = New Regex(index_string, RegexOptions.Multiline)

        file_contents = Scoop(file_name)
        AllMatches = _compRegX.Matches(file_contents)

        file_contents = Nothing
        ' g_run_to_label is rebuilt here, but g_inv_run_to_label is not cleared.
        g_run_to_label = New Hashtable

        Dim expfile_str As String = ""

        Dim strHeader As String
        col_ctr = 0
        value_counter = 0
        set_m_cnt = 0
        row_ctr = 0
        last_data_row = 0
        header_rows = New List(Of Integer)
        field_ctr_max = New List(Of Integer)
        index_flag = False
        block_end_rows = New List(Of Integer)
        Dim counter_2 As Integer
        Dim label_list As New List(Of String)
        For Each m As Match In AllMatches

            row_ctr += 1
            Dim temp_comp As System.Text.RegularExpressions.CaptureCollection = m.Groups(2).Captures
            col_ctr = Math.Max(col_ctr, temp_comp.Count)

            If m.Groups(6).Captures.Count <> 0 Then
                ' The first run of digits in the line is the run number; for *RUN 3 it is 3.
                label = Regex.Match(m.Value, "\d+", RegexOptions.Compiled).Value
                label_list.Add(label)
                DataLabels.Items.Add(m.Value)
                Try
                    strHeader = formatTRTN(m.Value)
                    ' Comparing with Nothing also rejects an empty title, so such a run gets no
                    ' label here.
                    If strHeader <> Nothing Then
                        ' A title already in use is stored as RUN_n followed by the title, which
                        ' keeps the inverse table one-to-one; for a second run titled Dry, RUN_4
                        ' maps to RUN_4 Dry.
                        If g_inv_run_to_label.ContainsKey(strHeader) = False Then
                            g_run_to_label("RUN_" & label) = strHeader
                            g_inv_run_to_label(strHeader) = "RUN_" & label
                        Else
                            g_run_to_label("RUN_" & label) = "RUN_" & label & " " & strHeader
                            g_inv_run_to_label("RUN_" & label & " " & strHeader) = "RUN_" & label

                        End If
                    End If
                Catch ex As Exception
                    ' A run line too short for formatTRTN gets its own key as its label, but only
                    ' in EVALUATE mode.
                    If frm5Splash.EVALUATE = True Then
                        g_run_to_label("RUN_" & label) = "RUN_" & label
                        g_inv_run_to_label("RUN_" & label) = "RUN_" & label
                    End If
                End Try

            End If
            If m.Groups(7).Captures.Count <> 0 Then
                Try
                    ' Captures the name and the following code of up to two characters: EXPERIMENT
                    ' : ABCD8001 SB title gives ABCD8001.SBT. A line without both captures is
                    ' ignored, and with several such lines the last one wins.
                    exp_captures = Regex.Match(m.Value, "EXPERIMENT[ :]+(?<9>[a-zA-Z0-9_]+)[ ]+(?<9>[a-zA-Z0-9]{0,2})[ ]+", RegexOptions.Compiled).Groups.Item(9).Captures
                    expfile_str = exp_captures(0).Value & "." & exp_captures(1).Value & "T"
                Catch ex As Exception
                End Try

            End If

            ' In BARPLOT mode letters may appear in data rows, so only the symbols end a block;
            ' otherwise, any letter ends it too.
            If frm5Splash.BARPLOT = False Then
                If index_flag = True And (Regex.IsMatch(m.Value, "[a-zA-Z%$#+]", RegexOptions.Compiled) Or row_ctr = AllMatches.Count) Then
                    block_end_rows.Add(bottom_line)
                    index_flag = False
                End If
            Else
                If index_flag = True And (Regex.IsMatch(m.Value, "[%*$#+]", RegexOptions.Compiled) Or row_ctr = AllMatches.Count) Then
                    block_end_rows.Add(bottom_line)
                    index_flag = False
                End If

            End If


            If m.Groups(8).Captures.Count <> 0 Then

                header_rows.Add(row_ctr)
                field_ctr_max.Add(temp_comp.Count)
                index_flag = True

            End If
            If m.Groups(1).Captures.Count <> 0 Then
                bottom_line = row_ctr
            End If


            Dim _temp_hash As New Hashtable

            counter_2 = 0
            For Each g As Capture In temp_comp
                counter_2 += 1
                _temp_hash(counter_2) = g.Value

            Next g
            hash_line(row_ctr) = _temp_hash
        Next m
        Dim final_array(row_ctr - 1, col_ctr - 1) As String

        Dim evaluation_array(row_ctr - 1, col_ctr * header_rows.Count - 1) As String

        For row As Integer = 1 To row_ctr
            For col As Integer = 1 To col_ctr
                final_array(row - 1, col - 1) = DirectCast(CType(hash_line(row), Hashtable).Item(col), String)

                If final_array(row - 1, col - 1) = "" Then
                    final_array(row - 1, col - 1) = " "
                End If
                ' A cell that contains a colon and starts with a digit gets a leading colon, so
                ' 12:30 is written as :12:30.
                If final_array(row - 1, col - 1).Contains(":") And IsNumeric(final_array(row - 1, col - 1).Substring(0, 1)) Then
                    final_array(row - 1, col - 1) = ":" & final_array(row - 1, col - 1)


                End If
            Next
        Next

        ' g_Simulation_hash is rebuilt from scratch on every load.
        g_Simulation_hash = New Hashtable

        midList_hash = New Hashtable
        g_Simulation_hash("frm4Summary_listbox") = DataLabels
        DataLabels = Nothing
        g_Simulation_hash("expfile_name") = expfile_str


        ' Only the first block's header creates top-level entries, so a column label found only in
        ' later blocks has no entry, and its store below fails and is swallowed. header_rows(0)
        ' requires at least one header line.
        Dim header_row As Integer = header_rows(0)

        For i_column As Integer = 1 To field_ctr_max(0)

            midList_hash = New Hashtable
            label = MakeLabel(final_array(header_row - 1, i_column - 1))

            g_Simulation_hash(label) = midList_hash
            g_headerList.AddLast(label)

        Next
        Dim evaluation_list As New List(Of String)
        size_list = header_rows.Count
        intercepting_array = New String(10, col_ctr - 1) {}
        ' Blocks are paired with run lines by position, so the file needs one run line per block,
        ' in the same order.
        For m As Integer = 0 To size_list - 1
            first_data_row = header_rows(m) + 1
            ' block_end_rows(m) is the last non-blank row before the line that ended block m.
            last_data_row = block_end_rows(m)
            header_row = header_rows(m)
            run_number = label_list(m)
            For n_col As Integer = 1 To field_ctr_max(m)
                midList_hash = New Hashtable
                label = MakeLabel(final_array(header_row - 1, n_col - 1))
                runckey = MakeLabel(run_number)
                ' For column 5 of a block whose data fill rows 8 to 30, this gives E8:E30.
                midList_hash("coords") = ToAlpha(n_col) & first_data_row & ":" & ToAlpha(n_col) & last_data_row

                For row As Integer = first_data_row To last_data_row

                    ' The list gets every row of the block, including single-space padding and
                    ' colon-prefixed text.
                    evaluation_list.Add(final_array(row - 1, n_col - 1))
                    ' In EVALUATE mode, columns 5 onward of every block are stacked side by side
                    ' in evaluation_array, one array column per source column, across all blocks.
                    If frm5Splash.EVALUATE = True Then
                        If n_col >= 5 Then
                            evaluation_array(eval_row, eval_col) = final_array(row - 1, n_col - 1)
                            eval_row = eval_row + 1

                        End If
                    End If

                Next
                eval_row = 0
                If n_col >= 5 Then
                    ' Ends up holding the row count of the last block that has a fifth column; it
                    ' is passed to evalStats and stored in num_Rows.
                    block_row_count = last_data_row + 1 - first_data_row
                    eval_col = eval_col + 1

                End If
                midList_hash("value_list") = evaluation_list

                Try
                    ' Stores the value list under the run key, RUN_n for an all-digit run number.
                    DirectCast(g_Simulation_hash(label), Hashtable).Item(runckey) = midList_hash
                Catch v As Exception
                End Try

                evaluation_list = New List(Of String)

            Next

        Next
        ' For a single-run file whose name contains this fixed text, column 3 of the data rows is
        ' renumbered 0, 1, 2 and onward on the sheet only, since the value lists were taken above.
        ' With the header on row 4 and the block ending on row 10, array rows 4 to 9, Excel rows 5
        ' to 10, get 0 to 5.
        If label_list.Count = 1 And file_name.ToUpper.Contains("SOILNI") Then
            Dim zero As Integer = 0
            Dim k As Integer = 12
            For k = header_rows(0) To block_end_rows(0) - 1
                final_array(k, 2) = CStr(zero)
                zero = zero + 1

            Next

        End If


        num_Rows = block_row_count

        If frm5Splash.EVALUATE = True Then


            ' evalStats receives the stacked columns, the rows per block and the number of columns
            ' filled.
            evalStats(evaluation_array, block_row_count, eval_col)

        End If


        ' The sheet is added after the lists are built, and is stored under simworksheet.
        SimWorksheet = objWorkBook.Sheets.Add
        g_Simulation_hash("simworksheet") = SimWorksheet


        If frm5Splash.EVALUATE = True Then
            SimWorksheet.Name = "Evaluate"
        Else
            SimWorksheet.Name = "Simulated"
        End If

        WriteToSheet(SimWorksheet, final_array)
        Dim exp_data_temp As String
        If frm5Splash.SUMMARY = False Then


            SimWorksheet.Columns.AutoFit()
        Else
            ' SUMMARY mode clears sheet row 7 and labels the single run with the experiment name
            ' minus its last character and its dots. ABCD8001.SBT reverses to TBS.1008DCBA, loses
            ' the T and the dot, and reverses back to ABCD8001SB; an empty experiment name makes
            ' Substring fail.
            SimWorksheet.Rows.Item("7") = ""
            exp_data_temp = Reverse(g_Simulation_hash("expfile_name").ToString)
            exp_data_temp = exp_data_temp.Substring(1)
            exp_data_temp = exp_data_temp.Replace(".", "")
            exp_data_temp = Reverse(exp_data_temp)
            g_run_to_label("RUN_1") = exp_data_temp
            g_inv_run_to_label(exp_data_temp) = "RUN_1"
        End If
        final_array = Nothing
        SimWorksheet = Nothing



    End Sub

    ''' <summary>
    ''' Reverses the characters; Get_SimulatedData calls it on both sides of dropping a string's
    ''' last character.
    ''' </summary>
    Public Function Reverse(ByVal value As String) As String
        ' Convert string to char array.
        Dim char_array() As Char = value.ToCharArray
        ' Reverse the array.
        Array.Reverse(char_array)
        ' Return the reversed string.
        Return New String(char_array)
    End Function


    ''' <summary>
    ''' Measures a zoom factor for the workbook window: it adds a temporary chart sheet, fits that
    ''' sheet's zoom to the window, scales the result by the window's size ratios, then deletes the
    ''' chart. It needs g_objWorkBook, so BuildGlobals calls it right after adding the workbook.
    ''' </summary>
    Public Sub GetExcelZoomLevel()
        Dim temp_chart As Excel.Chart

        g_objExcel.Visible = False
        Application.DoEvents()

        'setting the form to top level window
        frm5Splash.TopMost = True

        g_objExcel.DisplayAlerts = False
        g_objExcel.WindowState = Excel.XlWindowState.xlMaximized

        'opening up the Windows in XL takes time.
        Dim objWindow As Excel.Window
        ' The active window is put in normal state and sized to Excel's usable area before the
        ' chart is added.
        Dim objWindow2 As Excel.Window = g_objExcel.ActiveWindow
        objWindow2.WindowState = Excel.XlWindowState.xlNormal
        objWindow2.Top = 1.0
        objWindow2.Left = 1.0
        objWindow2.Height = g_objExcel.UsableHeight
        objWindow2.Width = g_objExcel.UsableWidth
        objWindow2 = Nothing

        temp_chart = g_objWorkBook.Charts.Add

        For Each objWindow In g_objWorkBook.Windows

            objWindow.WindowState = Excel.XlWindowState.xlMaximized

        Next


        DirectCast(temp_chart, Excel._Chart).Select()


        g_objExcel.WindowState = Excel.XlWindowState.xlMaximized


        'calculating the zoom level of the excel sheet needs measuring
        g_objExcel.Windows.Item(1).Zoom = True
        ' The zoom is scaled by the smaller of the squared height and width ratios: with zoom 100,
        ' height ratio 0.9 and width ratio 0.95, this gives 100 times 0.81, or 81.
        g_zoom_level = CDbl(g_objExcel.Windows.Item(1).Zoom) * (Math.Min((g_objExcel.ActiveWindow.UsableHeight / g_objExcel.ActiveWindow.Height) * _
                                                                   (g_objExcel.ActiveWindow.UsableHeight / g_objExcel.ActiveWindow.Height), _
                                                                   (g_objExcel.ActiveWindow.UsableWidth / g_objExcel.ActiveWindow.Width) * _
                                                                   (g_objExcel.ActiveWindow.UsableWidth / g_objExcel.ActiveWindow.Width)))


        ' DisplayAlerts was turned off above, so deleting the chart does not ask for confirmation.
        temp_chart.Delete()



    End Sub


    ''' <summary>
    ''' Fills the selection form's lists: variable names from g_headerList, translated for display,
    ''' and run labels for the runs stored in g_Simulation_hash. It then picks a default x variable
    ''' by mode, and g_transCDE_hash records the header label behind each shown text.
    ''' </summary>
    Public Sub Load_frm8Select_Checklists()

        g_transCDE_hash = New Hashtable


        With g_headerList.GetEnumerator

            If frm5Splash.EVALUATE = False Then

                While .MoveNext
                    Try
                        ' Header labels are descriptions from MakeLabel, and g_CDE_hash maps a
                        ' description to its third-field text, which is what gets shown. A label
                        ' not in the table makes ToString on Nothing throw, and the label itself
                        ' is shown instead.
                        frm8Select.cboXbox1.Items.Add(g_CDE_hash(.Current.ToString).ToString)
                        frm8Select.chkVALUEbox.Items.Add(g_CDE_hash(.Current.ToString).ToString)
                        g_transCDE_hash(g_CDE_hash(.Current.ToString).ToString) = .Current.ToString
                    Catch ex As Exception
                        frm8Select.cboXbox1.Items.Add(.Current.ToString)
                        frm8Select.chkVALUEbox.Items.Add(.Current.ToString)
                        g_transCDE_hash(.Current.ToString) = .Current.ToString
                    End Try

                End While
            Else
                While .MoveNext

                    ' In EVALUATE mode, labels containing simulated or ending in S go to the first
                    ' list, those containing measured or ending in M go to the second, and the
                    ' rest are not listed.
                    If .Current.ToString.Contains("simulated") = True Or .Current.ToString.Substring(.Current.ToString.Length - 1).ToUpper = "S" Then
                        Try
                            frm8Select.chkVALUEbox.Items.Add(g_CDE_hash(.Current.ToString).ToString)
                            g_transCDE_hash(g_CDE_hash(.Current.ToString).ToString) = .Current.ToString
                        Catch ex As Exception
                            frm8Select.chkVALUEbox.Items.Add(.Current.ToString)
                            g_transCDE_hash(.Current.ToString) = .Current.ToString
                        End Try

                    ElseIf .Current.ToString.Contains("measured") = True Or .Current.ToString.Substring(.Current.ToString.Length - 1).ToUpper = "M" Then
                        Try
                            frm8Select.chkVALUEbox2.Items.Add(g_CDE_hash(.Current.ToString).ToString)
                            g_transCDE_hash(g_CDE_hash(.Current.ToString).ToString) = .Current.ToString
                        Catch ex As Exception
                            frm8Select.chkVALUEbox2.Items.Add(.Current.ToString)
                            g_transCDE_hash(.Current.ToString) = .Current.ToString
                        End Try
                    End If
                End While

            End If

        End With

        Dim last_key As String = ""
        ' Hashtable order is not defined, so last_key is whichever key the enumeration ends on.
        For Each k As String In g_Simulation_hash.Keys
            last_key = k

        Next
        Dim string_sorter As New classStringSorting
        Dim mysortedlist As New SortedList(string_sorter)
        Dim h As String = ""
        Try


            ' If that entry is not a Hashtable, such as the string stored under expfile_name, the
            ' cast throws before anything is added, and the run keys of the DAY OF YEAR entry are
            ' used instead.
            For Each p As String In DirectCast(g_Simulation_hash(last_key), Hashtable).Keys
                h = p
                mysortedlist.Add(h, h)

            Next
        Catch ex As Exception
            last_key = "DAY OF YEAR"
            For Each e As String In DirectCast(g_Simulation_hash(last_key), Hashtable).Keys
                h = e
                mysortedlist.Add(h, h)
            Next
        End Try

        For Each v As String In mysortedlist.Keys
            h = v
            ' Run keys are shown by their display labels, each only once; a run key with no label
            ' makes ToString on Nothing throw.
            If frm8Select.chkRUNbox.Items.Contains(g_run_to_label(h).ToString) = False Then
                frm8Select.chkRUNbox.Items.Add(g_run_to_label(h).ToString)

            End If
        Next


        'ASSIGNMENTS OF FREQUENTLY USED FEATURES
        If frm5Splash.BARPLOT = False And frm5Splash.SUMMARY = False And frm5Splash.EVALUATE = False Then
            ' DAS is looked up as a code, and its description is looked up again to reach the
            ' third-field text, matching how the x list items were written above; DAS must be in
            ' the code table.
            frm8Select.cboXbox1.SelectedItem = g_CDE_hash(g_CDE_hash("DAS").ToString).ToString
        ElseIf frm5Splash.BARPLOT = True Then
            frm8Select.cboXbox1.SelectedItem = "PROV"

        End If

        ' TREAT is mapped to itself so it translates back unchanged.
        If frm5Splash.SUMMARY = True Or frm5Splash.EVALUATE Then
            frm8Select.cboXbox1.SelectedItem = "TREAT"
            g_transCDE_hash("TREAT") = "TREAT"
        End If
    End Sub

    Public Function MakeLabel(ByVal name As Object) As String
        Dim temp As String = ""
        Dim label_append As String = " simulated"
        Dim label As String
        label = name

        If label.Substring(label.Length - 1) = "M" Then
            label_append = " measured"
        End If

        If label = "@YEAR" Then
            label = "YEAR"
        End If

        If g_CDE_hash.ContainsKey(label) = True Then
            temp = Trim(g_CDE_hash(label).ToString)
        ElseIf g_CDE_hash.ContainsKey(label.Substring(0, label.Length - 1)) = True Then
            temp = Trim(g_CDE_hash(label.Substring(0, label.Length - 1)).ToString) & label_append
        Else
            temp = Trim(label)
        End If

        If Regex.IsMatch(label, "^[0-9]+$", RegexOptions.Compiled) Then
            temp = "RUN_" & label.ToString
        End If

        Return temp
    End Function

    ''' <summary>
    ''' Makes Excel visible, releases the runtime wrappers of every worksheet and workbook, clears
    ''' the caller's variable (passed ByRef), and forces a garbage collection. Excel is not told to
    ''' quit, so it stays open for the user.
    ''' </summary>
    Public Sub ReleaseExcel(ByRef App As Excel.ApplicationClass)



        Dim ws_refcount As Integer
        Dim wb_refcount As Integer

        Dim awb As Excel.Workbook
        Dim aws As Excel.Worksheet
        If Not App Is Nothing Then
            App.Visible = True

            ' And evaluates both sides, so Workbooks is read even when App is not a COM object.
            If Not App.Workbooks Is Nothing And System.Runtime.InteropServices.Marshal.IsComObject(App) Then
                For Each awb In App.Workbooks
                    For Each aws In awb.Worksheets
                        ws_refcount = System.Runtime.InteropServices.Marshal.ReleaseComObject(aws)
                        aws = Nothing
                    Next
                    wb_refcount = System.Runtime.InteropServices.Marshal.ReleaseComObject(awb)
                    awb = Nothing
                Next
            End If

            App = Nothing
        End If

        GC.Collect()

    End Sub

    ''' <summary>
    ''' Returns the whole file as one string; when the file does not exist, it shows a message box
    ''' and returns an empty string.
    ''' </summary>
    Public Function Scoop(ByVal file_name As String) As String

        Dim fileContents As String = ""
        If File.Exists(file_name) Then
            Dim reader As New StreamReader(file_name)

            fileContents = reader.ReadToEnd
            reader.Close()
            reader.Dispose()
        Else
            MsgBox("Scoop: Filename: " & file_name & " not found")
        End If
        Return fileContents


    End Function

    ''' <summary>
    ''' Adds every directory directly under strStartingDirName whose name matches the mask, and when
    ''' boolSearchDeep is True repeats this in every subdirectory, matched ones included. Errors are
    ''' swallowed at each level, so unreadable folders are skipped without notice, and results
    ''' appear in depth-first order.
    ''' </summary>
    Friend Sub SearchFor_DIR_Fill_ListBox(ByRef strListBoxName As ListBox, _
                                   ByVal strStartingDirName As String, _
                                   ByVal strFileNameMask As String, _
                                   ByVal boolSearchDeep As Boolean)


        Dim strFromThisDir() As String
        Dim iteratorDir As String
        Dim iteratorDir2 As String
        Dim i1 As Integer
        Dim i2 As Integer
        Dim strNextDirs() As String
        Try
            strFromThisDir = Directory.GetDirectories(strStartingDirName, strFileNameMask)

            For i1 = 0 To strFromThisDir.Length - 1
                iteratorDir = strFromThisDir(i1)
                strListBoxName.Items.Add(iteratorDir)

            Next
        Catch 'errors reading from system folders etc
        End Try

        Try
            If boolSearchDeep = True Then
                ' DoEvents keeps the form responsive during a long deep search, so the user can
                ' act while it runs.
                Application.DoEvents()
                strNextDirs = Directory.GetDirectories(strStartingDirName)
                For i2 = 0 To strNextDirs.Length - 1
                    iteratorDir2 = strNextDirs(i2)
                    SearchFor_DIR_Fill_ListBox(strListBoxName, iteratorDir2, strFileNameMask, True)
                Next
            End If
        Catch 'errors reading from system folders etc
        End Try

    End Sub


    ''' <summary>
    ''' Same walk as SearchFor_DIR_Fill_ListBox, but lists matching files instead of directories.
    ''' </summary>
    Friend Sub SearchFor_FILE_Fill_ListBox(ByRef strListBoxName As ListBox, _
                                    ByVal strStartingDirName As String, _
                                    ByVal strFileNameMask As String, _
                                    ByVal boolSearchDeep As Boolean)


        Dim strFromThisDir() As String
        Dim iteratorDir As String
        Dim iteratorDir2 As String
        Dim i1 As Integer
        Dim i2 As Integer
        Dim strNextDirs() As String

        Try
            strFromThisDir = Directory.GetFiles(strStartingDirName, strFileNameMask)

            For i1 = 0 To strFromThisDir.Length - 1
                iteratorDir = strFromThisDir(i1)
                strListBoxName.Items.Add(iteratorDir)

            Next
        Catch 'errors reading from system folders etc
        End Try

        Try
            If boolSearchDeep = True Then
                Application.DoEvents()
                strNextDirs = Directory.GetDirectories(strStartingDirName)
                For i2 = 0 To strNextDirs.Length - 1
                    iteratorDir2 = strNextDirs(i2)
                    SearchFor_FILE_Fill_ListBox(strListBoxName, iteratorDir2, strFileNameMask, True)
                Next
            End If
        Catch 'errors reading from system folders etc
        End Try

    End Sub


    ''' <summary>
    ''' Starts a hidden Excel instance with screen updating and alerts off and one sheet per new
    ''' workbook, which BuildGlobals relies on. It first sets the captured thread's culture to
    ''' en-US, which governs how CDbl parses numbers in this module.
    ''' </summary>
    Public Sub StartExcel(ByVal caption As String)
        'try to be sure about threading
        thisThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        g_objExcel = New Excel.ApplicationClass

        ' Val reads the leading number of the version text, so 11.0 gives 11; the window handle is
        ' read only for 10 and above.
        If Val(g_objExcel.Version) >= 10 Then
            g_hwndXL = g_objExcel.Hwnd
        Else
            g_hwndXL = 0
        End If

        g_objExcel.Visible = False

        g_objExcel.ScreenUpdating = False

        g_objExcel.DisplayAlerts = False
        g_objExcel.Caption = caption
        g_objExcel.SheetsInNewWorkbook = 1

    End Sub

    ''' <summary>
    ''' Turns numbers stored as text into numbers across the used range by pasting a 1 with the
    ''' Multiply operation, then puts back the value A1 held and cancels copy mode. SkipBlanks is
    ''' True, so empty cells stay empty; the step goes through the clipboard.
    ''' </summary>
    Public Sub TextToNumber(ByRef objWorkSheet As Excel.Worksheet)


        Dim holdvalue As Object

        holdvalue = objWorkSheet.Range("A1").Value

        objWorkSheet.Range("A1").Value = 1
        objWorkSheet.Range("A1").Copy()

        objWorkSheet.UsedRange.PasteSpecial(Excel.XlPasteType.xlPasteAll, Excel.XlPasteSpecialOperation.xlPasteSpecialOperationMultiply, True, False)

        objWorkSheet.Range("A1").Value = holdvalue

        objWorkSheet.Range("A1").Select()
        g_objExcel.CutCopyMode = 0

    End Sub

    ''' <summary>
    ''' Converts a 1-based column number to its letters for columns 1 to 702: 1 gives A, 27 gives
    ''' AA, 52 gives AZ and 702 gives ZZ. Index 0 of the table is empty, so single letters get no
    ''' prefix.
    ''' </summary>
    Public Function ToAlpha(ByVal col As Integer) As String

        Dim strAlpha As String = ""


        Dim templist() As String = New String(26) {"", "A", "B", "C", "D", "E", "F", "G", "H", "I", _
                                                      "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", _
                                                      "T", "U", "V", "W", "X", "Y", "Z"}

        strAlpha = templist((col - 1) \ 26) & templist(((col - 1) Mod 26) + 1)

        Return strAlpha

    End Function

    ''' <summary>
    ''' Returns True when any sheet in the workbook has exactly this name; it checks every sheet
    ''' without stopping early.
    ''' </summary>
    Public Function WorkSheetNameIn(ByRef objWorkBook As Excel.Workbook, _
                                    ByVal worksheetname As String) As Boolean

        Dim objWorkSheet As Excel.Worksheet

        WorkSheetNameIn = False

        For Each objWorkSheet In objWorkBook.Worksheets
            If objWorkSheet.Name = worksheetname Then WorkSheetNameIn = True
        Next

    End Function

    ''' <summary>
    ''' Writes each list item on its own line, replacing any existing file of that name.
    ''' </summary>
    Public Function WriteListToDisk(ByVal filename As String, _
                                    ByVal index_list As List(Of String)) As Boolean

        Dim writer As New StreamWriter(filename)
        For Each run As String In index_list
            writer.WriteLine(run)
        Next
        writer.Close()
        writer.Dispose()

    End Function
    ''' <summary>
    ''' Writes the whole array at A1 in one assignment and converts numeric text through
    ''' TextToNumber. It then empties each cell whose source text is a single dot or a single space,
    ''' the padding the builders use.
    ''' </summary>
    Public Sub WriteToSheet(ByRef objWorkSheet As Excel.Worksheet, _
                            ByRef transfer_array(,) As String)

        Dim wsArray As Excel.Range

        'wsArray is used to write a value to a cell that can be adjusted
        'purposes of writing an array.
        wsArray = objWorkSheet.Range("A1").Resize(transfer_array.GetUpperBound(0) + 1, transfer_array.GetUpperBound(1) + 1)
        wsArray.Value = transfer_array

        TextToNumber(objWorkSheet)

        With wsArray
            For i As Integer = 0 To transfer_array.GetUpperBound(0)
                For j As Integer = 0 To transfer_array.GetUpperBound(1)

                    If transfer_array(i, j) = "." Or transfer_array(i, j) = " " Then

                        ' Cells are cleared one at a time, one Excel call each, so a large, sparse
                        ' array costs more here than in the bulk write.
                        .Item(i + 1, j + 1) = Nothing

                    End If
                Next
            Next

        End With
        wsArray = Nothing

    End Sub


#End Region

End Module
End Namespace

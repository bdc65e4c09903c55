' Loads three text inputs into module-wide collections and writes each one to its own sheet in a
' new Excel workbook through COM interop. The inputs are a variable-definition (CDE) file, a
' simulated output file and an optional measured data file, and a comparison sheet pairs measured
' and simulated values by run and date. MakeLabel turns column codes into descriptions through
' g_CDE_hash, so Get_CDE_Otherdata must run before either data file is parsed. Get_CorrelateData
' clears g_CDE_hash when it finishes, so every lookup in it has to happen before that. StartExcel
' must create g_objExcel first, and WriteExcelGlobals then writes the CDE sheet from g_fileHash
' and the simulated sheet from simArray, releasing each source once it is written.
#Region "libraries"
Option Explicit On
Imports Microsoft.Office.Interop
Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Xml
Imports System.IO
#End Region 'libraries

Namespace EasyGrapher
Module modData
#Region "Directories"

#Region "Global Variables"
    ''' <summary>
    ''' Set by StartExcel. If the COM object cannot be created it stays Nothing and g_ExcelExist is
    ''' set to False instead.
    ''' </summary>
    Public g_objExcel As Excel.Application 'Excel application object
    Public g_objWorkBook As Excel.Workbook 'Object for the workbook to add the sheet
    ''' <summary>
    ''' Keyed by the MakeLabel form of each simulated column header. Each value is a Hashtable keyed
    ''' by run label ("RUN_n"), holding "coords" and "value_list" entries. The table also holds the
    ''' extra keys "expfile_name", "long_expfile_name" and "simworksheet".
    ''' </summary>
    Public g_Simulation_hash As Hashtable
    ''' <summary>
    ''' This table and the three below are filled by evalStats and keyed by the even column index of
    ''' each simulated and measured pair. A pair with no usable rows gets a single space as its
    ''' value.
    ''' </summary>
    Public rmse_Hash As Hashtable
    Public e_Hash As Hashtable
    Public ef_Hash As Hashtable
    Public d_hash As Hashtable
    ''' <summary>
    ''' Keyed by measured column label. Each SortedList is keyed by run label and holds a Hashtable
    ''' with "coords", "date_list" and "value_list" entries for that run.
    ''' </summary>
    Public g_Empirical_hash As Dictionary(Of String, SortedList)
    ''' <summary>
    ''' Maps each CDE code and each of its synonyms to the code's description text.
    ''' Get_CorrelateData sets it to Nothing at its end.
    ''' </summary>
    Public g_CDE_hash As Dictionary(Of String, String)
    ''' <summary>
    ''' Keyed by measured label, each entry being a table of per-run coordinate ranges and value
    ''' lists plus an "all" entry. It also holds the "order_list" and "compworksheet" keys.
    ''' </summary>
    Public g_Correlated_hash As Hashtable
    Public g_Statistics_hash As Dictionary(Of String, Dictionary(Of String, Double))
    Public g_zoom_level As Double
    Public g_Top As Integer
    Public g_Left As Integer
    Public g_hwndXL As Long
    ''' <summary>
    ''' Filled with column labels by Get_SimulatedData, read and then cleared by
    ''' Load_frm8Select_Checklists.
    ''' </summary>
    Public g_headerList As List(Of String)
    Public g_ExcelExist As Boolean = True
    ''' <summary>
    ''' Replaced for every run inside Get_CorrelateData with that run's measured date strings.
    ''' </summary>
    Public date_list As List(Of String)
    Public exp_data_filename As String
    ''' <summary>
    ''' Measured labels in the order they appear in the file. Get_CorrelateData narrows it to labels
    ''' that produced comparison data and appends "order_list" to it.
    ''' </summary>
    Public lst_measured_headers As List(Of String)
    ''' <summary>
    ''' Maps "RUN_n" to a display label. The inverse map below turns the checked display labels back
    ''' into run keys, so every display label must be unique.
    ''' </summary>
    Public g_run_to_label As Dictionary(Of String, String)
    Public g_inv_run_to_label As Dictionary(Of String, String)
#End Region 'Global Variables

#Region "HashTables"

    ''' <summary>
    ''' Padded text grid of the simulated file, built by Get_SimulatedData and released by
    ''' Write_Simulated_Excel once it has been written.
    ''' </summary>
    Public simArray(,) As String
    ''' <summary>
    ''' In evaluate mode, receives the simulated columns from the fifth one onward, each copied into
    ''' its own column; evalStats then reads it.
    ''' </summary>
    Private evalArray(,) As String

#End Region 'HashTables

    Public g_colorarray() As Integer = {16, 3, 4, 1, 5, 7, 8, 12, 11, 10, 9, 13, 14} 'Array which stores the various colors we will use in the graph

    Public g_Excel_appname As String = "EasyGrapher V4.7" 'Excel application/process name
    Public g_Books As Excel.Workbooks 'Get the Workbooks collection
    ''' <summary>
    ''' Count of line matches in the simulated file. expRows below is the same count for the
    ''' measured file and sets the row count of each block in Get_CorrelateData.
    ''' </summary>
    Public simRows As Integer = 0 'Initialize simulated variable to be empty
    Public expRows As Integer = 0
    Public dataRows As Integer = 0
    ''' <summary>
    ''' Row count and widest column count of the CDE parse. Write_CDE_Excel uses them to size its
    ''' grid, so it depends on the last Get_CDE_Otherdata call.
    ''' </summary>
    Private CDErow_index As Integer
    Private CDEmax_cols As Integer
    ''' <summary>
    ''' The simulated or evaluate sheet, also stored in g_Simulation_hash("simworksheet").
    ''' </summary>
    Public objworksheet2 As Excel.Worksheet 'Excel worksheet object - simulated

#Region "Strings"
    Public g_excelVersion As Integer
    ''' <summary>
    ''' Path of the CDE file that BuildDataGlobals passes to Get_CDE_Otherdata.
    ''' </summary>
    Public str_CDEDir As String = ""
    Public g_OFDpath As String = ""
#End Region 'String

    Public isData As Boolean = True
    ''' <summary>
    ''' StartExcel replaces this thread's culture with en-US; originalCulture keeps the culture that
    ''' was in effect when the module was initialized.
    ''' </summary>
    Public thisThread As Thread = Thread.CurrentThread
    Public originalCulture As CultureInfo = thisThread.CurrentCulture
    ''' <summary>
    ''' Column counter shared by Get_CDE_Otherdata and Write_CDE_Excel, which both reset it before
    ''' use.
    ''' </summary>
    Dim col As Integer = 0
#End Region 'Directories

    ''' <summary>
    ''' Set when a simulated column block has no rows. BuildDataGlobals then stops early, and
    ''' ReleaseExcel closes the workbooks without saving and quits Excel.
    ''' </summary>
    Public g_SimFail As Boolean = False

    ''' <summary>
    ''' Get_SimulatedData uses these as the row cursor and column cursor into evalArray and as the
    ''' block row count. The last two are passed on to evalStats.
    ''' </summary>
    Private a, b, n As Integer
    Dim g_fileHash As Hashtable 'This will store a hashtable of info from the file. The row is the key, then within each row is another hashtable with the subkey of column. So it's like a multidimensional hashtable
    ''' <summary>
    ''' Splits a line on runs of spaces. Get_SimulatedData uses it to tokenize each simulated line.
    ''' </summary>
    Public rSplit As Regex = New Regex("[ ]+", RegexOptions.Compiled)

#Region "numZeroes"
    ''' <summary>
    ''' Returns left padding so that a day-of-year string becomes three digits once it follows the
    ''' year. A length of 1 gives "00", a length of 2 gives "0", and longer or empty strings get
    ''' nothing. For example, year "2001" with day "5" builds "2001005".
    ''' </summary>
    Private Function numZeroes(ByVal los As List(Of String), ByVal int1 As Integer)
        Select Case los(int1).Length - 1

            Case 0
                Return "00"
            Case 1
                Return "0"
            Case 2
                Return ""
            Case Else
                Return ""
        End Select
    End Function
#End Region 'numZeroes

#Region "WriteExcelGlobals"
    ''' <summary>
    ''' Format the worksheet, adjust named element in the hash table, initialize column and row headers and run functions to fill arrays
    ''' </summary>
    ''' <param name="CDE_data_filname">Name of CDE file.</param>
    ''' <remarks>viewer's entry point</remarks>
    Public Sub WriteExcelGlobals(ByVal CDE_data_filname As String)
        Dim objworksheet1 As Excel.Worksheet

        Application.DoEvents()

        ' Depends on StartExcel having set SheetsInNewWorkbook to 1, so the new workbook's
        ' Sheets(1) is its only sheet and becomes the CDE sheet.
        g_Books = g_objExcel.Workbooks 'Get the Workbooks collection
        'Create a new file 
        g_objWorkBook = g_Books.Add 'Add the workbook
        ' g_objWorkBook must already be assigned here, because GetExcelZoomLevel adds and deletes
        ' a temporary chart in it.
        GetExcelZoomLevel()
        'Open the CDE file located in the CDE dir

        objworksheet1 = g_objWorkBook.Sheets(1)

        Application.DoEvents()

        ' Reads g_fileHash, CDErow_index and CDEmax_cols, so Get_CDE_Otherdata must have run
        ' earlier, through BuildDataGlobals.
        Write_CDE_Excel(objworksheet1)

        'name the worksheets and do many final worksheet formatting
        objworksheet1.Name = "CDE"
        ' Drops the interop reference to the CDE sheet now that the sheet is named and no longer
        ' used here.
        Marshal.FinalReleaseComObject(objworksheet1)
        objworksheet1 = Nothing
        ' Writes simArray, which Get_SimulatedData filled, and adds that sheet ahead of the CDE
        ' sheet.
        Write_Simulated_Excel(g_objWorkBook) 'Write the simulated array to the sheet

    End Sub 'WriteExcelGlobals
#End Region 'WriteExcelGlobals

#Region "BuildDataGlobals"
    ''' <summary>
    ''' Parses the CDE file before the simulated file, because Get_SimulatedData calls MakeLabel and
    ''' MakeLabel reads g_CDE_hash. It finishes by deriving the measured file path that
    ''' Build_HashGlobals reads.
    ''' </summary>
    Public Sub BuildDataGlobals(ByVal sim_data_filename As String)
        Application.DoEvents()

        Get_CDE_Otherdata(str_CDEDir)

        Get_SimulatedData(sim_data_filename) 'Get data from the simulated text file for the first selected data. We get only one file's data because simulated as a different filing convention then experimental

        ' In evaluate mode the simulated runs are looked up under the year column label; otherwise
        ' they are looked up under the day-of-year label. An empty run table means the file held
        ' no data blocks.
        isData = True 'Initialize as true, we know it has data because it is a measured data

        If frm5Splash.EVALUATE = False Then
            If g_Simulation_hash("Day of year").Count = 0 Then
                isData = False
                MessageBox.Show("There was no data for this experiment's simulation file.", "No data", MessageBoxButtons.OK) 'display an error message
                Exit Sub 'If nothing is simulated for the year then exit this whole method
            End If
        Else
            If g_Simulation_hash("Year (4 digits)").Count = 0 Then
                isData = False
                MessageBox.Show("There was no data for this experiment's simulation file.", "No data", MessageBoxButtons.OK) 'display an error message
                Exit Sub 'If nothing is simulated for the year then exit this whole method
            End If
        End If

        ' Set by Get_SimulatedData when a column block came out empty; the measured file name is
        ' then left unset.
        If g_SimFail Then
            Exit Sub
        End If

        ' Group 1 keeps everything up to and including the last backslash in front of a name
        ' shaped word.ext with a three-character extension. For example "C:\run\PlantGro.OUT"
        ' gives "C:\run\", and the measured file name taken from the experiment line is appended
        ' to it.
        Dim directory_Name = Regex.Match(sim_data_filename, "(?<1>.*)(?<2>(?<=\\)\w+\.\w\w\w$)").Groups(1).Value
        exp_data_filename = directory_Name & g_Simulation_hash("expfile_name").ToString
        g_Simulation_hash("long_expfile_name") = exp_data_filename
    End Sub

    ''' <summary>
    ''' Reads the measured file only when the derived path exists and the program is in neither
    ''' summary nor evaluate mode. It needs the workbook from WriteExcelGlobals, because
    ''' Get_EmpiricalData adds a Measured sheet.
    ''' </summary>
    Public Sub Build_HashGlobals()
        If File.Exists(exp_data_filename) Then
            If frm5Splash.SUMMARY = False Then
                If frm5Splash.EVALUATE = False Then
                    Get_EmpiricalData(g_objWorkBook, exp_data_filename) 'Get data from the measured file
                End If
            End If
        End If
    End Sub
#End Region 'BuildDataGlobals

#Region "Get_CDE_Others"
    ''' <summary>
    ''' Parses the CDE file in one regex pass. Every line becomes a row of g_fileHash for the CDE
    ''' sheet, and each code and synonym is mapped to its description in g_CDE_hash.
    ''' </summary>
    Public Sub Get_CDE_Otherdata(ByVal file_name As String)
        Dim str_array As String() 'Strings can be converted into arrays by putting () after a string
        Dim string_content As String

        'All in one regex

        Dim regex_allinone_string As String = _
         "(?<2>^(?<8>\@)?[^ *!@\r\n]{2,7})[ ]{0,6}(?<2>[^\n\r]{16})(?<2>[^\n\r]*)" & _
         "|^[ \f\t\v]*(?=[\r\n])" & _
         "|(?<6>^\*[^\n\r]*)" & _
         "|(?<7>^\![^\n\r]*)"

        ' In multiline mode the first alternative splits a definition line into three group-2
        ' captures. These are the code (2 to 7 characters, optionally with a leading '@'), the
        ' next 16 characters after up to six spaces, and the rest of the line. Blank lines and
        ' lines starting with '*' or '!' match the other alternatives and have no group-2
        ' captures.
        Dim rgx_allinone As Regex = New Regex(regex_allinone_string, RegexOptions.Compiled Or RegexOptions.Multiline Or RegexOptions.CultureInvariant)

        g_fileHash = New Hashtable
        string_content = Scoop(file_name) 'Calls our scoop function to read the file of the entire file and have it prepared for processing
        Dim mc As MatchCollection
        Dim substring_count As Integer

        CDEmax_cols = 0
        CDErow_index = 0
        'Scan the file for CDE and !TRNO and * signs
        mc = rgx_allinone.Matches(string_content)
        string_content = Nothing
        rgx_allinone = Nothing

        Dim m As Match
        Dim ch As CaptureCollection
        Dim col_htb As Hashtable

        Dim cap As Capture
        Dim str_var, str_unit_value As String
        Dim i As Integer

        g_CDE_hash = New Dictionary(Of String, String)

        For Each m In mc 'Loop through every single match
            CDErow_index += 1
            ch = m.Groups(2).Captures
            ' Tracks the widest row so Write_CDE_Excel can pad every row to the same width.
            CDEmax_cols = Math.Max(CDEmax_cols, ch.Count)

            col_htb = New Hashtable
            col = 1 'Resets column to 1

            If ch.Count Then
                For Each cap In ch
                    col_htb(col) = cap.Value
                    col += 1
                Next cap

                ' The third capture holds the rest of the line, which contains both the
                ' description and the synonyms.
                str_unit_value = ch(2).Value

                ' A row whose code contains '@' is the header. Its position of "SYNONYMS" sets
                ' substring_count, the column where later rows split description from synonyms.
                ' For example, if "SYNONYMS" starts at index 40, InStr returns 41 and the first 40
                ' characters become the description.
                If ch(0).Value.Contains("@") = False Then
                    ' When the remainder is too short to reach the synonym column, all of it is
                    ' the description, and "." marks that there are no synonyms.
                    If str_unit_value.Length >= substring_count + 1 Then
                        str_var = str_unit_value.Substring(0, substring_count).Trim()
                        str_unit_value = str_unit_value.Substring(substring_count)
                    Else
                        str_var = str_unit_value
                        str_unit_value = "."
                    End If

                    If str_unit_value <> "." Then
                        str_array = Regex.Split(str_unit_value.Trim(), "\s+")
                        For i = 0 To str_array.Length - 1
                            g_CDE_hash(str_array(i).Trim()) = str_var
                        Next
                    End If

                    g_CDE_hash(Trim(ch(0).Value)) = str_var

                ElseIf ch(0).Value.Contains("@") = True Then
                    substring_count = InStr(str_unit_value, "SYNONYMS") - 1
                End If
            Else
                ' Blank, '*' and '!' lines are kept whole in column 1 so they still appear on the
                ' CDE sheet.
                col_htb(col) = m.Value
            End If
            'Add this column hashtable to the global hashtable with the rowNum
            g_fileHash(CDErow_index) = col_htb
            col_htb = Nothing

        Next m
        GC.Collect()
    End Sub
#End Region

#Region "Write_CDE_Excel"
    ''' <summary>
    ''' Copies the CDE rows into a dense grid so the whole sheet can be written in one call.
    ''' Afterwards it frees g_fileHash, so each parse can be written only once.
    ''' </summary>
    Sub Write_CDE_Excel(ByRef objWorkSheet1 As Excel.Worksheet)
        Dim col_array2(,) As String
        Dim row As Integer 'Initialize the column variable to incrementally go through the columns
        ReDim col_array2(CDErow_index - 1, CDEmax_cols - 1)

        'add the contents of the g_fileHash into col_array2
        For row = 1 To CDErow_index
            For col = 1 To CDEmax_cols
                col_array2(row - 1, col - 1) = g_fileHash(row)(col)
                ' A row shorter than CDEmax_cols returns Nothing from its Hashtable, which
                ' compares equal to "". Such cells and empty ones get " ", which WriteToSheet
                ' later clears to an empty cell.
                If col_array2(row - 1, col - 1) = "" Then
                    col_array2(row - 1, col - 1) = " "
                End If
            Next col
        Next row
        g_fileHash = Nothing 'Remove the hashmap from memory

        WriteToSheet(objWorkSheet1, col_array2)
        objWorkSheet1.Columns.AutoFit()
        col_array2 = Nothing
    End Sub
#End Region

#Region "Get_EmpiricalData"

    ''' <summary>
    ''' Builds the comparison sheet. Each measured label gets a five-column block: run label,
    ''' measured value, simulated value, date and a blank spacer. Each checked run contributes the
    ''' rows whose simulated date matches a measured date. The per-run and "all" ranges and value
    ''' lists are stored in g_Correlated_hash.
    ''' </summary>
    Sub Get_CorrelateData(ByRef objWorkbook As Excel.Workbook, ByVal worksheetName As String)
        If g_Empirical_hash Is Nothing Then
            Exit Sub
        End If

        Dim data_array As New List(Of Array) 'this is a list for each data file
        Dim run_list As New List(Of String)
        ' Re-dimensioned for each label further down. Block columns are addressed with Mod 5, so
        ' only indexes 0 to 4 carry data.
        Dim coord_arr(expRows, 5) As String
        Dim row_indexend_list As New List(Of Integer)
        Dim row_indexbegin_list As New List(Of Integer)
        Dim ordered_array As String(,)

        Dim keygroup_list As List(Of String)
        Dim xlsName As String
        Dim label_col As Integer
        Dim col_index As Integer
        Dim row_index As Integer
        Dim begin_acc_row As Integer
        Dim first_row_index As Boolean
        Dim second_row_index As Boolean
        Dim key_empty As Boolean
        Dim label_list As List(Of String)
        Dim simKey_list, allkey_list As List(Of String)
        Dim simEmpKey_list As List(Of String)
        Dim key As String
        Dim max_acc_row As Integer
        Dim i As Integer
        Dim objworksheet3 As Excel.Worksheet 'Excel worksheet object
        Dim date_count As Integer
        Dim acc_col As Integer
        Dim acc_row As Integer

        Dim temp_key As String
        Dim simlist As List(Of Double)
        Dim explist As List(Of Double)
        Dim runNo As Integer
        Dim row_to_run As Hashtable
        Dim key_hash As Hashtable
        Dim run_to_coordinate As Hashtable
        Dim i_col_list As List(Of Double)
        Dim acceptedDateList As List(Of Double)
        Dim key_value As String
        Dim s As String
        Dim run_label_added As Boolean
        Dim srunnum_hash, day_hash, i_hash, s_hash, m_run_hash As Hashtable
        Dim m_hash As SortedList
        Dim i_year_list, i_day_list As List(Of String)
        Dim sim_date_row_index, exp_date_row_index As Integer
        Dim simlist_val, explist_val As String
        Dim objEnumerator As List(Of Array).Enumerator

        g_Correlated_hash = New Hashtable
        ' label_col moves forward by 5 for each label. Because of Mod 5, label_col, label_col+1
        ' and label_col+2 always land on block columns 1, 2 and 3, while the sheet column numbers
        ' (label_col+1, label_col+2) keep growing across blocks.
        label_col = 1
        acc_row = 0
        date_count = 0
        begin_acc_row = 3
        first_row_index = True
        second_row_index = True

        simEmpKey_list = New List(Of String)
        simKey_list = New List(Of String)

        ' Splits the simulated labels into those that also have measured data and those that are
        ' simulated only.
        For Each key In g_Simulation_hash.Keys
            If g_Empirical_hash.ContainsKey(key) Then
                simEmpKey_list.Add(key)
            Else
                simKey_list.Add(key)
            End If
        Next key

        keygroup_list = New List(Of String)

        ' Reorders the shared labels into measured-file order; a shared label absent from
        ' lst_measured_headers is dropped here.
        For Each key In lst_measured_headers
            If simEmpKey_list.Contains(key) Then
                keygroup_list.Add(key)
            End If
        Next key


        simEmpKey_list = keygroup_list

        ' Puts shared labels first, then simulated-only ones. Only labels found in
        ' g_Empirical_hash get a block, so the simulated-only entries just pass through the loop.
        allkey_list = New List(Of String)
        For Each key In simEmpKey_list
            allkey_list.Add(key)
        Next key

        For Each key In simKey_list
            allkey_list.Add(key)
        Next key

        simEmpKey_list = Nothing
        simKey_list = Nothing
        keygroup_list = Nothing

        ' Ends up as the row count of the tallest block. It sets the height of ordered_array and
        ' the extent of the fills and borders.
        acc_col = 0
        For Each temp_key In allkey_list
            Application.DoEvents()
            key_empty = True
            If g_Empirical_hash.ContainsKey(temp_key) Then
                ReDim coord_arr(expRows, 5)

                'intializing the array to contain the string " "
                For col_index = 0 To coord_arr.GetUpperBound(0)
                    For row_index = 0 To coord_arr.GetUpperBound(1)
                        coord_arr(col_index, row_index) = " "
                    Next row_index
                Next col_index

                'Obtaining the simulated and measured values, and filling the coordinate array for the labels simulated, measured, and date based on column label count. A column is a group of three columns (measured, simulated, and date) and includes an empty column as padding. " " is the padding value.
                explist = New List(Of Double)
                simlist = New List(Of Double)
                row_to_run = New Hashtable
                acc_row = 0
                first_row_index = True
                ' Row 0 carries the label in the measured column and row 1 the column captions.
                ' Run data therefore starts at 0-based row 2.
                coord_arr(acc_row, label_col Mod 5) = temp_key
                coord_arr(acc_row, (label_col + 1) Mod 5) = " "
                coord_arr(acc_row + 1, label_col Mod 5) = "measured"
                coord_arr(acc_row + 1, (label_col + 1) Mod 5) = "simulated"
                coord_arr(acc_row + 1, (label_col + 2) Mod 5) = "date"
                acc_row += 2 'accumulated rows plus two padding rows

                ' The checked items are display labels and are mapped back to "RUN_n" keys through
                ' g_inv_run_to_label. A run that lacks either measured or simulated data for this
                ' label is skipped.
                For Each s In frm8Select.chkRUNbox.CheckedItems
                    s = g_inv_run_to_label(s).ToString
                    'if the run has no measured or no simulated values then skipping that run
                    If Not (g_Empirical_hash(temp_key).ContainsKey(s) And g_Simulation_hash(temp_key).ContainsKey(s)) Then
                        Continue For
                    End If

                    run_label_added = False

                    'filling up the simulated and measured list
                    srunnum_hash = g_Simulation_hash("Year (4 digits)")
                    i_hash = srunnum_hash(s)
                    i_year_list = i_hash("value_list")
                    max_acc_row = 3

                    day_hash = g_Simulation_hash("Day of year")
                    s_hash = day_hash(s)
                    i_day_list = s_hash("value_list")

                    m_hash = g_Empirical_hash(temp_key)
                    m_run_hash = m_hash(s)
                    ' Measured dates are two-digit-year strings such as "01045", compared against
                    ' the last five characters of the simulated year-and-day string.
                    date_list = m_run_hash("date_list")
                    acceptedDateList = New List(Of Double)
                    i_col_list = New List(Of Double)
                    sim_date_row_index = 0
                    exp_date_row_index = 0
                    Dim date_arr3(1, 2) As Boolean
                    Dim flag As Boolean = False
                    date_arr3(0, 0) = True
                    date_arr3(0, 1) = True
                    Dim second_index As Boolean = True
                    run_to_coordinate = New Hashtable

                    Dim padded_num As String

                    ' Walks a simulated cursor and a measured cursor over two date-ordered lists,
                    ' advancing whichever side is earlier until the dates match. The loop stops
                    ' using measured dates once they are all consumed.
                    For sim_date_row_index = 0 To i_year_list.Count - 1
                        padded_num = numZeroes(i_day_list, sim_date_row_index)
                        If exp_date_row_index >= date_list.Count Then
                            Continue For
                        End If
                        ' flag is True only while no measured date has been consumed yet, so the
                        ' run label is written only on the first matched row.
                        If exp_date_row_index = 0 Then
                            flag = True
                        Else
                            flag = False
                        End If

                        ' Example: year "2001", day "45" and padding "0" build "2001045", whose
                        ' Substring(2) "01045" must equal the measured date for a match.
                        While date_list(exp_date_row_index) <> (i_year_list(sim_date_row_index) & padded_num & i_day_list(sim_date_row_index)).Substring(2)
                            ' When the two-digit years differ, the measured date gets a century
                            ' before being compared numerically with the full simulated date.
                            ' Dates above 50 get "19" and the rest get "20". For example, "99300"
                            ' becomes 1999300, which is less than 2000010, so the measured cursor
                            ' advances.
                            If i_year_list(sim_date_row_index).Substring(2) <> date_list(exp_date_row_index).Substring(0, 2) Then
                                If (Val(date_list(exp_date_row_index).Substring(0, 2)) > 50) Then 'will not work for 49z1 which is the retirement period
                                    ' A cursor advances only while it is more than two short of
                                    ' its list's end. Otherwise the loop exits, and the Contains
                                    ' check below decides whether the current pair matches.
                                    If Val("19" & date_list(exp_date_row_index)) < Val(i_year_list(sim_date_row_index) & padded_num & i_day_list(sim_date_row_index)) AndAlso exp_date_row_index < date_list.Count - 2 Then
                                        exp_date_row_index += 1
                                    ElseIf Val("19" & date_list(exp_date_row_index)) > Val(i_year_list(sim_date_row_index) & padded_num & i_day_list(sim_date_row_index)) AndAlso sim_date_row_index < i_day_list.Count - 2 Then
                                        sim_date_row_index += 1
                                        padded_num = numZeroes(i_day_list, sim_date_row_index)
                                    Else
                                        Exit While
                                    End If
                                Else
                                    If Val("20" & date_list(exp_date_row_index)) < Val(i_year_list(sim_date_row_index) & padded_num & i_day_list(sim_date_row_index)) AndAlso exp_date_row_index < date_list.Count - 2 Then
                                        exp_date_row_index += 1
                                    ElseIf Val("20" & date_list(exp_date_row_index)) > Val(i_year_list(sim_date_row_index) & padded_num & i_day_list(sim_date_row_index)) AndAlso sim_date_row_index < i_day_list.Count - 2 Then
                                        sim_date_row_index += 1
                                        padded_num = numZeroes(i_day_list, sim_date_row_index)
                                    Else
                                        Exit While
                                    End If
                                End If
                            Else
                                ' The condition below will not work for 49z1 which is the retirement period
                                If Val(date_list(exp_date_row_index)) < Val((i_year_list(sim_date_row_index) & padded_num & i_day_list(sim_date_row_index)).Substring(2)) And exp_date_row_index < date_list.Count - 2 Then
                                    exp_date_row_index += 1
                                ElseIf Val(date_list(exp_date_row_index)) > Val((i_year_list(sim_date_row_index) & padded_num & i_day_list(sim_date_row_index)).Substring(2)) And sim_date_row_index < i_day_list.Count - 2 Then
                                    sim_date_row_index += 1
                                    padded_num = numZeroes(i_day_list, sim_date_row_index)
                                Else
                                    Exit While
                                End If
                            End If
                        End While

                        ' Compares the full simulated date string with the measured date text. The
                        ' measured value_list index matches date_list, and the simulated index
                        ' matches the year and day lists.
                        If (i_year_list(sim_date_row_index) & padded_num & i_day_list(sim_date_row_index)).Contains(date_list(exp_date_row_index)) Then
                            simlist_val = g_Simulation_hash(temp_key)(s)("value_list")(sim_date_row_index)
                            explist_val = g_Empirical_hash(temp_key)(s)("value_list")(exp_date_row_index)

                            ' Values that are zero, not numeric or missing (-99) on either side are stored as missing.
                            If Val(simlist_val) = 0 OrElse Val(explist_val) = 0 OrElse simlist_val.Equals("-99") OrElse explist_val.Equals("-99") Then
                                simlist_val = "-99"
                                explist_val = "-99"
                            Else
                                explist_val = explist_val.Replace(vbTab, "")
                                simlist_val = simlist_val.Replace(vbTab, "")
                                ' Only pairs that are nonzero and not -99 on both sides, with tabs
                                ' removed, enter the value lists used for statistics and charts.
                                ' Missing pairs are still written to the sheet as -99.
                                i_col_list.Add(CDbl(simlist_val))
                                acceptedDateList.Add(CDbl(explist_val))
                                key_empty = False 'data is present
                                second_index = False
                            End If

                            ' row_indexend_list gets the 1-based sheet row that receives a top
                            ' border, and row_indexbegin_list gets the 1-based measured column
                            ' used for block formatting. The run id goes into block column 0.
                            If flag Then
                                row_indexend_list.Add(acc_row + 1)
                                row_indexbegin_list.Add(label_col + 1)
                                coord_arr(acc_row, (label_col - 1) Mod 5) = s
                                run_label_added = True
                            End If

                            coord_arr(acc_row, label_col Mod 5) = explist_val
                            coord_arr(acc_row, (label_col + 1) Mod 5) = simlist_val
                            coord_arr(acc_row, (label_col + 2) Mod 5) = date_list(exp_date_row_index)

                            'adjust row indexes
                            acc_row += 1
                            exp_date_row_index += 1
                            sim_date_row_index -= 1

                            ' After the increment, acc_row equals the 1-based sheet row just
                            ' written. begin_acc_row keeps the first valid row of the whole label
                            ' (never below 3), and max_acc_row keeps the first valid row of this
                            ' run.
                            If (simlist_val <> "-99" AndAlso explist_val <> "-99") Then
                                If (first_row_index) Then
                                    begin_acc_row = Math.Max(begin_acc_row, acc_row)
                                    first_row_index = False
                                End If
                                If (second_row_index) Then
                                    max_acc_row = Math.Max(max_acc_row, acc_row)
                                    second_row_index = False
                                End If
                            End If

                        End If
                    Next sim_date_row_index

                    'adding overall key and value pairs in the form of [RunNo][value] to the runToCoord hash table
                    run_to_coordinate("simulated_coords") = ToAlpha(label_col + 2) & max_acc_row.ToString & ":" & ToAlpha(label_col + 2) & acc_row.ToString
                    run_to_coordinate("measured_coords") = ToAlpha(label_col + 1) & max_acc_row.ToString & ":" & ToAlpha(label_col + 1) & acc_row.ToString
                    run_to_coordinate("simulated_list") = i_col_list
                    run_to_coordinate("measured_list") = acceptedDateList
                    simlist.AddRange(i_col_list)
                    explist.AddRange(acceptedDateList)
                    row_to_run(s) = run_to_coordinate
                    date_count += 1
                    second_row_index = True
                    run_to_coordinate = Nothing
                    i_hash = Nothing
                    s_hash = Nothing
                    m_run_hash = Nothing
                    ' A run that wrote its label but produced no valid pair gets its formatting
                    ' column removed again; its border row stays in row_indexend_list.
                    If second_index AndAlso run_label_added Then
                        runNo = row_indexbegin_list.Count
                        If runNo > 0 Then
                            row_indexbegin_list.RemoveAt(runNo - 1)
                        End If
                    End If
                    srunnum_hash = Nothing
                    day_hash = Nothing
                    acceptedDateList = Nothing
                    i_col_list = Nothing
                    GC.Collect()
                Next s

                ' The "all" entry spans the label's whole block, from its first valid row to its
                ' last written row, and holds every run's values combined.
                key_hash = New Hashtable
                key_hash("measured_coords") = ToAlpha(label_col + 1) & begin_acc_row.ToString & ":" & ToAlpha(label_col + 1) & acc_row.ToString
                key_hash("simulated_coords") = ToAlpha(label_col + 2) & begin_acc_row.ToString & ":" & ToAlpha(label_col + 2) & acc_row.ToString
                key_hash("measured_list") = explist
                key_hash("simulated_list") = simlist
                row_to_run("all") = key_hash

                run_list.Add(temp_key)
                g_Correlated_hash(temp_key) = row_to_run
                begin_acc_row = 3
                ' Moves on to the next five-column block.
                label_col += 5
                data_array.Add(coord_arr)
                row_to_run = Nothing
                explist = Nothing
                simlist = Nothing
                key_hash = Nothing
            End If

            ' A label with no valid pair in any run has its block undone: label_col, run_list,
            ' data_array and its g_Correlated_hash entry are all rolled back.
            If key_empty AndAlso g_Empirical_hash.ContainsKey(temp_key) Then
                label_col -= 5
                run_list.Remove(temp_key)
                data_array.RemoveAt(data_array.Count - 1)
                g_Correlated_hash.Remove(temp_key)
            End If
            acc_col = Math.Max(acc_col, acc_row)
        Next

        allkey_list = Nothing

        ' The labels that kept a block, in block order.
        g_Correlated_hash("order_list") = run_list

        label_list = New List(Of String)

        ' Narrows the header list to labels with comparison data in their original order. The
        ' appended "order_list" item matches the key added above.
        For Each key In lst_measured_headers
            If g_Correlated_hash.Contains(key) Then
                label_list.Add(key)
            End If
        Next key

        'Setting the label list
        lst_measured_headers = label_list

        lst_measured_headers.Add("order_list")
        label_list = Nothing

        ' With no blocks there is nothing to write, so no comparison sheet is added.
        If run_list.Count = 0 Then
            Return
        End If

        ' label_col is now one block past the last, so the columns run from 0 to label_col. For
        ' example, two blocks leave label_col at 11 and give columns 0 to 11.
        ReDim ordered_array(acc_col, label_col)
        objEnumerator = data_array.GetEnumerator()

        ' Every fifth column index moves the enumerator to the next block array, and col_index Mod
        ' 5 picks the column inside it. Columns 0 to 4 come from the first block and 5 to 9 from
        ' the second, and the loop exits at column 10 with two blocks.
        row_index = -1

        'Fill up the ordered array which is ordered based on labels
        For col_index = 0 To ordered_array.GetUpperBound(1)

            'Moving to the next label based on col_index
            If ((col_index Mod 5) = 0) Then
                objEnumerator.MoveNext()
                row_index = row_index + 1
                If (row_index = data_array.Count) Then
                    Exit For
                End If
            End If

            'Moving columns of a label
            For i = 0 To ordered_array.GetUpperBound(0)
                ' Cell text is replaced first by its CDE description when it is a code, then by
                ' the run's display label when it is a "RUN_n" key.
                key_value = objEnumerator.Current.GetValue(i, col_index Mod 5).ToString()
                If key_value <> Nothing Then
                    If g_CDE_hash.ContainsKey(key_value) Then
                        key_value = g_CDE_hash(key_value).ToString
                    End If

                    ' If any label is present in the map then replacing the string with the corresponding
                    ' user defined string in the map.
                    If g_run_to_label.ContainsKey(key_value) Then
                        key_value = g_run_to_label(key_value).ToString
                    End If

                End If
                ordered_array(i, col_index) = key_value
            Next
        Next

        coord_arr = Nothing

        ' The new sheet is also stored in g_Correlated_hash under "compworksheet".
        objworksheet3 = objWorkbook.Sheets.Add

        g_Correlated_hash("compworksheet") = objworksheet3

        WriteToSheet(objworksheet3, ordered_array)

        ' Provides Measured and simulated vars together for comparison.
        objworksheet3.Name = worksheetName

        objworksheet3.Columns.AutoFit()
        ordered_array = Nothing

        'CHART CODE STARTS HERE
        objworksheet3.Activate()
        ' Alerts are turned off so Excel does not prompt while the title cells below are merged.
        g_objExcel.DisplayAlerts = False

        g_objExcel.ActiveWindow.DisplayGridlines = False

        ' Each entry is a block's measured column. The title merge and fill cover the measured and
        ' simulated columns, and the next column, the date, gets a small font. A block that
        ' appears once per run is formatted again with the same values.
        For Each label_col In row_indexbegin_list

            xlsName = ToAlpha(label_col) & "1:" & ToAlpha(label_col + 1) & "1"

            objworksheet3.Range(xlsName).MergeCells = True

            xlsName = ToAlpha(label_col) & "1:" & ToAlpha(label_col + 1) & acc_col.ToString

            objworksheet3.Range(xlsName).Interior.ColorIndex = 40

            With objworksheet3.Range(xlsName).Borders
                .Item(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
                .Item(Excel.XlBordersIndex.xlInsideVertical).Weight = Excel.XlBorderWeight.xlThin
                .Item(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
                .Item(Excel.XlBordersIndex.xlInsideHorizontal).Weight = Excel.XlBorderWeight.xlThin
            End With

            xlsName = ToAlpha(label_col + 2) & "2:" & ToAlpha(label_col + 2) & acc_col.ToString
            objworksheet3.Range(xlsName).Font.Size = 6
            objworksheet3.Range(xlsName).Font.FontStyle = "Regular"

            xlsName = "1:2"

            objworksheet3.Range(xlsName).Font.FontStyle = "Bold"
            objworksheet3.Range(xlsName).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        Next
        g_objExcel.DisplayAlerts = True

        ' Draws a medium top border on the first row of each run.
        For Each acc_row In row_indexend_list
            xlsName = acc_row.ToString & ":" & acc_row.ToString
            objworksheet3.Range(xlsName).Borders.Item(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
            objworksheet3.Range(xlsName).Borders.Item(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlMedium

        Next
        objworksheet3.UsedRange.Columns.AutoFit()

        objworksheet3 = Nothing
        ' g_CDE_hash is released here, so MakeLabel and any other CDE lookup must run before this
        ' method.
        g_CDE_hash = Nothing
        row_indexend_list = Nothing
        row_indexbegin_list = Nothing
    End Sub
#End Region 'Get_CorrelateData

    ''' <summary>
    ''' Copies the file's leading lines into a temporary "&lt;name&gt;_cpy.txt", stopping at the
    ''' first line containing "!TRNO" or after 106 lines. It returns that text through Scoop and
    ''' deletes the copy.
    ''' </summary>
    Public Function FilterComments(ByVal file_name As String) As String
        Dim sr As StreamReader
        Dim sw As StreamWriter
        Dim temp_str As String
        Dim count As Integer

        Dim str_copy_empirical As String
        ' The copy is deleted before writing because the StreamWriter opens it in append mode.
        str_copy_empirical = file_name & "_cpy.txt"

        'Delete the copy file that generates the results if it exists
        File.Delete(str_copy_empirical)

        sr = New StreamReader(file_name)
        sw = New StreamWriter(str_copy_empirical, True)

        count = 0

        'Explanation: The following method will copy the lines at the top
        'of the data file and stop at the line containing "!TRNO"
        While sr.EndOfStream = False
            temp_str = sr.ReadLine()
            If temp_str.Contains("!TRNO") = True Or count >= 106 Then
                Exit While
            End If

            sw.WriteLine(temp_str)

            count += 1
        End While

        sw.Close()
        sw.Dispose()
        sr.Close()
        sr.Dispose()

        FilterComments = Scoop(str_copy_empirical)
        File.Delete(str_copy_empirical)

    End Function

    ''' <summary>
    ''' Parses the measured file into g_Empirical_hash and lst_measured_headers. Tables start at '@'
    ''' header lines, and each header column from the third one onward becomes a label with per-run
    ''' value and date lists. The raw grid goes to a "Measured" sheet.
    ''' </summary>
    Sub Get_EmpiricalData(ByRef objWorkBook As Excel.Workbook, ByVal file_name As String)
        Dim string_content As String
        Dim arr_empirical_to_offset As String(,)
        Dim row_mach_arr As MatchCollection
        Dim col_index, row_index, begin_row_number, end_row_number, begin_index, col_count, array_index As Integer
        Dim str_value_builder As StringBuilder
        Dim acc_row As Boolean
        Dim table_begin_row As List(Of Integer)
        Dim table_end_row As List(Of Integer)
        Dim column_entries As List(Of Integer)
        Dim row_htb As Hashtable
        Dim key As String
        Dim sorted_list As SortedList
        Dim key_list As List(Of String)
        Dim run_date_list As List(Of String)
        Dim prev_name As String
        Dim table As Integer
        Dim col_htb As Hashtable
        Dim begin_acc_row As Boolean
        Dim end_table_row As Integer
        Dim objWorksheetMeasured As Excel.Worksheet

        ' Each line match captures every space-separated token in group 2. A token starting with
        ' '!' or '*' consumes the rest of the line, and a token starting with '@' fills group 8
        ' and marks a table header. Blank lines match the final alternative with no captures.
        Const str_regex As String = "(?<1>(?<2>((?<6>\!.*)|(?<7>\*.*)|(?<8>\@))?[^ \r\n]+)[ ]*)+|^\s*$"
        Dim rgx As Regex = New Regex(str_regex, RegexOptions.Multiline)


        ' File names containing "FABABEAN" in any case are read only up to their "!TRNO" line,
        ' through FilterComments.
        If file_name.ToUpper().Contains("FABABEAN") Then
            string_content = FilterComments(file_name)
        Else
            string_content = Scoop(file_name)
        End If

        row_mach_arr = rgx.Matches(string_content)
        rgx = Nothing
        string_content = Nothing   'ADDRESSED RELEASE IN MODULE

        Dim arr_row_count As Integer
        Dim m_hash As Hashtable
        Dim ch As CaptureCollection
        Dim begin_data_row As Integer

        col_count = 0
        arr_row_count = 0
        m_hash = New Hashtable
        row_index = 0
        end_table_row = 0
        column_entries = New List(Of Integer)
        begin_acc_row = False
        table_end_row = New List(Of Integer)
        table_begin_row = New List(Of Integer)
        ' The line count also sizes each block in Get_CorrelateData.
        expRows = row_mach_arr.Count

        For Each m As Match In row_mach_arr
            Application.DoEvents() 'Allows output to be constantly refreshed
            arr_row_count += 1
            ch = m.Groups(2).Captures
            col_count = Math.Max(col_count, ch.Count)

            ' An open table closes at the first later line that contains a letter or one of % $ #
            ' + and does not start with '!', or at the last line. The recorded end is the last
            ' non-blank line seen before it.
            If (begin_acc_row = True) And (Regex.IsMatch(m.Value, "[a-zA-Z%$#+]") = True Or arr_row_count = row_mach_arr.Count) And (Regex.IsMatch(m.Value, "^!") = False) Then
                table_end_row.Add(end_table_row)
                begin_acc_row = False
            End If

            'code for identifying particular tables 
            If Not m.Groups(8).Captures.Count() = 0 Then
                table_begin_row.Add(arr_row_count)
                column_entries.Add(ch.Count)
                begin_acc_row = True
            End If

            ' Group 1 exists only on non-blank lines, so end_table_row follows the last non-blank
            ' line.
            If Not m.Groups(1).Captures.Count() = 0 Then
                end_table_row = arr_row_count
            End If

            col_htb = New Hashtable
            begin_data_row = 0
            'Add each column
            For Each ma As Capture In ch
                begin_data_row += 1
                col_htb(begin_data_row) = ma.Value
            Next
            m_hash(arr_row_count) = col_htb
            col_htb = Nothing
        Next m

        ' The grid has one extra column beyond the widest line, and missing or empty cells are
        ' filled with " " below.
        arr_empirical_to_offset = New String(arr_row_count - 1, col_count) {}

        For row_index = 1 To arr_row_count
            For col_index = 1 To col_count
                arr_empirical_to_offset(row_index - 1, col_index - 1) = m_hash(row_index)(col_index)
                If arr_empirical_to_offset(row_index - 1, col_index - 1) = "" Then
                    arr_empirical_to_offset(row_index - 1, col_index - 1) = " "
                End If
            Next col_index
        Next row_index

        g_Empirical_hash = New Dictionary(Of String, SortedList)

        str_value_builder = New StringBuilder()

        acc_row = False
        table = table_begin_row.Count
        lst_measured_headers = New List(Of String)
        prev_name = ""

        ' col_index counts tables here. The begin and end lists are paired by index, so a table
        ' left open at the file's end relies on the last-line rule above.
        For col_index = 0 To table - 1

            begin_row_number = table_begin_row(col_index)

            end_row_number = table_end_row(col_index)

            begin_index = table_begin_row(col_index) + 1

            ' Becomes True once any table has a data row; without one no Measured sheet is
            ' written.
            If end_row_number >= begin_index Then
                acc_row = True
            End If

            key_list = New List(Of String)
            run_date_list = New List(Of String)
            sorted_list = New SortedList

            ' Columns 1 and 2 hold the run number and the date, so labels start at the third
            ' header token.
            For array_index = 3 To column_entries(col_index)
                'holding row values for each column
                row_htb = New Hashtable

                str_value_builder.Append(ToAlpha(array_index) & begin_index.ToString & ":")

                For row_index = begin_index To end_row_number
                    ' Rows whose first cell is not all digits, such as comments and blank lines,
                    ' are skipped.
                    If Not Regex.IsMatch(Trim(arr_empirical_to_offset(row_index - 1, 0)), "^\d+$") Then
                        Continue For
                    End If

                    ' A change of run number closes the previous run. Its range ends on the
                    ' previous row, and it is stored under the MakeLabel form such as "RUN_1". A
                    ' new range then starts, for example "C5:".
                    If Not Trim(arr_empirical_to_offset(row_index - 1, 0)).Equals(prev_name) Then
                        If Not prev_name.Equals("") Then
                            str_value_builder.Append(ToAlpha(array_index) & (row_index - 1).ToString)
                            row_htb("coords") = str_value_builder.ToString
                            row_htb("date_list") = run_date_list
                            row_htb("value_list") = key_list
                            sorted_list(MakeLabel(prev_name)) = row_htb
                        End If

                        'clear the content of the datelist and key_list
                        row_htb = New Hashtable
                        run_date_list = New List(Of String)
                        key_list = New List(Of String)

                        'clear the content of the coordinate string
                        str_value_builder.Clear()
                        str_value_builder.Append(ToAlpha(array_index) & row_index.ToString & ":")

                        'update the label name
                        prev_name = Trim(arr_empirical_to_offset(row_index - 1, 0))
                    End If

                    'code for different values of missing data
                    If (Not Trim(arr_empirical_to_offset(row_index - 1, array_index - 1)).Equals(".")) Then
                        ' A "." cell, or a value that Val reads as -99, is stored as "-99" so both
                        ' kinds of missing value look the same downstream.
                        If Not ((Val(arr_empirical_to_offset(row_index - 1, array_index - 1))).Equals(-99.0)) Then
                            key_list.Add(Trim(arr_empirical_to_offset(row_index - 1, array_index - 1)))
                        Else
                            key_list.Add("-99")
                        End If
                    Else
                        key_list.Add("-99")
                    End If

                    ' The date is kept as the text of the second column and is compared later as a
                    ' string in Get_CorrelateData.
                    run_date_list.Add(Trim(arr_empirical_to_offset(row_index - 1, 1)))
                Next row_index

                ' The last run of each column closes at the table's end row.
                str_value_builder.Append(ToAlpha(array_index) & end_row_number.ToString)
                row_htb("coords") = str_value_builder.ToString
                row_htb("date_list") = run_date_list
                row_htb("value_list") = key_list

                If Not prev_name.Equals("") Then
                    sorted_list(MakeLabel(prev_name)) = row_htb
                End If

                row_htb = Nothing

                ' The column's key is the MakeLabel form of its header token, so it matches the
                ' simulated labels built the same way.
                key = MakeLabel(arr_empirical_to_offset(begin_row_number - 1, array_index - 1))

                prev_name = ""

                g_Empirical_hash(key) = sorted_list

                sorted_list = New SortedList

                lst_measured_headers.Add(key)

            Next array_index
            key_list = Nothing
            run_date_list = Nothing
            sorted_list = Nothing
        Next col_index

        ' Nothing is written when no table column was found or no table had data rows.
        If g_Empirical_hash.Count = 0 Or acc_row = False Then
            Exit Sub
        End If

        objWorksheetMeasured = objWorkBook.Sheets.Add
        WriteToSheet(objWorksheetMeasured, arr_empirical_to_offset)
        objWorksheetMeasured.Columns.AutoFit()
        objWorksheetMeasured.Name = "Measured"

        objWorksheetMeasured = Nothing
        arr_empirical_to_offset = Nothing
        m_hash = Nothing
        column_entries = Nothing
        table_end_row = Nothing
        table_begin_row = Nothing
        str_value_builder = Nothing
    End Sub

#Region "FormatTRTN"
    ''' <summary>
    ''' Drops the first 18 characters, then removes the tail starting at index 26 and trims the
    ''' result. For a 60-character line that keeps characters 18 to 43. A line shorter than 44
    ''' characters keeps its whole remainder, and one shorter than 18 throws to the caller.
    ''' </summary>
    Public Function formatTRTN(ByVal line As String) As String
        line = line.Substring(18) 'this means we are getting rid of the first 18 chars of the line
        Try
            ' Replace removes every occurrence of the tail text, not only the one at index 26.
            line = line.Replace(line.Substring(26), "") 'remove from the 26th char of the line (until the end of the string)
        Catch exp As Exception
            Debug.WriteLine(exp.Message)
        End Try
        line = line.Trim

        Return line
    End Function
#End Region

    Public Sub Get_SimulatedData(ByVal file_name As String)

        'variable declaration
        Dim arr_secRow_list As List(Of Integer)

        Dim str_array As String() 'Strings can be converted into arrays by putting () after a string
        Dim str_content As String
        Dim arr_simulated_to_offset(,) As String
        Dim row_mach_arr As MatchCollection
        Dim col_index As Integer
        Dim row_index As Integer
        Dim row_index_end As Integer
        Dim mach_index As Integer
        Dim max_col_len As Integer
        Dim row_htb As Hashtable
        Dim col_hash As Hashtable
        Dim col_list As List(Of String)
        Dim i As Integer
        Dim run_num As String
        Dim run_label As String
        Dim section_list As List(Of Integer)
        Dim section_count As Integer
        Dim col_count As Integer
        Dim row_count As Integer
        Dim col_htb As Hashtable
        Dim col_to_header As Hashtable

        g_SimFail = False

        g_headerList = New List(Of String)

        Dim str_regex As String
        Dim str_experimentfile_match As String
        Dim str_expfile_name As String
        Dim exp_reg As Regex

        col_to_header = New Hashtable
        Dim run_name As String
        Dim section_bool As Boolean = False
        Dim secAccRow As Integer = 0

        arr_secRow_list = New List(Of Integer)
        section_list = New List(Of Integer)
        Dim arr_sectionSecRow_list As New List(Of Integer)
        b = 0

        Dim str_trno_field As String
        Dim max_secrow_ind As Integer = 0
        max_col_len = 0
        Dim run_field_val As List(Of String) = New List(Of String)
        str_expfile_name = ""
        str_experimentfile_match = ""
        str_regex = "EXPERIMENT.*:"

        ' Matches an EXPERIMENT line that contains a colon. The text after the last colon is the
        ' fallback measured file name.
        exp_reg = New Regex(str_regex, RegexOptions.Multiline)

        ' Regular expression used to identify different patterns in a simulated file.
        Dim str_regex2 As String = _
         "(?<1>^\s+$)" & _
         "|(?<6>^\*RUN[^\r\n]*)" & _
         "|(?<7>^ EXPERIMENT[^\r\n]*)" & _
         "|(?<8>^\@YEAR[^\r\n]*)" & _
         "|(?<2>^[^\r\n]*)"

        ' Alternatives are tried in order: whitespace-only lines, '*RUN' lines, lines starting "
        ' EXPERIMENT", '@YEAR' headers, then any other line as group 2.
        Dim exp_reg2 As Regex = New Regex(str_regex2, RegexOptions.Multiline)
        str_content = Scoop(file_name)
        row_mach_arr = exp_reg2.Matches(str_content)
        exp_reg2 = Nothing
        str_content = Nothing 'ADDRESSED RELEASE IN MODULE

        Dim ch As CaptureCollection

        g_run_to_label = New Dictionary(Of String, String)
        g_inv_run_to_label = New Dictionary(Of String, String)

        simRows = row_mach_arr.Count

        ' max_secrow_ind is the 1-based line number of the current match and ends as the line
        ' count.
        For Each m As Match In row_mach_arr
            max_secrow_ind = max_secrow_ind + 1
            ch = m.Groups(2).Captures
            str_array = rSplit.Split(m.Value.Trim())
            max_col_len = Math.Max(max_col_len, str_array.Length)

            ' The run number is the first digit run on the line. When a display label is already
            ' taken, the run gets "RUN_n label" so the inverse map stays unique. For example, two
            ' runs labelled "DRY" map to "DRY" and "RUN_2 DRY".
            If m.Groups(6).Captures.Count <> 0 Then
                run_name = Regex.Match(m.Value, "\d+", RegexOptions.Compiled).Value
                run_field_val.Add(run_name)
                Try
                    str_trno_field = formatTRTN(m.Value)
                    ' An empty label compares equal to Nothing, so it adds no mapping.
                    If str_trno_field <> Nothing Then
                        If g_inv_run_to_label.ContainsKey(str_trno_field) = False Then
                            g_run_to_label("RUN_" + run_name) = str_trno_field
                            g_inv_run_to_label(str_trno_field) = "RUN_" + run_name
                        Else
                            g_run_to_label("RUN_" + run_name) = "RUN_" + run_name + " " + str_trno_field
                            g_inv_run_to_label("RUN_" + run_name + " " + str_trno_field) = "RUN_" + run_name
                        End If
                    End If

                Catch ae As Exception
                    ' In evaluate mode a run whose label cannot be read maps to its own "RUN_n"
                    ' key.
                    Debug.WriteLine(ae.Message)
                    If frm5Splash.EVALUATE = True Then
                        g_run_to_label("RUN_" + run_name) = "RUN_" + run_name
                        g_inv_run_to_label("RUN_" + run_name) = "RUN_" + run_name
                    End If
                End Try
            End If

            If m.Groups(7).Captures.Count <> 0 Then
                If exp_reg.IsMatch(m.ToString()) Then
                    str_experimentfile_match = m.ToString()
                End If

                Try
                    ' The two tokens after "EXPERIMENT" form the measured file name with "T"
                    ' appended. For example, "EXPERIMENT: ABCD0101 XY ..." gives "ABCD0101.XYT".
                    ' If the match fails, indexing the captures throws and the name stays empty.
                    Dim match_dir As CaptureCollection = Regex.Match(m.Value, "EXPERIMENT[ :]+(?<9>[a-zA-Z0-9_]+)[ ]+(?<9>[a-zA-Z0-9]{0,2})[ ]+", RegexOptions.Compiled).Groups(9).Captures
                    Dim dir As System.Text.RegularExpressions.Match
                    dir = Regex.Match(frm5Splash.dssatOutFile, "(?<1>.*)(?<2>(?<=\\)\w+\.\w\w\w$)", RegexOptions.Compiled)
                    str_expfile_name = match_dir(0).Value & "." & match_dir(1).Value & "T"
                    frm5Splash.dir = dir.Groups(1).Value
                Catch exp As Exception
                    Debug.WriteLine(exp.Message)
                End Try
            End If

            ' And binds tighter than Or here: an open section closes on a line with letters or % $
            ' # + when not in summary mode, or on the last line. The end row is the last non-blank
            ' line.
            If section_bool = True And (Regex.IsMatch(m.Value, "[a-zA-Z%$#+]") = True And frm5Splash.SUMMARY = False Or max_secrow_ind = row_mach_arr.Count) Then
                section_list.Add(secAccRow)
                section_bool = False
            End If

            ' Records the header's line number and its token count, which is the number of columns
            ' in the section.
            If Not m.Groups(8).Captures.Count() = 0 Then
                arr_sectionSecRow_list.Add(max_secrow_ind)
                arr_secRow_list.Add(str_array.Length)
                section_bool = True
            End If

            ' Group 1 is the blank-line alternative, so secAccRow follows the last non-blank line.
            If m.Groups(1).Captures.Count() = 0 Then
                secAccRow = max_secrow_ind
            End If

            col_htb = New Hashtable
            row_count = 0

            Dim length_secSplitString As Integer
            length_secSplitString = str_array.Length - 1
            For i = 0 To length_secSplitString
                row_count = row_count + 1
                col_htb(row_count) = str_array(i)
            Next

            col_to_header(max_secrow_ind) = col_htb

            col_htb = Nothing
        Next

        ' Sized one row and one column larger than needed. Cells without a token are filled with "
        ' " below.
        arr_simulated_to_offset = New String(max_secrow_ind, max_col_len) {}
        evalArray = New String(max_secrow_ind, max_col_len) {}

        For row_index = 1 To max_secrow_ind
            For col_index = 1 To max_col_len
                arr_simulated_to_offset(row_index - 1, col_index - 1) = col_to_header(row_index)(col_index)

                If arr_simulated_to_offset(row_index - 1, col_index - 1) = "" Then
                    arr_simulated_to_offset(row_index - 1, col_index - 1) = " "
                End If
                ' A cell that starts with a digit and contains ':' gets a leading ':'. For example
                ' "10:30" becomes ":10:30", so the written text no longer begins with a digit.
                If arr_simulated_to_offset(row_index - 1, col_index - 1).Contains(":") And IsNumeric(arr_simulated_to_offset(row_index - 1, col_index - 1).Substring(0, 1)) Then
                    arr_simulated_to_offset(row_index - 1, col_index - 1) = ":" & arr_simulated_to_offset(row_index - 1, col_index - 1)
                End If
            Next col_index
        Next row_index

        g_Simulation_hash = New Hashtable

        ' Without a parsed file name, the text after the last ':' of the EXPERIMENT line is used.
        If (str_expfile_name = "") Then
            Dim temp_str As String
            temp_str = str_experimentfile_match.Remove(0, str_experimentfile_match.LastIndexOf(":") + 1).Trim
            g_Simulation_hash("expfile_name") = temp_str
        Else
            g_Simulation_hash("expfile_name") = str_expfile_name
        End If

        ' Only the first section's header defines the label keys and the header list. A later
        ' section column with a different header finds no table and is dropped at the Try below.
        row_index = arr_sectionSecRow_list(0)
        For col_index = 1 To arr_secRow_list(0)
            col_hash = New Hashtable
            run_num = MakeLabel(arr_simulated_to_offset(row_index - 1, col_index - 1))
            g_Simulation_hash(run_num) = col_hash
            g_headerList.Add(run_num) ' updating global header variable

        Next col_index
        col_hash = Nothing

        col_list = New List(Of String)
        row_count = arr_sectionSecRow_list.Count

        ' The i-th '@YEAR' section is stored under the i-th '*RUN' line's number, so the counts of
        ' the two must agree.
        For i = 0 To row_count - 1
            section_count = arr_sectionSecRow_list(i) + 1
            row_index_end = section_list(i)
            row_index = arr_sectionSecRow_list(i)
            run_name = run_field_val(i)

            For col_index = 1 To arr_secRow_list(i)
                row_htb = New Hashtable
                run_num = MakeLabel(arr_simulated_to_offset(row_index - 1, col_index - 1))
                run_label = MakeLabel(run_name)

                'just setting the coordinates
                row_htb("coords") = ToAlpha(col_index) & section_count.ToString & ":" & ToAlpha(col_index) & row_index_end.ToString

                ' Data rows run from the line after the header to the section's last non-blank
                ' line, for example "A5:A40" for column 1.
                For mach_index = section_count To row_index_end
                    col_list.Add(arr_simulated_to_offset(mach_index - 1, col_index - 1))

                    ' Evaluate mode copies columns from the fifth onward into successive evalArray
                    ' columns. n keeps the row count of the last such block.
                    If frm5Splash.EVALUATE = True Then
                        If col_index >= 5 Then
                            evalArray(a, b) = arr_simulated_to_offset(mach_index - 1, col_index - 1)
                            a = a + 1
                        End If
                    End If
                Next
                dataRows = row_index_end + 1 - section_count
                a = 0
                If (col_index >= 5) Then
                    n = dataRows
                    b = b + 1
                End If

                row_htb("value_list") = col_list

                ' An empty block sets g_SimFail and stops parsing, leaving g_Simulation_hash
                ' partly filled.
                If col_list.Count = 0 Then
                    g_SimFail = True
                    col_list = Nothing
                    Exit Sub
                End If
                Try
                    ' A header missing from the first section makes CType return Nothing, and the
                    ' indexer then throws, so that column is skipped.
                    CType(g_Simulation_hash(run_num), Hashtable)(run_label) = row_htb
                Catch exp As Exception
                    Debug.WriteLine(exp.Message)
                End Try

                col_list = New List(Of String)
                row_htb = Nothing
            Next
        Next
        col_count = 0

        ' will compute the day of the year accumulating over multiple years as shown in Excel
        If frm5Splash.RZ = False And frm5Splash.SUMMARY = False And frm5Splash.EVALUATE = False And (frm5Splash.dir.ToUpper.Contains("SEQUENCE") OrElse run_field_val.Count = 1) Then
            ' Writes a running day count into the third column of the first section on the sheet
            ' only; the value lists were already copied above. The first data row gets 0 and each
            ' later row adds its day difference. A drop in day adds 366 after a leap year or 365
            ' otherwise, so year 2000 day 365 to day 2 adds 3.
            Dim i_sim_accRow_val As Integer = 0
            For row_index_end = arr_sectionSecRow_list(0) To section_list(0) - 1
                If row_index_end = arr_sectionSecRow_list(0) Then
                    i_sim_accRow_val = 0
                Else
                    If CInt(arr_simulated_to_offset(row_index_end, 1)) < CInt(arr_simulated_to_offset(row_index_end - 1, 1)) Then

                        ' Leap year: divisible by 400, or divisible by 4 and not by 100, tested on
                        ' the previous row's year.
                        If ((CInt(arr_simulated_to_offset(row_index_end - 1, 0)) Mod 400 = 0) Or (CInt(arr_simulated_to_offset(row_index_end - 1, 0)) Mod 4 = 0 And CInt(arr_simulated_to_offset(row_index_end - 1, 0)) Mod 100 <> 0)) Then
                            col_count = (CInt(arr_simulated_to_offset(row_index_end, 1)) - CInt(arr_simulated_to_offset(row_index_end - 1, 1))) + 366
                        Else
                            col_count = (CInt(arr_simulated_to_offset(row_index_end, 1)) - CInt(arr_simulated_to_offset(row_index_end - 1, 1))) + 365
                        End If

                    Else
                        col_count = CInt(arr_simulated_to_offset(row_index_end, 1)) - CInt(arr_simulated_to_offset(row_index_end - 1, 1))
                    End If
                    i_sim_accRow_val += col_count
                End If
                arr_simulated_to_offset(row_index_end, 2) = i_sim_accRow_val.ToString
            Next
        End If

        col_to_header = Nothing
        ' In summary mode the single run is labelled with the measured file name minus its last
        ' character and its dots. For example, "ABCD0101.XYT" becomes "ABCD0101XY".
        If frm5Splash.SUMMARY = True Then
            Dim str_sim As String
            str_sim = StrReverse(g_Simulation_hash("expfile_name").ToString)
            Try
                str_sim = str_sim.Substring(1)
            Catch exp As Exception
                Debug.WriteLine(exp.Message)
            End Try
            str_sim = str_sim.Replace(".", "")
            str_sim = StrReverse(str_sim)
            g_run_to_label("RUN_1") = str_sim
            g_inv_run_to_label(str_sim) = "RUN_1"
        End If

        ' Handed to Write_Simulated_Excel, which writes it and then releases it.
        simArray = arr_simulated_to_offset

        arr_simulated_to_offset = Nothing
        run_field_val = Nothing
        arr_secRow_list = Nothing
        section_list = Nothing
        arr_sectionSecRow_list = Nothing
        col_list = Nothing
        exp_reg = Nothing
    End Sub

#Region "WriteSimulatedExcel"
    'Writes the simulated array to a new sheet of the workbook
    Sub Write_Simulated_Excel(ByRef objWorkBook As Excel.Workbook)
        ' Statistics are computed from evalArray before the sheet is written, using the row count
        ' n and the column count b left by Get_SimulatedData.
        If frm5Splash.EVALUATE = True Then
            evalStats(evalArray, n, b)
        End If

        'Insert simulated sheet in a new Excel file (workbook)
        objworksheet2 = objWorkBook.Sheets.Add
        ' The sheet is also stored in g_Simulation_hash under "simworksheet".
        g_Simulation_hash("simworksheet") = objworksheet2

        If frm5Splash.EVALUATE = True Then
            objworksheet2.Name = "Evaluate"
        Else
            objworksheet2.Name = "Simulated"

        End If

        WriteToSheet(objworksheet2, simArray)
        If frm5Splash.SUMMARY = False Then
            objworksheet2.Columns.AutoFit()
        Else
            ' In summary mode the sheet's row 7 is cleared after writing.
            objworksheet2.Rows("7") = ""

        End If
        simArray = Nothing
    End Sub 'Write_Simulated_Excel
#End Region 'Get_SimulatedData

#Region "GetExcelZoomLevel"

    ''' <summary>
    ''' Measures a zoom level for charts by adding a temporary chart to the workbook, maximizing the
    ''' windows and letting Excel fit the zoom. The result is scaled by the smaller squared ratio of
    ''' usable to total window size.
    ''' </summary>
    Public Sub GetExcelZoomLevel()
        g_objExcel.Visible = False
        Application.DoEvents()
        frm5Splash.TopMost = True
        g_objExcel.DisplayAlerts = False

        Dim objChartTemp As Excel.Chart
        Dim objWindowTemp As Excel.Window

        ' Example: fitted zoom 80, height ratio 0.9 (squared 0.81) and width ratio 0.95 (squared
        ' 0.9025) give 80 × 0.81 = 64.8.
        Try
            g_objExcel.WindowState = Excel.XlWindowState.xlMaximized
            With g_objExcel.ActiveWindow
                .WindowState = Excel.XlWindowState.xlNormal
                .Top = 1
                .Left = 1
                .Height = g_objExcel.UsableHeight
                .Width = g_objExcel.UsableWidth
            End With
            ' Below line of code will remove the excel window flickering.
            g_objExcel.Visible = False

            'Add a new chart in the workbook...for measuring the zoom level
            objChartTemp = g_objWorkBook.Charts.Add
            ' Every workbook window is maximized so the fitted zoom reflects the full usable area.
            For Each objWindowTemp In g_objWorkBook.Windows
                objWindowTemp.WindowState = Excel.XlWindowState.xlMaximized
            Next objWindowTemp

            ' now select the chart so that we can access the ActiveWindow object
            objChartTemp.Select()

            ' maximize the window
            g_objExcel.WindowState = Excel.XlWindowState.xlMaximized
            ' set the zoom level to true so it will autocompute to fit the window
            g_objExcel.Windows(1).Zoom = True

            ' this will give the zoom level factored for both window height and window width
            g_zoom_level = g_objExcel.Windows(1).Zoom * Math.Min(((g_objExcel.ActiveWindow.UsableHeight / g_objExcel.ActiveWindow.Height) * (g_objExcel.ActiveWindow.UsableHeight / g_objExcel.ActiveWindow.Height)), (g_objExcel.ActiveWindow.UsableWidth / g_objExcel.ActiveWindow.Width) * (g_objExcel.ActiveWindow.UsableWidth / g_objExcel.ActiveWindow.Width))
            ' The chart is deleted and released once the zoom has been read, so it never reaches
            ' the saved workbook.
            objChartTemp.Delete()
            g_objExcel.Visible = False
            Marshal.ReleaseComObject(objChartTemp)
            objChartTemp = Nothing
        Catch ex As Exception When g_objExcel.Version < 13
            MessageBox.Show("You must have an active default printer selected! Devices and printers are found in the Control Panel.", "No Printer Selected", MessageBoxButtons.OK, MessageBoxIcon.Error)
            frm5Splash.Close()
        End Try

    End Sub

#End Region 'GetExcelZoomLevel

#Region "Functions/Subroutines"

#Region "Load_frm8Select_Checklists"
    ''' <summary>
    ''' Fills the selection form from the parsed data: the run list comes from the year or
    ''' day-of-year label's run table, and the value lists and x-axis choices come from
    ''' g_headerList. It also sets the default x-axis item.
    ''' </summary>
    Public Sub Load_frm8Select_Checklists()
        'Adds variables to the checklist box, which as key, value pairs 
        frm8Select.chkVALUEbox.Items.Clear()
        frm8Select.chkVALUEbox2.Items.Clear()
        frm8Select.chkRUNbox.Items.Clear()
        Dim key_str As String = ""
        Dim run As String = ""
        isData = True
        Dim comparer As classStringSorting
        comparer = New classStringSorting

        ' classStringSorting orders the run keys before their display labels are added.
        Dim i_SortedList As New SortedList(comparer)

        comparer = Nothing

        ' Evaluate mode stores its runs under the year label; other modes use day of year.
        If frm5Splash.EVALUATE = False Then
            key_str = "Day of year"
        Else
            key_str = "Year (4 digits)"
        End If

        For Each run In CType(g_Simulation_hash(key_str), Hashtable).Keys
            i_SortedList.Add(run, run)
        Next run

        'Header list is a global variable
        If frm5Splash.EVALUATE = False Then
            For Each header As String In g_headerList
                frm8Select.cboXbox1.Items.Add(header)
                frm8Select.chkVALUEbox.Items.Add(header)
            Next header
        Else
            ' In evaluate mode, headers containing "simulated" or ending in S go to the first
            ' list, and those containing "measured" or ending in M go to the second.
            For Each header As String In g_headerList
                If header.Contains("simulated") Or header.Substring(header.Length - 1).ToUpper = "S" Then
                    frm8Select.chkVALUEbox.Items.Add(header)
                ElseIf header.Contains("measured") Or header.Substring(header.Length - 1).ToUpper = "M" Then
                    frm8Select.chkVALUEbox2.Items.Add(header)
                End If

            Next

        End If

        For Each key As String In g_Simulation_hash.Keys
            If key <> "expfile_name" AndAlso key <> "simworksheet" AndAlso key <> "long_expfile_name" Then
                Exit For
            End If
        Next

        ' Runs are added by display label from g_run_to_label, skipping labels already in the
        ' list.
        For Each run In i_SortedList.Keys
            If Not frm8Select.chkRUNbox.Items.Contains(CType(g_run_to_label(run), String).ToString) Then
                frm8Select.chkRUNbox.Items.Add(CType(g_run_to_label(run), String).ToString)
            End If
        Next run

        'Sets the default values for the x-axis button and the selected group boxes
        If frm5Splash.SUMMARY = False And frm5Splash.EVALUATE = False Then
            ' Needs g_CDE_hash to still exist, so this must run before Get_CorrelateData clears
            ' it.
            frm8Select.cboXbox1.SelectedItem = CType(g_CDE_hash("DAS"), String).ToString
        End If
        If frm5Splash.SUMMARY = True And UCase(frm5Splash.dssatOutFile).Contains("SEQUENCE") Then
            frm8Select.cboXbox1.SelectedItem = "RUNNO"
        End If
        If frm5Splash.SUMMARY = True Or frm5Splash.EVALUATE = True Then
            frm8Select.cboXbox1.SelectedItem = "RUN"
        End If
        ' Clears the header list, so the form can be filled only once per Get_SimulatedData call.
        g_headerList = Nothing
        i_SortedList = Nothing
    End Sub
#End Region 'Load_frm8Select_Checklists

#Region "MakeLabel"
    ''' <summary>
    ''' Turns a column code into a display label. The lookup tries the whole code in g_CDE_hash
    ''' first, then the code minus its last character with " measured" appended when that character
    ''' is M and " simulated" otherwise. If neither matches, the trimmed code itself is used.
    ''' </summary>
    Public Function MakeLabel(ByVal name As Object) As String
        Dim label_type As String = ""
        Dim name_type As String
        Dim name_suffix As String = " simulated"
        name_type = CType(name, String)
        If CType(name, String).Substring(name_type.Length - 1) = "M" Then
            name_suffix = " measured"
        End If

        ' "@YEAR" is looked up as "Year (4 digits)", which is also the key Get_SimulatedData and
        ' Load_frm8Select_Checklists use for years.
        If CType(name, String) = "@YEAR" Then
            name_type = "Year (4 digits)"
        End If

        If g_CDE_hash.ContainsKey(name_type) Then
            label_type = Trim(g_CDE_hash(name_type).ToString)
        Else
            ' Example: a code "XYZM" absent from the table, with "XYZ" present, gives the
            ' description of "XYZ" followed by " measured".
            If g_CDE_hash.ContainsKey(name_type.Substring(0, name_type.Length - 1)) = True Then
                label_type = Trim(g_CDE_hash(name_type.Substring(0, name_type.Length - 1)).ToString) + name_suffix 'take out the last letter
            Else
                label_type = Trim(name_type)
            End If 'end testing to see whether the CDE has part of our string
        End If
        ' An all-digit name is a run number and always becomes "RUN_" plus the number, overriding
        ' any CDE match.
        If System.Text.RegularExpressions.Regex.IsMatch(name_type, "^[0-9]+$", RegexOptions.Compiled) Then
            label_type = "RUN_" + name_type.ToString
        End If

        Return label_type
    End Function
#End Region 'MakeLabel

#Region "ReleaseExcel"
    'Both trt and simulated will have a format
    Public Sub ReleaseExcel(ByRef App As Excel.Application)
        Dim objWorkBook As Excel.Workbook
        Dim objworksheet1 As Excel.Worksheet 'Excel worksheet object

        ' Shows Excel and releases every sheet and workbook reference. After a simulation failure
        ' it closes all workbooks without saving and quits Excel; otherwise it leaves Excel open
        ' for the user and drops the reference.
        If Not App Is Nothing Then
            Try
                App.Visible = True 'Show Excel so the workbook with the formatted data can be retrieved
                If Not App.WORKBOOKs Is Nothing Then

                    For Each objWorkBook In App.WORKBOOKs
                        For Each objworksheet1 In objWorkBook.WorkSheets
                            Marshal.ReleaseComObject(objworksheet1)
                            objworksheet1 = Nothing
                        Next

                        ' False closes the workbook without saving.
                        If g_SimFail Then
                            objWorkBook.Close(False)
                        End If

                        Marshal.ReleaseComObject(objWorkBook)
                        objWorkBook = Nothing

                    Next
                    If g_SimFail Then
                        App.WORKBOOKs.Close()
                    End If
                End If

                'Quit only if there is a failure
                If g_SimFail Then

                    App.DisplayAlerts = False
                    App.Quit()
                Else
                    ' Excel stays open with the workbook; only this reference is cleared.
                    App = Nothing 'Quit closes the program...and we don't want "Excel not responding to appear". We want the Excel to close.
                End If

            Catch exp As Exception
                MsgBox("Please close your Excel save prompt first before exiting.")
                ' On any COM error the user is asked to close Excel's prompt, and the release is
                ' attempted again recursively until it succeeds.
                ReleaseExcel(App)
                Exit Sub
            End Try
        End If
        GC.Collect()
    End Sub 'ReleaseExcel

#End Region 'ReleaseExcel

#Region "Scoop"
    ''' <summary>
    ''' Returns the whole file as text, decoded with the system's default ANSI code page. A missing
    ''' file gives "" after a message, so the parsers then see no data lines.
    ''' </summary>
    Public Function Scoop(ByVal file_name As String) As String
        Dim sr As StreamReader
        Scoop = ""

        If (File.Exists(file_name)) Then
            sr = New StreamReader(file_name, System.Text.Encoding.Default)
            Scoop = sr.ReadToEnd
            sr.Close()
            sr.Dispose()
        Else
            MsgBox("Scoop: Filename: " & file_name & " not found")
        End If
    End Function
#End Region 'Scoop

#Region "StartExcel"
    Public Sub StartExcel()
        ' Sets en-US before Excel starts, so CDbl and number-to-text conversions in this module
        ' use '.' as the decimal separator.
        thisThread.CurrentCulture = New CultureInfo("en-US")
        Try
            Dim objType As Type
            Dim myGuid As Guid
            ' The instance is created from this fixed class ID and cast to Excel.Application; if
            ' creation fails, g_ExcelExist becomes False and g_objExcel stays unset.
            myGuid = New Guid("00024500-0000-0000-C000-000000000046")
            objType = Type.GetTypeFromCLSID(myGuid)
            g_objExcel = CType(Activator.CreateInstance(objType), Excel.Application)
        Catch ex As Exception
            g_ExcelExist = False
            Exit Sub
        End Try

        g_excelVersion = g_objExcel.Version
        ' The window handle is read only from version 10 onward; earlier versions get 0.
        If g_excelVersion >= 10 Then
            g_hwndXL = g_objExcel.Hwnd
        Else
            g_hwndXL = 0
        End If

        g_objExcel.Visible = False
        g_objExcel.ScreenUpdating = False
        g_objExcel.DisplayAlerts = False
        g_objExcel.Caption = g_Excel_appname
        ' One sheet per new workbook is what lets WriteExcelGlobals treat Sheets(1) as the CDE
        ' sheet.
        g_objExcel.SheetsInNewWorkbook = 1
    End Sub 'StartExcel
#End Region 'StartExcel

#Region "TextToNumber"
    ''' <summary>
    ''' Turns numeric text on the sheet into numbers. It pastes a copied 1 over the used range with
    ''' multiply, which leaves numbers unchanged and converts numeric text; SkipBlanks leaves blank
    ''' cells alone.
    ''' </summary>
    Sub TextToNumber(ByRef objWorkSheet As Excel.Worksheet)
        Dim old_val As Object

        old_val = objWorkSheet.Range("A1").Value
        ' A1 temporarily holds the multiplier, and its old value is restored after the paste.
        objWorkSheet.Range("A1").Value = 1
        objWorkSheet.Range("A1").Copy()

        objWorkSheet.UsedRange.PasteSpecial( _
                Paste:=Excel.XlPasteType.xlPasteAll, _
                Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationMultiply, _
                SkipBlanks:=True, _
                Transpose:=False)

        objWorkSheet.Range("A1").Value = old_val
        objWorkSheet.Range("A1").Select()

        ' Turn off marching ant border
        g_objExcel.CutCopyMode = False

    End Sub

#End Region 'TextToNumber

#Region "ToAlpha"
    ''' <summary>
    ''' Converts a 1-based column number to letters in bijective base 26. For example, 28 gives (27
    ''' Mod 26)+1 = 2, "B", and leaves 27\26 = 1, which gives "A", so the result is "AB". 26 gives
    ''' "Z" and ends with 25\26 = 0.
    ''' </summary>
    Public Function ToAlpha(ByVal col As Integer) As String 'Converting column numbers into letters.
        Debug.Assert(col > 0, "Column number must be greater than 0") 'If the column number is not positive, an assertion shows up.
        ToAlpha = "" 'Initialize empty string
        Dim column_array() As String 'declaring an empty array of strings

        column_array = New String() {"", "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"}

        Do
            ToAlpha = column_array((col - 1) Mod 26 + 1) & ToAlpha
            col = (col - 1) \ 26
        Loop While col
    End Function
#End Region 'ToAlpha

#Region "worksheetname_in"
    Public Function WorkSheetNameIn(ByRef objWorkBook As Excel.Workbook, ByVal worksheetname As String) As Boolean
        Dim objWorkSheet As Excel.Worksheet
        WorkSheetNameIn = False

        ' Checks every sheet without stopping early, and returns True if any name matches.
        For Each objWorkSheet In objWorkBook.Worksheets
            If objWorkSheet.Name = worksheetname Then
                WorkSheetNameIn = True
            End If
        Next
    End Function
#End Region 'worksheet_in
    'remember: variable naming convention g_ for global and c_ for class

#Region "WriteToSheet"
    ''' <summary>
    ''' Converts the array to a sheet
    ''' </summary>
    ''' <param name="objWorkSheet">The worksheet to be erased and filled with the new array.</param>
    ''' <param name="transfer_array">The array that is going to be transfered to the excel file.</param>
    ''' <remarks>Fills the worksheet</remarks>
    Public Sub WriteToSheet(ByRef objWorkSheet As Excel.Worksheet, ByRef transfer_array(,) As String)
        Dim obj_range As Excel.Range
        Dim row_index, column_index As Integer
        Dim str_row, str_column As String

        ' The range is sized to the array, which is 0-based, so the upper bounds are plus one.
        obj_range = objWorkSheet.Range("A1").Resize(transfer_array.GetUpperBound(0) + 1, transfer_array.GetUpperBound(1) + 1)

        ' The whole array is written in one COM assignment instead of cell by cell.
        obj_range.Value = transfer_array

        ' Numeric text becomes numbers before the placeholder cells are cleared below.
        TextToNumber(objWorkSheet)
        For row_index = 0 To transfer_array.GetUpperBound(0)
            For column_index = 0 To transfer_array.GetUpperBound(1)
                If transfer_array(row_index, column_index) = "." Or _
                transfer_array(row_index, column_index) = " " Then

                    str_row = ToAlpha(column_index + 1)
                    str_column = (row_index + 1)
                    ' Cells holding "." or the " " padding from the grid builders are emptied, so
                    ' missing values and padding appear blank on the sheet.
                    obj_range(row_index + 1, column_index + 1) = Nothing
                End If
            Next
        Next
        obj_range = Nothing
    End Sub

#End Region

#Region "evalStats"
    ''' <summary>
    ''' Computes goodness-of-fit statistics for each column pair of the array, with simulated values
    ''' at 0-based index-2 and measured at index-1. Rows where either side is -99 or not numeric are
    ''' left out. For each pair it stores RMSE, the mean difference (in e_Hash), one minus squared
    ''' error over measured variance (in ef_Hash), and an agreement index (in d_hash), each rounded
    ''' to two places.
    ''' </summary>
    Public Sub evalStats(ByRef transfer_array2(,) As String, ByVal numRows As Integer, ByVal numCols As Integer)
        ' Initializing y_avg and accumulated_difference to be 0
        Dim y_avg As Double 'measured
        Dim accumulated_difference As Double

        Dim simArr(numRows) As Double
        Dim measuredArr(numRows) As Double

        Dim accumulated_obs_abs As Double
        Dim energy_product As Double
        Dim index As Integer
        Dim e_val As Double
        Dim d_val As Double
        Dim ef_val As Double
        Dim d_index As Double
        Dim ef_index As Double
        Dim rmse As Double
        Dim accum_dev As Double
        Dim row_index As Integer
        Dim count_rows As Integer

        Dim boolExists As Boolean = True

        ' Initializing Hashmaps
        rmse_Hash = New Hashtable(numCols)
        e_Hash = New Hashtable(numCols)
        ef_Hash = New Hashtable(numCols)
        d_hash = New Hashtable(numCols)

        ' count_rows starts at the full row count and loses one for every excluded row, so every
        ' mean below divides by the included rows only.
        count_rows = numRows

        ' Starts at the second column in every section
        For index = 2 To numCols Step 2

            'Accumulating y_avg, accumulated_difference and accum_dev
            For row_index = 1 To numRows
                Try
                    ' A row counts as usable only when both sides convert and neither is -99. Any
                    ' usable row clears boolExists, so a pair with no usable rows gets blank
                    ' results.
                    If Not (CDbl(transfer_array2(row_index - 1, index - 1)) = -99 Or CDbl(transfer_array2(row_index - 1, index - 2)) = -99) Then
                        boolExists = False
                    Else
                        'inserting zeroes to ignore -99 values for the plot as well
                        simArr(row_index) = 0
                        measuredArr(row_index) = 0
                        count_rows = count_rows - 1
                        Continue For
                    End If
                Catch ex As Exception
                    Debug.WriteLine(ex.Message)
                    'inserting zeroes to ignore -99 values for the plot as well
                    simArr(row_index) = 0
                    measuredArr(row_index) = 0
                    count_rows = count_rows - 1
                    Continue For
                End Try
                'starts at index=2, generates all arrays for each row
                energy_product = CDbl(transfer_array2(row_index - 1, index - 2)) - CDbl(transfer_array2(row_index - 1, index - 1))
                ' For sample pairs (S, M) = (2, 1) and (4, 5), the differences are 1 and -1. The
                ' sum is 0 and the squared sum is 2, so RMSE = √(2/2) = 1 and the mean difference
                ' is 0.
                accumulated_difference = accumulated_difference + energy_product 'accumulate difference
                accum_dev = accum_dev + CDbl(energy_product ^ 2)

                measuredArr(row_index) = CDbl(transfer_array2(row_index - 1, index - 1))
                simArr(row_index) = CDbl(transfer_array2(row_index - 1, index - 2))

                y_avg = y_avg + measuredArr(row_index) 'accumulate for all rows we are searching through

            Next

            ' With every row excluded, count_rows is 0 and these values are not finite; only the
            ' blanks from the boolExists branch are stored then.
            rmse = CDbl(Math.Round(Math.Sqrt(accum_dev / count_rows), 2))
            d_val = CDbl(Math.Round(accumulated_difference / count_rows, 2))

            y_avg = y_avg / count_rows 'Calculate y_avg...not y_hat (measured values)

            For row_index = 1 To numRows

                ' Excluded rows were set to 0 on both sides and are skipped here, which also skips
                ' a genuine pair of zeros. In the example, the mean of M is 3 and the squared
                ' error is 2. The denominator terms are (1+2)² + (1+2)² = 18 and 4 + 4 = 8.
                If simArr(row_index) = 0 And measuredArr(row_index) = 0 Then
                    e_val += 0
                    ef_val += 0
                    accumulated_obs_abs += 0
                    'Skip calculations
                Else
                    e_val = e_val + (simArr(row_index) - measuredArr(row_index)) ^ 2
                    ef_val = ef_val + (Math.Abs(simArr(row_index) - y_avg) + Math.Abs(measuredArr(row_index) - y_avg)) ^ 2
                    accumulated_obs_abs = accumulated_obs_abs + CDbl((measuredArr(row_index) - y_avg) ^ 2)
                End If
            Next

            ' In the example, ef_index = 1 - 2/8 = 0.75 and d_index = 1 - 2/18 ≈ 0.89.
            ef_index = Math.Round(1 - accum_dev / accumulated_obs_abs, 2)
            d_index = Math.Round(1 - e_val / ef_val, 2)
            ' Results are keyed by the even column index (2, 4, ...) of each pair.
            If boolExists = True Then
                d_hash.Add(index, " ")
                rmse_Hash.Add(index, " ")
                e_Hash.Add(index, " ")
                ef_Hash.Add(index, " ")
            Else
                d_hash.Add(index, d_index.ToString)
                rmse_Hash.Add(index, rmse.ToString)
                e_Hash.Add(index, d_val.ToString)
                ef_Hash.Add(index, ef_index.ToString)
            End If
            ' Every accumulator is reset so the next pair starts from zero.
            boolExists = True
            rmse = 0
            d_val = 0
            ef_index = 0
            accumulated_obs_abs = 0
            y_avg = 0
            accumulated_difference = 0
            accum_dev = 0
            ef_val = 0
            e_val = 0

            count_rows = numRows
        Next
    End Sub
#End Region
#End Region 'Functions/Subroutines

End Module
End Namespace

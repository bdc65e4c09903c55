Option Explicit On

Imports System.IO
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Namespace EasyGrapherVS2005
Friend Class frm5Splash
    Inherits System.Windows.Forms.Form
    Dim dssatVersion As String = "DSSAT45"
    Dim initialDirectory As String = "C:\"
    Public txtDotOut_FileName As String
    Dim regraphEnabled As Boolean = False
    Public SUMMARY As Boolean = False
    Public EVALUATE As Boolean = False
    Public HARROW As Boolean = False
    Public barplotGraphed As Boolean = False
    Public BARPLOT As Boolean = False
    ''' <summary>
    ''' Path of the _new.OUT made from a summary file; it is deleted before the next pick and when
    ''' the form closes.
    ''' </summary>
    Public deleteString As String = ""
    ''' <summary>
    ''' The same for a file made from an evaluate output.
    ''' </summary>
    Public deleteString2 As String = ""
    Public title As String = ""
    Public g_testsHash As Hashtable = New Hashtable
    Public folderSave As String
    Public errors As List(Of String) = New List(Of String)
    Public folderPath As String = ""
    Public testPressed As Boolean = False

    Public tltFile As String
    Public tltFolder As String
    Public tltExperiment As String
    Public lstOfFileTest As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Searches C:\DSSATnn folders for Data.CDE from 99 down to 30 and reports the first hit in
    ''' lblCurrent. If none is found, str_CDEDir keeps the value it already had.
    ''' </summary>
    Public Sub findDATAFile()
        Dim i As Integer = 99
        While Not i < 30
            ' At each multiple of ten the one-digit folder is tried before the two-digit one, so
            ' the order runs DSSAT91, DSSAT9, DSSAT90, DSSAT89 and ends with DSSAT3, DSSAT30.
            If i Mod 10 = 0 Then
                i /= 10
                If My.Computer.FileSystem.FileExists("C:\DSSAT" & i & "\Data.CDE") Then
                    str_CDEDir = "C:\DSSAT" & i & "\Data.CDE"
                    lblCurrent.Text = "Variable label file (DATA.CDE) is in " & str_CDEDir
                    Return
                Else
                    ' Restores the two-digit value so the check below tests DSSAT90, DSSAT80 and
                    ' so on.
                    i *= 10
                End If
            End If
            If My.Computer.FileSystem.FileExists("C:\DSSAT" & i & "\Data.CDE") Then
                str_CDEDir = "C:\DSSAT" & i & "\Data.CDE"
                lblCurrent.Text = "Variable label file (DATA.CDE) is in " & str_CDEDir
                Return
            Else
                i -= 1
            End If
        End While
    End Sub

    ''' <summary>
    ''' Picks the output file, or reuses the last one when re-graphing, and converts summary and
    ''' evaluate files to a temporary _new.OUT. It then builds the globals and shows frm8Select
    ''' modally.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        'Opens output file
        g_objExcel.Visible = False
        g_objExcel.ScreenUpdating = False
        ' Measured data from a previous file is discarded unless re-graphing, where it is kept for
        ' the same file.
        If Not (g_Empirical_hash Is Nothing And g_Correlated_hash Is Nothing) And Not regraphEnabled Then
            g_Correlated_hash = Nothing
            g_Empirical_hash = Nothing
            g_num_measured_runs = 0
        End If

        Dim graphDirectory As String = Application.StartupPath & "\"
        Dim currentDirectory As String = Directory.GetCurrentDirectory()
        Dim DSSATroot As String = Directory.GetDirectoryRoot(currentDirectory)
        Dim summaryNewFile As String
        Dim evaluateNewFile As String

        'Find your CDE file
        If Not regraphEnabled Or Not File.Exists(txtDotOut_FileName) Or txtDotOut_FileName = "" Then
            ' Reached on re-graph only when the previous file is gone; a new file is then picked
            ' as usual.
            If regraphEnabled Then
                MsgBox("Scoop: Filename: " & txtDotOut_FileName & " not found")
            End If

            findDATAFile()
            ' Without a label file, the example Data.CDE in the Example folder beside the program
            ' is used.
            If str_CDEDir = "" Then
                lblCurrent.Text = "Variable file (DATA.CDE) was not found."
                If MessageBox.Show("Variable label file (DATA.CDE) is not found, variable code will be used for graph", _
                                    "No label file found", MessageBoxButtons.OK, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.OK Then
                    Me.Show()
                    str_CDEDir = graphDirectory & "Example\Example_DATA.CDE"
                    initialDirectory = graphDirectory
                End If
            End If

            'Disable next button until file is selected
            btnNext.Enabled = False

            ' DSSATroot is the drive root, e.g. "C:\", so this tests the DSSAT45 folder on the
            ' drive of the current directory.
            If My.Computer.FileSystem.DirectoryExists(DSSATroot & dssatVersion) Then
                ofdDataSelect.InitialDirectory = DSSATroot & dssatVersion
            Else
                ' InStrRev is 1-based, so subtracting one gives the folder without its trailing
                ' backslash: C:\DSSAT45\Data.CDE becomes C:\DSSAT45.
                ofdDataSelect.InitialDirectory = str_CDEDir.Substring(0, InStrRev(str_CDEDir, "\") - 1)
            End If
            ' Repeats the dialog until a supported file is chosen or the dialog is cancelled.
            While (1)
                ofdDataSelect.Title = "Find Output File"

                ofdDataSelect.Title = "Open Output File"
                ofdDataSelect.Filter = "OUT Files(*.OUT)|*.OUT|All files (*.*)|*.*"

                barplotGraphed = False
                ' Temporary files converted on an earlier pick are removed before a new one is
                ' chosen.
                If File.Exists(deleteString) And deleteString <> "" Then
                    File.Delete(deleteString)
                End If
                If File.Exists(deleteString2) And deleteString2 <> "" Then
                    File.Delete(deleteString2)
                End If

                ' When testPressed is set, the dialog is skipped and the name already in
                ' ofdDataSelect.FileName is used.
                Dim ret As DialogResult
                'batch mode
                If (Not testPressed) Then
                    ofdDataSelect.FileName = " "
                    ret = ofdDataSelect.ShowDialog()
                    txtDotOut_FileName = ""
                End If
                If (testPressed Or ret = Windows.Forms.DialogResult.OK) Then
                    ' Matching is on the whole upper-cased path, not just the file name, and the
                    ' first branch that matches wins. The order of these tests therefore decides
                    ' which flags get set.
                    If UCase(ofdDataSelect.FileName).Contains("PLANTGR") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                        'OilcropSUN model
                    ElseIf UCase(ofdDataSelect.FileName).Contains("PLANTC") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                        'SOILWAT.OUT file used to be not selecteable, but now it is
                    ElseIf UCase(ofdDataSelect.FileName).Contains("SOILWAT") And Not UCase(ofdDataSelect.FileName).Contains("BAL") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains("SOILTEMP") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains("SOILORG") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains("SOILNI") And Not UCase(ofdDataSelect.FileName).Contains("BAL") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains("PLANTN") And Not UCase(ofdDataSelect.FileName).Contains("BAL") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains("WEATHER") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains("SOMLITC") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains("SOMLITN") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains("ET.OUT") And Not UCase(ofdDataSelect.FileName).Contains("MILLET") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains("\ET.OUT") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains("MULCH") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains("MGMTOPS") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains(".OSW") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains(".OSC") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains(".OSN") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains(".OPN") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains(".OPG") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains(".OPC") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains(".OMO") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains(".OTS") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains(".OWE") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains(".OEB") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                    ElseIf UCase(ofdDataSelect.FileName).Contains("HARROW") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                        HARROW = True
                    ElseIf UCase(ofdDataSelect.FileName).Contains("PROV") Then
                        txtDotOut_FileName = ofdDataSelect.FileName
                        BARPLOT = True
                        barplotGraphed = True
                    ElseIf (UCase(ofdDataSelect.FileName).Contains("SUMMARY") Or UCase(ofdDataSelect.FileName).Contains(".OSU")) And Not UCase(ofdDataSelect.FileName).Contains("_NEW.OUT") Then
                        ' The last four characters, the extension, are swapped for _new.OUT, so
                        ' Summary.OUT becomes Summary_new.OUT beside the original. The converted
                        ' copy is what gets graphed, and deleteString records it for removal.
                        summaryNewFile = ofdDataSelect.FileName.Substring(0, ofdDataSelect.FileName.Length - 4) & "_new.OUT"
                        formatSummaryFile(ofdDataSelect.FileName, summaryNewFile)
                        txtDotOut_FileName = summaryNewFile
                        deleteString = summaryNewFile
                        SUMMARY = True
                        'elseif statement write the EVALUATE command meaningful. Otherwise usr will not know what does it means.
                    ElseIf (UCase(ofdDataSelect.FileName).Contains("EVALUATE") Or UCase(ofdDataSelect.FileName).Contains(".OEV")) And Not UCase(ofdDataSelect.FileName).Contains("_NEW.OUT") Then
                        evaluateNewFile = ofdDataSelect.FileName.Substring(0, ofdDataSelect.FileName.Length - 4) & "_new.OUT"
                        formatEvaluateFile(ofdDataSelect.FileName, evaluateNewFile)
                        txtDotOut_FileName = evaluateNewFile
                        deleteString2 = evaluateNewFile
                        EVALUATE = True
                    Else
                        txtDotOut_FileName = ""
                    End If
                Else
                    ' Dialog cancelled: the Next button and the flags are restored and nothing is
                    ' graphed.
                    btnNext.Enabled = True
                    Me.Show()
                    SUMMARY = False
                    EVALUATE = False
                    BARPLOT = False
                    Exit Sub
                End If
                If (txtDotOut_FileName <> "") Then
                    Exit While
                End If
                ' Unsupported choices are reported and the dialog opens again, also after a batch
                ' pick, which would otherwise repeat the same file forever.
                MessageBox.Show("You have selected a file that is not supported. Please select another file.")
                testPressed = False
            End While
            ' The batch pick only skips the dialog; the rest runs as after a dialog pick.
            testPressed = False
        Else
            ' On re-graph, the flags cleared at the end of every run are set again by matching the
            ' reused path against the temporary files.
            If txtDotOut_FileName = deleteString Then
                SUMMARY = True
            ElseIf txtDotOut_FileName = deleteString2 Then
                EVALUATE = True
            ElseIf barplotGraphed Then
                BARPLOT = True
            Else
                barplotGraphed = False
            End If
        End If

        'To maintain the same behavior as GetCDENAMEHARWHE
        BuildGlobals(str_CDEDir, txtDotOut_FileName)
        Load_frm8Select_Checklists()
        Me.Hide()
        'Converted frm8/13 as dialog boxes.
        frm8Select.btnGraph.Enabled = True
        frm8Select.btnSelectAll.Enabled = True
        frm8Select.btnReset.Enabled = True

        ShowInTaskbar = False

        'added to ensure that frm8Select is where it was last time.
        frm8Select.Top = g_Top
        frm8Select.Left = g_Left

        ' Modal, so this method resumes only after frm8Select closes.
        frm8Select.ShowDialog()
        ' Cancel returns to this screen with its buttons enabled and the header list emptied.
        If frm8Select.DialogResult = Windows.Forms.DialogResult.Cancel Then
            'Assumes the first caller of frm8Select is the splash scree.
            btnNext.Enabled = True
            btnNext.Visible = True
            btnReGraph.Enabled = True
            ShowInTaskbar = True
            g_headerList.Clear()
            frm8Select.Close()
        End If
        ' Cleared after every run so a later Next click starts with no file type set.
        SUMMARY = False
        EVALUATE = False
        BARPLOT = False

    End Sub

    ''' <summary>
    ''' Fills frm4Summary with the source file and one line per variable. Entries go into a
    ''' SortedList, so each key appears once and lines come out in key order; empirical entries are
    ''' marked with "*".
    ''' </summary>
    Private Sub btnViewSummary_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If g_Simulation_hash Is Nothing Then
            Exit Sub
        End If
        Dim tmp_hash As SortedList(Of String, String) = New SortedList(Of String, String)
        frm4Summary.lstTreatments.Items.Clear()
        frm4Summary.lstDescriptions.Items.Clear()

        frm4Summary.lstTreatments.Items.Add("Source: " & frm7InputFile.txtDotOut_FileName.Text)
        frm4Summary.lstTreatments.Items.AddRange(CType(g_Simulation_hash.Item("frm4Summary_listbox"), ListBox).Items)
        If Not g_Empirical_hash Is Nothing Then
            Dim key As String
            For Each key In g_Empirical_hash.Keys
                If key = "empworksheet" Then
                    Continue For

                ElseIf tmp_hash.ContainsKey(key) Then
                    'ensures that variables are not repeated (e.g. SOCC & SOCC1 both have label SOCC)
                    Continue For

                ElseIf g_InvCDE_hash.ContainsKey(key) Then
                    'This gets rid of repeats. For example, key may be "ENWA"
                    'But there may also be "ENWA1, ENWA2..."
                    'To keep the list clean, we get rid of these.
                    If Not tmp_hash.ContainsKey(g_InvCDE_hash.Item(key).ToString) Then
                        ' {0,5} right-aligns to 5 columns and {1,-17} left-aligns to 17, keeping
                        ' the three parts lined up.
                        tmp_hash.Add(g_InvCDE_hash.Item(key).ToString, String.Format("*{0,5} . . . {1,-17} {2}", _
                            g_InvCDE_hash.Item(key).ToString, key, g_CDE_hash.Item(key).ToString))
                    End If
                ElseIf g_CDE_hash.ContainsKey(key) Then
                    If Not tmp_hash.ContainsKey(key) Then
                        tmp_hash.Add(key, String.Format("*       . . . {0,-16} {1}", _
                            key, g_CDE_hash.Item(key).ToString))
                    End If
                Else
                    If Not tmp_hash.ContainsKey(key) Then
                        tmp_hash.Add(key, String.Format("*{0,5} . . . {1,-17} {2}", key, "                ", "no description supplied"))
                    End If
                End If
            Next
        End If

        Dim key1 As String
        For Each key1 In g_Simulation_hash.Keys
            ' These keys in g_Simulation_hash are bookkeeping entries, not variables, and are
            ' skipped.
            If key1 = "simworksheet" Or key1 = "expfile_name" Or key1 = "frm4Summary_listbox" Or key1 = "long_expfile_name" Then
                Continue For
            Else
                If g_InvCDE_hash.ContainsKey(key1) Then
                    If Not tmp_hash.ContainsKey(g_InvCDE_hash.Item(key1).ToString) Then
                        tmp_hash.Add(g_InvCDE_hash.Item(key1).ToString, String.Format("{0,6} . . . {1,-17} {2}", _
                            g_InvCDE_hash.Item(key1).ToString, key1, g_CDE_hash.Item(key1).ToString))
                    End If
                End If
            End If

            If Not g_InvCDE_hash.ContainsKey(key1) Then
                If Not tmp_hash.ContainsKey(key1) Then
                    tmp_hash.Add(key1, String.Format(".. . . . . . {0,-17} {1}", key1, g_CDE_hash.Item(key1).ToString))
                End If
            End If

        Next

        Dim key2 As String
        For Each key2 In tmp_hash.Keys
            frm4Summary.lstDescriptions.Items.Add(tmp_hash.Item(key2))
        Next
        frm4Summary.Show()
    End Sub

    ''' <summary>
    ''' End stops the process at once, so Close runs first to let FormClosing release Excel and
    ''' delete the temporary files.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        frm7InputFile.TopMost = False
        Me.Close()
        End
    End Sub

    'UPGRADE_WARNING: Event frm5Splash.Closing may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub frm5Splash_FormClosing(ByVal sender As System.Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        ReleaseExcel(g_objExcel)
        If File.Exists(deleteString) And deleteString <> "" Then
            File.Delete(deleteString)
        End If
        If File.Exists(deleteString2) And deleteString2 <> "" Then
            File.Delete(deleteString2)
        End If

    End Sub

    Private Sub frm5Splash_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview is set on the form, so F1 reaches here even when a button has focus.
        If e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, HelpProvider1.HelpNamespace)
        End If
    End Sub

    Private Sub btnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbout.Click
        frm9About.Show()
        frm9About.BringToFront()
        frm9About.TopMost = True
    End Sub

    Private Sub btnReGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReGraph.Click
        regraphEnabled = True
        ' "^\s*$" matches an empty or blank name, so btnNext_Click runs twice only when
        ' frm7InputFile holds a file name. regraphEnabled stays True through both calls.
        If Not Regex.IsMatch(frm7InputFile.txtDotOut_FileName.Text, "^\s*$", RegexOptions.Compiled) Then


            g_objExcel.Visible = False
            btnReGraph.Enabled = False
            btnNext.Enabled = False
            Me.TopMost = False
            Call btnNext_Click(Me, e)
            regraphEnabled = True
        End If

        Call btnNext_Click(Me, e)
        ' Cleared so a later Next click picks a new file.
        regraphEnabled = False
    End Sub

    Public Sub frm5Splash_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        ' Mono raises Load again whenever the form is shown after Hide or gets a new handle
        ' (ShowInTaskbar); the form is set up, Excel started and the command line read only once.
        If Not g_objExcel Is Nothing Then Exit Sub
        'UPGRADE_WARNING: Dependent statement may need to be enclosed in a block. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="92AFD6AE-2CB6-403A-8B0E-2B636C1B18FA"'
        btnReGraph.Hide()
        Me.ControlBox = True
        Me.Left = 1
        Me.Top = 1 'added to ensure frm5 is at top-left of screen

        ' frm8Select is placed 28 below and 8 right of this form, i.e. at (9, 29), since the form
        ' sits at (1, 1).
        g_Top = Me.Top + 28
        g_Left = Me.Left + 8

        btnNext.Focus()
        Me.TopMost = True

        ' Excel is started before any command-line handling, with its status bar and events turned
        ' off.
        StartExcel(g_Excel_appname)
        'UPGRADE_WARNING: Couldn't resolve default property of object g_objExcel.Application. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        'UPGRADE_WARNING: Couldn't resolve default property of object g_objExcel.Application.DisplayStatusBar. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        g_objExcel.Application.DisplayStatusBar = False
        'UPGRADE_WARNING: Couldn't resolve default property of object g_objExcel.Application.EnableEvents. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        g_objExcel.Application.EnableEvents = False

        'This sub ensures that EasyGrapher can be launched directly with a specific 
        'file to graph. This file can come from a batch file. There is some
        'thought on how this will be done with DSSAT from the command line.
        '
        'Basic steps : 
        '             convert this to commma delimited
        '
        'Case 3: directories are both specified, and file may or may not exist
        'Case 1: the first argument is valid root but File path to txtdotoutfilename does not exist 
        'Case 2: input is not an acceptable path.

        ' If this program is launched from DSSAT with the output file already opened then format: "c:\dssat45", ,""C:\dssat45\Data.CDE""c:\dssat45\tools\easygrapher\example\plantgro.out, "
        If (My.Application.CommandLineArgs.Count = 0) Then
            'do nothing. The plantgro option will override this.
            Exit Sub
        End If

        ' Only the first argument is read. The list is comma separated inside it, and spaces
        ' around commas are dropped, so the whole list must arrive as one argument, e.g.
        ' "C:\DSSAT45,C:\DSSAT45\Maize,PlantGro.OUT".
        Dim myVal As String = My.Application.CommandLineArgs.Item(0)

        Dim myArr = Regex.Split(myVal, "\s*,\s*")

        ' At least three items are needed: a root folder, a data folder and one or more file
        ' names.
        If (myArr.GetUpperBound(0) < 2) Then
            Exit Sub
        End If

        ' Both of the first two items must be existing folders; otherwise nothing further happens.
        If System.IO.Directory.Exists(myArr(0)) And System.IO.Directory.Exists(myArr(1)) Then
            'have root file path and CDEfile path
            Dim i As Integer
            For i = 2 To myArr.GetUpperBound(0)
                frm7InputFile.lstCropDotOutFiles.Items.Add(myArr(i))
            Next

            'Possible error:Will fail if Root file path ends with \
            frm6DSSATLoc.lstDSSATRootchoices.Items.Insert(0, myArr(0)) 'DSSATRoot file path
            frm6DSSATLoc.lstDSSATRootchoices.SelectedIndex = 0
            ' The label file is taken to be Data.CDE in the root folder.
            frm6DSSATLoc.lstCDEchoices.Items.Insert(0, myArr(0) & "\Data.CDE") 'DSSAT CDE file path
            frm6DSSATLoc.lstCDEchoices.SelectedIndex = 0

            ' Only the first file name is examined. If it exists in the data folder it becomes the
            ' file to graph; otherwise loading stops here with the lists already filled.
            For i = 2 To myArr.GetUpperBound(0)
                If System.IO.File.Exists(myArr(1) & "\" & myArr(i)) Then
                    frm7InputFile.txtDotOut_FileName.Text = myArr(1) & "\" & myArr(i)
                    Exit For
                Else
                    Exit Sub
                End If
            Next

            ' The list is rebuilt with the chosen file's short name first, followed by the
            ' arguments minus the two folders.
            frm7InputFile.lstCropDotOutFiles.Items.Clear()

            frm7InputFile.lstCropDotOutFiles.Items.Add(ExtractShortNameFrom(frm7InputFile.txtDotOut_FileName.Text))
            frm7InputFile.lstCropDotOutFiles.Items.AddRange(myArr)
            'remove the second item from the list, since it was set in the list automatically
            'earlier.
            'Possible error The second item may not always be the directory.
            frm7InputFile.lstCropDotOutFiles.Items.Remove(myArr(0))
            frm7InputFile.lstCropDotOutFiles.Items.Remove(myArr(1))

            'since we have set all parameters, we may now continue execution from Form 7.
            'The form may now be manually closed
            frm7InputFile.btnNext.Enabled = True
            frm7InputFile.Show()

        Else
            'cannot find file directory given.
            Exit Sub
        End If

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        getMoreEmpiricalData()

    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        StartExcel(g_Excel_appname)
    End Sub

    Private Sub lblVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub BindingNavigator1_RefreshItems(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Copies a summary output into newFile under a single *RUN 1 header. YEAR, MAT, SDATDay and DAP
    ''' columns are built from the HDAT, SDAT and PDAT fields, and treatment names are joined with
    ''' underscores. -99 becomes 0, and the columns between column 30 and SDAT are removed.
    ''' </summary>
    Public Sub formatSummaryFile(ByVal oldFile As String, ByVal newFile As String)
        Dim ExpNo As String = ""
        Dim HDATLoc As Integer = 0
        Dim TNAMLoc As Integer = 0
        Dim line As String = ""
        Dim WholeLine As String = ""
        Dim ExpName As String = ""
        Dim oldFileReader As New System.IO.StreamReader(oldFile)
        Dim totLines As New ArrayList
        Dim index As Integer = 0
        Dim newFileWriter As New System.IO.StreamWriter(newFile)
        Dim SDATLoc As Integer = 0
        Dim PDATLoc As Integer
        Dim AdjustedColHeader As Integer

        Dim YEARS As Integer()
        Dim SDATDay As Integer()
        Dim MAT As Integer()
        Dim DAP As Integer()
        Dim i As Integer
        Dim j As Integer

        Try
            'Finding the number of runs
            index = 0
            line = oldFileReader.ReadLine
            ' Takes the 8 characters starting two after the first colon as the experiment name and the
            ' next 2 as its number. With the colon at column 10, these are columns 12–19 and 20–21.
            For i = 1 To line.Length
                ' name of experiment file
                'UPGRADE_WARNING: Couldn't resolve default property of object Mid(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6B35FFD5-8C3C-478E-82D7-932D2C1229DC"'
                If Mid(line, i, 1) = ":" Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object Mid(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6B35FFD5-8C3C-478E-82D7-932D2C1229DC"'
                    ExpName = Mid(line, i + 2, 8)
                    'UPGRADE_WARNING: Couldn't resolve default property of object Mid(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6B35FFD5-8C3C-478E-82D7-932D2C1229DC"'
                    ExpNo = Mid(line, i + 10, 2)
                    Exit For
                End If
            Next
            'UPGRADE_WARNING: Couldn't resolve default property of object newFileWriter. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            newFileWriter.WriteLine(line)
            'UPGRADE_WARNING: Couldn't resolve default property of object newFileWriter. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            newFileWriter.WriteLine()     ' WritLine() for a blank line.
            'UPGRADE_WARNING: Couldn't resolve default property of object newFileWriter. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            newFileWriter.WriteLine("*RUN  1")
            'UPGRADE_WARNING: Couldn't resolve default property of object newFileWriter. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            newFileWriter.WriteLine("")
            'UPGRADE_WARNING: Couldn't resolve default property of object newFileWriter. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            newFileWriter.WriteLine(" EXPERIMENT        : " & ExpName & " " & ExpNo & " ")
            'UPGRADE_WARNING: Couldn't resolve default property of object newFileWriter. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            newFileWriter.WriteLine()
            ' The second line is skipped and the third is copied; the fourth holds the column labels.
            oldFileReader.ReadLine()
            'UPGRADE_WARNING: Couldn't resolve default property of object newFileWriter. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            newFileWriter.WriteLine(oldFileReader.ReadLine())
            ' All column positions below are measured in this original label line.
            WholeLine = oldFileReader.ReadLine()
            ' Counts only the data rows after the labels. index is the row count, and the arrays use
            ' slots 1 to index.
            Do While Not oldFileReader.EndOfStream
                line = oldFileReader.ReadLine
                index = index + 1
            Loop
            oldFileReader.Close()
            'this is just a way of counting the total number of lines
            oldFileReader = New System.IO.StreamReader(oldFile)
            ' Reopened to read from the top; skipping four lines puts the reader on the first data
            ' row.
            For i = 1 To 4
                oldFileReader.ReadLine()
            Next

            'UPGRADE_WARNING: Lower bound of array lines was changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE1-AEA8-40B2-A4DD-4158A4BA87EC"'
            Dim lines(index) As String
            'UPGRADE_WARNING: Lower bound of array DAP was changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE1-AEA8-40B2-A4DD-4158A4BA87EC"'
            'UPGRADE_WARNING: Lower bound of array MAT was changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE1-AEA8-40B2-A4DD-4158A4BA87EC"'
            'UPGRADE_WARNING: Lower bound of array SDATDay was changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE1-AEA8-40B2-A4DD-4158A4BA87EC"'
            ReDim DAP(index), YEARS(index), MAT(index), SDATDay(index)
            ' InStr positions are 1-based and 0 when a label is missing.
            PDATLoc = InStr(WholeLine, "PDAT")
            HDATLoc = InStr(WholeLine, "HDAT")
            SDATLoc = InStr(WholeLine, "SDAT")
            TNAMLoc = InStr(WholeLine, "TNAM")
            'now to remove the spaces by using underscores
            For i = TNAMLoc + 5 To WholeLine.Length
                If Not (Mid(WholeLine, i, 1) = " ") Then
                    AdjustedColHeader = i
                    Exit For
                End If
            Next

            ' Now, trying to shorten Year DOY DAS      DAP to YEAR DOY DAS   DAP
            ' And then after that, chop off the treatment name column between
            ' TNAM
            '
            ' Revising DAP column in Summary

            WholeLine = "@YEAR DOY  DAS   DAP    " & Mid(WholeLine, 5)
            ' The new prefix is 24 characters and replaces the first 4, so every original column moves
            ' 20 to the right and SDATLoc+20 is where SDAT now starts. Header columns from 31 up to
            ' that point are dropped.
            WholeLine = Mid(WholeLine, 1, 30) + Mid(WholeLine, SDATLoc + 20)
            WholeLine = Replace(WholeLine, "RUNNO", "TREAT")

            newFileWriter.WriteLine(WholeLine)

            For i = 1 To index
                'Read crop model's summary output file.
                lines(i) = oldFileReader.ReadLine

                ' Each value is the last three of the four characters starting at its header's column.
                SDATDay(i) = CInt(Microsoft.VisualBasic.Right(Mid(lines(i), SDATLoc, 4), 3))
                DAP(i) = CInt(Microsoft.VisualBasic.Right(Mid(lines(i), PDATLoc, 4), 3))
                ' HDAT is read as a seven-digit field starting three columns left of its header. The
                ' first four digits give the year and the last three give MAT; for example, 1982110
                ' gives 1982 and 110.
                MAT(i) = CInt(Microsoft.VisualBasic.Right(Mid(lines(i), HDATLoc, 4), 3))
                YEARS(i) = CInt(Microsoft.VisualBasic.Left(Mid(lines(i), HDATLoc - 3, 7), 4))

                For j = TNAMLoc To (AdjustedColHeader)
                    ' Spaces inside the treatment name become underscores so the name stays one field.
                    ' The scan stops at the first double space, a tab, or one column before the next
                    ' header, and only that span is rewritten, e.g. "Low N  " becomes "Low_N  ".
                    If Mid(lines(i), j, 2) = "  " Or Mid(lines(i), j, 1) = Chr(9) Or j = AdjustedColHeader - 1 Then
                        Mid(lines(i), TNAMLoc, j - TNAMLoc) = Replace(lines(i), " ", "_", TNAMLoc, j - TNAMLoc)
                        Exit For
                    End If
                Next
                ' The procedure could produce an abnormal result when some
                ' treatment names are devoid of spaces ofter get replaced
                ' by "_". Therefore, it is very important to specify the end
                '  of TNAM.
            Next i
            oldFileReader.Close()
            oldFileReader.Dispose()

            '29th oct 2009
            'Revised DAP column; using day after planting obtained from PDAT.
            For i = 1 To index
                WholeLine = " " & MAT(i) & "  " & _
                SDATDay(i) & "   " & DAP(i) & lines(i)
                ' The year text is blanked with four spaces wherever it starts a date, that is
                ' where three digits follow, keeping the width. The next line puts the year once
                ' at the front.
                WholeLine = Regex.Replace(WholeLine, CStr(YEARS(i)) & "(?=\d\d\d)", "    ")

                WholeLine = " " + (CStr(YEARS(i))) + WholeLine
                ' InStr gives 0 when the text is absent, which equals False. "-99" becomes "  0" of
                ' the same width, so missing summary values are graphed as zero.
                While InStr(1, WholeLine, "-99") <> False
                    WholeLine = Replace(WholeLine, "-99", "  0")
                End While

                '19th aug 2008 - there was no real space between colums (ie, SDAT and TNAM)
                WholeLine = Mid(WholeLine, 1, 30) + Mid(WholeLine, SDATLoc + 21)

                newFileWriter.WriteLine(WholeLine)
            Next i
        Finally
            oldFileReader.Close()
            newFileWriter.Close()
            newFileWriter.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Copies an evaluation output from its *EVAL line into newFile. The copy gets a single *RUN 1
    ''' header and a leading YEAR column, the run column is dropped, and placeholder values become
    ''' -99.
    ''' </summary>
    Public Sub formatEvaluateFile(ByVal oldFile As String, ByVal newFile As String)
        Dim ExpNo As String = ""
        Dim ExpName As String = ""
        Dim index As Integer = 0
        Dim line As String = ""
        Dim oldFileReader As New System.IO.StreamReader(oldFile)
        Dim totlines As String = ""
        Dim runCount As Integer
        Dim lines() As String = Nothing
        Dim YEARS() As Integer = Nothing
        Dim TailLoc As Integer = 0
        Dim TNAMLoc As Integer = 0
        Dim TNLen As Integer
        Dim newFileWriter As New System.IO.StreamWriter(newFile)
        Dim tmpStr As String = ""
        Try
            'find start of output summary for evaluate file
            index = 0
            totlines = ""


            ' Lines before the first one containing "*EVAL" are skipped and not copied.
            While Not totlines.Contains("*EVAL")
                totlines = oldFileReader.ReadLine
            End While
            For runCount = 1 To totlines.Length
                ' name of experiment file
                'UPGRADE_WARNING: Couldn't resolve default property of object Mid(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6B35FFD5-8C3C-478E-82D7-932D2C1229DC"'
                If Mid(totlines, runCount, 1) = ":" Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object Mid(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6B35FFD5-8C3C-478E-82D7-932D2C1229DC"'
                    ExpName = Mid(totlines, runCount + 2, 8)
                    'UPGRADE_WARNING: Couldn't resolve default property of object Mid(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6B35FFD5-8C3C-478E-82D7-932D2C1229DC"'
                    ExpNo = Mid(totlines, runCount + 10, 2)
                    Exit For

                End If
            Next
            'UPGRADE_WARNING: Couldn't resolve default property of object newFileWriter. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            newFileWriter.WriteLine(totlines)
            'UPGRADE_WARNING: Couldn't resolve default property of object newFileWriter. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            newFileWriter.WriteLine()     ' WritLine() for a blank line.
            'UPGRADE_WARNING: Couldn't resolve default property of object newFileWriter. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            newFileWriter.WriteLine("*RUN  1")
            'UPGRADE_WARNING: Couldn't resolve default property of object newFileWriter. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            newFileWriter.WriteLine("")
            'UPGRADE_WARNING: Couldn't resolve default property of object newFileWriter. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            newFileWriter.WriteLine(" EXPERIMENT        : " & ExpName & " " & ExpNo & " ")
            'UPGRADE_WARNING: Couldn't resolve default property of object newFileWriter. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            newFileWriter.WriteLine()

            ' After the *EVAL line, one line is skipped and the next is taken as the column labels.
            oldFileReader.ReadLine()
            totlines = oldFileReader.ReadLine()

            While Not oldFileReader.EndOfStream
                line = oldFileReader.ReadLine()
                index = index + 1
            End While

            oldFileReader.Close()
            'this is just a way of counting the total number of lines
            oldFileReader = New System.IO.StreamReader(oldFile)
            'UPGRADE_WARNING: Lower bound of array YEARS was changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE1-AEA8-40B2-A4DD-4158A4BA87EC"'
            ReDim YEARS(index)


            tmpStr = ""
            ' Reading again from the top, this stops just past the "@RUN" label line so the next read
            ' is the first data row.
            Do While True
                tmpStr = oldFileReader.ReadLine
                runCount = runCount + 1
                If tmpStr.ToUpper.Contains("@RUN") Then
                    Exit Do
                End If
            Loop

            'UPGRADE_WARNING: Lower bound of array lines was changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE1-AEA8-40B2-A4DD-4158A4BA87EC"'
            ReDim lines(index)

            If (totlines.ToUpper.Contains("TRTNO")) Then
                ' "   TN" is the same five characters wide as TRTNO, so later column positions do not
                ' shift.
                totlines = Replace(totlines, "TRTNO", "   TN") ' Format A Summary File (OSU) from TRTNO to TN.
            End If

            'finding the lengths is not a general way to parse the string
            TNAMLoc = totlines.IndexOf("TN")
            TNLen = totlines.IndexOf("CR") - totlines.IndexOf("TN") + 1 'to find length of TRT column
            TailLoc = totlines.IndexOf("CR") + 4
            totlines = "@YEAR    " + Mid(totlines, 2, 3) + Mid(totlines, TNAMLoc, TNLen) + Mid(totlines, TailLoc) ' Removing RUNNO and adding TRTNO and attaching YEAR to the begining of the string.
            totlines = Replace(totlines, "RUN", "TREAT")

            newFileWriter.WriteLine(totlines)

            ' Each row takes its year from the two digits at columns 10–11, with century 19
            ' above 50 and 20 otherwise, so 82 becomes 1982 and 05 becomes 2005. The row is
            ' rebuilt from columns 1–5, the treatment span and the tail from TailLoc, matching
            ' the header slices.
            For runCount = 1 To index
                ' Read summary output file.
                lines(runCount) = oldFileReader.ReadLine
                'UPGRADE_WARNING: Couldn't resolve default property of object YEARS(runCount). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                'UPGRADE_WARNING: Couldn't resolve default property of object Mid(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6B35FFD5-8C3C-478E-82D7-932D2C1229DC"'
                YEARS(runCount) = CInt(If(Val(Mid(lines(runCount), 10, 2)) > 50, "19", "20") & Mid(lines(runCount), 10, 2)) ' Temporarirly extracting and saving the YEAR into the array - YEARS().
                'UPGRADE_WARNING: Couldn't resolve default property of object Mid(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6B35FFD5-8C3C-478E-82D7-932D2C1229DC"'
                lines(runCount) = " " & YEARS(runCount) & "    " & Mid(lines(runCount), 1, 5) & Mid(lines(runCount), TNAMLoc, TNLen) & Mid(lines(runCount), TailLoc) ' Inserting the saved YEAR into lines().
            Next

            oldFileReader.Close()
            oldFileReader.Dispose()

            ' Longer patterns go first. "*****.**" contains "*.*", so reversing the two would leave
            ' stray asterisks such as "****-99*".
            For runCount = 1 To index
                totlines = lines(runCount)
                ' Each Replace repeats until the text is gone because one pass misses overlapping
                ' hits. For example, " . . " needs two passes, and "-9999" needs two passes to reach
                ' "-99".
                Do While InStr(1, totlines, "*****.**") <> False
                    ' Replacing the invalid value ("*****.**") with "-99" for best understands in graph.
                    totlines = Replace(totlines, "*****.**", "-99")
                Loop
                Do While InStr(1, totlines, "*.*") <> False
                    ' Replaciing another invalid value ( "*.*" ) with " -99"
                    totlines = Replace(totlines, "*.*", "-99")
                Loop
                Do While InStr(1, totlines, " . ") <> False
                    ' Replaciing another invalid value ( " . " ) with " -99"
                    totlines = Replace(totlines, " . ", " -99 ")
                Loop
                Do While InStr(1, totlines, "-999") <> False
                    ' Replaciing another invalid value ( " -999 " ) with  -99"
                    totlines = Replace(totlines, "-999", "-99")
                Loop
                Do While InStr(1, totlines, "-99.0") <> False
                    ' Replacing invalid value ( -99.0 ) with  -99"
                    totlines = Replace(totlines, "-99.0", "-99")
                Loop
                Do While InStr(1, totlines, "****") <> False
                    ' Replaciing another invalid value ( "****" ) with " -99"
                    totlines = Replace(totlines, "****", "-99")
                Loop
                newFileWriter.WriteLine(totlines)
            Next
        Finally
            oldFileReader.Close()
            newFileWriter.Close()
            newFileWriter.Dispose()
        End Try
    End Sub

End Class
End Namespace

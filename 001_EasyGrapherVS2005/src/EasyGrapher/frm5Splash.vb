' Runs the start window of a graphing tool: the Next button asks for a model output file, decides
' from its name whether it can be graphed, and for summary, evaluation and soil nitrogen balance
' files first writes a reformatted copy whose name ends in _new.OUT. The chosen path goes into
' dssatOutFile, and the SUMMARY, EVALUATE, HARROW and RZ flags record its kind before
' BuildDataGlobals and the selection form frm8Select take over. formatSummaryFile and
' formatNitrogenFile write tables that lead with YEAR, DOY, DAS and DAP columns.
' formatNitrogenFile reformats the Summary.OUT beside the chosen file and reports a missing one
' through noSummary. Generated copies are tracked in deleteString and deleteString2, which are
' deleted before each new selection and when the form closes, after the Excel COM objects are
' released.
Imports System.Text.RegularExpressions

Namespace EasyGrapher
Friend Class frm5Splash
    Inherits System.Windows.Forms.Form
    Const dssatVersion As Integer = 47
    ''' <summary>
    ''' Kind flags read after a file is chosen; SUMMARY and EVALUATE are cleared again when the
    ''' selection form is cancelled.
    ''' </summary>
    Public SUMMARY, EVALUATE, HARROW, RZ As Boolean
    ''' <summary>
    ''' noSummary is set by formatNitrogenFile and read and cleared by btnNext_Click; fromRegraph
    ''' makes btnNext_Click skip the file dialog.
    ''' </summary>
    Dim noSummary, fromRegraph As Boolean

    Public dssatOutFile As String = ""
    ''' <summary>
    ''' Paths of generated _new.OUT copies: deleteString holds summary and nitrogen copies,
    ''' deleteString2 holds evaluation copies.
    ''' </summary>
    Dim deleteString As String = ""
    Dim deleteString2 As String = ""
    Public dir As String = ""

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Dim strEasyGrapherPath As String = "C:\DSSAT" & dssatVersion & "\Tools\EasyGrapher\"
        Dim OpenFileDialogResult As DialogResult

        ' If the label file is missing, the example label file under the tool folder is used
        ' instead; if that is missing too, the program stops.
        If Not (IO.File.Exists(str_CDEDir)) Then
            MessageBox.Show("Variable label file (DATA.CDE) was not found in the C:\DSSAT" & dssatVersion & "\ folder, Example_DATA.CDE from .\Tools\EasyGrapher\ will be used for graph labels", "No label file found", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.Show()
            str_CDEDir = strEasyGrapherPath & "Examples\Example_DATA.CDE"
            If Not (IO.File.Exists(str_CDEDir)) Then
                MessageBox.Show("Variable code file also missing, please re-install.", "No label file found", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Application.Exit does not end this method by itself, so Exit Sub keeps the rest
                ' from running.
                Application.Exit()
                Exit Sub
            End If
        End If

        If (fromRegraph = False) Then
            ' Later assignments override earlier ones, so the starting folder priority is the last
            ' used folder, then the InstallDirectory variable, then the fixed install folder.
            If My.Computer.FileSystem.DirectoryExists("C:\DSSAT" & dssatVersion) Then
                ofdDataSelect.InitialDirectory = "C:\DSSAT" & dssatVersion
            End If
            ' The Try keeps a failing environment lookup from stopping the dialog; the error only
            ' goes to debug output.
            Try
                Dim environmentPath As String = Environment.GetEnvironmentVariable("InstallDirectory")
                If My.Computer.FileSystem.DirectoryExists(environmentPath) Then
                    ofdDataSelect.InitialDirectory = environmentPath
                End If
            Catch ex As Exception
                Debug.WriteLine(ex.Message)
            End Try
            If Not (g_OFDpath = "") Then
                ofdDataSelect.InitialDirectory = g_OFDpath
            End If
' The GoTo jumps back here after an unsupported file, a missing summary file or a file that
' BuildDataGlobals marks as having no data. A jump here even in regraph mode brings the dialog
' back.
restart:
            ofdDataSelect.FileName = ""
            ofdDataSelect.Title = "Open Output File"
            ofdDataSelect.Filter = "OUT Files(*.OUT)|*.OUT|All files (*.*)|*.*"

            ' Removes the copies generated by the previous selection before a new one can replace
            ' them.
            If (IO.File.Exists(deleteString) And (deleteString <> "")) Then
                IO.File.Delete(deleteString)
            End If
            If (IO.File.Exists(deleteString2) And (deleteString2 <> "")) Then
                IO.File.Delete(deleteString2)
            End If
            OpenFileDialogResult = ofdDataSelect.ShowDialog()
            If OpenFileDialogResult = Windows.Forms.DialogResult.OK Then
                g_OFDpath = ofdDataSelect.FileName
                ' Keeps only the folder for the next dialog, e.g. "C:\X\Y\PlantGro.OUT": the last
                ' backslash is at index 6, so Remove(6, 13) leaves "C:\X\Y".
                g_OFDpath = g_OFDpath.Remove(g_OFDpath.LastIndexOf("\"), g_OFDpath.Length - g_OFDpath.LastIndexOf("\"))
                ' The name is uppercased so the checks ignore case; Contains matches anywhere in
                ' the name and the first matching branch wins, so the order of the branches
                ' decides the kind.
                Dim strOfdFile As String = UCase(ofdDataSelect.SafeFileName)
                If (strOfdFile.Contains("PLANTGR")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains("PLANTC")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains("SOILWAT") And Not strOfdFile.Contains("BAL")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains("SOILTEMP")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains("SOILORG")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains("SOILNI") And Not strOfdFile.Contains("BAL")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains("PLANTN") And Not strOfdFile.Contains("BAL")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains("WEATHER")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains("SOMLITC")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains("SOMLITN")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains("ET.OUT") And Not strOfdFile.Contains("MILLET")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains("\ET.OUT")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains("ETPHOT.OUT")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains("MULCH")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains("MGMTOPS")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains(".OSW")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains(".OLN")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains(".OLC")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains(".OSC")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains(".OSN")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains(".OPN")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains(".OPG")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains(".OPC")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains(".OMO")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains(".OTS")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains(".OWE")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains(".OEB")) Then
                    dssatOutFile = ofdDataSelect.FileName
                ElseIf (strOfdFile.Contains("HARROW")) Then
                    dssatOutFile = ofdDataSelect.FileName
                    HARROW = True
                ElseIf (strOfdFile.Contains("RZ.OUT")) Then
                    dssatOutFile = ofdDataSelect.FileName
                    RZ = True
                ElseIf (strOfdFile.Contains("SOLNBALSUM") And Not strOfdFile.Contains("_NEW.OUT")) Then
                    Dim NewFile As String
                    NewFile = ofdDataSelect.FileName.Substring(0, ofdDataSelect.FileName.Length - 4) & "_new.OUT"
                    formatNitrogenFile(ofdDataSelect.FileName, NewFile)
                    ' With no Summary.OUT beside the file, nothing is plotted and the dialog is
                    ' shown again.
                    If noSummary = True Then
                        MessageBox.Show("No summary file found, this file cannot be plotted")
                        noSummary = False
                        GoTo restart
                    Else
                        dssatOutFile = NewFile
                        deleteString = NewFile
                        SUMMARY = True
                    End If
                ElseIf (strOfdFile.Contains("SUMMARY") Or strOfdFile.Contains(".OSU")) And Not strOfdFile.Contains("_NEW.OUT") Then
                    Dim NewFile As String
                    NewFile = ofdDataSelect.FileName.Substring(0, ofdDataSelect.FileName.Length - 4) & "_new.OUT"
                    formatSummaryFile(ofdDataSelect.FileName, NewFile)
                    dssatOutFile = NewFile
                    deleteString = NewFile
                    SUMMARY = True
                ElseIf (strOfdFile.Contains("EVALUATE") Or strOfdFile.Contains(".OEV")) And Not strOfdFile.Contains("_NEW.OUT") Then
                    Dim NewFile As String
                    NewFile = ofdDataSelect.FileName.Substring(0, ofdDataSelect.FileName.Length - 4) & "_new.OUT"
                    formatEvaluateFile(ofdDataSelect.FileName, NewFile)
                    dssatOutFile = NewFile
                    deleteString2 = NewFile
                    EVALUATE = True
                Else
                    dssatOutFile = ""
                End If
                If (strOfdFile.Contains("RZ.OUT")) Then
                    RZ = True
                End If
                ' Any name that matched no branch leaves dssatOutFile empty and sends the user
                ' back to the dialog.
                If (dssatOutFile = "") Then
                    MessageBox.Show("You have selected a file that is not supported. Please select another file.")
                    GoTo restart
                End If
            Else
                Exit Sub
            End If
        End If

        ' In regraph mode dssatOutFile still holds the last file, and a cancel had cleared SUMMARY
        ' and EVALUATE, so the flags are restored by matching it against the tracked copies.
        If (dssatOutFile = deleteString) Then
            SUMMARY = True
        ElseIf (dssatOutFile = deleteString2) Then
            EVALUATE = True
        End If

        BuildDataGlobals(dssatOutFile)

        If isData = False Then
            GoTo restart
        End If

        Load_frm8Select_Checklists()

        frm8Select.btnGraph.Enabled = True
        frm8Select.btnSelectAll.Enabled = True
        frm8Select.btnReset.Enabled = True

        Me.ShowInTaskbar = False
        frm8Select.Top = g_Top
        frm8Select.Left = g_Left
        Me.WindowState = FormWindowState.Normal

        ' Modal, so the cancel check below runs only after the selection form closes.
        frm8Select.ShowDialog()

        ' After a cancel, Regraph is enabled so the same file can be graphed again without the
        ' dialog.
        If (frm8Select.DialogResult = System.Windows.Forms.DialogResult.Cancel) Then
            frm8Select.Close()
            btnReGraph.Enabled = True
            SUMMARY = False
            EVALUATE = False
        End If

        GC.Collect()

    End Sub

    Private Sub btnExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each Excel object is released in turn; any exception from the release calls is only written
    ''' to debug output, and the generated copies are deleted afterwards either way.
    ''' </summary>
    Private Sub frm5Splash_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ReleaseExcel(g_objExcel)
        g_objExcel = Nothing
        Try
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objworksheet2)
            objworksheet2 = Nothing
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(g_objWorkBook)
            g_objWorkBook = Nothing
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(g_Books)
            g_Books = Nothing
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try
        If (IO.File.Exists(deleteString) And (deleteString <> "")) Then
            IO.File.Delete(deleteString)
        End If
        If (IO.File.Exists(deleteString2) And (deleteString2 <> "")) Then
            IO.File.Delete(deleteString2)
        End If
        GC.Collect()
    End Sub

    Private Sub frm5Splash_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            System.Windows.Forms.Help.ShowHelp(Me, HelpProvider1.HelpNamespace)
        End If
    End Sub

    Private Sub btnAbout_Click(sender As Object, e As EventArgs) Handles btnAbout.Click
        frm9About.Show()
        frm9About.BringToFront()
        frm9About.TopMost = True
    End Sub

    ''' <summary>
    ''' The flag is set only for the length of the call, so a later Next click shows the dialog
    ''' again.
    ''' </summary>
    Private Sub btnReGraph_Click(sender As Object, e As EventArgs) Handles btnReGraph.Click
        fromRegraph = True
        btnNext_Click(Me, e)
        fromRegraph = False
    End Sub

    Public Sub frm5Splash_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        str_CDEDir = "C:\DSSAT" & dssatVersion & "\Data.CDE"
        lblCopyRightDate.Text = "August 24, 2018"

        Dim strEasyGrapherPath As String = "C:\DSSAT" & dssatVersion & "\Tools\EasyGrapher\"

        ' The selection form is later placed at these offsets from the splash window's position.
        g_Top = Top + 28
        g_Left = Left + 8
        btnNext.Focus()
    End Sub

    ''' <summary>
    ''' Rewrites a summary file into a table whose row keys are the year and a day count running
    ''' from the first row's year. The rows go through the scratch files tmp.txt and tmp2.txt in the
    ''' working folder.
    ''' </summary>
    Public Sub formatSummaryFile(oldFile As String, newFile As String)
        Dim hdatLoc As Integer
        Dim expNumber, cropCode As String
        expNumber = ""
        cropCode = ""
        Dim line, tmp As String
        Dim sr As New IO.StreamReader(oldFile)
        Dim sr2 As IO.StreamReader = Nothing
        Dim w As New IO.StreamWriter("tmp.txt")
        Dim w2 As IO.StreamWriter = Nothing
        Try
            Dim j2 As Integer
            Dim x, l, k, n As Integer
            Dim temp(), trtName() As String
            Dim i As Integer
            Dim pdatDay(), hdatDay(), sdatDay(), plantingYear() As Integer
            Dim sdatLoc, k2 As Integer
            Dim year As Integer
            year = -99
            n = 0
            ' Finds the first ':' on the first line; Mid is 1-based, so with ':' at position 10
            ' expNumber is characters 12 to 19 and cropCode characters 20 to 21.
            line = sr.ReadLine()
            For i = 1 To line.Length Step 1
                If (Mid(line, i, 1)) = ":" Then
                    expNumber = Mid(line, i + 2, 8)
                    cropCode = Mid(line, i + 10, 2)
                    Exit For
                End If
            Next

            w.WriteLine(line)
            w.WriteLine()
            w.WriteLine("*RUN  1")
            w.WriteLine("")
            w.WriteLine(" EXPERIMENT        : " & expNumber & " " & cropCode & " ")
            w.WriteLine()
            ' Skips line two, copies line three and keeps line four as the column header that the
            ' PDAT, HDAT, SDAT and TNAM positions come from.
            sr.ReadLine()
            w.WriteLine(sr.ReadLine())

            ' The loop counts the lines after the header, and n sizes every per-row array; the
            ' file is then reopened and four lines skipped so the next read is the first data row.
            tmp = sr.ReadLine()
            Do Until sr.EndOfStream = True
                Debug.WriteLine(line)
                line = sr.ReadLine()
                n += 1
            Loop
            sr.Close()

            sr = New System.IO.StreamReader(oldFile)
            For k = 1 To 4 Step 1
                sr.ReadLine()
            Next

            ReDim temp(n - 1)
            ReDim pdatDay(n - 1)
            ReDim plantingYear(n - 1)
            ReDim hdatDay(n - 1)
            ReDim sdatDay(n - 1)
            ReDim trtName(n - 1)
            ' InStr is 1-based and gives 0 when a header name is missing.
            k2 = InStr(tmp, "PDAT", CompareMethod.Binary)
            hdatLoc = InStr(tmp, "HDAT", CompareMethod.Binary)
            sdatLoc = InStr(tmp, "SDAT", CompareMethod.Binary)
            k = InStr(tmp, "TNAM", CompareMethod.Binary)

            For l = k + 5 To tmp.Length
                If Mid(tmp, l, 1) <> " " And Mid(tmp, l, 1) <> "." Then
                    x = l
                    Exit For
                End If
            Next
            ' Replaces the first four header characters with a 29-character prefix, so each
            ' original position p moves to p+25; Mid(tmp, sdatLoc + 25) is therefore the original
            ' header from SDAT onward, after the first 36 characters.
            tmp = "@YEAR DOY  DAS   DAP   TNAME " & Mid((tmp), 5)

            tmp = Mid(tmp, 1, 36) & Mid(tmp, sdatLoc + 25)
            ' "RUN  " has the same width as "RUNNO", so columns stay aligned.
            If Not (UCase(oldFile)).Contains("SEQUENCE") Then
                tmp = Replace(tmp, "RUNNO", "RUN  ")
            End If
            w.WriteLine(tmp)

            For l = 0 To n - 1
                temp(l) = sr.ReadLine()
                ' Substring is 0-based, hence k - 1. Inner spaces become underscores so the
                ' 25-character name stays one token when rows are split on whitespace.
                trtName(l) = temp(l).Substring(k - 1, 25).Trim.Replace(" ", "_").PadRight(25)
                ' A date is read as seven digits ending three after its header column, e.g.
                ' "1982057" with PDAT at 10: Mid(...,7,7) gives year 1982 and Mid(...,10,4) gives
                ' "2057", whose right three digits give day 57. A non-numeric field makes CInt
                ' throw.
                sdatDay(l) = CInt(Strings.Right(Mid(temp(l), sdatLoc, 4), 3))
                pdatDay(l) = CInt(Strings.Right(Mid(temp(l), k2, 4), 3))
                hdatDay(l) = CInt(Strings.Right(Mid(temp(l), hdatLoc, 4), 3))
                plantingYear(l) = CInt(Strings.Left(Mid(temp(l), k2 - 3, 7), 4))
            Next

            sr.Close()
            sr.Dispose()

            For k = 0 To n - 1 Step 1
                ' Each row starts with the harvest, start and planting days under the DOY, DAS and
                ' DAP headers, then the treatment name and the whole original row.
                tmp = " " & hdatDay(k).ToString("000") & "  " & sdatDay(k).ToString("000") & "   " & pdatDay(k).ToString("000") & "   " & trtName(k) & temp(k)
                ' The lookahead removes only the year part of seven-digit dates in the planting
                ' year or the next year, e.g. "1982120" becomes four spaces and "120".
                tmp = Regex.Replace(tmp, plantingYear(k).ToString("0000") & "(?=\d\d\d)|" & (plantingYear(k) + 1).ToString("0000") & "(?=\d\d\d)", "    ")
                tmp = " " & plantingYear(k) & tmp

                ' "  0" has the same width as "-99", so missing values become zeros without
                ' shifting columns.
                Do Until (InStr(1, tmp, "-99") = 0)
                    tmp = Replace(tmp, "-99", "  0")
                Loop

                ' Cuts the row at 57 characters and resumes 49 past the original SDAT column.
                tmp = Mid(tmp, 1, 57) & " " & Mid(tmp, sdatLoc + 49)
                w.WriteLine(tmp)
            Next
            w.Close()
            w.Dispose()

            ' File.Copy without overwrite throws if the target exists, so any old tmp2.txt is
            ' deleted first.
            If (IO.File.Exists("tmp2.txt")) Then
                IO.File.Delete("tmp2.txt")
            End If
            System.IO.File.Copy("tmp.txt", "tmp2.txt")
            w2 = New IO.StreamWriter(newFile)
            sr2 = New IO.StreamReader("tmp2.txt")
            tmp = sr2.ReadLine()
            ' Lines up to and including the first '@' header are copied unchanged.
            Do Until tmp.Contains("@")
                w2.WriteLine(tmp)
                tmp = sr2.ReadLine()
            Loop
            w2.WriteLine(tmp)

            Dim arr() As String
            Dim continous2 As Integer
            Dim temp4 As String

            temp4 = ""

            ' The loop also ends when a trimmed row is empty.
            Do Until sr2.EndOfStream = True Or tmp = ""
                temp4 = ""
                tmp = sr2.ReadLine().Trim()
                arr = Regex.Split(tmp, "\s+|[0-9]-")
                '----------------------------------------------
                'This is to calculate the continuous day from 
                'the first day.
                If (year = -99) Then
                    ' The first row's year is the base year for the running day count.
                    year = CInt(arr(0))
                End If
                'This is to leap year.
                continous2 = CInt(arr(1)) + (CInt(arr(0)) - year) * 365
                ' The count adds one day for each year before the row's year that is divisible by
                ' 4. E.g. base 1982: a 1985 row with day 10 gives 10 + 3 × 365 = 1105, plus 1 for
                ' 1984, so 1106.
                For j2 = year To CInt(arr(0)) - 1 Step 1
                    If (j2 Mod 4) = 0 Then
                        continous2 += 1
                    End If
                Next
                arr(1) = continous2.ToString

                ' The third column takes the eighth token of the row.
                arr(2) = arr(7)

                ' Each token is padded to at least five characters and followed by a space; longer
                ' tokens are kept whole.
                For k2 = 0 To arr.Length - 1 Step 1
                    temp4 += arr(k2).Trim.PadRight(5)
                    temp4 += " "
                Next
                w2.WriteLine(temp4)
            Loop
            w2.Close()
            sr2.Close()
            w2.Dispose()
            sr2.Dispose()
            IO.File.Delete("tmp.txt")
            IO.File.Delete("tmp2.txt")
        Finally
            sr.Dispose()
            w.Dispose()
            If sr2 IsNot Nothing Then sr2.Dispose()
            If w2 IsNot Nothing Then w2.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Rewrites an evaluation file into a table with year, run, TN and RN columns followed by its
    ''' value columns.
    ''' </summary>
    Public Sub formatEvaluateFile(oldFile As String, newFile As String)
        Dim eof, evaluateFile, expNumber, cultNumber, trueName As String
        Dim reader As New IO.StreamReader(oldFile)
        Dim varName() As String
        expNumber = ""
        cultNumber = ""
        eof = ""
        Dim j As Integer
        Dim k As Integer
        Dim writer As New IO.StreamWriter(newFile)
        Try
            k = 0
            eof = ""
            ' Reads until the first line containing "*EVAL"; the experiment and crop codes come
            ' from it the same way as in formatSummaryFile.
            Do Until eof.Contains("*EVAL")
                eof = reader.ReadLine()
            Loop

            For j = 1 To eof.Length Step 1
                If (Mid(eof, j, 1)) = ":" Then
                    expNumber = Mid(eof, j + 2, 8)
                    cultNumber = Mid(eof, j + 10, 2)
                    Exit For
                End If
            Next

            writer.WriteLine(eof)
            writer.WriteLine()
            writer.WriteLine("*RUN  1")
            writer.WriteLine("")
            writer.WriteLine(" EXPERIMENT        : " & expNumber & " " & cultNumber & " ")

            writer.WriteLine()
            reader.ReadLine()
            evaluateFile = reader.ReadLine()
            Do Until reader.EndOfStream
                eof = reader.ReadLine()
                k += 1
            Loop

            reader.Close()
            ' Reopened to scan again from the top for the "@RUN" header, compared in upper case.
            reader = New IO.StreamReader(oldFile)
            trueName = ""
            Dim m As Integer = 0
            Do Until trueName.ToUpper.Contains("@RUN")
                trueName = reader.ReadLine()
                m += 1
            Loop

            ' The header's first five names are replaced; the fifth is emptied so that column
            ' vanishes, as each data row does below. Names are joined with no separator because
            ' each carries its own padding.
            varName = Regex.Split(trueName, "\s+|[0-9]-")
            varName(0) = "@YEAR"
            varName(1) = "    RUN  "
            varName(2) = " TN"
            varName(3) = " RN"
            varName(4) = ""

            Dim j2 As Integer
            For j2 = 5 To varName.Length - 1 Step 1
                varName(j2) = varName(j2).Trim.PadLeft(8)
            Next

            Dim string1 As String = String.Join("", varName)
            writer.WriteLine(string1)

            Dim tmp As String
            tmp = string1
            Dim arr() As String
            Dim string3 As String
            Do Until reader.Peek = -1
                trueName = reader.ReadLine()
                ' Blank, comment ('!') and section ('*') lines are skipped; any later '@' header
                ' is copied unchanged.
                If (trueName.Trim = "") Or trueName.Contains("!") Or trueName.Contains("*") Then
                    Continue Do
                ElseIf trueName.Contains("@") Then
                    writer.WriteLine(trueName)
                    Continue Do
                End If


                arr = Regex.Split(trueName.Trim, "\s+|[0-9]-")
                string3 = arr(0).Trim
                ' The year comes from characters five and six of the second token: above 50 gives
                ' 19xx, otherwise 20xx. E.g. "UFGA8201" gives "82", so " 1982", and "15" gives "
                ' 2015".
                If Val(arr(1).Trim.Substring(4, 2)) > 50 Then
                    arr(0) = " 19" & arr(1).Trim.Substring(4, 2)
                Else
                    arr(0) = " 20" & arr(1).Trim.Substring(4, 2)
                End If
                ' The first token moves to the second column; the fifth token is emptied to match
                ' the header.
                arr(1) = string3.PadLeft(8)
                arr(2) = arr(2).Trim.PadLeft(4)
                arr(3) = arr(3).Trim.PadLeft(3)
                arr(4) = ""
                For j = 5 To arr.Length - 1 Step 1
                    arr(j) = arr(j).Trim.PadLeft(8)
                Next

                string1 = String.Join("", arr)
                writer.WriteLine(string1)
            Loop
        Finally
            reader.Close()
            reader.Dispose()
            writer.Close()
            writer.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Joins a soil nitrogen balance file with the reformatted Summary.OUT from the same folder so
    ''' each row gets year and day columns.
    ''' </summary>
    Public Sub formatNitrogenFile(oldFile As String, newFile As String)
        ' The greedy pattern takes everything up to the last backslash, e.g.
        ' "C:\A\B\SolNBalSum.OUT" gives "C:\A\B\".
        Dim str0 As String = Regex.Match(oldFile, ".*\\").ToString
        Dim summaryFile = str0 & "Summary_new.OUT"
        str0 = str0 & "Summary.OUT"
        ' Without the summary file no output is written, and the caller reads the flag.
        If Not (IO.File.Exists(str0)) Then
            noSummary = True

        Else
            formatSummaryFile(str0, summaryFile)

            Dim expNumber, cultNumber, eof As String
            expNumber = ""
            cultNumber = ""
            eof = ""
            Dim j As Integer
            Dim sr, sr2 As IO.StreamReader
            sr = New IO.StreamReader(oldFile)
            sr2 = New IO.StreamReader(summaryFile)

            Dim w As New IO.StreamWriter(newFile)
            Dim k As Integer
            Dim tmpstr2 As String = ""
            Dim tmpstr4 As String = ""
            k = 0
            ' The experiment and crop codes are read from the first line of the reformatted
            ' summary.
            eof = sr2.ReadLine()
            For j = 1 To eof.Length Step 1
                If (Mid(eof, j, 1)) = ":" Then
                    expNumber = Mid(eof, j + 2, 8)
                    cultNumber = Mid(eof, j + 10, 2)
                    Exit For
                End If
            Next
            eof = "*RUN  1"
            eof = eof & vbCrLf
            eof = eof & " EXPERIMENT        : " & expNumber & " " & cultNumber & " "

            eof = eof & vbCrLf
            sr2.ReadLine()
            tmpstr4 = sr.ReadLine()
            Do Until sr.EndOfStream = True
                sr.ReadLine()
                k += 1
            Loop
            sr.Close()
            sr = New IO.StreamReader(oldFile)
            Dim tmpstr As String = ""
            ' The first four lines of the nitrogen file are copied, then the run and experiment
            ' block.
            For j = 1 To 4 Step 1
                tmpstr = sr.ReadLine()
                w.WriteLine(tmpstr)
            Next

            w.WriteLine(eof)

            Dim tmpstr5 As String = ""
            Dim l As Integer = 0
            ' Moves the summary reader past its '@' header so its next read is the first data row.
            Do Until tmpstr5.Contains("@")
                tmpstr5 = sr2.ReadLine()
            Loop

            ' Up to the '@' header, only lines whose first non-space character is '!' are copied.
            Do Until tmpstr2.Contains("@")
                tmpstr2 = sr.ReadLine()
                If Not (tmpstr2 = "" OrElse tmpstr2.Trim()(0) <> "!") Then
                    w.WriteLine(tmpstr2)
                End If
            Loop

            tmpstr2 = tmpstr2.Replace("@Run", "RUN")

            Dim arr(), arrLine() As String
            arr = Regex.Split(tmpstr2, "\s+|[0-9]-")

            arr(1) = ""
            Dim arr2(k) As String
            Dim m As Integer
            Dim tmpstr3 As String
            tmpstr3 = ""


            ' The header keeps every token except the second and third, each followed by spaces up
            ' to at least nine characters; e.g. "NAPP" gets five spaces, and a token of nine or
            ' more characters gets none.
            tmpstr3 = "@YEAR    DOY      DAS      DAP      "
            For j = 0 To arr.Length - 1

                If j = 2 Or j = 1 Then
                Else
                    tmpstr3 += arr(j)
                    For m = 0 To (8 - arr(j).Length) Step 1
                        tmpstr3 += " "
                    Next
                End If
            Next

            w.WriteLine(tmpstr3)

            ' j counts nitrogen data rows. Row 0 gets zero days and the first summary row's year.
            ' Row 1 reuses the summary row already read. From row 2 on, a new summary row is read
            ' per nitrogen row, so row j pairs with summary row j.
            j = 0
            tmpstr5 = sr2.ReadLine()
            Do Until sr.EndOfStream = True
                tmpstr3 = ""
                tmpstr2 = sr.ReadLine()
                If j <> 0 And j <> 1 Then
                    tmpstr5 = sr2.ReadLine()
                End If
                arrLine = Regex.Split(tmpstr2.Trim, "\s+|[0-9]-")
                If (j = 0) Then
                    arrLine(0) = "0"

                    tmpstr3 += tmpstr5.Substring(0, 4).Trim & "     0        0        0        "

                    For l = 0 To arrLine.Length - 1 Step 1
                        If l = 1 Or l = 2 Then
                        Else
                            tmpstr3 += arrLine(l)
                            For m = 0 To (8 - arrLine(l).Length) Step 1
                                tmpstr3 += " "
                            Next
                        End If
                    Next

                    ' Columns the first row lacks are filled with "-99" so it matches the header
                    ' width.
                    For l = 0 To (arr.Length - arrLine.Length - 1) Step 1
                        tmpstr3 += "-99      "
                    Next

                    w.WriteLine(tmpstr3)

                Else
                    ' Once the summary runs out, each further read returns Nothing and j stays at
                    ' 2 or more, so every remaining nitrogen row is skipped.
                    If (tmpstr5 = Nothing) Then
                        Continue Do
                    End If
                    arr2 = Regex.Split(tmpstr5, "\s+|[0-9]-")

                    ' The first four tokens of the summary row fill the YEAR, DOY, DAS and DAP
                    ' columns.
                    For l = 0 To 3 Step 1
                        tmpstr3 += arr2(l)
                        For m = 0 To (8 - arr2(l).Length) Step 1
                            tmpstr3 += " "
                        Next
                    Next

                    For l = 0 To arrLine.Length - 1 Step 1
                        If l = 1 Or l = 2 Then
                        Else
                            tmpstr3 += arrLine(l)
                            For m = 0 To (8 - arrLine(l).Length) Step 1
                                tmpstr3 += " "
                            Next
                        End If
                    Next

                    w.WriteLine(tmpstr3)
                End If
                j += 1
            Loop

            sr.Close()
            sr.Dispose()
            sr2.Close()
            sr2.Dispose()
            w.Close()
            w.Dispose()
        End If

    End Sub
End Class
End Namespace

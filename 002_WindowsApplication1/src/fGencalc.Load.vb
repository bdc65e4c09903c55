' Prepares the calculator form when it loads. It resets the shared run flags, reads the command
' line and recreates GENCALC2.LOG beside the application. It stops early through Closeform when
' the rules file is missing or empty, or when Geninit reports no batch file. Otherwise it backs up
' the rules file, runs Geninit, checks the configured editor and offers default cultivars when the
' calibration cultivar is absent. It then labels the experiment menu items and hides the items for
' empty output files. Files use fixed numbers, and FileOpen fails on a number already open, so
' each file is closed before its number is reused.
Option Strict Off
Option Explicit On

Partial Friend Class fGencalc
	Inherits System.Windows.Forms.Form
	
    Public Sub fGencalc_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo ErrHandler
        ' Ieditor keeps a trailing blank because the log path is appended straight to it to form
        ' the Shell command at Closeform.
        Ieditor = "Notepad "
        ' Errorposition is set to a stage name (Main_1 to Main_7) as loading advances, so
        ' ErrHandler can report the last stage reached before a failure.
        Errorposition = " "
        Entrynum = 0
        Checkentrynum = 0
        Evalprint = 0
        Loopnumtotsum = 0
        ' These flags are one-letter strings "Y"/"N", not Booleans; this form tests
        ' Culfileculmissing and Batchfilemissing the same way.
        Evalproblem = "N"
        Ecoedit = "N"
        Ecoused = "Y"
        Rulenuminit = 0
        Ecooptedit = "N"
        Simstringwrite = "Y"
        Optionsremake = "Y"
        Calibraterun = "N"
        Checkrun = "N"
        Reinitrun = "N"
        Label4.Visible = False
        TbxWorking.Visible = False
        TbxWorking.Text = "WORKING.  PLEASE WAIT."
        ' Closes every file number still open, so the fixed numbers used below (1, 10, 11, 20, 35)
        ' start free.
        FileClose()
        Olddir = CurDir()

        'Save original directory (to recover later)
        Arraydim = 7
        Call Comline(Numargs, File, Arraydim)
        ' The first three arguments are held in upper case from here on.
        File(1) = UCase(File(1))
        File(2) = UCase(File(2))
        File(3) = UCase(File(3))
        Errorposition = "Main_1"
        Appdir = AppPath()
        Errorposition = "Main_2"
        Genlogfile = Appdir & "\GENCALC2.LOG"
        ' Opening for Append and closing at once creates the log if it is absent, and the Output
        ' open then truncates it, so each start writes a fresh log. The same Append-then-close
        ' step comes before every Input open below, so a missing file reads as empty instead of
        ' raising an error.
        FileOpen(11, Genlogfile, Microsoft.VisualBasic.OpenMode.Append)
        FileClose(11)
        FileOpen(11, Genlogfile, Microsoft.VisualBasic.OpenMode.Output)
        PrintLine(11, "$GENCALC2_LOG")
        PrintLine(11, "  ")
        PrintLine(11, "  INITIALIZATION started.")
        PrintLine(11, "   Number of command line arguments " & Numargs)
        ' With no arguments File(1) is still logged, as argument 0; arguments 2 and 3 are logged
        ' only when longer than five characters.
        If Numargs = 0 Then PrintLine(11, "   Argument 0  " & File(1))
        If Numargs >= 1 Then PrintLine(11, "   Argument 1  " & File(1))
        If Len(File(2)) > 5 Then PrintLine(11, "   Argument 2  " & File(2))
        If Len(File(3)) > 5 Then PrintLine(11, "   Argument 3  " & File(3))
        PrintLine(11, "   Original directory " & Olddir)
        PrintLine(11, "   Application dir.   " & Appdir)
        Slashnum = 0
        Configdir = " "
        ' Records the position of each backslash so that Configdir can be everything before the
        ' second one; for example "C:\Apps\Tools" has backslashes at 3 and 8, giving "C:\Apps".
        For L = 1 To Len(Appdir)
            If Mid(Appdir, L, 1) = "\" Then
                Slashnum = Slashnum + 1
                Slashpos(Slashnum) = L
            End If
        Next
        If Slashnum >= 2 Then
            Configdir = Mid(Appdir, 1, Slashpos(2) - 1)
        End If
        ' With one backslash, or none at all (a Linux folder), Configdir is Appdir itself.
        If Slashnum <= 1 Then Configdir = Appdir
 
        PrintLine(11, "   Configuration dir. " & Configdir)

        ' The log notes which case produced Configdir.
        If Slashnum >= 2 Then
            PrintLine(11, "    (2 or more slashes found in application directory)")
            PrintLine(11, "    (Position of 2nd slash = " & Slashpos(2))
        Else
            If Slashnum = 1 Then
                PrintLine(11, "    (Only 1 slash found in application directory)")
            Else
                PrintLine(11, "    (Only 0 slashes found in application directory!)")
            End If
        End If

        Gcrules = Appdir & "\GENCALC2.RUL"
        Gcrulesb = Appdir & "\GENCALC2.RUB"
        Gcsimctr = Appdir & "\DSCSM045_GC2.CTR"
        PrintLine(11, "   Checking if Rules file exists.")
        PrintLine(11, "   Opening file 20 " & Gcrules)
        FileOpen(20, Gcrules, Microsoft.VisualBasic.OpenMode.Append)
        FileClose(20)
        FileOpen(20, Gcrules, Microsoft.VisualBasic.OpenMode.Input)
        ' If the rules file did not exist, the Append open just created it empty, so EOF at once
        ' means absent or empty. That empty file is deleted before the form closes.
        If EOF(20) Then 'if rules file not found, exit
            Rulesfound = "N"
            MsgBoxText = "Rules file " & Gcrules & " not found!  Please press OK to continue, check the log file, then exit and add a rules file to the Gencalc directory."
            MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
            PrintLine(11, "    Rules file " & Gcrules & " not found!")
            PrintLine(11, "   Closing file 20 " & Gcrules)
            FileClose(20)
            Kill(Gcrules)
            'The next statement is to overcome an apparent bug in windows 7! Delete next line if problem serious
            GoTo Closeform
            'end of 'bug delete'
        End If

        PrintLine(11, "   Closing file 20 " & Gcrules)
        PrintLine(11, "   Finished checking if Rules file exists.")

        'Make a backup of the rules file
        FileClose(20)
        PrintLine(11, "   Backing-up Rules file")
        ' The backup is rewritten on each start. Its own header line replaces the first line of
        ' the rules file, which is read into Culhead and not copied, so a header plus 40 rule
        ' lines gives a backup of a new header plus the same 40 lines.
        FileOpen(1, Gcrulesb, Microsoft.VisualBasic.OpenMode.Append)
        FileClose(1)
        PrintLine(11, "   Opening file 1 " & Gcrulesb)
        FileOpen(1, Gcrulesb, Microsoft.VisualBasic.OpenMode.Output)
        FileOpen(20, Gcrules, Microsoft.VisualBasic.OpenMode.Append)
        FileClose(20)
        PrintLine(11, "   Opening file 20 " & Gcrules)
        FileOpen(20, Gcrules, Microsoft.VisualBasic.OpenMode.Input)
        PrintLine(1, "$GENCALC2 GENOTYPE COEFFICIENT RULES(BACKUP) FILE")
        Culhead = LineInput(20)
        Do While Not EOF(20)
            Culline = LineInput(20)
            PrintLine(1, Culline)
        Loop
        PrintLine(11, "   Closing file 1 " & Gcrulesb)
        FileClose(1)
        PrintLine(11, "   Closing file 20 " & Gcrules)
        FileClose(20)
        ' The log is closed before Geninit and reopened in Append mode after it, so what was
        ' written so far is kept.
        FileClose(11)

        Call Geninit() 'initialization subroutine
        'Pre-test the Editor specified in the Dssat configuration file
        FileOpen(11, Genlogfile, Microsoft.VisualBasic.OpenMode.Append)
        ' Geninit reports a missing batch file through Batchfilemissing. The form then closes with
        ' the log still open on 11, and the FileClose() in Closeform releases it.
        If Batchfilemissing = "Y" Then
            PrintLine(11, "   No batch file found! Must exit. Please check.")
            GoTo Closeform
        End If
        PrintLine(11, "   Returned from initialization subroutine.")

        ' Trimmed, as Windows drops the trailing blank from a path; Linux keeps it.
        Dim Info As New System.IO.FileInfo(Trim(Ieditor))
        ' Only the exact default string "Notepad " skips the existence test. Any other value is
        ' checked as a file path and replaced by the default when not found.
        If Ieditor = "Notepad " Then
            MsgBoxText = "Will use Notepad as a default editor. But please note that if the editor is not in the standard directory, the program may 'crash' when an edit is attempted. If this happens, please add a valid editor to the Dssat configuration file (Dssatpro.V45,slot TOE) and then re-run."
            MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
            PrintLine(11, "   Using Notepad as a default editor.")
            PrintLine(11, "   Will need to add a valid editor if the program crashes when attempting an edit.")
        Else
            If Not Info.Exists Then
                MsgBoxText = "Editor specified in the configuration file not found! Will use the default, Notepad. But note, if the default is not in the standard directory, the program may 'crash' when an edit is attempted. If this happens, please add a valid editor to the Dssat configuration file (Dssatpro.V45,slot TOE) and then re-run."
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "   Editor specified not found! Will use the default, Notepad.")
                PrintLine(11, "   Will need to add a valid editor if the program crashes when attempting an edit.")
                Ieditor = "Notepad "
            End If
        End If

        ' If there are no cultivars, however, tell the user to add them.

        If Culfileculmissing = "Y" Then
            MsgBoxText = "The desired 'calibration' cultivar is not present in the coefficients (.CUL) file!. It must be added. To do this, press OK to bring-up the Gencalc interface, then (1) review all the default cultivars in the 'Choose default' list box (use the arrows at the right side of the box to scroll up and down) and click on a default that you think may be similar to the 'calibration' cultivar. Once this is done, (2) activate the ACTION menu and click on the ADD menu item"
            MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
            PrintLine(11, "   Defaults not found in file " & Genfile)
            PrintLine(11, "   Opening file 10 " & Genfile)
            FileOpen(10, Genfile, Microsoft.VisualBasic.OpenMode.Append)
            FileClose(10)
            FileOpen(10, Genfile, Microsoft.VisualBasic.OpenMode.Input)
            Examplenum = 0
            Linecul99 = 0
            Atfound = "N"
            Do While Not EOF(10)
                Cul = LineInput(10)

                'Check if @ has been found so that can use space instead of a !
                'for separating screening lines. If there are any @ lines, then
                'these can be specified to end the screening. Otherwise, use !
                'if the Cul name is blank it is discarded. Problem fixed 4_6_09

                If Mid(Cul, 1, 1) = "@" Then
                    Atfound = "Y"
                End If

                ' A line is collected when its trimmed length exceeds five, it starts with neither
                ' "!" nor "@", and fewer than 20 have been taken. Lines beginning "99" are also
                ' counted in Linecul99 as defaults. So a file with a header, an @ line and three
                ' cultivar lines, one starting "99", gives Examplenum 3 and Linecul99 1.
                If Atfound = "Y" Then
                    If Len(Trim(Cul)) > 5 Then
                        If Mid(Cul, 1, 1) <> "!" And Mid(Cul, 1, 1) <> "@" And Examplenum < 20 Then
                            If Mid(Cul, 1, 2) = "99" Then
                                Linecul99 = Linecul99 + 1
                            End If
                            Examplenum = Examplenum + 1
                            Examplecul(Examplenum) = Cul
                        End If
                    End If
                End If
            Loop
            PrintLine(11, "   Closing file 10 " & Genfile)
            FileClose(10)
            PrintLine(11, "   Found " & Examplenum & " cultivars for selection box  " & Linecul99 & " were defaults")

            ' With no candidates the user is told, but loading continues; Culdefault becomes "N"
            ' further down.
            If Examplenum <= 0 Then
                MsgBoxText = "No cultivar nor defaults in " & Genfile & "  Please correct the cultivar file before attempting to proceed!"
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "   Defaults not found in file " & Genfile)
            End If

            ' The form switches to selection mode: the ADD item is shown and the prompt asks for a
            ' default choice.
            MenuItem67.Visible = True
            ListBox1.Visible = False
            Label4.Visible = False
            TbxWorking.Text = "CLICK default choice,then ADD"
            TbxWorking.Visible = True
            Text1.Text = Cultivar & " (No coefficients! Choose default)"
            Refresh()
        End If


        Errorposition = "Main_3"
        'Put in the default parameter names

        Examplechoice = 0
        Culdefault = "Y"


        If Culfileculmissing = "Y" Then
            Label4.Visible = True
            ListBox1.Visible = True
            ' With several candidates the list shows characters 8 to 23 of each stored line. With
            ' exactly one, it is chosen directly through Examplechoice. With none, the list and
            ' its label are hidden and Culdefault is set to "N".
            If Examplenum > 1 Then
                ListBox1.Items.Clear()
                For iloop = 1 To Examplenum
                    ListBox1.Items.Add((Mid(Examplecul(iloop), 8, 16)))
                Next
            Else
                If Examplenum = 1 Then
                    Examplechoice = 1
                Else
                    Culdefault = "N"
                    ListBox1.Visible = False
                    Label4.Visible = False
                End If
            End If
            MenuItem67.Visible = True
        Else
            ListBox1.Visible = False
            Label4.Visible = False
        End If

        PrintLine(11, "   Cultivar code      " & Culcode)
        PrintLine(11, "   Cultivar name      " & Cultivar)
        If Len(Gcfile) > 5 Then
            PrintLine(11, "   Coefficients file  " & Genfile)
        Else
            PrintLine(11, "   Coefficients file  (Not found)")
        End If
        PrintLine(11, "   Rules file         " & Gcrules)
        PrintLine(11, "   Rules in set       " & CStr(Rulenuminit))
        PrintLine(11, "   Runs per set       " & CStr(Loopnumtotsum))

        Errorposition = "Main_4"
        Setdone = "N"
        Econum = 1
        If Culfileculmissing <> "Y" Then
            Text1.Text = Cultivar
        End If
        Text2.Text = UCase(File(1))
        ' The total run count is the product of runs per set, Xfilenum, Econum (just set to 1) and
        ' one more than each of RulerControl and RulecControl. For example, 10 runs with Xfilenum
        ' 2, RulerControl 0 and RulecControl 1 gives 10*2*1*1*2 = 40. Option Strict Off lets the
        ' number be assigned to Text.
        tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)

        'Collect Menu text
        If Expnum < 11 Then
            MenuItem36.Visible = True
            MenuItem68.Visible = False
        Else
            MenuItem36.Visible = False
            MenuItem68.Visible = True
        End If

        Errorposition = "Main_5"
        ' Each label is the 8 characters starting 11 before the end of the trimmed name, then the
        ' 2 starting 2 before the end. "C:\X\UFGA8201.SBX" (length 17) gives "UFGA8201" and "SB",
        ' so "UFGA8201SB". A trimmed name shorter than 12 characters gives Mid a start below 1,
        ' which raises an error handled at ErrHandler.
        Lenx = Len(Trim(Exp(1)))
        MenuItem37.Text = Mid(Exp(1), Lenx - 11, 8) & Mid(Exp(1), Lenx - 2, 2)
        ' Items for experiments 2 to 10 are filled and shown only when that many experiments
        ' exist, and hidden otherwise; experiments beyond ten get no item here.
        If Expnum > 1 Then
            Lenx = Len(Trim(Exp(2)))
            MenuItem38.Text = Mid(Exp(2), Lenx - 11, 8) & Mid(Exp(2), Lenx - 2, 2)
            MenuItem38.Visible = True
        Else
            MenuItem38.Visible = False
        End If


        If Expnum > 2 Then
            Lenx = Len(Trim(Exp(3)))
            MenuItem43.Text = Mid(Exp(3), Lenx - 11, 8) & Mid(Exp(3), Lenx - 2, 2)
            MenuItem43.Visible = True
        Else
            MenuItem43.Visible = False
        End If

        If Expnum > 3 Then
            Lenx = Len(Trim(Exp(4)))
            MenuItem46.Text = Mid(Exp(4), Lenx - 11, 8) & Mid(Exp(4), Lenx - 2, 2)
            MenuItem46.Visible = True
        Else
            MenuItem46.Visible = False
        End If

        If Expnum > 4 Then
            Lenx = Len(Trim(Exp(5)))
            MenuItem49.Text = Mid(Exp(5), Lenx - 11, 8) & Mid(Exp(5), Lenx - 2, 2)
            MenuItem49.Visible = True
        Else
            MenuItem49.Visible = False
        End If

        If Expnum > 5 Then
            Lenx = Len(Trim(Exp(6)))
            MenuItem52.Text = Mid(Exp(6), Lenx - 11, 8) & Mid(Exp(6), Lenx - 2, 2)
            MenuItem52.Visible = True
        Else
            MenuItem52.Visible = False
        End If

        If Expnum > 6 Then
            Lenx = Len(Trim(Exp(7)))
            MenuItem55.Text = Mid(Exp(7), Lenx - 11, 8) & Mid(Exp(7), Lenx - 2, 2)
            MenuItem55.Visible = True
        Else
            MenuItem55.Visible = False
        End If

        If Expnum > 7 Then
            Lenx = Len(Trim(Exp(8)))
            MenuItem58.Text = Mid(Exp(8), Lenx - 11, 8) & Mid(Exp(8), Lenx - 2, 2)
            MenuItem58.Visible = True
        Else
            MenuItem58.Visible = False
        End If

        If Expnum > 8 Then
            Lenx = Len(Trim(Exp(9)))
            MenuItem61.Text = Mid(Exp(9), Lenx - 11, 8) & Mid(Exp(9), Lenx - 2, 2)
            MenuItem61.Visible = True
        Else
            MenuItem61.Visible = False
        End If

        If Expnum > 9 Then
            Lenx = Len(Trim(Exp(10)))
            MenuItem64.Text = Mid(Exp(10), Lenx - 11, 8) & Mid(Exp(10), Lenx - 2, 2)
            MenuItem64.Visible = True
        Else
            MenuItem64.Visible = False
        End If

        pnlProgress.Visible = False

        ' Gcddir is joined to these names with no separator added.
        GENCALC2REX = Gcddir & "GENCALC2.REX"
        GENCALC2RSU = Gcddir & "GENCALC2.RSU"
        GENCALC2TMP = Gcddir & "GENCALC2.TMP"
        GENCALC2RMN = Gcddir & "GENCALC2.RMN"
        GENCALC2RSR = Gcddir & "GENCALC2.RSR"
        GENCALC2RDE = Gcddir & "GENCALC2.RDE"
        GENCALC2RCM = Gcddir & "GENCALC2.RCM"
        Errorposition = "Main_6"

        'Gray-out the menu items for the output files unless these exist
        PrintLine(11, "   Checking model output files and setting menu items:")

        ' Each output file is created if absent; when it is empty it is deleted and its menu item
        ' hidden, while a file with content keeps its item. The plain names resolve against the
        ' current directory at this point, not against Appdir.
        PrintLine(11, "    Reads.out")
        FileOpen(35, "Reads.out", Microsoft.VisualBasic.OpenMode.Append)
        FileClose(35)
        FileOpen(35, "Reads.out", Microsoft.VisualBasic.OpenMode.Input)
        If EOF(35) Then
            FileClose(35)
            Kill("Reads.out")
            MenuItem73.Visible = False
        Else
            FileClose(35)
        End If

        PrintLine(11, "    Work.out")
        FileOpen(35, "Work.out", Microsoft.VisualBasic.OpenMode.Append)
        FileClose(35)
        FileOpen(35, "Work.out", Microsoft.VisualBasic.OpenMode.Input)
        If EOF(35) Then
            FileClose(35)
            Kill("Work.out")
            MenuItem70.Visible = False
        Else
            FileClose(35)
        End If

        PrintLine(11, "    Info.out")
        FileOpen(35, "Info.out", Microsoft.VisualBasic.OpenMode.Append)
        FileClose(35)
        FileOpen(35, "Info.out", Microsoft.VisualBasic.OpenMode.Input)
        If EOF(35) Then
            FileClose(35)
            Kill("Info.out")
            MenuItem69.Visible = False
        Else
            FileClose(35)
        End If

        PrintLine(11, "    Error.out")
        FileOpen(35, "Error.out", Microsoft.VisualBasic.OpenMode.Append)
        FileClose(35)
        FileOpen(35, "Error.out", Microsoft.VisualBasic.OpenMode.Input)
        If EOF(35) Then
            FileClose(35)
            Kill("Error.out")
            MenuItem24.Visible = False
        Else
            FileClose(35)
        End If

        PrintLine(11, "    Gencalc2.rex")
        FileOpen(35, GENCALC2REX, Microsoft.VisualBasic.OpenMode.Append)
        FileClose(35)
        FileOpen(35, GENCALC2REX, Microsoft.VisualBasic.OpenMode.Input)
        If EOF(35) Then
            FileClose(35)
            Kill(GENCALC2REX)
            MenuItem74.Visible = False
        Else
            FileClose(35)
        End If

        PrintLine(11, "    Overview(Old).out")
        FileOpen(35, "Overview(Old).out", Microsoft.VisualBasic.OpenMode.Append)
        FileClose(35)
        FileOpen(35, "Overview(Old).out", Microsoft.VisualBasic.OpenMode.Input)
        If EOF(35) Then
            FileClose(35)
            Kill("Overview(Old).out")
            MenuItem75.Visible = False
        Else
            FileClose(35)
        End If

        PrintLine(11, "    Evaluate(Old).out")
        FileOpen(35, "Evaluate(Old).out", Microsoft.VisualBasic.OpenMode.Append)
        FileClose(35)
        FileOpen(35, "Evaluate(Old).out", Microsoft.VisualBasic.OpenMode.Input)
        If EOF(35) Then
            FileClose(35)
            Kill("Evaluate(Old).out")
            MenuItem78.Visible = False
        Else
            FileClose(35)
        End If

        Errorposition = "Main_7"
        PrintLine(11, "  INITIALIZATION completed.")
        ' On success, control jumps past ErrHandler and Closeform straight to closing the log.
        GoTo Loadcompleted
' Errors fall through into Closeform, so every failure ends by closing all files, offering the log
' and closing the form.
ErrHandler:
        ' Ieditormessage, when longer than two characters, replaces the generic message that
        ' reports Errorposition.
        If Len(Ieditormessage) > 2 Then
            MsgBoxText = Ieditormessage
        Else
            MsgBoxText = "Some error has occurred! Errorposition = " & Errorposition & " Please send the Errorposition and a copy of the log file to the developer."
        End If
        MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")

Closeform:
        FileClose()
        ' The log is offered only when both the editor and log names have more than four
        ' characters. The command is the editor string followed by the log path, and Shell starts
        ' it without waiting.
        If Len(Trim(Ieditor)) > 4 And Len(Trim(Genlogfile)) > 4 Then
            MsgBoxText = "Would you like to view the log file before exiting?"
            Response = MsgBox(MsgBoxText, MsgBoxStyle.YesNo, "Gencalc2")
            If Response = MsgBoxResult.Yes Then
                Edit = Ieditor & Genlogfile
                Response = Shell(Edit, AppWinStyle.NormalFocus)
            End If
        End If
        Refresh()
        ' Mono throws (NullReferenceException) when a form with a menu closes from its Load event, so
        ' the menu is taken off first.
        Me.Menu = Nothing
        Me.Close()

Loadcompleted:
        ' Also reached after Me.Close on the Closeform path, where the earlier FileClose() has
        ' already closed number 11.
        FileClose(11)
    End Sub


End Class

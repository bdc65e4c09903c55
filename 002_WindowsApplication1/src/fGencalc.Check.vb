' Runs a check simulation when a menu item is clicked, and records each step in the log opened on
' file number 11. It sets Checkrun, calls Geninit, and stops early if the simulator file or the
' cultivar coefficients are missing. It then calls Gencheck, runs the Simulate command and waits
' for it to finish. A non-empty Error.out has its messages copied to the log; otherwise the data
' lines of Evaluate.out are counted and compared with the experiment/treatment lines of File(1).
' Every path after the model run ends at MENUITEMS, which deletes empty output files and hides
' their menu items.
Partial Friend Class fGencalc
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the count of data lines in Evaluate.out. It is reset to 0 before each count, so no
    ''' earlier run's total carries over.
    ''' </summary>
    Private Evallinenum As Object
    ''' <summary>
    ''' Holds the count of experiment/treatment lines in File(1). It is reset to 0 just before that
    ''' file is read.
    ''' </summary>
    Private Exptrtlinenum As Object

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' The log is closed around the Geninit and Gencheck calls and then reopened in Append mode, so
    ''' the log keeps growing rather than being overwritten.
    ''' </summary>
    Private Sub MenuItem27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem27.Click

        Dim Simulatorinfo As New System.IO.FileInfo(Simulator)

        FileOpen(11, Genlogfile, OpenMode.Append)

        PrintLine(11, "  ")
        PrintLine(11, "  CHECK runs started.")
        ' Checkrun goes back to "N" only at the end of this handler, so the early Exit Sub paths
        ' leave it at "Y".
        Checkrun = "Y"

        PrintLine(11, "   Re-initialization started.")

        FileClose(11)
        Geninit()
        FileOpen(11, Genlogfile, OpenMode.Append)

        If Simulatorinfo.Exists = False Then

            MsgBoxText = "Model not found! Please check the configuration file"
            MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")

            PrintLine(11, "   Simulator not found! Need to check configuration!   ")
            PrintLine(11, "  CHECK runs aborted.")

            FileClose(11)

            Exit Sub

        End If

        ' Coefficient strings shorter than five characters after trimming count as missing. A
        ' blank string or "1.0" therefore aborts the check.
        If Len(Trim(Gcoeffstr)) < 5 Then
            MsgBoxText = "Coefficients not found for cultivar " & Culcode & "  Please press OK to return to the main screen, then correct the CULTIVAR file."
            MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")

            PrintLine(11, "   Coefficients not found for cultivar " & Culcode)
            PrintLine(11, "  CHECK runs aborted.")

            FileClose(11)

            Exit Sub
        End If

        FileClose(11)
        Gencheck()
        FileOpen(11, Genlogfile, OpenMode.Append)

        ' MsgBxControl only governs these informational prompts. The error and mismatch messages
        ' are shown regardless of its value.
        If MsgBxControl = "Y" Then
            MsgBoxText = "Please press OK and then wait until the next message appears."
            MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
        End If

        'Need to now execute simul
        TbxWorking.Visible = True
        Me.Refresh()

        ' With Namecheck "N", the model is not run, no output file is checked and the menu items
        ' are left unchanged.
        If Namecheck = "N" Then
            PrintLine(11, "  CHECK runs aborted.")
            TbxWorking.Visible = False
            Me.Refresh()
            FileClose(11)
            Exit Sub
        End If

        ' With Wait set to True, the call blocks until the launched process exits, so the output
        ' files below are read only after the model has finished.
        Response = Shell(Simulate, AppWinStyle.MinimizedNoFocus, True)

        ListBox1.Visible = False
        Label4.Visible = False

        TbxWorking.Visible = False
        Me.Refresh()

        PrintLine(11, "   Checking model output files.")

        Dim Errorinfo As New System.IO.FileInfo("Error.out")

        If Errorinfo.Exists = True Then
            MsgBoxText = "Some error in running the model during check runs! Please review both the Log and the Model output files, and then correct the problem before proceeding to calibration."
            MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")

            PrintLine(11, "   Some ERROR in running the model during check runs! ")
            PrintLine(11, "   Will open file 52 Error.out and duplicate messages")

            ' Opening in Append mode and closing at once creates the file if it is absent, so the
            ' Input open that follows cannot fail. The same pattern is used for every output file
            ' below.
            FileOpen(52, "Error.out", OpenMode.Append)
            FileClose(52)

            FileOpen(52, "Error.out", OpenMode.Input)
            PrintLine(11, "   The model error messages were: ")
            ' Each line is trimmed on both sides, and only non-blank lines are copied to the log,
            ' indented by four spaces.
            While EOF(52) = False
                ErrorModel = LTrim(LineInput(52))
                ErrorModel = RTrim(ErrorModel)
                If Len(ErrorModel) > 0 Then
                    PrintLine(11, "    " & ErrorModel)
                End If
            End While
            FileClose(52)

            PrintLine(11, "   Please correct the problem before proceeding to calibration")
            PrintLine(11, "   Cultivar file   = " & Gcfile)
            PrintLine(11, "   Cultivar string = " & Gcoeffstrini)

            If Ecoused <> "N" Then
                PrintLine(11, "   Ecotype file    = " & Ecfile)
            End If

            If Ecoused <> "N" Then
                PrintLine(11, "   Ecotype string  = " & Ecostr)
            End If

            GoTo MENUITEMS

        End If

        PrintLine(11, "   Model ran with the following:")
        PrintLine(11, "    Cultivar file   = " & Gcfile)
        PrintLine(11, "    Cultivar string = " & Gcoeffstrini)

        If Ecoused <> "N" Then
            PrintLine(11, "    Ecotype file    = " & Ecfile)
        End If

        If Ecoused <> "N" Then
            PrintLine(11, "    Ecotype string  = " & Ecostr)
        End If

        PrintLine(11, "   Opening file 2 Evaluate.out")

        FileOpen(2, "Evaluate.out", OpenMode.Append)
        FileClose(2)
        FileOpen(2, "Evaluate.out", OpenMode.Input)

        ' EOF right after opening means the file is empty, because it either existed with no
        ' content or was just created by the Append open. It is deleted so it is not left behind
        ' as an empty file.
        If EOF(2) = True Then 'There must be a problem
            'EOF reached before anything read - Problem.  Display error and close 2
            MsgBoxText = "No Evaluate.out file created during check runs, so there must be some problem with the model or the input files.   Please review both the Gencalc Log and the Model output files, and then correct the problem before proceeding."
            MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")

            PrintLine(11, "    No Evaluate.out file created during check runs! ")
            PrintLine(11, "    Please check the Model output files and then correct the problem before calibration")

            If Ecoused <> "N" Then
                PrintLine(11, "    Ecotype string  = " & Ecostr)
            End If
            PrintLine(11, "    Cultivar string = " & Gcoeffstrini)
            PrintLine(11, "    Closing file 2 Evaluate.out")

            FileClose(2)
            Kill("Evaluate.out") 'closes with error message option if no Evaluate.out created
            GoTo MENUITEMS

        End If

        Evallinenum = 0

        ' The scan skips lines until the first line starting with "@". The inner loop then reads
        ' to the end of the file, so the outer loop stops after a single pass.
        While EOF(2) = False
            Evalline = LineInput(2)
            If Mid(Evalline, 1, 1) = "@" Then
                'Line has "@" in column 1 - a variable name line, so not the data we want
                While EOF(2) = False
                    Evalline = LineInput(2)
                    If Mid(Evalline, 1, 1) <> "@" Then
                        ' Example: after an "@" header, the lines "1 2 3", "!note", a blank line,
                        ' "4 5 6" and "*X" give Evallinenum = 2.
                        If Mid(Evalline, 1, 1) <> "!" Then
                            If Mid(Evalline, 1, 1) <> "*" Then
                                'Line does not have @ or ! or * in column 1
                                Evallinetrim = LTrim(Evalline)
                                Evallinetrim = RTrim(Evallinetrim)
                                If Len(Evallinetrim) > 0 Then
                                    Evallinenum = Evallinenum + 1
                                End If
                            End If
                        End If
                    End If
                End While
            End If
        End While

        ' When no data lines are found, the file is just closed. No comparison is made and no
        ' message is shown, and control falls through to MENUITEMS.
        If Evallinenum > 0 Then

            'Now need to establish number of experiment/treatment combinations in batchfile 2
            PrintLine(11, "   Closing file 2 Evaluate.out")
            FileClose(2)

            PrintLine(11, "   Opening file 2 " & File(1))

            FileOpen(2, File(1), OpenMode.Append)
            FileClose(2)

            FileOpen(2, File(1), OpenMode.Input)

            Exptrtlinenum = 0
            While EOF(2) = False

                Exptrtline = LineInput(2)
                ' Counting starts after the first "@" line. Every later line that does not start
                ' with "!" and has more than five characters after trimming is counted. For
                ' example, "!comment", "  ab  " and "EXP001 1" give a count of 1.
                If Mid(Exptrtline, 1, 1) = "@" Then
                    'Line has "@" in column 1 - a variable name line, so not the data we want
                    While EOF(2) = False
                        Exptrtline = LineInput(2)
                        If Mid(Exptrtline, 1, 1) <> "!" Then
                            If Len(Trim(Exptrtline)) > 5 Then
                                Exptrtlinenum = Exptrtlinenum + 1
                            End If
                        End If
                    End While
                End If

            End While
            PrintLine(11, "   Closing file 2 " & File(1))
            FileClose(2)

            ' Equal counts are taken as evidence that each experiment/treatment combination
            ' produced exactly one Evaluate.out line. For example, 12 versus 10 logs the mismatch
            ' and reports both numbers.
            If Evallinenum <> Exptrtlinenum Then
                PrintLine(11, "    Evaluate.out file created during check runs ")
                PrintLine(11, "    But the line number in Evaluate.out was not equal to the line number in the batch file!")
                PrintLine(11, "    (Line number in Evaluate.out = " & Evallinenum & " Experiment/treatment combinations = " & Exptrtlinenum)
                PrintLine(11, "    Maybe some experiment/treatment combinations were not simulated. Needs CHECKING.")
                PrintLine(11, "    (If some experiments were simulated more than once,check NYERS in the model controls.)")

                MsgBoxText = "Check runs completed. BUT the line number in Evaluate.out (" & Evallinenum & ") was not equal to the number of Experiment/treatment combinations (" & Exptrtlinenum & ") in the batch file! Before proceeding, therefore, check the evaluate and batch files, determine which experiment/treatment combinations were not simulated, and either eliminate these from the batch file or determine and then correct the problem that caused the simulation failure."
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")

            Else

                PrintLine(11, "   Check runs completed successfully.")
                PrintLine(11, "   Lines in Evaluate.out = the number of experiment/treatment combinations (" & Evallinenum & ")")

                If MsgBxControl = "Y" Then
                    MsgBoxText = "Check runs completed. The number of lines in Evaluate.out = the number of experiment/treatment combinations in the batch file (" & Evallinenum & "). OK to proceed IF the Evaluate.out file contains 'reasonable' simulated and measured data for the targets called for in the rules file. Please check."
                    MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                End If

            End If
        Else
            FileClose(2)
        End If

' Reached by a normal finish and by both error GoTo jumps. Each of the four output files is tested
' in the same way: if empty, it is deleted and its menu item hidden; otherwise its menu item is
' shown.
MENUITEMS:

        PrintLine(11, "   Setting menu items.")

        PrintLine(11, "    Reads.out")
        FileOpen(35, "Reads.out", OpenMode.Append)
        FileClose(35)

        FileOpen(35, "Reads.out", OpenMode.Input)

        If EOF(35) = True Then
            FileClose(35)
            Kill("Reads.out")
            MenuItem73.Visible = False
        Else
            FileClose(35)
            MenuItem73.Visible = True
        End If
        PrintLine(11, "    Work.out")
        FileOpen(35, "Work.out", OpenMode.Append)
        FileClose(35)

        FileOpen(35, "Work.out", OpenMode.Input)

        If EOF(35) = True Then
            FileClose(35)
            Kill("Work.out")
            MenuItem70.Visible = False
        Else
            FileClose(35)
            MenuItem70.Visible = True
        End If

        PrintLine(11, "    Info.out")
        FileOpen(35, "Info.out", OpenMode.Append)
        FileClose(35)

        FileOpen(35, "Info.out", OpenMode.Input)

        If EOF(35) = True Then
            FileClose(35)
            Kill("Info.out")
            MenuItem69.Visible = False
        Else
            FileClose(35)
            MenuItem69.Visible = True
        End If

        PrintLine(11, "    Error.out")
        FileOpen(35, "Error.out", OpenMode.Append)
        FileClose(35)

        FileOpen(35, "Error.out", OpenMode.Input)

        If EOF(35) = True Then
            FileClose(35)
            Kill("Error.out")
            ' On the Error.out path above, the file has content at this point, so MenuItem24 stays
            ' visible.
            MenuItem24.Visible = False
        Else
            FileClose(35)
            MenuItem24.Visible = True
        End If

        ' These two items are hidden on every run that reaches this point, whatever the outputs.
        MenuItem78.Visible = False
        MenuItem75.Visible = False

        ' This test is for not "Y", while the logging above tests for not "N". For the ecotype
        ' files, the create-then-Kill pattern ensures that Kill finds a file even when none
        ' existed before.
        If Ecoused <> "Y" Then
            PrintLine(11, "   Deleting ecotype menu items:")
            PrintLine(11, "    Main ecotype file")
            MenuItem20.Visible = False
            PrintLine(11, "    Backup ecotype file")
            FileOpen(35, "Backup.eco", OpenMode.Append)
            FileClose(35)
            Kill("Backup.eco")
            MenuItem29.Visible = False
            PrintLine(11, "    Working ecotype file")
            FileOpen(35, "Gencalc2.eco", OpenMode.Append)
            FileClose(35)
            Kill("Gencalc2.eco")
            MenuItem30.Visible = False
            PrintLine(11, "    Options ecotype file")
            FileOpen(35, "Options.eco", OpenMode.Append)
            FileClose(35)
            Kill("Options.eco")
            MenuItem31.Visible = False
        End If
        Checkrun = "N"
        PrintLine(11, "  CHECK runs completed.")


        FileClose(11)

    End Sub

End Class

' Runs a full calibration set when the Run menu item is clicked. It first deletes model and
' program output files left by earlier runs, then re-initializes through Geninit and rebuilds the
' experiment menu labels from Exp(). Next it checks a series of conditions: the required run
' count, the batch size, the missing-file flags, the coefficient string, whether the simulator
' exists and whether the cultivar name matches. Only when every check passes does it call Gencalc2
' to do the runs, and afterwards it shows a menu item only for each result file that is non-empty.
' The log on file number 11 is closed before Geninit and Gencalc2 are called and reopened after
' each, and every exit path closes it; run state is shared through form-level flags such as
' Entrynum, Namecheck, Calibraterun and Runcancelled.
Partial Friend Class fGencalc
    Inherits System.Windows.Forms.Form

    'Runs the program and sets off a series of checks to make sure that the
    'appropriate files are present
    Private Sub miRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem28.Click
        ' The FileInfo keeps the Simulator path as it is at this point, so a change that Geninit
        ' makes to Simulator is not seen by the Exists test further down.
        Dim Simulatorinfo As New System.IO.FileInfo(Simulator)
        ' The log is opened for append, so entries from every click build up in one file.
        FileOpen(11, Genlogfile, OpenMode.Append)
        PrintLine(11, "  ")
        PrintLine(11, "  CALIBRATION runs started.")
        Setdone = "N"
        ' Entrynum counts clicks on this handler; the Gencalc2 result files below are deleted only
        ' when the incremented count equals 1, so later sets keep adding to them.
        Entrynum = Entrynum + 1
        ProblemExpSim = " "
        ProblemAbvSim = " "
        ProblemExpMeas = " "
        ProblemAbvMeas = " "
        If LogWrite = "Y" Then PrintLine(11, "   Deleting files:")
        If LogWrite = "Y" Then PrintLine(11, "    Evaluate.out  ")
        ' Opening in Append mode creates the file if it is missing, so the following Kill always
        ' finds a file and raises no error for a file that is absent; the same create-then-Kill
        ' pattern is used for every deletion here.
        FileOpen(2, "Evaluate.out", OpenMode.Append)
        FileClose(2)
        Kill("Evaluate.out")
        If LogWrite = "Y" Then PrintLine(11, "    Evaluate(Old).out  ")
        FileOpen(2, "Evaluate(Old).out", OpenMode.Append)
        FileClose(2)
        Kill("Evaluate(Old).out")
        If LogWrite = "Y" Then PrintLine(11, "    Overview.out  ")
        FileOpen(2, "Overview.out", OpenMode.Append)
        FileClose(2)
        Kill("Overview.out")
        If LogWrite = "Y" Then PrintLine(11, "    Overview(Old).out  ")
        FileOpen(2, "Overview(Old).out", OpenMode.Append)
        FileClose(2)
        Kill("Overview(Old).out")
        If LogWrite = "Y" Then PrintLine(11, "    Work.out      ")
        FileOpen(2, "Work.out", OpenMode.Append)
        FileClose(2)
        Kill("Work.out")
        If LogWrite = "Y" Then PrintLine(11, "    Reads.out      ")
        FileOpen(2, "Reads.out", OpenMode.Append)
        FileClose(2)
        Kill("Reads.out")
        If LogWrite = "Y" Then PrintLine(11, "    Info.out      ")
        FileOpen(2, "Info.out", OpenMode.Append)
        FileClose(2)
        Kill("Info.out")
        If LogWrite = "Y" Then PrintLine(11, "    Warning.out   ")
        FileOpen(2, "Warning.out", OpenMode.Append)
        FileClose(2)
        Kill("Warning.out")
        If LogWrite = "Y" Then PrintLine(11, "    Error.out     ")
        FileOpen(2, "Error.out", OpenMode.Append)
        FileClose(2)
        Kill("Error.out")
        ' Only the first set clears the accumulated .rex, .rsu, .rmn, .rsr, .rde and .rcm result
        ' files; the per-run .out files above are cleared on every click.
        If Entrynum = 1 Then
            If LogWrite = "Y" Then PrintLine(11, "    Gencalc2.rex  ")
            FileOpen(2, Gencalc2REX, OpenMode.Append)
            FileClose(2)
            Kill(Gencalc2REX)
            If LogWrite = "Y" Then PrintLine(11, "    Gencalc2.rsu  ")
            FileOpen(2, Gencalc2RSU, OpenMode.Append)
            FileClose(2)
            Kill(Gencalc2RSU)
            If LogWrite = "Y" Then PrintLine(11, "    Gencalc2.rmn  ")
            FileOpen(2, Gencalc2RMN, OpenMode.Append)
            FileClose(2)
            Kill(Gencalc2RMN)
            If LogWrite = "Y" Then PrintLine(11, "    Gencalc2.rsr  ")
            FileOpen(2, Gencalc2RSR, OpenMode.Append)
            FileClose(2)
            Kill(Gencalc2RSR)
            If LogWrite = "Y" Then PrintLine(11, "    Gencalc2.rde  ")
            FileOpen(2, Gencalc2RDE, OpenMode.Append)
            FileClose(2)
            Kill(Gencalc2RDE)
            If LogWrite = "Y" Then PrintLine(11, "    Gencalc2.rcm  ")
            FileOpen(2, Gencalc2RCM, OpenMode.Append)
            FileClose(2)
            Kill(Gencalc2RCM)
        End If
        Rsrhead = "N"
        ' Calibraterun stays "Y" until it is set back to "N" at the end of the Lastparc block.
        Calibraterun = "Y"
        PrintLine(11, "   Re-initialization started.")
        ' File number 11 is released during Geninit and reopened straight after it.
        FileClose(11)
        ' Econum is set before Geninit and is a factor in both run-count calculations below.
        Econum = 1
        Geninit()
        FileOpen(11, Genlogfile, OpenMode.Append)
        Setdone = "N"
        Text1.Text = Cultivar
        Text2.Text = UCase(File(1))
        ' The run count is the product of five factors; for example Loopnumtotsum 4, Xfilenum 3,
        ' Econum 1, RulerControl 0 and RulecControl 1 give 4*3*1*1*2 = 24, and the number is
        ' converted implicitly to text.
        tbxRuns.Text = (Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1))
        Refresh()
        ' With fewer than 11 experiments MenuItem36 is shown, otherwise MenuItem68; only the first
        ' ten experiments get their own menu items below.
        If Expnum < 11 Then
            MenuItem36.Visible = True
            MenuItem68.Visible = False
        Else
            MenuItem36.Visible = False
            MenuItem68.Visible = True
        End If
        ' Each label joins 8 characters starting 11 from the end with 2 characters starting 2 from
        ' the end; with a trimmed length of 30 these are characters 19 to 26 and 28 to 29. A
        ' trimmed length under 12 gives Mid a start below 1, which raises an error.
        Lenx = Len(Trim(Exp(1)))
        MenuItem37.Text = Mid$(Exp(1), Lenx - 11, 8) & Mid$(Exp(1), Lenx - 2, 2)
        ' Exp(2) to Exp(10) are handled in the same way, and each item is shown only when Expnum
        ' reaches that index and hidden otherwise.
        If Expnum > 1 Then
            Lenx = Len(Trim(Exp(2)))
            MenuItem38.Text = Mid$(Exp(2), Lenx - 11, 8) & Mid$(Exp(2), Lenx - 2, 2)
            MenuItem38.Visible = True
        Else
            MenuItem38.Visible = False
        End If
        If Expnum > 2 Then
            Lenx = Len(Trim(Exp(3)))
            MenuItem43.Text = Mid$(Exp(3), Lenx - 11, 8) & Mid$(Exp(3), Lenx - 2, 2)
            MenuItem43.Visible = True
        Else
            MenuItem43.Visible = False
        End If
        If Expnum > 3 Then
            Lenx = Len(Trim(Exp(4)))
            MenuItem46.Text = Mid$(Exp(4), Lenx - 11, 8) & Mid$(Exp(4), Lenx - 2, 2)
            MenuItem46.Visible = True
        Else
            MenuItem46.Visible = False
        End If
        If Expnum > 4 Then
            Lenx = Len(Trim(Exp(5)))
            MenuItem49.Text = Mid$(Exp(5), Lenx - 11, 8) & Mid$(Exp(5), Lenx - 2, 2)
            MenuItem49.Visible = True
        Else
            MenuItem49.Visible = False
        End If
        If Expnum > 5 Then
            Lenx = Len(Trim(Exp(6)))
            MenuItem52.Text = Mid$(Exp(6), Lenx - 11, 8) & Mid$(Exp(6), Lenx - 2, 2)
            MenuItem52.Visible = True
        Else
            MenuItem52.Visible = False
        End If
        If Expnum > 6 Then
            Lenx = Len(Trim(Exp(7)))
            MenuItem55.Text = Mid$(Exp(7), Lenx - 11, 8) & Mid$(Exp(7), Lenx - 2, 2)
            MenuItem55.Visible = True
        Else
            MenuItem55.Visible = False
        End If
        If Expnum > 7 Then
            Lenx = Len(Trim(Exp(8)))
            MenuItem58.Text = Mid$(Exp(8), Lenx - 11, 8) & Mid$(Exp(8), Lenx - 2, 2)
            MenuItem58.Visible = True
        Else
            MenuItem58.Visible = False
        End If
        If Expnum > 8 Then
            Lenx = Len(Trim(Exp(9)))
            MenuItem61.Text = Mid$(Exp(9), Lenx - 11, 8) & Mid$(Exp(9), Lenx - 2, 2)
            MenuItem61.Visible = True
        Else
            MenuItem61.Visible = False
        End If
        If Expnum > 9 Then
            Lenx = Len(Trim(Exp(10)))
            MenuItem64.Text = Mid$(Exp(10), Lenx - 11, 8) & Mid$(Exp(10), Lenx - 2, 2)
            MenuItem64.Visible = True
        Else
            MenuItem64.Visible = False
        End If
        PrintLine(11, "   Finished re-initializing.")
        ' Without ecotypes the four ecotype menu items are hidden and the three ecotype working
        ' files are deleted on file number 35.
        If Ecoused <> "Y" Then
            PrintLine(11, "   Deleting ecotype menu items:")
            'Remove ecotype functions from menu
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
        ' This checks the core factors first, so a zero here aborts without the offer to continue
        ' that the next check makes.
        If Loopnumtotsum * Xfilenum * Econum <= 0 Then
            MsgBoxText = "The run number required is zero! Maybe the rules for the crop were not found. Please check."
            MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
            PrintLine(11, "   Tried to RUN but required run number = 0!")
            PrintLine(11, "  CALIBRATION runs aborted.")
            FileClose(11)
            Exit Sub
        End If

        ' Execution gets here only when the core product is positive, so a non-positive count
        ' comes from the rule-control factors, for example RulerControl = -1 makes (RulerControl +
        ' 1) zero. The user can choose to go on anyway.
        If Val(tbxRuns.Text) <= 0 Then
            MsgBoxText = "The run number required is zero! Nothing has changed since the last set. Continue regardless?"
            Response = MsgBox(MsgBoxText, MsgBoxStyle.YesNo, "Gencalc2")
            If Response = MsgBoxResult.No Then
                PrintLine(11, "   Run activated but nothing changed since the previous set of runs! Run request countermanded by user.")
                PrintLine(11, "  CALIBRATION runs aborted.")
                FileClose(11)
                Exit Sub
            Else
                PrintLine(11, "   Run activated but nothing changed since the previous set of runs!")
            End If
        End If
        ' The remaining checks form one If/ElseIf chain, so each failing branch only logs, closes
        ' the log and falls through to the end without needing Exit Sub.
        If Xfilenumtot > 999 Then
            MsgBoxText = "The 'list' (batch) file contains more than 999 combinations! Gencalc2 is only set-up to analyze up to 999 lines in the model Evaluate.out file. Please edit the 'list' file and reduce the number of combinations to 999 or less."
            MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
            PrintLine(11, "   Tried to RUN but batch file has too many experiment/treatment combinations")
            PrintLine(11, "  CALIBRATION runs aborted.")
            FileClose(11)
        ElseIf Culmissing = "Y" Or Ecomissing = "Y" Then
            MsgBoxText = "Cultivar and/or ecotype file(s) not yet corrected and/or checked. Please make corrections and then activate the CHECK menu item before attempting to RUN!"
            MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
            PrintLine(11, "   Tried to RUN but CULMISSING and/or ECOMISSING flag still set to Y!")
            PrintLine(11, "  CALIBRATION runs aborted.")
            FileClose(11)
        Else
            If Len(Trim(Gcoeffstr)) < 5 Then
                MsgBoxText = "Coefficients not found for cultivar " & Culcode & ("  Please press OK to return to the main screen, then correct the CULTIVAR file.")
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "   Coefficients not found for cultivar " & Culcode)
                PrintLine(11, "  CALIBRATION runs aborted.")
                FileClose(11)
            Else
                ListBox1.Visible = False
                Label4.Visible = False
                ' The existence of the file is read here, after re-initialization and the earlier
                ' checks.
                If Not Simulatorinfo.Exists Then
                    MsgBoxText = "Model not found! Please check the configuration file"
                    MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                    PrintLine(11, "   Simulator not found! Need to check configuration!   ")
                    PrintLine(11, "  CALIBRATION runs aborted.")
                    FileClose(11)
                Else
                    If Len(LTrim(RTrim(Gcoeffstr))) < 5 Then
                        MsgBoxText = "No coefficient string! Something wrong with the cultivar file. Please check"
                        MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                        PrintLine(11, "   No coefficient string! Something wrong with cultivar file.")
                        PrintLine(11, "  CALIBRATION runs aborted.")
                        FileClose(11)
                    Else

                        ' Once the user has accepted a name mismatch, Namecheck is "Y" and later
                        ' clicks skip this comparison; a refusal sets it to "N" so the question is
                        ' asked again.
                        If Namecheck <> "Y" Then
                            ' The first 16 characters of Cultivar are compared with characters 8
                            ' to 23 of the coefficient string, with both sides trimmed.
                            If LTrim(RTrim(Mid$(Cultivar, 1, 16))) <> LTrim(RTrim(Mid$(Gcoeffstr, 8, 16))) Then
                                ' Response is only refreshed when message boxes are on; the test
                                ' below also requires MsgBxControl = "Y", so an old Response left
                                ' over from an earlier prompt cannot cancel the run.
                                If MsgBxControl = "Y" Then
                                    MsgBoxText = "The cultivar name in the CUL file is different to that in the experiment/treatment (batch) file! Cul file = " & LTrim(RTrim(Mid$(Cul, 8, 16))) & "  Batch file = " & LTrim(RTrim(Mid$(Cultivar, 1, 16))) & "  If you suspect that the same code has been assigned to two different cultivars, do not continue but exit and eliminate the dual assignment.  Continue?"
                                    Response = MsgBox(MsgBoxText, MsgBoxStyle.YesNo, "Gencalc2")
                                End If
                                ' With message boxes off nothing is asked, and the run goes on as in Gencheck.
                                If MsgBxControl = "Y" And Response = MsgBoxResult.No Then
                                    PrintLine(11, "   The cultivar name in the cultivar file is different to ")
                                    PrintLine(11, "   that in the in the batch file! Maybe the same code has ")
                                    PrintLine(11, "   been assigned to two different cultivars!")
                                    PrintLine(11, "    Name in batch file   : " & LTrim(RTrim(Mid$(Cultivar, 1, 16))))
                                    PrintLine(11, "    Name in cultivar file: " & LTrim(RTrim(Mid$(Cul, 8, 16))))
                                    PrintLine(11, "   Please either correct one of the cultivar names,")
                                    PrintLine(11, "   OR change the cultivar code in the appropriate X-files")
                                    PrintLine(11, "   AND then remake the Gencalc batch file")
                                    PrintLine(11, "   Closing file 10 " & Genfile)
                                    ' File 10 is closed before the jump. Setting Runcancelled to
                                    ' "Y" makes the Lastparc block log a cancellation and skips
                                    ' Gencalc2 and the output-file checks.
                                    FileClose(10)
                                    Namecheck = "N"
                                    Runcancelled = "Y"
                                    GoTo Lastparc
                                Else
                                    PrintLine(11, "   The CULTIVAR NAME in the cultivar file is different to ")
                                    PrintLine(11, "   that in the in the batch file! Maybe the same code has ")
                                    PrintLine(11, "   been assigned to two different cultivars!")
                                    PrintLine(11, "    Name in batch file   : " & LTrim(RTrim(Mid$(Cultivar, 1, 16))))
                                    PrintLine(11, "    Name in cultivar file: " & LTrim(RTrim(Mid$(Cul, 8, 16))))
                                    Namecheck = "Y"

                                End If
                            End If
                        End If
                        ' If either the maxima or the minima string is shorter than 5 characters,
                        ' MxminControl is forced to "N"; the warning is shown only when the switch
                        ' was "Y" and message boxes are on.
                        If Len(Trim(Gcmaxstr)) < 5 Or Len(Trim(Gcminstr)) < 5 Then
                            If MxminControl = "Y" Then
                                If MsgBxControl = "Y" Then
                                    MsgBoxText = "Maxima and minima coefficient values not found although the MxMin switch is set to Y! Will re-set the switch to N. "
                                    MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                                End If
                            End If
                            MxminControl = "N"
                        End If

                        ' Declining here hides the working indicator and closes the log before
                        ' leaving, so no runs are done.
                        If MsgBxControl = "Y" Then
                            MsgBoxText = "Will now attempt to run all simulations and then, when all runs have been completed, will prepare a 'comparison' file in which the errors obtained when running with the original coefficients are compared with those obtained when using the best new coefficients. If you wish to proceed, please press YES and then wait until the next message appears. Otherwise press NO."
                            Response = MsgBox(MsgBoxText, MsgBoxStyle.YesNo, "Gencalc2")
                            If Response = MsgBoxResult.No Then
                                TbxWorking.Visible = False
                                FileClose(11)
                                Exit Sub
                            End If
                        End If
                        ' The cancel flag and button are reset, and the progress counters lblAt
                        ' and Ruledonetotal are zeroed before Gencalc2 starts.
                        TbxWorking.Visible = True
                        blCancel = False
                        cbCancel.Visible = True
                        Label3.Visible = False
                        Label4.Visible = False
                        tbxRuns.Visible = False
                        lblAt.Text = 0
                        Ruledonetotal = 0
                        Text1.Text = Cultivar
                        Refresh()
                        ' The log is closed while Gencalc2 runs and reopened afterwards for the
                        ' result checks.
                        FileClose(11)
                        Gencalc2()
                        FileOpen(11, Genlogfile, OpenMode.Append)
                        If LogWrite = "Y" Then PrintLine(11, "   Checking results files and setting menu item.")
                        If LogWrite = "Y" Then PrintLine(11, "    Gencalc2.rex")
                        ' The append-open creates the file if Gencalc2 wrote none, so the Input
                        ' open cannot fail. An immediate EOF means the file is empty, so it is
                        ' deleted and its menu item hidden; otherwise the item is shown. The model
                        ' output files below follow the same pattern.
                        FileOpen(36, Gencalc2REX, OpenMode.Append)
                        FileClose(36)
                        FileOpen(36, Gencalc2REX, OpenMode.Input)
                        If EOF(36) Then
                            FileClose(36)
                            Kill(Gencalc2REX)
                            MenuItem74.Visible = False
                        Else
                            FileClose(36)
                            MenuItem74.Visible = True
                        End If
                        If LogWrite = "Y" Then PrintLine(11, "   Checking model output files and setting menu items.")
                        If LogWrite = "Y" Then PrintLine(11, "    Reads.out")
                        FileOpen(35, "Reads.out", OpenMode.Append)
                        FileClose(35)
                        FileOpen(35, "Reads.out", OpenMode.Input)
                        If EOF(35) Then
                            FileClose(35)
                            Kill("Reads.out")
                            MenuItem73.Visible = False
                        Else
                            FileClose(35)
                            MenuItem73.Visible = True
                        End If
                        If LogWrite = "Y" Then PrintLine(11, "    Work.out")
                        FileOpen(35, "Work.out", OpenMode.Append)
                        FileClose(35)
                        FileOpen(35, "Work.out", OpenMode.Input)
                        If EOF(35) Then
                            FileClose(35)
                            Kill("Work.out")
                            MenuItem70.Visible = False
                        Else
                            FileClose(35)
                            MenuItem70.Visible = True
                        End If

                        ' Both MenuItem78 and MenuItem75 depend on this single file.
                        If LogWrite = "Y" Then PrintLine(11, "    Evaluate(Old).out")
                        FileOpen(35, "Evaluate(Old).out", OpenMode.Append)
                        FileClose(35)
                        FileOpen(35, "Evaluate(Old).out", OpenMode.Input)
                        If EOF(35) Then
                            FileClose(35)
                            Kill("Evaluate(Old).out")
                            MenuItem78.Visible = False
                            MenuItem75.Visible = False
                        Else
                            FileClose(35)
                            MenuItem78.Visible = True
                            MenuItem75.Visible = True
                        End If
                        If LogWrite = "Y" Then PrintLine(11, "    Info.out")
                        FileOpen(35, "Info.out", OpenMode.Append)
                        FileClose(35)
                        FileOpen(35, "Info.out", OpenMode.Input)
                        If EOF(35) Then
                            FileClose(35)
                            Kill("Info.out")
                            MenuItem69.Visible = False
                        Else
                            FileClose(35)
                            MenuItem69.Visible = True
                        End If
                        If LogWrite = "Y" Then PrintLine(11, "    Error.out")
                        FileOpen(35, "Error.out", OpenMode.Append)
                        FileClose(35)
                        FileOpen(35, "Error.out", OpenMode.Input)
                        If EOF(35) Then
                            FileClose(35)
                            Kill("Error.out")
                            MenuItem24.Visible = False
                        Else
                            FileClose(35)
                            MenuItem24.Visible = True
                        End If
' Two paths reach Lastparc: normal completion, and the jump from a refused cultivar-name mismatch.
Lastparc:
                        Refresh()
                        If Runcancelled <> "Y" Then
                            Label3.Visible = True
                            tbxRuns.Visible = True
                            PrintLine(11, "  CALIBRATION runs completed.")
                        Else
                            ' On cancellation the progress panel is hidden through DefInstance,
                            ' and Runcancelled is reset so that the next click starts uncancelled.
                            DefInstance.pnlProgress.Visible = False
                            Label3.Visible = True
                            tbxRuns.Visible = True
                            Runcancelled = "N"
                            PrintLine(11, "  CALIBRATION runs cancelled.")
                        End If
                        ' Calibraterun goes back to "N" on both the completed and the cancelled
                        ' path.
                        Calibraterun = "N"
                        TbxWorking.Visible = False
                        Refresh()
                        FileClose(11)
                    End If
                End If
            End If
        End If

    End Sub

End Class

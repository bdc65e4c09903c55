Partial Module Module1

    ''' <summary>
    ''' The calibration runs. Runs the model once with the original coefficients (kept as
    ''' Evaluate(Old).out and Overview(Old).out), then for each rule every combination of its steps:
    ''' each step moves the coefficient named in Atline (or Atlineeco) by the step times -1, 0, +1...
    ''' around the value the rule starts from, the model is run and its fit to the rule's target is
    ''' scored as the root mean square error read by Readevaluate. The best combination of a rule is
    ''' the start of the next rule. Writes GENCALC2.REX (every run), RSR (runs sorted by error),
    ''' RMN (best run of each rule), RSU (summary), RDE (details) and RCM (comparison), keeps the best
    ''' coefficients in Gcoeffstrbest and Ecocoeffbest, and ends with a run on the best.
    ''' </summary>
    Public Sub Gencalc2()
        Dim Ecowork, Gcoeffstart, Ecostart, Gcoeffrulebest, Ecorulebest, Bestline, Resline, Rmsstr, Colline, Oldtext, Newtext As String
        Dim Passnum, Pass, Rulerunnum, Runrest, k, n, d, q, s, w, Stepk, Abv, Offset, Moved, Bestmoved, Ermsrun, Bestrms, Bestrun, Ecocol
        Dim Targets(20) As String
        Dim Arraymin() As Object

        ' Writes the working cultivar (and ecotype) file from Gcoeffstr and Ecowork and runs the model
        ' with the command line Gencheck builds, waiting for it to finish.
        Dim Runmodel As Action = Sub()
                                     FileOpen(12, Gcfile, OpenMode.Output)
                                     PrintLine(12, "*CULTIVARS(WORKING):" & Culcode)
                                     PrintLine(12, " ")
                                     PrintLine(12, "! Originals from " & Genfile)
                                     PrintLine(12, "! Calibration " & Gcrunstr)
                                     PrintLine(12, " ")
                                     PrintLine(12, Atline)
                                     PrintLine(12, Gcoeffstr)
                                     FileClose(12)
                                     If Ecoused <> "N" Then
                                         FileOpen(32, Ecfile, OpenMode.Output)
                                         PrintLine(32, "*ECOTYPES(WORKING):" & Ecotype)
                                         PrintLine(32, " ")
                                         PrintLine(32, "! Originals from " & Ecofile)
                                         PrintLine(32, " ")
                                         PrintLine(32, Atlineeco)
                                         PrintLine(32, Ecowork)
                                         FileClose(32)
                                     End If
                                     ' A failed run must not leave the previous Evaluate.out to be scored.
                                     FileOpen(2, "Evaluate.out", OpenMode.Append)
                                     FileClose(2)
                                     Kill("Evaluate.out")
                                     Shell(Simulate, AppWinStyle.MinimizedNoFocus, True)
                                 End Sub

        ' Scores Evaluate.out for Target: the root mean square error of the simulated against the
        ' measured values that Readevaluate counts, or -99 when there are none.
        Dim Scorerun As Func(Of Object) = Function()
                                              Evalsum = 0 : Eabssum = 0 : Esquaredsum = 0 : Measuredsum = 0 : Evalnum = 0 : Emax = 0
                                              Evalerror = "N"
                                              Detailhead = "N"
                                              Targetabv = UCase(Target)
                                              Readevaluate()
                                              If Evalerror = "Y" Or Evalnum <= 0 Then Return -99
                                              Return Math.Sqrt(Esquaredsum / Evalnum)
                                          End Function

        FileOpen(11, Genlogfile, OpenMode.Append)
        PrintLine(11, "   Calibration runs for cultivar " & Culcode & " " & Cultivar)
        Simulate = RTrim(Simulator) & " " & Cmodule & " T " & File1short & " " & Ctrdirfile
        PrintLine(11, "    Model command: " & Simulate)
        Runcancelled = "N"
        Gcoeffstrbest = ""
        Ecocoeffbest = ""
        Ecorunbest = 0
        Passnum = (RulerControl + 1) * (RulecControl + 1)
        Loopnumnorerundonetot = 0
        fGencalc.DefInstance.lblAt.Text = 0
        fGencalc.DefInstance.lblTo.Text = Loopnumtotsum * Xfilenum * Econum * Passnum
        fGencalc.DefInstance.pnlProgress.Visible = True
        Application.DoEvents()

        FileOpen(1, GENCALC2RDE, OpenMode.Append)
        FileOpen(3, GENCALC2REX, OpenMode.Append)
        FileOpen(4, GENCALC2RSU, OpenMode.Append)
        FileOpen(5, GENCALC2RMN, OpenMode.Append)
        FileOpen(6, GENCALC2RSR, OpenMode.Append)
        PrintLine(3, "*RESULTS OF EACH RUN: " & Culcode & " " & Cultivar)
        PrintLine(3, "@RULE   RUN ECO   RMSE    N  " & Mid(Atline, 2))
        PrintLine(4, "*SUMMARY OF RULES: " & Culcode & " " & Cultivar)
        PrintLine(4, "@RULE TARGET  RUNS ORIGINAL     BEST BESTRUN")
        PrintLine(5, "*BEST RUN OF EACH RULE: " & Culcode & " " & Cultivar)
        PrintLine(5, "@RULE   RUN ECO   RMSE    N  " & Mid(Atline, 2))
        ' The sorted results get their header once per session of runs.
        If Rsrhead = "N" Then
            PrintLine(6, "*RUNS OF EACH RULE SORTED BY ERROR (RMSE): " & Culcode & " " & Cultivar)
            PrintLine(6, "@RULE   RUN ECO   RMSE    N  " & Mid(Atline, 2))
            Rsrhead = "Y"
        End If

        'Run with the original coefficients
        Gcoeffstr = Gcoeffstrini
        Ecowork = Ecostr
        Ecorun = 1
        Gcrunstr = "ORIGINAL"
        PrintLine(11, "    Running the model with the original coefficients")
        Runmodel()
        FileOpen(2, "Evaluate.out", OpenMode.Append)
        FileClose(2)
        FileCopy("Evaluate.out", "Evaluate(Old).out")
        If System.IO.File.Exists("Overview.out") Then FileCopy("Overview.out", "Overview(Old).out")
        ' The target of a rule is the last word before column 20, where its steps begin.
        For Rulenum = 1 To Rulenuminit
            Target = Trim(Left(Rulesarray(Rulenum), 19))
            Target = Mid(Target, InStrRev(Target, " ") + 1)
            Targets(Rulenum) = Target
            Erms(0, Rulenum) = Scorerun()
            PrintLine(11, "    Rule " & Rulenum & " target " & Target & " RMSE with original coefficients " & Erms(0, Rulenum))
        Next

        For Ecorun = 1 To Econum
            If Ecorun = 1 Then Ecocoeff(1) = Ecostr
            Gcoeffstr = Gcoeffstrini
            Ecowork = Ecocoeff(Ecorun)
            For Pass = 1 To Passnum
                For Rulenum = 1 To Rulenuminit
                    rules = Rulesarray(Rulenum)
                    Target = Targets(Rulenum)
                    Endname = InStrRev(Left(rules, 19), Target) + Len(Target) - 1
                    Call Rulenumfindinline()
                    Rulerunnum = Loopnum(1) * Loopnum(2) * Loopnum(3) * Loopnum(4) * Loopnum(5) * Loopnum(6) * Loopnum(7) * Loopnum(8) * Loopnum(9) * Loopnum(10) * Loopnum(11) * Loopnum(12) * Loopnumnorerun
                    PrintLine(11, "    Rule " & Rulenum & " target " & Target & " runs " & Rulerunnum)
                    Gcoeffstart = Gcoeffstr
                    Ecostart = Ecowork
                    Bestrms = -99
                    FileOpen(7, GENCALC2TMP, OpenMode.Output)
                    For Loopnumnorerundone = 1 To Rulerunnum
                        Gcoeffstr = Gcoeffstart
                        Ecowork = Ecostart
                        ' The run number gives one count of each step, the first step changing fastest;
                        ' a step with count n moves its coefficient by -(n-1)\2 to n\2 steps.
                        Runrest = Loopnumnorerundone - 1
                        Moved = 0
                        For k = 1 To 13
                            If k <= 12 Then
                                n = Loopnum(k) : Stepk = Gcstep(k) : Abv = UCase(Trim(Ruleabrev(k)))
                            Else
                                n = Loopnumnorerun : Stepk = Gcstepnorerun : Abv = UCase(Trim(Ruleabrevnorerun))
                            End If
                            Offset = (Runrest Mod n) - Int((n - 1) / 2)
                            Runrest = Runrest \ n
                            If n > 1 Then
                                Moved = Moved + Math.Abs(Offset)
                                ' The value's field ends under the end of its name in the @ line and
                                ' starts after the blanks before the name.
                                Ecocol = False
                                Colline = UCase(Atline) & " "
                                q = InStr(Colline, " " & Abv & " ")
                                If q = 0 And Ecoused <> "N" Then
                                    Ecocol = True
                                    Colline = UCase(Atlineeco) & " "
                                    q = InStr(Colline, " " & Abv & " ")
                                End If
                                If q = 0 Then
                                    If Loopnumnorerundone = 1 Then PrintLine(11, "     Coefficient " & Abv & " not found in the @ lines!")
                                Else
                                    s = q
                                    Do While s > 1 AndAlso Mid(Colline, s - 1, 1) = " "
                                        s = s - 1
                                    Loop
                                    w = q + Len(Abv) - s + 1
                                    If Ecocol Then Oldtext = Trim(Mid(Ecostart, s, w)) Else Oldtext = Trim(Mid(Gcoeffstart, s, w))
                                    d = 0
                                    If InStr(Oldtext, ".") > 0 Then d = Len(Oldtext) - InStr(Oldtext, ".")
                                    Newtext = CDbl(Val(Oldtext) + Offset * Stepk).ToString("F" & d, System.Globalization.CultureInfo.InvariantCulture)
                                    Do While Len(Newtext) > w - 1 And d > 0
                                        d = d - 1
                                        Newtext = CDbl(Val(Oldtext) + Offset * Stepk).ToString("F" & d, System.Globalization.CultureInfo.InvariantCulture)
                                    Loop
                                    If Ecocol Then Mid(Ecowork, s, w) = RSet(Newtext, w) Else Mid(Gcoeffstr, s, w) = RSet(Newtext, w)
                                End If
                            End If
                        Next k
                        Gcrunstr = "RUN " & CStr(Loopnumnorerundone)
                        Runmodel()
                        Ermsrun = Scorerun()
                        Rmsstr = Str(Ermsrun)
                        Call STRING5(Rmsstr)
                        Resline = RSet(CStr(Rulenum), 5) & RSet(CStr(Loopnumnorerundone), 6) & RSet(CStr(Ecorun), 4) & " " & RSet(Rmsstr, 6) & RSet(CStr(Evalnum), 5) & "  " & Gcoeffstr
                        PrintLine(3, Resline)
                        PrintLine(7, Resline)
                        ' Of runs with the same error, the one whose coefficients moved least from the
                        ' start is kept.
                        If Ermsrun >= 0 And (Bestrms < 0 Or Ermsrun < Bestrms Or (Ermsrun = Bestrms And Moved < Bestmoved)) Then
                            Bestrms = Ermsrun
                            Bestmoved = Moved
                            Bestrun = Loopnumnorerundone
                            Bestline = Resline
                            Gcoeffrulebest = Gcoeffstr
                            Ecorulebest = Ecowork
                        End If
                        Loopnumnorerundonetot = Loopnumnorerundonetot + Xfilenum
                        fGencalc.DefInstance.lblAt.Text = Loopnumnorerundonetot
                        Application.DoEvents()
                        If blCancel Then
                            Runcancelled = "Y"
                            FileClose(7)
                            GoTo Endruns
                        End If
                        ' A header that does not fit its data cannot be read in any later run either.
                        If Evalproblem = "Y" Then
                            Runcancelled = "Y"
                            FileClose(7)
                            GoTo Endruns
                        End If
                    Next
                    FileClose(7)
                    ' With no run scored the rule leaves the coefficients as they were.
                    If Bestrms < 0 Then
                        Gcoeffrulebest = Gcoeffstart
                        Ecorulebest = Ecostart
                        Bestrun = 0
                        Bestline = ""
                    End If
                    Gcoeffstr = Gcoeffrulebest
                    Ecowork = Ecorulebest
                    Erms(1, Rulenum) = Bestrms
                    Ruledonetotal = Ruledonetotal + 1
                    PrintLine(11, "    Rule " & Rulenum & " best run " & Bestrun & " RMSE " & Bestrms)
                    PrintLine(4, RSet(CStr(Rulenum), 5) & " " & LSet(Target, 6) & RSet(CStr(Rulerunnum), 6) & " " & RSet(Str(Math.Round(Erms(0, Rulenum), 3)), 8) & " " & RSet(Str(Math.Round(Bestrms, 3)), 8) & RSet(CStr(Bestrun), 8))
                    If Len(Bestline) > 0 Then PrintLine(5, Bestline)
                    ' The runs of the rule are read back from the temporary file and sorted by error.
                    ReDim Arraymin(Rulerunnum)
                    FileOpen(7, GENCALC2TMP, OpenMode.Input)
                    n = 0
                    Do Until EOF(7)
                        n = n + 1
                        Arraymin(n) = LineInput(7)
                    Loop
                    FileClose(7)
                    Kill(GENCALC2TMP)
                    Call bubblesort(Arraymin, n, 17)
                    For k = 1 To n
                        PrintLine(6, Arraymin(k))
                    Next k
                Next
            Next Pass
            ' The ecotype whose calibrated coefficients leave the smallest summed error is the best.
            Errorabseco(Ecorun) = 0
            For Rulenum = 1 To Rulenuminit
                Errorabseco(Ecorun) = Errorabseco(Ecorun) + Erms(1, Rulenum)
            Next
            If Ecorun = 1 OrElse Errorabseco(Ecorun) < Errorabseco(Ecorunbest) Then
                Ecorunbest = Ecorun
                Gcoeffstrbest = Gcoeffstr
                Ecocoeffbest = Ecowork
            End If
        Next

        'Final run with the best coefficients
        Gcoeffstr = Gcoeffstrbest
        Ecowork = Ecocoeffbest
        Ecorun = Ecorunbest
        Gcrunstr = "BEST"
        PrintLine(11, "    Running the model with the best coefficients")
        PrintLine(11, "     " & Gcoeffstrbest)
        Runmodel()
        FileOpen(8, GENCALC2RCM, OpenMode.Append)
        PrintLine(8, "*ERRORS (RMSE) WITH THE ORIGINAL AND THE BEST COEFFICIENTS: " & Culcode & " " & Cultivar)
        PrintLine(8, "@RULE TARGET  ORIGINAL     BEST")
        For Rulenum = 1 To Rulenuminit
            Target = Targets(Rulenum)
            Erms(2, Rulenum) = Scorerun()
            PrintLine(8, RSet(CStr(Rulenum), 5) & " " & LSet(Target, 6) & " " & RSet(Str(Math.Round(Erms(0, Rulenum), 3)), 8) & " " & RSet(Str(Math.Round(Erms(2, Rulenum), 3)), 8))
        Next
        PrintLine(8, "*ORIGINAL:" & Gcoeffstrini)
        PrintLine(8, "*BEST    :" & Gcoeffstrbest)
        FileClose(8)

Endruns:
        FileClose(1)
        FileClose(3)
        FileClose(4)
        FileClose(5)
        FileClose(6)
        fGencalc.DefInstance.cbCancel.Visible = False
        If Runcancelled = "Y" Then
            PrintLine(11, "   Calibration runs cancelled after " & Loopnumnorerundonetot & " of " & fGencalc.DefInstance.lblTo.Text & " runs.")
        Else
            PrintLine(11, "   Calibration runs completed. Best coefficients:")
            PrintLine(11, "    " & Gcoeffstrbest)
        End If
        FileClose(11)
    End Sub

End Module

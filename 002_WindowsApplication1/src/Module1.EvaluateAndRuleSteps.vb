' Reads the simulated and measured values for one target variable from Evaluate.out and writes the
' pairs where both are present to the detail output, and parses the step list of the current rule
' string into module-level arrays. Readevaluate finds the @ header line, locates the target's
' column in it, then reads each data line and passes the values through Numstring from
' Datanumstring to Writegen. It reports failure through Evalerror or Evalproblem, and through the
' module-level flags Detailhead, Evalprint and the ProblemAbv/ProblemExp fields, which persist
' between calls. Rulenumfindinline reads rules from just after Endname and fills Gcstep, Ruleabrev
' and Loopnum, or their norerun counterparts for a step marked 'E'.
Partial Module Module1

    ''' <summary>
    ''' Sim, Meas and Eval start as "  -99", so a target with no usable value is treated as missing
    ''' by the -99 checks further down.
    ''' </summary>
    Public Sub Readevaluate()
        Dim j
        Dim Buffcount
        Dim Datanum
        Dim Headnum
        Dim Foundout As String
        Dim Lenout
        Dim Buffer As String
        Dim Trimbuffer As String
        Dim p
        If LogWrite = "Y" Then
            PrintLine(11, "   Opening file 2 Evaluate.out")
        End If
        If LogWrite = "Y" Then
            PrintLine(11, "    Reading measured and simulated values")
        End If
        ' Opening for Append and closing again creates an empty Evaluate.out if none exists, so
        ' the Input open that follows does not fail on a missing file.
        FileOpen(2, "Evaluate.out", OpenMode.Append)
        FileClose(2)
        FileOpen(2, "Evaluate.out", OpenMode.Input)
        Foundout = "N"
        Sim = "  -99"
        Meas = "  -99"
        Eval = "  -99"
        ' Buffer starts empty, so the loop runs at least once. If no line beginning with @ is
        ' found before end of file, Evalerror is set and the sub returns without reading any data.
        Do While Mid(Buffer, 1, 1) <> "@"
            If EOF(2) Then
                Foundout = "N"
                If LogWrite = "Y" Then
                    PrintLine(11, "    No @-line in Evaluate.out! Thus some error in running the model for one set of coefficients.")
                End If
                Foundout = "N"
                Evalerror = "Y"
                If LogWrite = "Y" Then
                    PrintLine(11, "   Closing file 2 Evaluate.out")
                End If
                FileClose(2)
                Exit Sub
            Else
                Buffer = LineInput(2)
            End If
            ' Lenout is taken before two spaces are appended, so the scans below can read
            ' Mid(Buffer, j + 1, 1) at the last character without running off the string.
            If Mid(Buffer, 1, 1) = "@" Then
                Foundout = "Y"
                Buffer = UCase(Buffer)
                Lenout = Len(Trim(Buffer))
                Buffer = Buffer & "  "
            End If
        Loop

        If LogWrite = "Y" Then
            PrintLine(11, "   Finished searching for @ line. Atfound = " & Foundout & " Lenout = " & Lenout)
        End If
        Headnum = 0
        If Foundout = "Y" Then
            ' A token is counted where an @ or a space is followed by a non-space. For "@TRNO SIM
            ' MEAS" that happens at positions 1, 6 and 10, so Headnum = 3.
            For j = 1 To Lenout
                If (Mid(Buffer, j, 1) = "@") Or (Mid(Buffer, j, 1) = " ") Then
                    If (j < Lenout) And (Mid(Buffer, j + 1, 1) <> " ") Then
                        Headnum = (Headnum + 1)
                    End If
                End If
            Next j
        End If
        If LogWrite = "Y" Then
            PrintLine(11, "   Finished finding headnum. Headnum = " & Headnum)
        End If
        Buffcount = 0
        If Foundout = "Y" Then
            ' Buffcount becomes the 1-based column number of the target. For "@TRNO  HWAMS" with
            ' Targetabv "HWAMS", the space at 7 makes Buffcount 2 and the match at 8 sets Datapos
            ' = 8. With no match the loop runs to the end and Buffcount counts every header token.
            For j = 1 To Lenout
                If ((Mid(Buffer, j, 1) = "@") Or (Mid(Buffer, j, 1) = " ")) AndAlso (Mid(Buffer, j + 1, 1) <> " ") Then
                    Buffcount = Buffcount + 1
                End If
                If LTrim(RTrim(Mid(Buffer, j, 5))) = LTrim(RTrim(Targetabv)) Then
                    Datapos = (j)
                    Exit For
                End If
            Next j
        End If
        ' Exparray holds at most 100 entries here. p then counts the accepted data lines and is
        ' passed to Writegen.
        For p = 1 To 100
            Exparray(p) = ""
        Next p
        p = 0
        Exparraynum = 0
        Do While Not EOF(2)
            If Buffcount > 0 Then
' Blank lines fail the length test because the two padding spaces are trimmed away. Comment lines
' starting with * or ! are skipped, and so are repeated @ header lines.
Nextrow:        If EOF(2) Then Exit Do
                Buffer = LineInput(2) & "  "
                Trimbuffer = LTrim(Buffer)
                Trimbuffer = RTrim(Trimbuffer)
                Lenout = Len(Trimbuffer)
                If Lenout <= 2 Then GoTo Nextrow
                If Mid(Trimbuffer, 1, 1) = "*" Then GoTo Nextrow
                If Mid(Trimbuffer, 1, 1) = "!" Then GoTo Nextrow
                If Mid(Trimbuffer, 1, 1) = "@" Then GoTo Nextrow
                Buffer = Buffer & "    "
                Lenout = Len(Buffer)
                p = (p + 1)
                ' Only the first data line is checked against the header. Its token count, found
                ' the same way as Headnum, must match or the run is stopped with Evalproblem =
                ' "Y".
                If p = 1 Then
                    Datanum = 0
                    If Foundout = "Y" Then
                        For j = 1 To Lenout
                            If (Mid(Buffer, j, 1) = "@") Or (Mid(Buffer, j, 1) = " ") Then
                                If (j < Lenout) And (Mid(Buffer, j + 1, 1) <> " ") Then
                                    Datanum = (Datanum + 1)
                                End If
                            End If
                        Next j
                    End If
                    If Datanum <> Headnum Then
                        MsgBoxText = "Header number in Evaluate.out does not match with variable number! Headers = " & Headnum & " Data number " & Datanum & "  Run cannot continue. Please check "
                        MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                        PrintLine(11, "   Header number in Evaluate.out does not match with variable number!")
                        PrintLine(11, "   Headers = " & Headnum & " Data number " & Datanum & " Please check ")
                        Evalproblem = "Y"
                        If LogWrite = "Y" Then
                            PrintLine(11, "   Closing file 2 Evaluate.out")
                        End If
                        FileClose(2)
                        Exit Sub
                    End If
                    ' Evalprint is not reset in this sub, so the header/data count line is logged
                    ' only on the first call that reaches it.
                    Evalprint = Evalprint + 1
                    If Evalprint = 1 Then
                        PrintLine(11, "   Header number in Evaluate.out = " & Headnum & " Data number = " & Datanum)
                    End If
                End If
                ' Datanumstring is given a field number and its result is read back from
                ' Numstring. The simulated value is field Buffcount and the measured value is the
                ' next field.
                Call Datanumstring(Buffer, Buffcount)
                Sim = Numstring
                Sim = LTrim(Sim)
                Sim = RTrim(Sim)
                Call Datanumstring(Buffer, Buffcount + 1)
                Meas = Numstring
                Meas = LTrim(Meas)
                Meas = RTrim(Meas)
            End If
            Call Datanumstring(Buffer, 3)
            If Mid(Sim, 1, 3) = "-99" Then
                ' A -99 value is logged only when both the experiment text (characters 6 to 19 of
                ' the line) and the target differ from the ones last logged. Later lines for the
                ' same target therefore do not repeat the message.
                If Mid(Buffer, 6, 14) <> ProblemExpSim Then
                    If LTrim(RTrim(Targetabv)) <> ProblemAbvSim Then
                        ProblemExpSim = Mid(Buffer, 6, 14)
                        ProblemAbvSim = LTrim(RTrim(Targetabv))
                        If Len(Buffer) > 2 Then
                            PrintLine(11, "   Simulation output = '-99' for " & LTrim(RTrim(Targetabv)) & " in " & Mid(Buffer, 6, 14))
                        Else
                            PrintLine(11, "   Simulation output = '-99' for " & LTrim(RTrim(Targetabv)) & " because line was blank!")
                        End If
                    End If
                End If
            End If
            If Mid(Meas, 1, 3) = "-99" Then
                If Mid(Buffer, 6, 14) <> ProblemExpMeas Then
                    If LTrim(RTrim(Targetabv)) <> ProblemAbvMeas Then
                        ProblemExpMeas = Mid(Buffer, 6, 14)
                        ProblemAbvMeas = LTrim(RTrim(Targetabv))
                        If Len(Buffer) > 2 Then
                            PrintLine(11, "    Measured value = '-99' for " & LTrim(RTrim(Targetabv)) & " in " & Mid(Buffer, 6, 14))
                        Else
                            PrintLine(11, "    Measured value = '-99' for " & LTrim(RTrim(Targetabv)) & " because line was blank!")
                        End If
                    End If
                End If
            End If
            ' Only lines where neither value begins with -99 are written. The rule and GCRUN
            ' heading is emitted once, guarded by Detailhead, before the first such pair.
            If Mid(Sim, 1, 3) <> "-99" Then
                If Mid(Meas, 1, 3) <> "-99" Then
                    If Detailhead = "N" Then
                        PrintLine(1, " ")
                        Print(1, "!")
                        Print(1, "RULENUM ")
                        Print(1, CStr(Rulenum))
                        PrintLine(1, " Target = " & Target & " CROP = " & Crop & " CULTIVAR = " & Culcode & " " & Cultivar & " Ecotype = " & CStr(Ecorun))
                        Print(1, "!")
                        Print(1, "GCRUN ")
                        ' Atline is written without its first character.
                        PrintLine(1, Mid(Atline, 2, Len(Atline) - 1))
                        PrintLine(1, "*" & LTrim(Gcrunstr) & ":" & Gcoeffstr)
                        PrintLine(1, "@EXP-TR EXPERIMENT  TRTNO      SIM  MEAS ERROR ")
                        Detailhead = "Y"
                    End If
                    Call Writegen(p)
                End If
            End If
        Loop
        If LogWrite = "Y" Then
            PrintLine(11, "    Number of valid data lines: " & Exparraynum)
        End If
        If LogWrite = "Y" Then
            PrintLine(11, "   Closing file 2 Evaluate.out")
        End If
        FileClose(2)
    End Sub
    ''' <summary>
    ''' Each step group is read as "step,abbreviation,loopcount" followed by a space. For example,
    ''' "1,HWAM,3 'E',2,CWAM,1" gives Gcstep(1) = 1, Ruleabrev(1) = "HWAM", Loopnum(1) = 3, then
    ''' Gcstepnorerun = 2, Ruleabrevnorerun = "CWAM", Loopnumnorerun = 1.
    ''' </summary>
    Public Sub Rulenumfindinline()
        Dim Nextcoeff As String = "N"
        Dim Startnum As String = "N"
        ' The two padding spaces give the last loop count a terminating space and leave room for
        ' the end test that exits within five characters of the end.
        rules = rules & "  "
        Dim Stepexist
        Dim j
        Dim Comma As String
        Dim Next2comma
        Dim Next2starta As String
        Dim Next2start As String
        Dim Savej
        Dim Stepnum
        Startnum = "N"
        Nextcoeff = "N"
        Comma = "N"
        Next2start = "N"
        Next2starta = "Y"
        Stepexist = "N"
        ' Next2comma starting at 20 means the first step value is only accepted at a position
        ' beyond 20.
        Next2comma = 20
        Stepnum = 0
        Ruleabrevnorerun = ""
        Loopnumnorerun = 1
        Savej = 0
        ' Loopnum(1) to Loopnum(12) default to 1, so any step whose count is not read keeps 1.
        For j = 1 To 12
            Loopnum(j) = 1
        Next j
        For j = (Endname + 1) To Len(rules)
            If Mid(rules, j, 1) = "!" Then
                Exit For
            End If
            ' A quoted E, together with a comma straight after it, is blanked so that it does not
            ' break the comma parsing. Stepexist then routes the current group into the norerun
            ' variables.
            If UCase(Mid(rules, j, 3)) = "'E'" Then
                If UCase(Mid(rules, j + 3, 1)) = "," Then
                    Mid(rules, j + 3, 1) = " "
                    Comma = "Y"
                End If
                Savej = j
                Mid(rules, j, 3) = "   "
                Stepexist = "Y"
            End If
            If (Next2starta = "Y") And (Mid(rules, j, 1) <> " ") Then
                If j > Next2comma Then
                    Next2comma = j
                    Next2starta = "N"
                    Next2start = "Y"
                End If
            End If
            ' Val skips the leading blanks, so a step value that follows the previous group's
            ' space or a blanked 'E' still parses.
            If (Next2start = "Y") And (Mid(rules, j, 1) = ",") Then
                If Stepexist = "N" Then
                    Stepnum = Stepnum + 1
                    Gcstep(Stepnum) = Val(Mid(rules, Next2comma, j - Next2comma))
                Else
                    Gcstepnorerun = Val(Mid(rules, Next2comma, j - Next2comma))
                End If
                Next2comma = (j + 1)
                Next2start = "N"
                Startnum = "Y"
            End If
            ' The j > Next2comma guard stops the comma that just ended the step value from also
            ' ending the abbreviation in the same pass.
            If (Startnum = "Y") And (Mid(rules, j, 1) = ",") Then
                If j > Next2comma Then
                    If Stepexist = "N" Then
                        Ruleabrev(Stepnum) = Mid(rules, Next2comma, j - Next2comma)
                    Else
                        Ruleabrevnorerun = Mid(rules, Next2comma, j - Next2comma)
                    End If
                    Startnum = "N"
                    Nextcoeff = "Y"
                    Next2comma = (j + 1)
                End If
            End If
            ' A loop count below 1, including text Val cannot read (which gives 0), is raised to
            ' 1. Stepexist is cleared so that the next group goes back to the step arrays.
            If Nextcoeff = "Y" And Mid(rules, j, 1) = " " Then
                If j > Next2comma Then
                    If Stepexist = "N" Then
                        Loopnum(Stepnum) = Val(Mid(rules, Next2comma, j - Next2comma))
                        If Loopnum(Stepnum) < 1 Then
                            Loopnum(Stepnum) = 1
                        End If
                    Else
                        Loopnumnorerun = Val(Mid(rules, Next2comma, j - Next2comma))
                        If Loopnumnorerun < 1 Then
                            Loopnumnorerun = 1
                        End If
                    End If
                    Nextcoeff = "N"
                    Next2start = "Y"
                    Next2comma = (j + 1)
                    Stepexist = "N"
                    If j >= (Len(rules) - 5) Then
                        Exit For
                    End If
                End If
            End If
        Next j
        ' Savej holds the position of the last marker found, and the quoted E is written back
        ' there so that rules keeps its marker after parsing.
        If Savej > 0 Then
            Mid(rules, Savej, 3) = "'E'"
            If Comma = "Y" Then
                Mid(rules, Savej + 3, 1) = " "
            End If
        End If
    End Sub


End Module

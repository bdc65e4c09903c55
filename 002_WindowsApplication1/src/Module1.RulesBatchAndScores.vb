' Reads a crop model's calibration rules and a batch list of experiment-treatment combinations,
' then scores one simulated value against its measured value at a time. Rulenumfind stores each
' rule line in Rulesarray and totals the loop count from the Loopnum values read after each rule
' line is parsed. Trnumfind builds Tchoice, one key per combination, and a list of experiments in
' Exp. Writegen reads the module-level Sim and Meas, adds to running error sums, writes a line to
' file 1 under Tchoice(L) and records each distinct experiment file in Exparray, so Trnumfind must
' run before it. File 11 is the log throughout.
Partial Module Module1

    ''' <summary>
    ''' Repeats passes over Arraymin(1) to Arraymin(arraynum), swapping out-of-order neighbours,
    ''' until a pass makes no swap; the key is the Val of six characters from column sortnum, so a
    ''' record whose key reads 3 goes ahead of one reading 12.
    ''' </summary>
    Public Sub bubblesort(ByRef Arraymin() As Object, ByRef arraynum As Object, ByRef sortnum As Object)
        ' These locals are Static and keep values between calls, but each is set before it is read
        ' here.
        Static i, k As Object
        Static Temp As String
        Temp = " "
        Do
            k = 0
            ' Each element is compared with the next, so the array is used from index 1 up to
            ' index arraynum.
            For i = 1 To arraynum - 1
                If Val(Mid(Arraymin(i), sortnum, 6)) > Val(Mid(Arraymin(i + 1), sortnum, 6)) Then
                    Temp = Arraymin(i)
                    Arraymin(i) = Arraymin(i + 1)
                    Arraymin(i + 1) = Temp
                    Temp = " "
                    k = 1
                End If
            Next
        Loop While k > 0
    End Sub


    Sub Rulenumfind()
        Rulenuminit = 0
        Loopnumtotsum = 0
        Dim k As Object
        PrintLine(11, "   Opening file 20 " + Gcrules)
        ' Opening for Append and closing again creates an empty file if none exists, so the Input
        ' open below does not fail on a missing file.
        FileOpen(20, Gcrules, OpenMode.Append)
        FileClose(20)
        FileOpen(20, Gcrules, OpenMode.Input)
        ' An empty file, including one just created, is deleted and no rules are read.
        If EOF(20) Then
            FileClose(20)
            Kill(Gcrules)
            PrintLine(11, "   Rules file not found!")
        Else
            ' rules keeps its value from earlier calls, so it is tested before the first read; the
            ' section starts at a line whose characters 2-9 equal the first 8 of Cfile, and
            ' reaching the end first warns the user and returns with no rules counted.
            Do Until Mid(rules, 2, 8) = Left(Cfile, 8)
                If EOF(20) Then
                    PrintLine(11, "   Rules for crop_model (" & Model & ") not found in " & Gcrules)
                    MsgBoxText = "Rules for crop_model (" & Model & ") not found in " & Gcrules & " Please check."
                    MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                    PrintLine(11, "   Closing file 20 " + Gcrules)
                    FileClose(20)
                    Exit Sub
                End If
                rules = LineInput(20)
            Loop

Check2start:
            ' Lines are then skipped up to the next one starting with "@"; rule lines follow it.
            Do Until Left(rules, 1) = "@"
                rules = LineInput(20)
            Loop
            rules = rules + "  "
            For k = 1 To Len(rules)
                If Mid(rules, k, 2) = "TA" Then Exit For
            Next
            Rulenuminit = 0
            Loopnumtotsum = 0

            PrintLine(11, "    Non-commented lines in rules file read as:")
            ' Each pass skips comment lines ("!" in column 1 or 2) and lines shorter than 6
            ' characters, then stores the next line as a rule; a line starting with "@" or "*"
            ' ends the section.
            Do Until EOF(20)
                rules = LineInput(20)
NextLineDar:
                Do While Left(rules, 1) = "!"
                    If EOF(20) Then Exit Do
                    rules = LineInput(20)
                Loop
                Do While Mid(rules, 2, 1) = "!"
                    If EOF(20) Then Exit Do
                    rules = LineInput(20)
                Loop
NextLine:
                Do While Len(rules) < 6
                    If EOF(20) Then Exit Do
                    rules = LineInput(20)
                Loop

                Do While Left(rules, 1) = "!"
                    If EOF(20) Then Exit Do
                    rules = LineInput(20)
                Loop

                Do While Mid(rules, 2, 1) = "!"
                    If EOF(20) Then Exit Do
                    rules = LineInput(20)
                Loop

AddadditionalLine:
                Do While Len(rules) < 6
                    If EOF(20) Then Exit Do

                    rules = LineInput(20)
                    ' Blank lines and lines starting with "*" jump back to the length test without
                    ' being logged; a long "*" line then ends the section at the check below.
                    If Len(Trim(rules)) < 1 Then GoTo AddadditionalLine
                    If Mid(rules, 1, 1) = "*" Then GoTo AddadditionalLine
                    PrintLine(11, "    " + rules)
                Loop

CommentCheck:
                Do While Left(rules, 1) = "!"
                    If EOF(20) Then Exit Do
                    rules = LineInput(20)
                Loop
                Do While Mid(rules, 2, 1) = "!"
                    If EOF(20) Then Exit Do
                    rules = LineInput(20)
                Loop
                If Left(rules, 1) = "!" And EOF(20) Then Exit Do

                If Left(rules, 1) = "@" Or Left(rules, 1) = "*" Then Exit Do
                Rulenuminit = Rulenuminit + 1

                PrintLine(11, "    " + rules)
                ' Loopnum is read right after this call, so it must hold the values for the
                ' current rule line.
                Call Rulenumfindinline()

                If Loopnum(1) <= 0 Then
                    PrintLine(11, "    Rules file loop number <= zero!")
                    PrintLine(11, "    Rules line: " & Mid(rules, 1, 50))
                    Exit Sub
                End If
                ' A rule's loop count is the product of its twelve Loopnum values and
                ' Loopnumnorerun; e.g. values 3 and 2 with all others 1 add 6 to the total.
                Loopnumtotsum = Loopnumtotsum + Loopnum(1) * Loopnum(2) * Loopnum(3) * Loopnum(4) * Loopnum(5) * Loopnum(6) * Loopnum(7) * Loopnum(8) * Loopnum(9) * Loopnum(10) * Loopnum(11) * Loopnum(12) * Loopnumnorerun
                Rulesarray(Rulenuminit) = " "
                ' Rulesarray is filled from index 1, so Rulenuminit is both the count and the last
                ' index used.
                Rulesarray(Rulenuminit) = rules
            Loop
            PrintLine(11, "    Rules for crop found.  ")
            PrintLine(11, "     Number of rules: " & Rulenuminit)
            PrintLine(11, "     Number of loops: " & Loopnumtotsum)
            PrintLine(11, "   Closing file 20 " + Gcrules)
            FileClose(20)
        End If
    End Sub


    Sub Trnumfind()
        Dim l, m, k As Object
        Dim u As String
        If LogWrite = "Y" Then
            PrintLine(11, "   Opening file 10 " + File(1))
        End If
        ' Same create-if-missing step as for the rules file, here for the batch file named in
        ' File(1).
        FileOpen(10, File(1), OpenMode.Append)
        FileClose(10)

        FileOpen(10, File(1), OpenMode.Input)
FindFirst:
        ' A file without an @ line (or an empty one) holds no combinations.
        Do While Left(Batchline, 1) <> "@" And Not EOF(10)
            Batchline = LineInput(10)
        Loop

FindEnd:
        Do While Left(Batchline, 1) = "!" And Not EOF(10)
            Batchline = LineInput(10)
        Loop
        Xfilenumtot = 0
        Xfilenum = 0
NextFarDsn:
        If LogWrite = "Y" Then
            PrintLine(11, "    Experiment-treatment combinations:")
        End If

        If LogWrite = "Y" Then
            PrintLine(11, "     Trtno   Experiment     ")
        End If
        Do Until EOF(10)

            Batchline = LineInput(10)

            If Left(Batchline, 1) <> "!" Then
                ' Only lines with ":\" at characters 2-3, a drive-rooted path, or starting with "/"
                ' or "./", a Linux path, count as experiment-treatment combinations.
                If Mid(Batchline, 2, 2) = ":\" Or Left(Batchline, 1) = "/" Or Left(Batchline, 2) = "./" Then
                    ' Xfilenum stops at 999, so later lines overwrite Tchoice(999), while
                    ' Xfilenumtot still counts every combination.
                    If Xfilenum < 999 Then
                        Xfilenum = Xfilenum + 1					'Increment count of files
                    End If
                    Xfilenumtot = Xfilenumtot + 1
                    Echoice(1) = Left(Batchline, 90)
                    If Xfilenum = 1 Then
                        Expnum = 1
                        Exp(1) = Echoice(1)
                    Else
                        ' A new experiment is recorded only when the first 90 characters differ
                        ' from the previous line's, so Exp holds distinct entries only when lines
                        ' of one experiment are adjacent.
                        If Echoice(1) <> Echoice(2) Then
                            Expnum = Expnum + 1
                            Exp(Expnum) = Echoice(1)
                        End If
                    End If
                    Echoice(2) = Echoice(1)
                    l = Len(LTrim(RTrim(Echoice(1))))
                    'Find "\" in DSSAT path directory:treatmentnumber/section number
                    For k = 1 To l
                        If Mid(Echoice(1), k, 1) = "\" Or Mid(Echoice(1), k, 1) = "/" Then
                            ' m ends as the position of the last backslash or slash.
                            m = k			'Find start of treatment number/section number in path/filename
                        End If
                    Next k

                    ' The key joins the 8 characters after the last slash, the 2 after skipping
                    ' one more, and columns 93-102; e.g. for "C:\X\ABCD1234.EFG" m is 4, giving
                    ' "ABCD1234" + "EF" + that field.
                    Tchoice(Xfilenum) = Mid(Batchline, m + 1, 8) + Mid(Batchline, m + 10, 2) + Mid(Batchline, 93, 10)
                    u = Mid(Batchline, 93, 10)
                    Call STRING5I(u)
                    If LogWrite = "Y" Then

                        PrintLine(11, "     " & u & "   " & Mid(Batchline, 1, 92))
                    End If
                End If
            End If
        Loop

EndtrtChk:
        If Xfilenum > 0 Then
            If LogWrite = "Y" Then

                PrintLine(11, "    Total experiments: " & Expnum)
                PrintLine(11, "    Total experiment-treatment combinations: " & Xfilenumtot)
                PrintLine(11, "   Closing file 10 " + File(1))
            End If

        End If
        FileClose(10)
    End Sub


    ''' <summary>
    ''' L indexes Tchoice, so it must be a combination number from 1 to Xfilenum.
    ''' </summary>
    Sub Writegen(ByVal L)
        Dim u, U1, U2, U3, U4, q, n As Object
Checkrest:
        Eval = 0
        ' Eval keeps the raw residual, or the text "  -99" for a missing simulated value; u is the
        ' residual used in the sums and is adjusted below for dates.
        If Val(Sim) <> -99 Then
            Eval = Val(Sim) - Val(Meas)
            u = Val(Sim) - Val(Meas)
        Else
            Eval = "  -99"
            u = -99
        End If


        ' For values above 50000 a gap beyond a year counts as a year boundary: the later value
        ' loses 1000 and gains 365, so Sim 51005 and Meas 50360 give U1 50370 and u 10 instead of
        ' 645.
        If Val(Sim) - Val(Meas) > 366 Or Val(Sim) - Val(Meas) < -366 Then
            If Val(Sim) > 50000 Then
                If Val(Sim) - Val(Meas) > 366 Then
                    U1 = Val(Sim) - 1000 + 365
                    u = U1 - Val(Meas)
                End If
                If Val(Sim) - Val(Meas) < -366 Then
                    U2 = Val(Meas) - 1000 + 365
                    u = Val(Sim) - U2
                End If
            End If
        End If
        ' Day numbers on either side of the year end are also unwrapped by 365; Sim 5 and Meas 360
        ' give u 10, not -355.
        If Val(Sim) < 100 And Val(Meas) > 300 Then u = CStr(Val(Sim) - Val(Meas) + 365)

        If Val(Sim) > 300 And Val(Meas) < 100 Then u = CStr(Val(Sim) - Val(Meas) - 365)

        If Val(Meas) > -99 And Val(Sim) > -99 Then
            If u > U3 Then U3 = u
            If u < U4 Then U4 = u
        End If

        ' Val(Meas)/-99 < 0 holds only for a positive Meas; Emax keeps the largest absolute raw
        ' residual among such records.
        If Val(Eval) = 0 Then
            If Val(Meas) / -99 < 0 And Math.Abs(Val(Eval)) > Emax Then
                Emax = Math.Abs(Val(Eval))
            End If
        Else
            If Val(Meas) / -99 < 0 And Math.Abs(CDbl(Eval)) > Emax Then
                Emax = Math.Abs(CDbl(Eval))
            End If
        End If       'Find min (most neg) and max (most pos) residuals- observed mean on X-axis
        ' Sums grow only when both values are positive; the signed and squared sums use the
        ' adjusted u, the absolute sum uses the raw Eval, and Evalnum counts the records.
        If Val(Meas) / -99 < 0 And Val(Sim) / -99 < 0 And Val(Sim) > 0 Then
            Evalsum = Evalsum + u
            If Val(Eval) = 0 Then
                Eabssum = Eabssum + Math.Abs(Val(Eval))
            Else
                Eabssum = Eabssum + Math.Abs(CDbl(Eval))
            End If
            Esquaredsum = Esquaredsum + u * u
            Measuredsum = Measuredsum + Val(Meas)
            Evalnum = Evalnum + 1
            If Val(Eval) = 0 Then
                Eval = Str(Val(Eval))
            Else
                Eval = Str(CDbl(Eval))
            End If
        Else
            ' Any other record is shown with a residual of "  -99"; a missing or zero simulated
            ' value also sets Simmissing.
            If Val(Sim) = -99 Or Val(Sim) = 0 Then
                Simmissing = "Y"
            End If
            Eval = "  -99"
        End If


        Call STRING5(Sim)
        Call STRING5(Meas)
        Call STRING5(Eval)
        Enumstr = Str(L)
        Call STRING5I(Enumstr)
        ' Each output line holds the combination number, its key and the formatted simulated,
        ' measured and residual values.
        Print(1, "  " + Enumstr + " " + Tchoice(L) + " " + Sim + " " + Meas + " " + Eval)
        PrintLine(1, "      ")

        'Check that experiment-treatment combinations do not occur multiple times in the rules file.  If they
        'do then output in the log file- array Exparray contains all combinations that must occur exactly once
        'in the calibration rules file
FindPermitNum:
        If Exparraynum = 0 Then
            Exparraynum = 1
            Exparray(1) = Tchoice(L)
        Else
            q = 0

            ' Only the first 10 characters of the key, without the treatment field, are compared,
            ' ignoring case; q becomes 1 only when the last entry passes without a match, so each
            ' experiment file is added once.
            For n = 1 To Exparraynum
                If UCase(Mid(Exparray(n), 1, 10)) = UCase(Mid(Tchoice(L), 1, 10)) Then Exit For
                If n = Exparraynum Then q = 1
            Next

            If q = 1 Then
                Exparraynum = Exparraynum + 1
                Exparray(Exparraynum) = Tchoice(L)
            End If
        End If

    End Sub
End Module

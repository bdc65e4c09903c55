Imports VB = Microsoft.VisualBasic
Module Module1
    Public Cfgdirfile As String

#Region " ComLine Subroutine "
    ''' <summary>
    ''' Splits the command line on spaces and tabs into File(1) to File(MaxArgs); File(0) is never
    ''' written. Quotes get no special treatment, so a quoted path with spaces becomes several
    ''' arguments. Each argument is appended to what the slot already holds, so the slots must come
    ''' in empty.
    ''' </summary>
    Sub Comline(ByRef Numargs As Object, ByRef File() As String, ByRef MaxArgs As Object)
        Static lenCommandLine As Object ' Length of command line.
        Static Iterator As Object
        Static J As Object
        Static K As Object
        Static Old As Object
        Static Cmnd As String ' Character being processed.
        Static CmdLine As String  ' Command line.
        J = -1
        K = 0      ' Initialize counter.
        Numargs = 0    ' Initialize command line arg count.
        Old = K
        CmdLine = Command() ' Get command line.
        lenCommandLine = Len(CmdLine) ' Get length.
        For Iterator = 1 To lenCommandLine
            Cmnd = Mid(CmdLine, Iterator, 1)  ' Get one char at a time.
            ' Check if current character is space or tab.
            If (Cmnd <> " ") And (Cmnd <> vbTab) Then ' If character other than space or tab is
                ' encountered ...
                If Old = K Then
                    ' Once MaxArgs arguments are stored, the rest of the line is ignored.
                    If Numargs = MaxArgs Then Exit For
                    Numargs = Numargs + 1 ' Increment command line arg count.
                    Old = J
                End If
                File(Numargs) = File(Numargs) & Cmnd
            Else
                ' This point reached only when character being
                ' processed is a space or tab.
                Old = K
            End If                      ' End nested - If structure.
        Next Iterator
    End Sub
#End Region

#Region " GETPATH Sub "
    ''' <summary>
    ''' Needs Cfgdirfile set and file number 100 free. For "ABC C: \TOOLS\ RUN.EXE" the result is
    ''' path "C:\TOOLS" and exec "RUN.EXE". When no line matches, path is "NOT FOUND" and exec is
    ''' empty.
    ''' </summary>
    Sub GETPATH(ByRef code As String, ByRef path As String, ByRef exec As String, ByRef cfg As String)
        Dim Z As Object
        Dim J As Object
        Dim K As Object
        Dim LINELENGTH As Object
        Dim T As Object
        Dim card As String
        Dim temp As String
        path = ""
        exec = ""
        FileOpen(100, Cfgdirfile, OpenMode.Input)
        temp = LineInput(100)
        ' Stops at the first line whose first three characters equal code.
        Do While EOF(100) <> True And Left(temp, 3) <> code
            temp = LineInput(100)
        Loop
        If Left(temp, 3) = code Then
            FileClose(100)
            LINELENGTH = Len(temp)
            ' The executable name is searched only up to column 55.
            If LINELENGTH > 55 Then LINELENGTH = 55
            ' The two appended spaces guarantee that the directory scan below meets a space.
            card = temp & "  "
            ' Columns 5-6 hold the drive and the directory starts at column 8.
            path = Mid(card, 5, 2)
            Z = 8
            Do While Mid(card, Z, 1) <> " "
                Z = Z + 1
            Loop
            T = Z - 8
            For J = Z + 1 To LINELENGTH
                If (J <= LINELENGTH) And (Mid(card, J, 1) = " ") Then
                    'do nothing
                Else
                    Exit For
                End If
            Next J
            ' J continues from the first non-space after the directory and stops at the next
            ' space.
            For J = J To LINELENGTH
                If (Not (Mid(card, J, 1) = " ")) And J <= LINELENGTH Then
                    'do nothing
                Else
                    Exit For
                End If
            Next J
            K = J - Z
            path = RTrim(path & Mid(card, 8, T))
            exec = Trim(Mid(card, Z + 1, K))
            If Mid(path, Len(path), 1) = "\" Then path = Mid(path, 1, Len(path) - 1)
        ElseIf EOF(100) = True Then
            FileClose(100)
            path = "NOT FOUND"
        End If
        FileClose(100)
    End Sub
#End Region

#Region " GETPATHL Sub "
    ''' <summary>
    ''' Same line layout as GETPATH, with up to four executable names after the directory. The exec
    ''' parameters are not cleared here, so a missing name leaves the caller's value in place.
    ''' </summary>
    Sub GETPATHL(ByRef code As String, ByRef path As String, ByRef exec1 As String, ByRef exec2 As String, ByRef exec3 As String, ByRef exec4 As String, ByRef cfg As String)
        Dim EXECE4, EXECE3, EXECE2, EXECE1 As Object
        Dim E2, E3, E4, E5 As Object
        Dim Z As Object
        Dim LNGDIR As Object
        Dim card As String
        Dim temp As String
        path = ""
        FileOpen(100, Cfgdirfile, OpenMode.Input)
        temp = LineInput(100)
        Do While EOF(100) <> True And Left(temp, 3) <> code
            temp = LineInput(100)
        Loop
        If Left(temp, 3) = code Then
            FileClose(100)
            ' Past the end of the line Mid returns "", not a space. An absent trailing name
            ' therefore runs its scan until column 70 and jumps to Labelx, leaving that length and
            ' the later ones unset.
            card = temp & "  "
            path = Mid(card, 5, 2)
            Z = 8
            Do While Mid(card, Z, 1) <> " " 'counting startcolumn of EXECDIR
                Z = Z + 1
                If Z > 70 Then GoTo Labelx
            Loop
            LNGDIR = Z - 8
            path = RTrim(path & Mid(card, 8, LNGDIR))
            ' --------------------------------------------------
            'check if there could be another path. If yes then find beginning of directory else leave the subroutine
            E2 = Z + 1
            ' At most three separating spaces are skipped before a name.
            If Mid(card, E2, 1) = " " Then E2 = E2 + 1
            If Mid(card, E2, 1) = " " Then E2 = E2 + 1
            If Mid(card, E2, 1) = " " Then E2 = E2 + 1
            Do While Mid(card, E2, 1) <> " " 'counting startcolumn of EXECDIR
                E2 = E2 + 1
                If E2 > 70 Then GoTo Labelx
            Loop
            EXECE1 = E2 - Z
            ' --------------------------------------------------
            'check if there could be another path. If yes then find beginning of directory else leave the subroutine
            E3 = E2 + 1
            If Mid(card, E3, 1) = " " Then E3 = E3 + 1
            If Mid(card, E3, 1) = " " Then E3 = E3 + 1
            If Mid(card, E3, 1) = " " Then E3 = E3 + 1
            Do While Mid(card, E3, 1) <> " " 'counting startcolumn of EXECDIR
                E3 = E3 + 1
                If E3 > 70 Then GoTo Labelx
            Loop
            EXECE2 = E3 - E2
            ' --------------------------------------------------
            'check if there could be another path. If yes then find beginning of directory else leave the subroutine
            E4 = E3 + 1
            If Mid(card, E4, 1) = " " Then E4 = E4 + 1
            If Mid(card, E4, 1) = " " Then E4 = E4 + 1
            If Mid(card, E4, 1) = " " Then E4 = E4 + 1
            Do While Mid(card, E4, 1) <> " " 'counting startcolumn of EXECDIR
                E4 = E4 + 1
                If E4 > 70 Then GoTo Labelx
            Loop
            EXECE3 = E4 - E3
            ' --------------------------------------------------
            'check if there could be another path. If yes then find beginning of directory else leave the subroutine
            E5 = E4 + 1
            If Mid(card, E5, 1) = " " Then E5 = E5 + 1
            If Mid(card, E5, 1) = " " Then E5 = E5 + 1
            If Mid(card, E5, 1) = " " Then E5 = E5 + 1
            Do While Mid(card, E5, 1) <> " " 'counting startcolumn of EXECDIR
                E5 = E5 + 1
                If E5 > 70 Then GoTo Labelx
            Loop
            EXECE4 = E5 - E4
Labelx:
            ' --------------------------------------------------
            If EXECE1 > 3 Then exec1 = Trim(Mid(card, Z + 1, EXECE1))
            If EXECE2 > 3 Then exec2 = Trim(Mid(card, E2 + 1, EXECE2))
            If EXECE3 > 3 Then exec3 = Trim(Mid(card, E3 + 1, EXECE3))
            If EXECE4 > 3 Then exec4 = Trim(Mid(card, E4 + 1, EXECE4))
            If Mid(path, Len(path), 1) = "\" Then path = Mid(path, 1, Len(path) - 1)
        ElseIf EOF(100) = True Then
            FileClose(100)
            path = "NOT FOUND"
        End If
    End Sub
#End Region

#Region " STRING5I Subroutine "
    '      right-align a number string in a field of 5 characters
    Sub STRING5I(ByRef TEMP As String)
        ' Values that are empty or already five or more characters long are returned trimmed but
        ' not padded.
        TEMP = LTrim(RTrim(TEMP))
        If Len(TEMP) = 1 Then
            TEMP = "    " & TEMP
        ElseIf Len(TEMP) = 2 Then
            TEMP = "   " & TEMP
        ElseIf Len(TEMP) = 3 Then
            TEMP = "  " & TEMP
        ElseIf Len(TEMP) = 4 Then
            TEMP = " " & TEMP
        End If
    End Sub
#End Region

#Region " STRING5 Sub "
    '      convert number as *** and 0.0 to 000.0
    Sub STRING5(ByRef TEMP As String)
        TEMP = LTrim(RTrim(TEMP))
        Dim J, INTDIGITS, K, L, P As Object
        Dim N As String
        Dim NS As Object
        Dim integral, fractional As String
        Dim IP As Object
        Dim INTEGRAL1 As Object
        Dim E, S As String
        Dim EPOS As Object
        E = "N"
        S = "N"
        ' E marks an exponent. S is set only by a minus that comes after the E, so a leading sign
        ' does not count.
        For J = 1 To Len(TEMP)
            If Mid(TEMP, J, 1) = "E" Then
                E = "Y" : EPOS = J
            End If
            If E = "Y" And Mid(TEMP, J, 1) = "-" Then
                S = "Y"
            End If
        Next J
        If E = "Y" Then
            ' Reads at most three characters after the E. Val("-02") gives -2.
            E = Val(Mid(TEMP, EPOS + 1, 3))
            K = 0
            ' With no point in the number, the point stands just before the E.
            L = EPOS
            fractional = "                             "
            For J = 1 To EPOS - 1
                If Mid(TEMP, J, 1) = "." Then L = J Else K = K + 1 : Mid(fractional, K, 1) = Mid(TEMP, J, 1)
            Next J
            fractional = LTrim(RTrim(fractional))
            If S = "Y" Then 'VALUE NUMBER LESS THAN 1
                INTDIGITS = L - 1
                ' For "1.5E-02": fractional is "15", L is 2, IP is 2 - 1 = 1, and the result is
                ' ".015". Only IP values 1 to 3 produce a result.
                If Val(E) = 0 Then IP = Math.Abs(Val(E)) - INTDIGITS Else IP = Math.Abs(CDbl(E)) - INTDIGITS
                'inserted 0 and . infront of integral
                If IP = 1 Then integral = ".0" & fractional Else If IP = 2 Then integral = ".00" & fractional Else If IP = 3 Then integral = ".000" & fractional
            Else
                INTDIGITS = L - 1
                INTEGRAL1 = E + INTDIGITS : P = 0
                ' "1.5E+02" needs the digits 150: zeros fill up to the point, which follows digit
                ' INTEGRAL1.
                If Len(fractional) < INTEGRAL1 Then fractional = fractional & StrDup(CInt(INTEGRAL1 - Len(fractional)), "0")
                integral = Space(Len(fractional) + 1)
                For K = 1 To Len(fractional)
                    P = P + 1
                    If K = INTEGRAL1 Then
                        Mid(integral, P, 1) = Mid(fractional, K, 1) : P = P + 1
                        Mid(integral, P, 1) = "."
                    Else : Mid(integral, P, 1) = Mid(fractional, K, 1)
                    End If
                Next K
            End If
            TEMP = integral
        End If
        ' Pads to five characters: "7" gives "7.000", "12" gives "12.00", "1.5" gives "1.500",
        ' "1234" gives "1234.".
        If Len(TEMP) = 1 Then
            TEMP = TEMP + ".000"
        ElseIf Len(TEMP) = 2 Then
            N = "N"
            For J = 1 To 2
                If Mid(TEMP, J, 1) = "." Then N = "Y"
            Next J
            If N = "Y" Then
                TEMP = TEMP + "000"
            Else
                TEMP = TEMP + ".00"
            End If
        ElseIf Len(TEMP) = 3 Then
            N = "N"
            For J = 1 To 3
                If Mid(TEMP, J, 1) = "." Then N = "Y"
            Next J
            If N = "Y" Then
                TEMP = TEMP + "00"
            Else
                TEMP = TEMP + ".0"
            End If
        ElseIf Len(TEMP) = 4 Then
            N = "N"
            For J = 1 To 4
                If Mid(TEMP, J, 1) = "." Then N = "Y"
            Next J
            If N = "Y" Then
                TEMP = TEMP + "0"
            Else
                TEMP = TEMP + "."
            End If
        ElseIf Len(TEMP) > 5 Then
            N = "N"
            For J = 1 To Len(TEMP)
                If Mid(TEMP, J, 1) = "." Then N = "Y" : NS = J
            Next J
            ' NS is the position of the last point. "3.14159" is cut to "3.141", while "123456"
            ' has no point and keeps six characters.
            If N = "Y" And NS <= 6 Then
                TEMP = Left(TEMP, 5)
            Else
                TEMP = Left(TEMP, 6)
            End If
        End If
    End Sub

    Public Sub EDITTXT(ByRef editstr As String)
        ' Wait is True, so the program blocks until the launched editor exits. editstr is the
        ' whole command line.
        Shell(editstr, AppWinStyle.NormalFocus, True)
    End Sub
#End Region

End Module

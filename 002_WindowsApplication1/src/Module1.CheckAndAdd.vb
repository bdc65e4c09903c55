' Gencheck prepares a checking run, and Genadd inserts a new cultivar line into the cultivar file.
' Gencheck clears earlier model output files and, unless Ecoused is "Y", the .eco input files. It
' then writes working cultivar and ecotype files, checks the cultivar name against the coefficient
' line, and sets the Simulate command line. Genadd rebuilds Genfile from a backup copy and inserts
' a line built from the chosen example cultivar. Both read and write module-level values rather
' than parameters, and each opens log channel 11 on entry and closes it on every exit.
Option Strict Off
Imports VB = Microsoft.VisualBasic
Imports System.IO
Partial Module Module1

    Public Sub Gencheck()
        Dim Answer

        ' Channel 11 is opened in Append mode, so log text from earlier calls is kept.
        FileOpen(11, Genlogfile, OpenMode.Append)
        Checkentrynum = Checkentrynum + 1
        PrintLine(11, "   Deleting model output files:")
        PrintLine(11, "    Evaluate.out")
        'Delete Model.out files produced by previous simulations
        FileOpen(2, "Evaluate.out", OpenMode.Append)
        ' Opening in Append mode creates the file if it is absent, so the Kill that follows always
        ' finds a file and does not raise file-not-found; the same open-close-kill pattern is used
        ' for each file below.
        FileClose(2)
        Kill("Evaluate.out")

        PrintLine(11, "    Evaluate(Old).out")
        FileOpen(2, "Evaluate(Old).out", OpenMode.Append)
        FileClose(2)
        Kill("Evaluate(Old).out")

        PrintLine(11, "    Overview.out")
        FileOpen(2, "Overview.out", OpenMode.Append)
        FileClose(2)
        Kill("Overview.out")

        PrintLine(11, "    Overview(Old).out")
        FileOpen(2, "Overview(Old).out", OpenMode.Append)
        FileClose(2)
        Kill("Overview(Old).out")

        PrintLine(11, "    Work.out")
        FileOpen(2, "Work.out", OpenMode.Append)
        FileClose(2)
        Kill("Work.out")

        PrintLine(11, "    Reads.out")
        FileOpen(2, "Reads.out", OpenMode.Append)
        FileClose(2)
        Kill("Reads.out")

        PrintLine(11, "    Info.out")
        FileOpen(2, "Info.out", OpenMode.Append)
        FileClose(2)
        Kill("Info.out")

        PrintLine(11, "    Warning.out")
        FileOpen(2, "Warning.out", OpenMode.Append)
        FileClose(2)
        Kill("Warning.out")

        PrintLine(11, "    Error.out")
        FileOpen(2, "Error.out", OpenMode.Append)
        FileClose(2)
        Kill("Error.out")

        ' Only an Ecoused value of exactly "Y" keeps the .eco input files; "N", an empty value or
        ' any other value deletes them.
        If Ecoused <> "Y" Then
            PrintLine(11, "   Deleting model input files:")
            'Delete existing Backup.eco, Gencalc2.eco and Options.eco input files
            PrintLine(11, "    Backup.eco")
            FileOpen(2, "Backup.eco", OpenMode.Append)
            FileClose(2)
            Kill("Backup.eco")
            PrintLine(11, "    Gencalc2.eco")
            FileOpen(2, "Gencalc2.eco", OpenMode.Append)
            FileClose(2)
            Kill("Gencalc2.eco")
            PrintLine(11, "    Options.eco")
            FileOpen(2, "Options.eco", OpenMode.Append)
            FileClose(2)
            Kill("Options.eco")
        End If
        'Create a file for each cultivar for adjusted coefficients
        PrintLine(11, "   Opening file 12 " & Gcfile)
        ' Opening in Append and then in Output mode makes sure the file exists and then empties
        ' it, so the working file holds only this header, the Atline column header and the single
        ' coefficient line Gcoeffstrini.
        FileOpen(12, Gcfile, OpenMode.Append)
        FileClose(12)

        PrintLine(11, "    Creating working cultivar file")
        FileOpen(12, Gcfile, OpenMode.Output)
        PrintLine(12, "*CULTIVARS(WORKING):" & Culcode)
        PrintLine(12, " ")
        PrintLine(12, "! Originals from " & Genfile)
        PrintLine(12, "! Used for checking! No calibration results")
        PrintLine(12, " ")
        PrintLine(12, Atline)
        PrintLine(12, Gcoeffstrini)
        PrintLine(11, "   Closing file 12 " & Gcfile)
        FileClose(12)
        'Create a file for each ecotype for adjustement coefficients
        If Ecoused <> "N" Then
            PrintLine(11, "   Opening file 32 " & Ecfile)
            PrintLine(11, "    Creating working ecotype file")
            FileOpen(32, Ecfile, OpenMode.Append)
            FileClose(32)
            FileOpen(32, Ecfile, OpenMode.Output)
            PrintLine(32, "*ECOTYPES(WORKING):" & Ecotype)
            PrintLine(32, " ")
            PrintLine(32, "! Originals from " & Ecofile)
            PrintLine(32, " ")
            PrintLine(32, Atlineeco)
            PrintLine(32, Ecostr)
            PrintLine(11, "   Closing file 32 " & Ecfile)
            FileClose(32)
        End If

        'Check if cultivar name in experiment file is the same as in CUL-file
        If LTrim(RTrim(Mid(Cultivar, 1, 16))) <> LTrim(RTrim(Mid(Gcoeffstr, 8, 16))) Then


            ' Names are compared as Cultivar columns 1-16 against Gcoeffstr columns 8-23, both
            ' trimmed, so differences in padding alone do not count as a mismatch.
            If Namecheck <> "Y" Then
                If MsgBxControl = "Y" Then
                    MsgBoxText = "The cultivar name in the CUL file is different to that in the experiment/treatment (batch) file! Cul file = " & LTrim(RTrim(Mid(Cul, 8, 16))) & "  Batch file = " & LTrim(RTrim(Mid(Cultivar, 1, 16))) & "  If you suspect that the same code has been assigned to two different cultivars, do not continue but exit and eliminate the dual assignment.  Continue?"
                    Answer = MsgBox(MsgBoxText, MsgBoxStyle.YesNo, "Gencalc2")
                End If
                ' When MsgBxControl is not "Y", Answer stays empty, never equals vbNo, and the run
                ' continues with only a log entry.
                If Answer = vbNo Then
                    'Close experiment file and DSSAT.out file
                    PrintLine(11, "   The cultivar name in the cultivar file is different to ")
                    PrintLine(11, "   that in the in the batch file! Maybe the same code has ")
                    PrintLine(11, "   been assigned to two different cultivars!")
                    PrintLine(11, "   Name in batch file   : " & LTrim(RTrim(Mid(Cultivar, 1, 16))))
                    PrintLine(11, "   Name in cultivar file: " & LTrim(RTrim(Mid(Cul, 8, 16))))
                    PrintLine(11, "   Please either correct one of the cultivar names,")
                    PrintLine(11, "   OR change the cultivar code in the appropriate X-files")
                    PrintLine(11, "   AND then remake the Gencalc batch file")
                    PrintLine(11, "   Closing file 10 " & Genfile)
                    ' Aborting closes channel 10 as well as the log, leaves Simulate unchanged and
                    ' sets Namecheck to "N", so the next call prompts again.
                    FileClose(10)
                    Namecheck = "N"
                    FileClose(11)
                    Exit Sub
                End If
                PrintLine(11, "   The cultivar name in the cultivar file is different to ")
                PrintLine(11, "   that in the in the batch file! Maybe the same code has ")
                PrintLine(11, "   been assigned to two different cultivars!")
                PrintLine(11, "   Name in batch file   : " & LTrim(RTrim(Mid(Cultivar, 1, 16))))
                PrintLine(11, "   Name in cultivar file: " & LTrim(RTrim(Mid(Cul, 8, 16))))
                ' Recording the mismatch as accepted makes later calls skip both the prompt and
                ' these log lines.
                Namecheck = "Y"
            End If
        End If

        'Modules that can use a list of genotypes as inputs
        Simulate = " "
        ' Only the first three characters of File(2) are tested and the match is case-sensitive,
        ' so "dv4" goes to the Else branch; every branch ends with the same command of Simulator,
        ' Cmodule, "T", File1short and Ctrdirfile.
        If Mid(File(2), 1, 3) = "DV4" Or Mid(File(2), 1, 3) = "V45" Or Mid(File(2), 1, 3) = "v45" Then

            Simulate = RTrim(Simulator) & " " & Cmodule & " T " & File1short & " " & Ctrdirfile

        Else
            If Len(File(3)) > 5 Then
                Simulate = RTrim(Simulator) & " " & Cmodule & " T " & File1short & " " & Ctrdirfile

            Else
                Simulate = RTrim(Simulator) & " " & File(1)
                Simulate = RTrim(Simulator) & " " & Cmodule & " T " & File1short & " " & Ctrdirfile
            End If
        End If

        FileClose(11)

    End Sub
    Public Sub Genadd()
        FileOpen(11, Genlogfile, OpenMode.Append)
        'Copy from batch file info for the new cultivar
        Cul = Examplecul(Examplechoice)
        ' The Mid statement overwrites characters in place and keeps the rest of the example line,
        ' so the coefficients stay and only the code in columns 1-6 changes.
        Mid(Cul, 1, 6) = Culcode
        ' Blanking comes first because the Mid statement replaces only as many characters as it is
        ' given: with the name "ABC", only columns 8-10 change, and without this step columns
        ' 11-23 would keep the example's name.
        Mid(Cul, 8, 16) = "                "
        Mid(Cul, 8, 16) = Mid(Cultivar, 1, 16)
        PrintLine(11, " ")
        PrintLine(11, "  Adding set of coefficients for new cultivar")
        PrintLine(11, "   Opening file 1 " & Genfileb)
        '*** Make sure GenCCOTn.CUL exists
        FileOpen(1, Genfileb, OpenMode.Append)
        FileClose(1)
        ' The backup gets every line of Genfile except the first, which is replaced by a
        ' $CULTIVARS(BACKUP) header.
        FileOpen(1, Genfileb, OpenMode.Output)
        PrintLine(11, "   Opening file 2 " & Genfile)
        FileOpen(2, Genfile, OpenMode.Append)
        FileClose(2)
        FileOpen(2, Genfile, OpenMode.Input)
        PrintLine(1, "$CULTIVARS(BACKUP):" & Culcode)


        ' Culhead holds Genfile's own first line so that the rewrite below can put it back.
        Culhead = LineInput(2)
        Do Until EOF(2)
            Culline = LineInput(2)

            PrintLine(1, Culline)
        Loop
        PrintLine(11, "   Closing file 1 " & Genfileb)
        FileClose(1)
        PrintLine(11, "   Closing file 2 " & Genfile)
        FileClose(2)
        PrintLine(11, "   Opening file 1 " & Genfileb)
        '*** Make sure GenCCOTn.CUL exists
        FileOpen(1, Genfileb, OpenMode.Append)
        FileClose(1)
        FileOpen(1, Genfileb, OpenMode.Input)
        PrintLine(11, "   Opening file 2 " & Genfile)
        FileOpen(2, Genfile, OpenMode.Append)
        FileClose(2)
        ' The backup must be complete before this point, since opening Genfile for Output empties
        ' it.
        FileOpen(2, Genfile, OpenMode.Output)
        ' Reading one line here drops the backup header; Culhead is written in its place.
        Culline = LineInput(1)
        PrintLine(2, Culhead)
        Linecount = 0
        Dim Culmarker As String
        Culmarker = "N"
        ' Lines are copied unchanged, and Cul is inserted after the Linecul99-th "99" line that
        ' follows the "@" header; for example, with Linecul99 = 2 the second such line raises
        ' Linecount to 2 and the insert follows it, and with Linecul99 = 0 it follows the first
        ' copied line.
        Do Until EOF(1)
            Culline = LineInput(1)
            PrintLine(2, Culline)
            If Culmarker = "Y" And Mid(Culline, 1, 2) = "99" Then
                Linecount = Linecount + 1
            End If
            If Linecount = Linecul99 Then
                PrintLine(2, "! The following was added following choice of a default cultivar.")
                PrintLine(2, Cul)
                ' Moving Linecount past Linecul99 stops the insert from repeating on the lines
                ' that follow.
                Linecount = Linecount + 1
            End If
            ' The marker is set only after the tests above, so the "@" line itself is never
            ' counted.
            If Mid(Culline, 1, 1) = "@" Then Culmarker = "Y"
        Loop


        PrintLine(11, "   Closing file 1 " & Genfileb)
        FileClose(1)
        PrintLine(11, "   Closing file 2 " & Genfile)
        FileClose(2)
        ' The logged name comes from the unchanged example entry, not from Cul.
        PrintLine(11, "   Coefficients copied from " & Mid(Examplecul(Examplechoice), 8, 16))
        PrintLine(11, "  Initial set of cultivar coefficients added.")
        PrintLine(11, "  ")
        PrintLine(11, "  RE-INITIALIZING after adding initial set of cultivar coefficients.")
        ' Examplechoice is reset to 0 once its line has been inserted.
        Examplechoice = 0
        FileClose(11)

    End Sub
End Module

' Opens the cultivar file in an external editor, and writes the best coefficients from a run back
' into the cultivar file. When the best result came from a new set of ecotype coefficients, it
' also writes them into the ecotype file. Both handlers append progress to the log on file number
' 11, which stays open for the whole handler and is closed on every exit path. An upgrade first
' copies the target file line by line to a backup, then truncates the target and rebuilds it from
' that backup, so the backup must be complete before the target is reopened for output. File
' numbers 1 and 2 are reused, first for the cultivar pass and then for the ecotype pass.
Option Strict Off
Option Explicit On 

Imports VB = Microsoft.VisualBasic
Imports System.IO

Partial Friend Class fGencalc
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks that the cultivar file has content, then hands it to the external editor; an empty
    ''' file only produces a message.
    ''' </summary>
    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click

        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")

            PrintLine(11, "  Loading the CULTIVAR file into editor.")
            PrintLine(11, "   Opening file 10 " & Genfile)
            ' Opening in Append and closing again creates the file if it is missing, so the Input
            ' open below cannot fail; a newly created file is empty and is then reported as not
            ' present.
            FileOpen(10, Genfile, OpenMode.Append)
            FileClose(10)

            FileOpen(10, Genfile, OpenMode.Input)
            If EOF(10) Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 10 " & Genfile)
                FileClose(10)
                MsgBoxText = Genfile & " not present"
                MsgBox(MsgBoxText, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt to load CULTIVAR file completed.")
                FileClose(11)
            Else
                PrintLine(11, "   Closing file 10 " & Genfile)
                FileClose(10)
                ' The command is the editor path joined directly to the file name, so Ieditor must
                ' already end with any separator the command line needs; Shell starts the editor
                ' and returns without waiting for it.
                Edit = Ieditor + Genfile
                Response = Shell(Edit, AppWinStyle.NormalFocus)

                PrintLine(11, "  Loading of CULTIVAR file completed.")
                FileClose(11)
            End If
        Finally
            ' Runs even if a file call throws, so the log file number is released on every path.
            FileClose(11)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the coefficient lines of the chosen cultivar with Gcoeffstrbest after asking the
    ''' user, and also replaces the ecotype lines when Ecobest is above 1.
    ''' </summary>
    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click

        FileOpen(11, Genlogfile, OpenMode.Append)

        PrintLine(11, "  ")
        PrintLine(11, "  Upgrading CULTIVAR (and ECOTYPE) file with run results")

        ' A run with entries upgrades the current cultivar and ecotype; otherwise the identifiers
        ' saved as the old ones are used.
        If Entrynum > 0 Or Checkentrynum > 0 Then
            Genfiletmp = Genfile
            Culcodetmp = Culcode
            Culnametmp = Cultivar
        Else
            Genfiletmp = Genfileold
            Culcodetmp = Culcodeold
            Culnametmp = Culnameold
        End If

        If Entrynum > 0 Or Checkentrynum > 0 Then
            Ecofiletmp = Ecofile
            Ecocodetmp = Ecotype
            Econametmp = Econame
            ' Ecobest is only refreshed in this branch; in the other branch it keeps its earlier
            ' value, which still decides below whether the ecotype file is rewritten.
            Ecobest = Ecorunbest
        Else
            Ecofiletmp = Ecofileold
            Ecocodetmp = Ecocodeold
            Econametmp = Econameold
        End If

        'Trim off leading and trailing blanks.
        Genfiletmp = LTrim(RTrim(Genfiletmp))

        ' Total run count, e.g. Loopnumtotsum 10, Xfilenum 2, Econum 1, RulerControl 0 and
        ' RulecControl 1 give 10*2*1*1*2 = 40.
        tbxRuns.Text = (((Loopnumtotsum * Xfilenum) * Econum) * (RulerControl + 1)) * (RulecControl + 1)

        ' A trimmed best string shorter than 38 characters is treated as having no coefficients,
        ' and nothing is written.
        If Len(Trim(Gcoeffstrbest)) < 38 Then
            MsgBoxText = "Replacement coefficient string not present. Cannot upgrade. Please check the working cultivar file."
            MsgBox(MsgBoxText, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Gencalc2")
            PrintLine(11, "   Replacement coefficient string not present")
            PrintLine(11, "   File was: ", Genfiletmp)
            PrintLine(11, "   Cultivar: " & Trim(Culcodetmp) & " " & Trim(Culnametmp))
            PrintLine(11, "  Upgrade of CULTIVAR (and ECOTYPE) file with run results completed")
            FileClose(11)
            Exit Sub
        End If

        ' An Ecobest above 1 means the best coefficients need new ecotype values, so the user is
        ' warned that other cultivars sharing the ecotype may be affected.
        If Ecobest > 1 Then
            MsgBoxText = "Will attempt to upgrade coefficients for cultivar " & UCase(Culcodetmp) & " " & LTrim(RTrim(Culnametmp)) & " in file " & Genfiletmp & " These coefficients were obtained with a new set of ecotype coefficients and so the ECO file will also be upgraded. As this may impact on other cultivars the CUL and ECO files should be examined and possibly edited after upgrading. OK?"
            Response = MsgBox(MsgBoxText, MsgBoxStyle.YesNo, "Gencalc2")
            If Response = MsgBoxResult.No Then
                PrintLine(11, "   Upgrade terminated because of negative response to message box question re. ecotype upgrade")
                PrintLine(11, "  Upgrade of CULTIVAR (and ECOTYPE) file with run results completed")
                FileClose(11)
                Exit Sub
            End If
        Else
            MsgBoxText = "Will attempt to upgrade coefficients for cultivar " & UCase(Culcodetmp) & " " & LTrim(RTrim(Culnametmp)) & " in file " & Genfiletmp & "  OK?"
            Response = MsgBox(MsgBoxText, MsgBoxStyle.YesNo, "Gencalc2")
            ' Declining here closes the log without writing the termination lines that the ecotype
            ' branch writes.
            If Response = MsgBoxResult.No Then
                FileClose(11)
                Exit Sub
            End If
        End If

        PrintLine(11, "   Opening file 1 " & Genfileb)
        ' The Append and close make sure the backup file exists; the Output open then truncates it
        ' before the copy.
        FileOpen(1, Genfileb, OpenMode.Append)
        FileClose(1)

        FileOpen(1, Genfileb, OpenMode.Output)
        PrintLine(11, "   Opening file 2 " & Genfiletmp)
        FileOpen(2, Genfiletmp, OpenMode.Append)
        FileClose(2)

        FileOpen(2, Genfiletmp, OpenMode.Input)
        PrintLine(11, "    Backing-up cultivar file")

        'Read the header line from the cultivar file and copy it and all following lines to the backup.
        'The backup file is then used to create the new cultivar file.
        Culhead = LineInput(2)
        ' The backup header is "$CULTIVARS(BACKUP)" followed by characters 11 to 40 of the real
        ' header; the real header stays in Culhead for the rebuilt file.
        PrintLine(1, "$CULTIVARS(BACKUP)" & Mid(Culhead, 11, 30))
        While Not EOF(2)
            Culline = LineInput(2)
            PrintLine(1, Culline)
        End While

        PrintLine(11, "   Closing file 1 " & Genfileb)
        FileClose(1)
        PrintLine(11, "   Closing file 2 " & Genfiletmp)
        FileClose(2)

        PrintLine(11, "   Opening file 1 " & Genfileb)
        FileOpen(1, Genfileb, OpenMode.Append)
        FileClose(1)

        'We use the backed up file as input this time
        FileOpen(1, Genfileb, OpenMode.Input)
        PrintLine(11, "   Opening file 2 " & Genfiletmp)
        ' The Output open below truncates the cultivar file, so from here its contents exist only
        ' in the backup.
        FileOpen(2, Genfiletmp, OpenMode.Append)
        FileClose(2)

        'Now we recreate the cultivar file (2) as a modified copy,
        'i.e. the cultivar coefficients will be replaced by best values.
        FileOpen(2, Genfiletmp, OpenMode.Output)
        PrintLine(11, "    Replacing cultivar coefficients")

        'The original header is written and the backup header skipped.
        PrintLine(2, Culhead)

        ' Skips the backup header so the rebuilt file carries only the original header.
        LineInput(1)

        While Not EOF(1)
            Culline = LineInput(1)
            'The cultivar might be the second entry under an ECOTYPE header line.
            'Unfortunately Gencalc did't use to check for this. So we will change them all.
            If UCase(Mid(Culline, 1, 6)) = UCase(Culcodetmp) Then
                PrintLine(2, Gcoeffstrbest)
                ' The new line goes first, and the old line is kept under it with "!" in its first
                ' column as a record of the previous values.
                Mid(Culline, 1, 1) = "!"
                PrintLine(2, Culline)
                ' The global strings are set to the new values so the coefficient display can show
                ' them, with "!START" overwriting the first six characters of the display copy.
                Gcoeffstr = Gcoeffstrbest
                Gcoeffstrini = Gcoeffstrbest
                'Now modify a bit and store for fGencoeff updating display.
                Gcoeffstrini_plustext = Gcoeffstrini
                Mid(Gcoeffstrini_plustext, 1, 6) = "!START"

                ' Re-set on each matching line from the first 30 + Gcstartadd characters of Cul.
                Gcnumstr = Mid(Cul, 1, 30 + Gcstartadd)
            Else
                'write unaltered cultivar coefficients
                PrintLine(2, Culline)
            End If
        End While

        PrintLine(11, "   Closing file 1 " & Genfileb)
        FileClose(1)
        PrintLine(11, "   Closing file 30 " & Trim(Genfiletmp))
        FileClose(2)

        PrintLine(11, "   Cultivar coefficients upgraded with run results")
        PrintLine(11, "   File was: " & Genfiletmp)
        PrintLine(11, "   Cultivar: " & Trim(Culcodetmp) & " " & Trim(Culnametmp))

        ' The ecotype pass follows the same backup-then-rebuild order as the cultivar pass.
        If Ecobest > 1 Then
            'Now the ecotype file
            PrintLine(11, "   Upgrading ecotype file because best results obtained with new set of ecotype coefficients")
            PrintLine(11, "   Opening file 1 " & Ecofileb)

            FileOpen(1, Ecofileb, OpenMode.Append)
            FileClose(1)

            FileOpen(1, Ecofileb, OpenMode.Output)
            PrintLine(11, "   Opening file 2 " & Ecofiletmp)
            FileOpen(2, Ecofiletmp, OpenMode.Append)
            FileClose(2)

            'Copy the contents of the ecotype file into the backup file
            FileOpen(2, Ecofiletmp, OpenMode.Input)
            PrintLine(11, "    Backing-up ecotype file")

            Ecohead = LineInput(2)
            ' Takes characters 11 to 40 of the ecotype header, the same slice used for the
            ' cultivar header.
            PrintLine(1, "$ECOTYPES(BACKUP)" & Mid(Ecohead, 11, 30))
            While Not EOF(2)
                Culline = LineInput(2)
                PrintLine(1, Culline)
            End While

            PrintLine(11, "   Closing file 1 " & Ecofileb)
            FileClose(1)
            PrintLine(11, "   Closing file 2 " & Ecofiletmp)
            FileClose(2)

            'Now copy the backup into the ecotype file, changing relevent entries.
            PrintLine(11, "   Opening file 1 " & Ecofileb)
            FileOpen(1, Ecofileb, OpenMode.Append)
            FileClose(1)

            FileOpen(1, Ecofileb, OpenMode.Input)
            PrintLine(11, "   Opening file 2 " & Ecofiletmp)
            FileOpen(2, Ecofiletmp, OpenMode.Append)
            FileClose(2)

            ' Truncates the ecotype file; the copy above in Ecofileb is the only source for the
            ' rebuild.
            FileOpen(2, Ecofiletmp, OpenMode.Output)
            PrintLine(2, Ecohead)

            LineInput(1)
            PrintLine(11, "    Replacing ecotype coefficients")
            While Not EOF(1)
                Culline = LineInput(1)
                ' Unlike the cultivar pass, this comparison is case-sensitive, so "ab0001" would
                ' not match a line starting "AB0001".
                If Mid(Culline, 1, 6) = Ecocodetmp Then
                    ' Ecocoeffbest is written above the old ecotype line, which is kept with "!"
                    ' in its first column.
                    PrintLine(2, Ecocoeffbest)
                    Mid(Culline, 1, 1) = "!"
                    PrintLine(2, Culline)
                Else
                    PrintLine(2, Culline)
                End If
            End While

            PrintLine(11, "   Closing file 1 " & Ecofileb)
            FileClose(1)
            PrintLine(11, "   Closing file 2 " & Ecofiletmp)
            FileClose(2)
            PrintLine(11, "   Ecotype coefficients upgraded with results")
            PrintLine(11, "   File was: ", Trim(Ecofiletmp))
            PrintLine(11, "   Ecotype:  ", Trim(Ecocodetmp) & " " & Trim(Econametmp))
        End If

        PrintLine(11, "  Upgrade of CULTIVAR (and ECOTYPE) file with run results completed")
        ' Recomputes the run count and shows it next to Label3 once the upgrade has finished.
        tbxRuns.Text = (((Loopnumtotsum * Xfilenum) * Econum) * (RulerControl + 1)) * (RulecControl + 1)
        Label3.Visible = True
        tbxRuns.Visible = True
        FileClose(11)

    End Sub

End Class

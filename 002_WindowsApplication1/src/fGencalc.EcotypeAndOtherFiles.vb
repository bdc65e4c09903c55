' Menu handlers on the fGencalc form open data, options, results and about files in an external
' editor, writing a trace of each step to the general log on file number 11. Most handlers follow
' the same order: append a header to the log, touch the target on file number 30 by opening it in
' Append mode and closing it, reopen it for Input and test EOF, then either report it as not
' present or start the editor. The editor command is the form-level Ieditor string joined to the
' path, run through Shell, with the result kept in the shared Response field. Other handlers only
' set shared state (blCancel, Examplechoice, Ecooptedit) or show an estimated run count.
Imports System.IO

Partial Class fGencalc


    Private Sub MenuItem29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem29.Click
        ' The log is opened in Append mode so each action adds to earlier entries; file number 11
        ' must not already be open when this runs, or FileOpen raises an error before the Try is
        ' entered.
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading BACKUP ECOTYPE file into editor.")
            PrintLine(11, "   Opening file 30 " & Ecofileb)
            ' Opening in Append mode and closing at once creates a zero-length file if none
            ' exists, so the Input open below cannot fail for a missing file; a missing file and
            ' an empty one then look the same.
            FileOpen(30, Ecofileb, OpenMode.Append)
            FileClose(30)

            FileOpen(30, Ecofileb, OpenMode.Input)
            ' EOF is True straight after opening only when the file has no content, for example
            ' when the Append step above has just created it, so an existing but empty file is
            ' also reported as not present.
            If EOF(30) = True Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 " & Ecofileb)
                FileClose(30)
                MsgBoxText = Ecofileb & " not present"
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt to load BACKUP ECOTYPE file completed.")
                FileClose(11)
            Else
                PrintLine(11, "   Closing file 30 " & Ecofileb)
                FileClose(30)
                ' The path is appended directly to Ieditor with no separator or quotes added, so
                ' Ieditor must already end with whatever the command line needs between program
                ' and argument.
                Edit = Ieditor & Ecofileb
                ' With Wait set to False, Shell returns as soon as the editor starts and the
                ' timeout argument has no effect, so the log line that follows records the launch,
                ' not the end of editing.
                Response = Shell(Edit, AppWinStyle.NormalFocus, False, -1)
                PrintLine(11, "  Loading of BACKUP ECOTYPE file completed")
                FileClose(11)
            End If
        Finally
            FileClose(11)
        End Try
    End Sub
    Private Sub MenuItem30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem30.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading WORKING ECOTYPE file into editor.")
            PrintLine(11, "   Opening file 30 " & Ecfile)
            ' Same touch-then-check sequence as the backup handler, applied to the working file
            ' Ecfile.
            FileOpen(30, Ecfile, OpenMode.Append)
            FileClose(30)

            FileOpen(30, Ecfile, OpenMode.Input)
            If EOF(30) = True Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 " & Ecfile)
                FileClose(30)
                MsgBoxText = Ecfile & " not present"
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Loading of WORKING ECOTYPE file completed")
                FileClose(11)
            Else
                PrintLine(11, "   Closing file 30 " & Ecfile)
                FileClose(30)
                Edit = Ieditor & Ecfile
                Response = Shell(Edit, AppWinStyle.NormalFocus, False, -1)
                PrintLine(11, "  Loading of WORKING ECOTYPE file completed")
                FileClose(11)
            End If
        Finally
            FileClose(11)
        End Try
    End Sub
    Private Sub MenuItem33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem33.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading SPECIES file into editor.")
            PrintLine(11, "   Opening file 30 " & Spfile)
            ' Touching Spfile here leaves an empty species file behind if it did not exist before
            ' the click.
            FileOpen(30, Spfile, OpenMode.Append)
            FileClose(30)

            FileOpen(30, Spfile, OpenMode.Input)
            If EOF(30) = True Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 " & Spfile)
                FileClose(30)
                MsgBoxText = Spfile & " not present"
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt to load SPECIES file completed.")
                FileClose(11)
            Else
                PrintLine(11, "   Closing file 30 " & Spfile)
                FileClose(30)
                Edit = Ieditor & Spfile
                Response = Shell(Edit, AppWinStyle.NormalFocus, False, -1)
                PrintLine(11, "  Loading of SPECIES file completed.")
                FileClose(11)
            End If
        Finally
            FileClose(11)
        End Try

    End Sub
    Private Sub MenuItem34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem34.Click


    End Sub
    Private Sub MenuItem71_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem71.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading DETAILS.CDE file into editor.")
            PrintLine(11, "   Opening file 30 " & Cdedetfile)
            ' Cdedetfile goes through the same create-if-missing step, so the later EOF test
            ' decides between the message box and the editor.
            FileOpen(30, Cdedetfile, OpenMode.Append)
            FileClose(30)

            FileOpen(30, Cdedetfile, OpenMode.Input)
            If EOF(30) = True Then
                PrintLine(11, "   File not present")
                PrintLine(11, "   Closing file 30 " & Cdedetfile)
                FileClose(30)
                MsgBoxText = Cdedetfile & " not present"
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt to load DETAILS.CDE file completed.")
                FileClose(11)
            Else
                PrintLine(11, "   Closing file 30 " & Cdedetfile)
                FileClose(30)
                Edit = Ieditor & Cdedetfile
                Response = Shell(Edit, AppWinStyle.NormalFocus, False, -1)
                PrintLine(11, "  Loading of DETAILS.CDE file completed.")
                FileClose(11)
            End If
        Finally
            FileClose(11)
        End Try

    End Sub
    Private Sub MenuItem72_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem72.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading DATA.CDE file into editor.")
            PrintLine(11, "   Opening file 30 " & Cdedirfile)
            ' Cdedirfile is handled exactly like Cdedetfile, on the same file numbers 30 and 11.
            FileOpen(30, Cdedirfile, OpenMode.Append)
            FileClose(30)

            FileOpen(30, Cdedirfile, OpenMode.Input)
            If EOF(30) = True Then
                PrintLine(11, "    File not present")
                PrintLine(11, "    Closing file 30 " & Cdedirfile)
                FileClose(30)
                MsgBoxText = Cdedirfile & " not present"
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt to load DATA.CDE file completed.")
                FileClose(11)
            Else
                PrintLine(11, "   Closing file 30 " & Cdedirfile)
                FileClose(30)
                Edit = Ieditor & Cdedirfile
                Response = Shell(Edit, AppWinStyle.NormalFocus, False, -1)
                PrintLine(11, "  Loading of DATA.CDE file completed.")
                FileClose(11)
            End If
        Finally
            FileClose(11)
        End Try


    End Sub
    Private Sub MenuItem31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem31.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading ECOTYPE OPTIONS file into editor.")
            PrintLine(11, "   Opening file 30 " & Ecofilec)
            ' Ecofilec is touched and checked like the other files before the options flag can be
            ' set.
            FileOpen(30, Ecofilec, OpenMode.Append)
            FileClose(30)

            FileOpen(30, Ecofilec, OpenMode.Input)
            If EOF(30) = True Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 " & Ecofilec)
                FileClose(30)
                MsgBoxText = Ecofilec & " not present"
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Atempt to load ECOTYPE OPTIONS file completed.")
                FileClose(11)
            Else
                PrintLine(11, "   Closing file 30 " & Ecofilec)
                FileClose(30)
                Edit = Ieditor & Ecofilec
                Response = Shell(Edit, AppWinStyle.NormalFocus, False, -1)
                ' The flag is set when the editor is launched, not when the file is saved, so it
                ' reads "Y" even if the editor is closed without changes.
                Ecooptedit = "Y"
                PrintLine(11, "  Loading of ECOTYPE OPTIONS file completed. Edit flag set to 'Y'.")
                FileClose(11)
            End If
        Finally
            ' Runs on every path, so file 11 is also released if any step above raises an
            ' exception.
            FileClose(11)
        End Try

    End Sub
    Private Sub cbCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCancel.Click
        ' Only sets the flag; nothing in this handler stops work, so any effect depends on code
        ' that reads blCancel.
        blCancel = True

    End Sub
    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            ' The about-file path is rebuilt from Appdir on every click, and the Append step below
            ' creates an empty GENCALC2.ABT in that folder if it is absent.
            Abtfile = Appdir & "\GENCALC2.ABT"
            PrintLine(11, " ")
            PrintLine(11, "  Loading the ABOUT file into editor.")
            PrintLine(11, "   Opening file 30 " & Abtfile)
            FileOpen(30, Abtfile, OpenMode.Append)
            FileClose(30)

            FileOpen(30, Abtfile, OpenMode.Input)
            If EOF(30) = True Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 " & Abtfile)
                FileClose(30)
                MsgBoxText = Abtfile & " not present"
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt to load the ABOUT file completed.")
                FileClose(11)
            Else
                PrintLine(11, "   Closing file 30 " & Abtfile)
                FileClose(30)
                ' The editor command rebuilds the same path from Appdir instead of using Abtfile,
                ' so both expressions must stay identical for the checked file and the opened file
                ' to match.
                Edit = Ieditor & Appdir & "\" & "GENCALC2.ABT"
                Response = Shell(Edit, AppWinStyle.NormalFocus, False, -1)
                PrintLine(11, "  Loading of the ABOUT file completed.")
                FileClose(11)
            End If
        Finally
            FileClose(11)
        End Try


    End Sub
    Private Sub pnlProgress_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlProgress.Paint

    End Sub
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' The list is zero-based while Examplechoice is one-based: the first item gives 1, and
        ' when nothing is selected SelectedIndex is -1, so Examplechoice becomes 0.
        Examplechoice = ListBox1.SelectedIndex + 1
    End Sub
    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click

    End Sub

    Private Sub MenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem17.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading DETAILS RESULTS file into editor.")
            PrintLine(11, "   Opening file 30 " & GENCALC2RDE)
            ' The details results file is touched like the input files, so an empty results file
            ' shows the not-present message instead of the editor.
            FileOpen(30, GENCALC2RDE, OpenMode.Append)
            FileClose(30)

            FileOpen(30, GENCALC2RDE, OpenMode.Input)
            If EOF(30) = True Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 " & GENCALC2RDE)
                FileClose(30)
                MsgBoxText = GENCALC2RDE & " not present"
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt to load DETAILS RESULTS file completed.")
                FileClose(11)
            Else
                PrintLine(11, "   Closing file 30 " & GENCALC2RDE)
                FileClose(30)
                Edit = Ieditor & GENCALC2RDE
                Response = Shell(Edit, AppWinStyle.NormalFocus, False, -1)
                PrintLine(11, "  Loading of DETAILS RESULTS file completed.")
                FileClose(11)
            End If
        Finally
            FileClose(11)
        End Try
    End Sub
    Private Sub MenuItem39_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem39.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            ' Unlike the other handlers there is no touch or EOF check here, so whatever Exp(2)
            ' names is passed straight to the editor, which alone decides how a missing file is
            ' handled.
            PrintLine(11, "  Loading " & Exp(2))
            Edit = Ieditor & Exp(2)
            Response = Shell(Edit, AppWinStyle.NormalFocus, False, -1)
            PrintLine(11, "  Loading " & Exp(2) & " completed.")
            ' The run count is the product of the five factors, with one added to each control
            ' value so that a control of 0 still multiplies by 1; for example 10 × 2 × 3 × (1+1) ×
            ' (0+1) = 120. The number is turned into text implicitly when assigned to Text.
            tbxRuns.Text = (((Loopnumtotsum * Xfilenum * Econum) * (RulerControl + 1)) * (RulecControl + 1))
            Label3.Visible = True
            tbxRuns.Visible = True
            ' The log is closed here and again in Finally, so it is also released if the Shell
            ' call or the count raises an exception.
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

End Class

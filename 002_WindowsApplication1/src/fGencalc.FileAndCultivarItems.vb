' Menu handlers of this form that open the program's text files in an external editor, plus one
' that closes the form. Each editor command appends a banner to the log on file number 11 and
' opens the target in Append mode so that it exists. It then reopens the target for input to test
' whether it holds anything, and either warns the user or launches Ieditor on the path through
' Shell. The cultivar command instead waits for the editor to close, recounts the planned runs and
' rereads the coefficient file to copy the current cultivar's line into shared fields. All
' handlers share the VB file-number table, and FileOpen fails on a number already in use, so
' numbers 10, 11, 12 and 30 must be free when a handler starts.
Partial Friend Class fGencalc
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The log is opened before the Try, so if this open fails the handler exits without
        ' reaching the Finally.
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading RULES file into editor.")
            PrintLine(11, "   Opening file 30 " & Gcrules)
            ' Opening in Append mode creates the file when it is missing, so the Input open below
            ' cannot fail just because the file is absent.
            FileOpen(30, Gcrules, OpenMode.Append)
            FileClose(30)
            FileOpen(30, Gcrules, OpenMode.Input)
            ' EOF is True both for a file the append above has just created and for one that
            ' exists but is empty, so both cases are reported as not present.
            If EOF(30) Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 " & Gcrules)
                FileClose(30)
                MsgBoxText = Gcrules & " not present "
                MsgBox(MsgBoxText, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt to load RULES file completed.")
                FileClose(11)
            Else
                PrintLine(11, "   Closing file 30 " & Gcrules)
                FileClose(30)
                ' The path is appended directly after Ieditor with nothing placed between them, so
                ' any separator the command needs must already be in Ieditor.
                Edit = Ieditor & Gcrules
                ' Shell starts the editor and returns at once, so the log line below records the
                ' launch, not the end of editing.
                Response = Shell(Edit, AppWinStyle.NormalFocus)
                PrintLine(11, "  Loading of RULES file into editor completed.")
                FileClose(11)
            End If
        Finally
            ' Closing again here releases the log even when an exception escapes, for example from
            ' Shell when the editor cannot be started.
            FileClose(11)
        End Try

    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        ' FileClose with no argument closes every file opened through FileOpen, so no numbered
        ' handle is left open when the form closes.
        FileClose()

        ' The saved directory is restored only when it is longer than five characters; an empty or
        ' very short value such as "C:\a" leaves the current directory unchanged.
        If Len(Olddir) > 5 Then ChDir(Olddir)
        Me.Close()
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            PrintLine(11, "  ")
            PrintLine(11, "  Loading CONFIGURATION file into editor.")
            PrintLine(11, "   Opening file 30 " & Cfgdirfile)
            ' Same touch-then-check sequence as the other editor commands, applied to the
            ' configuration file; only this warning asks the user to add the file.
            FileOpen(30, Cfgdirfile, OpenMode.Append)
            FileClose(30)
            FileOpen(30, Cfgdirfile, OpenMode.Input)
            If EOF(30) Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 " & Cfgdirfile)
                FileClose(30)
                MsgBoxText = "Configuration file (" & Cfgdirfile & ") not present! Please add before continuing."
                MsgBox(MsgBoxText, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attmpt to load CONFIGURATION file completed.")
                FileClose(11)
            Else
                PrintLine(11, "   Closing file 30 " & Cfgdirfile)
                FileClose(30)
                Edit = Ieditor & Cfgdirfile
                ' Shell is called without waiting, so the completion line below is logged while
                ' the editor may still be open.
                Response = Shell(Edit, AppWinStyle.NormalFocus)
                PrintLine(11, "  Loading of CONFIGURATION file completed.")
                FileClose(11)
            End If
        Finally
            FileClose(11)
        End Try

    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            PrintLine(11, "  ")
            PrintLine(11, "  Loading RESULTS COMPARISON file into editor.")
            PrintLine(11, "   Opening file 30 " & GENCALC2RCM)
            ' The results comparison file gets the same create-if-missing check before the editor
            ' is launched.
            FileOpen(30, GENCALC2RCM, OpenMode.Append)
            FileClose(30)
            FileOpen(30, GENCALC2RCM, OpenMode.Input)
            If EOF(30) Then

                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 " & GENCALC2RCM)
                FileClose(30)
                MsgBoxText = GENCALC2RCM & " not present"
                MsgBox(MsgBoxText, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt to load RESULTS COMPARISON file completed.")
                FileClose(11)
            Else

                PrintLine(11, "   Closing file 30 " & GENCALC2RCM)
                FileClose(30)
                Edit = Ieditor & GENCALC2RCM
                Response = Shell(Edit, AppWinStyle.NormalFocus)
                PrintLine(11, "  Loading of RESULTS COMPARISON file completed")
                FileClose(11)
            End If
        Finally
            FileClose(11)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the cultivar coefficient file Genfile and waits until the editor closes. It then finds
    ''' the line for Culcode and stores it in the shared coefficient fields.
    ''' </summary>
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            ' The editor opens without the existence check the other commands make. Shell waits until
            ' the editor closes, so the read below sees the file as the user left it.
            Edit = Ieditor & Genfile
            Response = Shell(Edit, AppWinStyle.NormalFocus, True)

            PrintLine(11, "  ")
            PrintLine(11, "  Cultivar coefficient file edited")
            ' The run count is the product of the five factors; for example 2 loops, 3 files, 1
            ' eco entry, RulerControl 0 and RulecControl 1 give 2*3*1*1*2 = 12.
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            PrintLine(11, "   Opening file 10 " & Genfile)
            ' The append-open creates Genfile if the user deleted it, so the read loop simply
            ' finds no lines instead of failing.
            FileOpen(10, Genfile, OpenMode.Append)
            FileClose(10)
            FileOpen(10, Genfile, OpenMode.Input)
            Do While Not EOF(10)
                Cul = LineInput(10)
                PrintLine(11, "   " & Cul)

                PrintLine(11, " culcode  " & Culcode)
                ' Only the first six characters of a line are compared, ignoring case, so a line
                ' beginning "abc123" matches a Culcode of "ABC123".
                If UCase(Mid(Cul, 1, 6)) = UCase(Culcode) Then
                    PrintLine(11, "  CUCODE " & Culcode)

                    ' When no line matches, Gcoeffstr, Gcoeffstrini, Gcoeffstrini_plustext and
                    ' Gcnumstr keep whatever values they held before.
                    Gcoeffstr = Cul
                    Gcoeffstrini = Cul
                    Gcoeffstrini_plustext = Gcoeffstrini
                    ' The Mid statement overwrites characters in place without changing the
                    ' length, and only the copy is changed; "ABC123 rest" becomes "!START rest".
                    Mid(Gcoeffstrini_plustext, 1, 6) = "!START"
                    ' Takes the leading 30 + Gcstartadd characters, for example 34 when Gcstartadd
                    ' is 4; a shorter line is taken whole.
                    Gcnumstr = Mid(Cul, 1, 30 + Gcstartadd)
                    'Put the tag "!START" in the 1st 6 digits on the line containing the first set of coeffs for the cultivar.
                    PrintLine(11, " ")

                    PrintLine(11, "   Coefficients after editing:    ")
                    PrintLine(11, "   " & Atline)

                    PrintLine(11, "   " & Gcoeffstr)
                    ' Leaving at the first match means later lines carrying the same code are
                    ' never read.
                    Exit Do

                End If
            Loop

            PrintLine(11, " ")
            PrintLine(11, "  Closing file 10 " & Genfile)
            FileClose(10)
            ' The count is written again after the read, and then the label and text box that show
            ' it are made visible.
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True

            FileClose(11)
        Finally
            FileClose(11)
        End Try


    End Sub

    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            PrintLine(11, " ")
            PrintLine(11, "  Loading BACKUP CULTIVAR file into editor.")
            PrintLine(11, "   Opening file 30 " & Genfileb)
            ' The backup cultivar file gets the same check; unlike the other commands, its
            ' not-present branch writes no closing line to the log.
            FileOpen(30, Genfileb, OpenMode.Append)
            FileClose(30)
            FileOpen(30, Genfileb, OpenMode.Input)
            If EOF(30) Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 " & Genfileb)
                FileClose(30)
                MsgBoxText = Genfileb & " not present"
                MsgBox(MsgBoxText, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Gencalc2")
                FileClose(11)
            Else
                PrintLine(11, "   Closing file 30 " & Genfileb)
                FileClose(30)
                Edit = Ieditor & Genfileb
                Response = Shell(Edit, AppWinStyle.NormalFocus)
                PrintLine(11, "  Loading of BACKUP CULTIVAR file completed.")
                FileClose(11)
            End If
        Finally
            FileClose(11)
        End Try

    End Sub

    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            PrintLine(11, "  ")
            PrintLine(11, "  Loading the BATCH (Experiment/treatment list) file into the editor.")
            PrintLine(11, "   Opening file 30 " & File(1))
            ' The batch file path is taken from element 1 of File and is used both for the check
            ' and for the editor command.
            FileOpen(30, File(1), OpenMode.Append)
            FileClose(30)
            FileOpen(30, File(1), OpenMode.Input)
            If EOF(30) Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 " & File(1))
                FileClose(30)
                MsgBoxText = File(1) & " not present"
                MsgBox(MsgBoxText, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Atttempt to load the BATCH file completed.")
                FileClose(11)
            Else
                PrintLine(11, "   Closing file 30 " & File(1))
                FileClose(30)
                Edit = Ieditor & File(1)
                Response = Shell(Edit, AppWinStyle.NormalFocus)
                PrintLine(11, "  Loading of BATCH file completed.")
                FileClose(11)
            End If
        Finally
            FileClose(11)
        End Try

    End Sub

    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            PrintLine(11, " ")
            PrintLine(11, "  Loading SIMULATION CONTROL file into editor.")
            PrintLine(11, "   Opening file 30 " & Ctrdirfile)
            ' The simulation control file Ctrdirfile is checked with the same append-then-input
            ' sequence.
            FileOpen(30, Ctrdirfile, OpenMode.Append)
            FileClose(30)
            FileOpen(30, Ctrdirfile, OpenMode.Input)
            If EOF(30) Then
                PrintLine(11, "    File not present")
                PrintLine(11, "    Closing file 30 " & Ctrdirfile)
                FileClose(30)
                MsgBoxText = Ctrdirfile & " not present"
                MsgBox(MsgBoxText, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt to load the SIMULATION CONTROL file completed.")
                FileClose(11)
            Else
                PrintLine(11, "   Closing file 30 " & Ctrdirfile)
                FileClose(30)
                Edit = Ieditor & Ctrdirfile
                Response = Shell(Edit, AppWinStyle.NormalFocus)
                PrintLine(11, "  Loading of CONTROL file completed.")
                FileClose(11)
            End If
        Finally
            FileClose(11)
        End Try

    End Sub

    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            PrintLine(11, " ")
            PrintLine(11, "  Loading WORKING CULTIVAR fileinto editor.")
            PrintLine(11, "   Opening file 12 " & Gcfile)
            ' This handler checks on file number 12 rather than 30, so number 12 must be free when
            ' it runs.
            FileOpen(12, Gcfile, OpenMode.Append)
            FileClose(12)
            FileOpen(12, Gcfile, OpenMode.Input)
            If EOF(12) Then
                PrintLine(11, "   File not present")
                PrintLine(11, "  Closing file 12 " & Gcfile)
                FileClose(12)
                MsgBoxText = Gcfile & " not present"
                MsgBox(MsgBoxText, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt to load the WORKING CULTIVAR file completed.")
                FileClose(11)
            Else

                PrintLine(11, "   Closing file 12 " & Gcfile)
                FileClose(12)
                Edit = Ieditor & Gcfile
                ' Launches the editor on the working cultivar file without waiting, so edits made
                ' there are not reread by this handler.
                Response = Shell(Edit, AppWinStyle.NormalFocus)
                PrintLine(11, "  Loading of WORKING CULTIVAR file completed")
                FileClose(11)
            End If
        Finally
            FileClose(11)
        End Try
    End Sub

End Class

' Opens experiment-related text files in an external editor from menu commands, adds defaults and
' reinitialises the form, and shows a computed run count. Most handlers follow one pattern: append
' a start line to the log on file number 11 (Genlogfile), build a command line by prefixing
' Ieditor to a file name, launch it with Shell, log completion, then refresh tbxRuns and make it
' and Label3 visible. Entries of Exp supply the file names, so they must be filled before these
' handlers run. Every handler that opens the log closes it again, so file number 11 is free for
' the next handler.
Partial Friend Class fGencalc
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "


#End Region

    ''' <summary>
    ''' Opens the variant of Exp(7) whose last character is replaced by "A".
    ''' </summary>
    Private Sub MenuItem57_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem57.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            ' The length is taken after Trim, so a trailing blank counts as the character that
            ' gets dropped. For a 9-character name "RUN01.XYZ", Lenx is 9, and Mid(…, 1, 8) & "A"
            ' gives "RUN01.XYA". If Exp(7) is empty, Lenx - 1 is -1 and Mid throws; the Finally
            ' block still closes the log.
            Lenx = Len(Trim(Exp(7)))
            PrintLine(11, " ")
            PrintLine(11, "  Loading " & Mid(Exp(7), 1, Lenx - 1) & "A")
            Edit = Ieditor & Mid(Exp(7), 1, Lenx - 1) & "A"
            ' Shell returns as soon as the editor process starts, so the "completed" line is
            ' written right after launch, not when the editor closes.
            Response = Shell(Edit, vbNormalFocus)
            PrintLine(11, "  Loading " & Mid(Exp(7), 1, Lenx - 1) & "A completed.")
            ' Run count = Loopnumtotsum × Xfilenum × Econum × (RulerControl + 1) × (RulecControl +
            ' 1). For example, 2 × 3 × 1 × (0 + 1) × (1 + 1) = 12. The numeric product is
            ' converted to text on assignment.
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True
            FileClose(11)
        Finally
            ' Closes the log even when a step above throws, so file number 11 is not left held
            ' open.
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the MenuItem57 pattern, but opens Exp(8) exactly as stored, with no "A"
    ''' substitution.
    ''' </summary>
    Private Sub MenuItem59_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem59.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading " & Exp(8))
            Edit = Ieditor & Exp(8)
            Response = Shell(Edit, vbNormalFocus)
            PrintLine(11, "  Loading " & Exp(8) & " completed.")
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the "A" variant of Exp(8), built by the same trim-length rule as for Exp(7).
    ''' </summary>
    Private Sub MenuItem60_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem60.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            Lenx = Len(Trim(Exp(8)))
            PrintLine(11, " ")
            PrintLine(11, "  Loading " & Mid(Exp(8), 1, Lenx - 1) & "A")
            Edit = Ieditor & Mid(Exp(8), 1, Lenx - 1) & "A"
            Response = Shell(Edit, vbNormalFocus)
            PrintLine(11, "  Loading " & Mid(Exp(8), 1, Lenx - 1) & "A completed.")
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Opens Exp(9) exactly as stored.
    ''' </summary>
    Private Sub MenuItem62_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem62.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading " & Exp(9))
            Edit = Ieditor & Exp(9)
            Response = Shell(Edit, vbNormalFocus)
            PrintLine(11, "  Loading " & Exp(9) & " completed.")
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the "A" variant of Exp(9).
    ''' </summary>
    Private Sub MenuItem63_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem63.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            Lenx = Len(Trim(Exp(9)))
            PrintLine(11, " ")
            PrintLine(11, "  Loading " & Mid(Exp(9), 1, Lenx - 1) & "A")
            Edit = Ieditor & Mid(Exp(9), 1, Lenx - 1) & "A"
            Response = Shell(Edit, vbNormalFocus)
            PrintLine(11, "  Loading " & Mid(Exp(9), 1, Lenx - 1) & "A completed.")
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Opens Exp(10) exactly as stored.
    ''' </summary>
    Private Sub MenuItem65_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem65.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading " & Exp(10))
            Edit = Ieditor & Exp(10)
            Response = Shell(Edit, vbNormalFocus)
            PrintLine(11, "  Loading " & Exp(10) & " completed")
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the "A" variant of Exp(10).
    ''' </summary>
    Private Sub MenuItem66_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem66.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            Lenx = Len(Trim(Exp(10)))
            PrintLine(11, " ")
            PrintLine(11, "  Loading " & Mid(Exp(10), 1, Lenx - 1) & "A")
            Edit = Ieditor & Mid(Exp(10), 1, Lenx - 1) & "A"
            Response = Shell(Edit, vbNormalFocus)
            PrintLine(11, "  Loading " & Mid(Exp(10), 1, Lenx - 1) & "A completed")
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub
    ''' <summary>
    ''' Runs Genadd, resets the example-selection UI, runs Geninit, and then shows Cultivar in
    ''' Text1.
    ''' </summary>
    Private Sub MenuItem67_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem67.Click
        ' The log is closed before each call to Genadd and Geninit, so file number 11 is not held
        ' by this handler while they run.
        FileOpen(11, Genlogfile, OpenMode.Append)
        FileClose(11)
        Call Genadd()
        FileOpen(11, Genlogfile, OpenMode.Append)
        ListBox1.Visible = False
        Label4.Visible = False
        MenuItem67.Visible = False
        ' Clearing Examplechoice and hiding the list, label and this menu item take the form out
        ' of example-selection mode.
        Examplechoice = 0
        TbxWorking.Text = "WORKING.  PLEASE WAIT."
        TbxWorking.Visible = False
        Refresh()
        FileClose(11)
        ' Text1 is set only after Geninit returns, so it shows the Cultivar value as it stands
        ' after initialisation.
        Call Geninit()
        FileOpen(11, Genlogfile, OpenMode.Append)
        Text1.Text = Cultivar
        Refresh()
        FileClose(11)
    End Sub

    Private Sub MenuItem36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem36.Click
    End Sub

    ''' <summary>
    ''' Loads experiment data through Form2.GetExp instead of an editor. There is no Try block here,
    ''' so an exception from GetExp leaves the log open.
    ''' </summary>
    Private Sub MenuItem68_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem68.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Dim NewExp As Form2 = New Form2
        PrintLine(11, " ")
        PrintLine(11, "  Loading experiment files from array list")
        NewExp.GetExp()
        ' The run count is recomputed after GetExp, from the same five values used by the editor
        ' handlers.
        tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
        Label3.Visible = True
        tbxRuns.Visible = True
        FileClose(11)
    End Sub

    ''' <summary>
    ''' Opens Info.out in the editor if it has content; otherwise it deletes the file and tells the
    ''' user.
    ''' </summary>
    Private Sub MenuItem69_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem69.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading INFO.OUT file into editor.")
            PrintLine(11, "  Opening file 30 Info.out")
            ' Opening in Append mode creates Info.out if it does not exist. Reopening it for Input
            ' then makes EOF true for a missing file as well as for an empty one.
            FileOpen(30, "Info.out", OpenMode.Append)
            FileClose(30)
            FileOpen(30, "Info.out", OpenMode.Input)
            ' EOF is true when the file has no content. Either way, file 30 is closed before the
            ' editor is launched or the file is deleted.
            If EOF(30) = False Then
                PrintLine(11, "   Closing file 30 Info.out")
                FileClose(30)
                Edit = Ieditor & "Info.out"
                Response = Shell(Edit, vbNormalFocus)
                PrintLine(11, "  Loading of INFO.OUT file completed")
                FileClose(11)
            ElseIf EOF(30) = True Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 Info.out")
                FileClose(30)
                ' Kill removes the empty file that the Append open may just have created, so the
                ' missing-file state is left as it was found.
                Kill("Info.out")
                MsgBoxText = "Info.out file not present"
                MsgBox(MsgBoxText, vbOKOnly + vbInformation, "Gencalc2")
                PrintLine(11, "  Attempt to load INFO.OUT file completed")
                FileClose(11)
            Else
                FileClose(11)
            End If
        Finally
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Same check-then-open sequence as for Info.out, applied to Work.out.
    ''' </summary>
    Private Sub MenuItem70_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem70.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading WORK.OUT file into editor.")
            PrintLine(11, "   Opening file 30 Work.out")
            ' The Append-then-Input reopen sends both a missing and an empty Work.out to the "not
            ' present" branch.
            FileOpen(30, "Work.out", OpenMode.Append)
            FileClose(30)
            FileOpen(30, "Work.out", OpenMode.Input)
            If EOF(30) = False Then
                PrintLine(11, "   Closing file 30 Work.out")
                FileClose(30)
                Edit = Ieditor & "Work.out"
                Response = Shell(Edit, vbNormalFocus)
                PrintLine(11, "  Loading of WORK.OUT file completed")
                FileClose(11)
            ElseIf EOF(30) = True Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 Work.out")
                FileClose(30)
                Kill("Work.out")
                MsgBoxText = "Work.out file not present"
                MsgBox(MsgBoxText, vbOKOnly + vbInformation, "Gencalc2")
                PrintLine(11, "  Attempt to load WORK.OUT file completed")
                FileClose(11)
            Else
                FileClose(11)
            End If
        Finally
            FileClose(11)
        End Try
    End Sub

End Class

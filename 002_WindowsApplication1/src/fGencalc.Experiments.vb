Imports System.Math
Imports System.IO
Partial Friend Class fGencalc
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens Exp(1) in the external editor. File number 11 is used only within this handler and
    ''' must not already be open, or FileOpen throws.
    ''' </summary>
    Private Sub MenuItem40_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem40.Click
        'Open log file
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            'write a blank line in the log file
            PrintLine(11, " ")

            'load GENCALC's main I/O spreadsheet
            PrintLine(11, "  Loading " & Exp(1))
            ' No space is inserted between Ieditor and the file name, so Ieditor must already end with
            ' whatever separator the command line needs.
            Edit = Ieditor & Exp(1)
            ' Shell starts the editor and returns its process ID at once without waiting, so the
            ' "completed" line below is logged as soon as the editor is launched, not when it is
            ' closed.
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading " & Exp(1) & " completed.")

            'set Lenx to length of the Main I/O spreadsheet
            Lenx = Len(Trim(Exp(1)))

            'display number of runs that will be executed
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            ' The run count above is the product of all factors, and the two control values get 1
            ' added so a 0 still counts as one pass. For example 2 * 3 * 1 * (1 + 1) * (0 + 1) = 12.
            ' The product is converted to text implicitly.
            Label3.Visible = True
            tbxRuns.Visible = True

            'close log file
            FileClose(11)
        Finally
            FileClose(11)
        End Try

    End Sub

    ''' <summary>
    ''' Exp(1) must be non-empty after trimming. With Lenx = 0 the Mid length is -1 and Mid throws
    ''' ArgumentException before the editor is started.
    ''' </summary>
    Private Sub MenuItem41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem41.Click
        'This subroutine is basically the same as
        'MenuItem40_Click with the addition of an 'A' at the end
        'of the filename.

        'Open log file
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            'set Lenx to length of the Main I/O spreadsheet
            'exclusive of the trailing 'A'.
            Lenx = Len(Trim(Exp(1)))

            'write a blank line in the log file
            PrintLine(11, " ")

            'load GENCALC's main I/O spreadsheet exclusive of
            'the trailing 'A'.
            PrintLine(11, "  Loading " & Mid(Exp(1), 1, Lenx - 1) & "A")
            ' Mid keeps the first Lenx - 1 characters and "A" takes the place of the last one, so
            ' "ABC1" becomes "ABCA". Lenx comes from the trimmed name while Mid reads the untrimmed
            ' one, so they line up only when Exp(1) has no leading spaces.
            Edit = Ieditor & Mid(Exp(1), 1, Lenx - 1) & "A"
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading " & Mid(Exp(1), 1, Lenx - 1) & "A completed.")

            'display number of runs that will be executed
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True

            'close log file
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Same as MenuItem41_Click but for Exp(2). Exp(2) must be non-empty after trimming, or Mid
    ''' gets a length of -1 and throws.
    ''' </summary>
    Private Sub MenuItem42_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem42.Click
        'This subroutine is basically the same as
        'MenuItem40_Click with the addition of an 'A' at the end
        'of the filename.

        'Open log file
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            'set Lenx to length of the Main I/O spreadsheet
            'exclusive of the trailing 'A'.
            Lenx = Len(Trim(Exp(2)))

            'write a blank line in the log file
            PrintLine(11, " ")

            'load GENCALC's main I/O spreadsheet exclusive of
            'the trailing 'A'.
            PrintLine(11, "  Loading " & Mid(Exp(2), 1, Lenx - 1) & "A")
            ' The last character of Exp(2) is replaced by "A", so "XYZ2" becomes "XYZA".
            Edit = Ieditor & Mid(Exp(2), 1, Lenx - 1) & "A"
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading " & Mid(Exp(2), 1, Lenx - 1) & "A completed.")

            'display number of runs that will be executed
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True

            'close log file
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Opens Exp(3) unchanged. The other steps are the same as in MenuItem40_Click.
    ''' </summary>
    Private Sub MenuItem44_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem44.Click
        'Open log file
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            'write a blank line in the log file
            PrintLine(11, " ")

            'load GENCALC's main I/O spreadsheet
            PrintLine(11, "  Loading " & Exp(3))
            Edit = Ieditor & Exp(3)
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading " & Exp(3) & " completed.")

            'display number of runs that will be executed
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True

            'close log file
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Opens Exp(3) with its last character replaced by "A". Exp(3) must be non-empty after
    ''' trimming.
    ''' </summary>
    Private Sub MenuItem45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem45.Click
        'This subroutine is basically the same as
        'MenuItem44_Click with the addition of an 'A' at the end
        'of the filename.

        'Open log file
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            'set Lenx to length of the Main I/O spreadsheet
            'exclusive of the trailing 'A'.
            Lenx = Len(Trim(Exp(3)))

            'write a blank line in the log file
            PrintLine(11, " ")

            'load GENCALC's main I/O spreadsheet exclusive of
            'the trailing 'A'.
            PrintLine(11, "  Loading " & Mid(Exp(3), 1, Lenx - 1) & "A")
            Edit = Ieditor & Mid(Exp(3), 1, Lenx - 1) & "A"
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading " & Mid(Exp(3), 1, Lenx - 1) & "A completed.")

            'display number of runs that will be executed
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True

            'close log file
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Opens Exp(4) unchanged. The other steps are the same as in MenuItem40_Click.
    ''' </summary>
    Private Sub MenuItem47_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem47.Click
        'Open log file
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            'write a blank line in the log file
            PrintLine(11, " ")

            'load GENCALC's main I/O spreadsheet
            PrintLine(11, "  Loading " & Exp(4))
            Edit = Ieditor & Exp(4)
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading " & Exp(4) & " completed.")

            'display number of runs that will be executed
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True

            'close log file
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Opens Exp(4) with its last character replaced by "A". Exp(4) must be non-empty after
    ''' trimming.
    ''' </summary>
    Private Sub MenuItem48_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem48.Click
        'This subroutine is basically the same as
        'MenuItem47_Click with the addition of an 'A' at the end
        'of the filename.

        'Open log file
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            'set Lenx to length of the Main I/O spreadsheet
            'exclusive of the trailing 'A'.
            Lenx = Len(Trim(Exp(4)))

            'write a blank line in the log file
            PrintLine(11, " ")

            'load GENCALC's main I/O spreadsheet exclusive of
            'the trailing 'A'.
            PrintLine(11, "  Loading " & Mid(Exp(4), 1, Lenx - 1) & "A")
            Edit = Ieditor & Mid(Exp(4), 1, Lenx - 1) & "A"
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading " & Mid(Exp(4), 1, Lenx - 1) & "A completed.")

            'display number of runs that will be executed
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True

            'close log file
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Opens Exp(5) unchanged. The other steps are the same as in MenuItem40_Click.
    ''' </summary>
    Private Sub MenuItem50_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem50.Click
        'Open log file
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            'write a blank line in the log file
            PrintLine(11, " ")

            'load GENCALC's main I/O spreadsheet
            PrintLine(11, "  Loading " & Exp(5))
            Edit = Ieditor & Exp(5)
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading " & Exp(5) & " completed.")

            'display number of runs that will be executed
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True

            'close log file
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Opens Exp(5) with its last character replaced by "A". Exp(5) must be non-empty after
    ''' trimming.
    ''' </summary>
    Private Sub MenuItem51_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem51.Click
        'This subroutine is basically the same as
        'MenuItem50_Click with the addition of an 'A' at the end
        'of the filename.

        'Open log file
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            'set Lenx to length of the Main I/O spreadsheet
            'exclusive of the trailing 'A'.
            Lenx = Len(Trim(Exp(5)))

            'write a blank line in the log file
            PrintLine(11, " ")

            'load GENCALC's main I/O spreadsheet exclusive of
            'the trailing 'A'.
            PrintLine(11, "  Loading " & Mid(Exp(5), 1, Lenx - 1) & "A")
            Edit = Ieditor & Mid(Exp(5), 1, Lenx - 1) & "A"
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading " & Mid(Exp(5), 1, Lenx - 1) & "A completed.")

            'display number of runs that will be executed
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True

            'close log file
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Opens Exp(6) unchanged. The other steps are the same as in MenuItem40_Click.
    ''' </summary>
    Private Sub MenuItem53_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem53.Click
        'Open log file
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            'write a blank line in the log file
            PrintLine(11, " ")

            'load GENCALC's main I/O spreadsheet
            PrintLine(11, "  Loading " & Exp(6))
            Edit = Ieditor & Exp(6)
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading " & Exp(6) & " completed")

            'display number of runs that will be executed
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True

            'close log file
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Opens Exp(6) with its last character replaced by "A". Exp(6) must be non-empty after
    ''' trimming.
    ''' </summary>
    Private Sub MenuItem54_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem54.Click
        'This subroutine is basically the same as
        'MenuItem53_Click with the addition of an 'A' at the end
        'of the filename.

        'Open log file
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            'set Lenx to length of the Main I/O spreadsheet
            'exclusive of the trailing 'A'.
            Lenx = Len(Trim(Exp(6)))

            'write a blank line in the log file
            PrintLine(11, " ")

            'load GENCALC's main I/O spreadsheet exclusive of
            'the trailing 'A'.
            PrintLine(11, "  Loading " & Mid(Exp(6), 1, Lenx - 1) & "A")
            Edit = Ieditor & Mid(Exp(6), 1, Lenx - 1) & "A"
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading " & Mid(Exp(6), 1, Lenx - 1) & "A completed.")

            'display number of runs that will be executed
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True

            'close log file
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    ''' <summary>
    ''' Opens Exp(7) unchanged. The other steps are the same as in MenuItem40_Click.
    ''' </summary>
    Private Sub MenuItem56_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem56.Click
        'Open log file
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try

            'write a blank line in the log file
            PrintLine(11, " ")

            'load GENCALC's main I/O spreadsheet
            PrintLine(11, "  Loading " & Exp(7))
            Edit = Ieditor & Exp(7)
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading " & Exp(7) & " completed.")

            'display number of runs that will be executed
            tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)
            Label3.Visible = True
            tbxRuns.Visible = True

            'close log file
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

End Class

' These menu handlers open the output files of evaluation runs, either in an external editor or in
' a graphing program. Each handler appends a block of progress lines to the log on file number 11.
' It then checks the target file on file number 30: it opens the file for Append, closes it, and
' reopens it for Input, so EOF shows whether the file has any content. An empty file ends the
' handler with a message box. Otherwise a command line is built from Ieditor or Graph and started
' with Shell, and the Finally block closes file number 11 on the way out.
Imports System.IO
Imports System.Data.OleDb
Partial Friend Class fGencalc
    Inherits System.Windows.Forms.Form
    Private Sub MenuItem32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem32.Click
        ' File number 11 is the shared log. Opening it in Append mode means each click adds to
        ' Genlogfile instead of overwriting earlier entries.
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading WARNING.OUT file into editor.")
            PrintLine(11, "   Opening file 30 Warning.out")
            ' Opening in Append mode creates Warning.out with zero length if it does not exist, so
            ' the Input open below cannot fail on a missing file. A missing file and an empty file
            ' are therefore reported the same way.
            FileOpen(30, "Warning.out", OpenMode.Append)
            FileClose(30)
            FileOpen(30, "Warning.out", OpenMode.Input)
            ' EOF straight after an Input open is true only when the file holds no characters at
            ' all.
            If EOF(30) Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 Warning.out")
                FileClose(30)
                MsgBoxText = "Warning.out not present"
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt to load WARNING.OUT file completed.")
                FileClose(11)
                Exit Sub
            End If
            PrintLine(11, "   Closing file 30 Warning.out")
            FileClose(30)
            ' Ieditor is joined directly to the file name with no space added, so Ieditor must
            ' already end with whatever separator the command line needs.
            Edit = Ieditor & "Warning.out"
            ' Shell returns as soon as the program starts, so the log records completion while the
            ' editor is still open.
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading of WARNING.OUT file completed.")
            FileClose(11)
        Finally
            ' This runs on every exit from the Try, including the early Exit Sub and any exception
            ' from Shell, so file number 11 is released before the handler returns.
            FileClose(11)
        End Try
    End Sub

    Private Sub MenuItem25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub MenuItem80_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem80.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading EVALUATE(OLD).OUT file into editor.")
            PrintLine(11, "   Opening file 30 Evaluate(Old).out")
            ' This is the same create-then-probe step as for Warning.out, applied to the previous
            ' run's output.
            FileOpen(30, "Evaluate(Old).out", OpenMode.Append)
            FileClose(30)
            FileOpen(30, "Evaluate(Old).out", OpenMode.Input)
            If EOF(30) Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 Evaluate(Old).out")
                FileClose(30)
                MsgBoxText = "Evaluate(Old).out not present"
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Loading of EVALUATE(OLD).OUT file completed")
                FileClose(11)
                Exit Sub
            End If
            PrintLine(11, "   Closing file 30 Evaluate(Old).out")
            FileClose(30)
            Edit = Ieditor & "Evaluate(Old).out"
            ' Shell returns once the editor process has started, and Response receives its process
            ' ID. That value is not examined afterwards.
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading of EVALUATE(OLD).OUT file completed.")
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    Private Sub MenuItem82_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem82.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading EVALUATE.OUT file from check or final run into editor. ")
            PrintLine(11, "   Opening file 30 Evaluate.out")
            ' Evaluate.out is probed in the same way. An empty file is treated as not produced by
            ' a check or final run.
            FileOpen(30, "Evaluate.out", OpenMode.Append)
            FileClose(30)
            FileOpen(30, "Evaluate.out", OpenMode.Input)
            If EOF(30) Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 Evaluate.out")
                FileClose(30)
                MsgBoxText = "Evaluate.out not present"
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt to load EVALUATE.OUT file from check or final run completed")
                FileClose(11)
                Exit Sub
            End If
            PrintLine(11, "   Closing file 30 Evaluate.out")
            FileClose(30)
            Edit = Ieditor & "Evaluate.out"
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading of EVALUATE.OUT file from check or final run completed.")
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

    Private Sub MenuItem26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub MenuItem81_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem81.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Loading EVALUATE(OLD).OUT file into graphing programme.")
            ' A Graph value shorter than five characters, such as one of length 3, counts as no
            ' graphing program configured. The handler stops before touching any output file.
            If Len(Graph) < 5 Then
                PrintLine(11, "   No GRAPHING program present")
                MsgBoxText = "Graphing program not present present"
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt at plotting completed")
                FileClose(11)
                Exit Sub
            End If

            PrintLine(11, "   Opening file 30 Evaluate(Old).out")
            ' The graph program is only launched once Evaluate(Old).out exists and is non-empty.
            ' Launching on an empty file would give it nothing to plot.
            FileOpen(30, "Evaluate(Old).out", OpenMode.Append)
            FileClose(30)
            FileOpen(30, "Evaluate(Old).out", OpenMode.Input)
            If EOF(30) Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 Evaluate(Old).out")
                FileClose(30)
                MsgBoxText = "Evaluate(Old).out not present"
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt to load plotting completed.")
                FileClose(11)
                Exit Sub
            End If
            PrintLine(11, "   Closing file 30 Evaluate(Old).out")
            FileClose(30)
            ' Graphcfgev holds the graph arguments, which name Evaluate.out. Replace changes only
            ' the exact text ",Evaluate.out", and its default comparison is case-sensitive. For
            ' example, "cfg,Evaluate.out" becomes "cfg,Evaluate(Old).out". If the exact text is
            ' absent, the command is left unchanged and still names Evaluate.out.
            Edit = Graph & Replace(Graphcfgev, ",Evaluate.out", ",Evaluate(Old).out")
            PrintLine(11, "   Command and arguments:")
            ' The complete command line is written to the log, so a failed launch can be traced to
            ' the exact program path and arguments used.
            PrintLine(11, "   " & Edit)
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading plotting programme completed.")
            FileClose(11)
        Finally
            FileClose(11)
        End Try

    End Sub

    Private Sub MenuItem83_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem83.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        Try
            PrintLine(11, " ")
            PrintLine(11, "  Attempting to load graphing program with EVALUATE.OUT file.")
            ' This has the same length test as the old-file plotting handler, so both graph menu
            ' items refuse a Graph value under five characters.
            If Len(Graph) < 5 Then
                PrintLine(11, "   No GRAPHING program present")
                MsgBoxText = "Graphing program not present present"
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt to load plotting program completed.")
                FileClose(11)
                Exit Sub
            End If

            PrintLine(11, "   Opening file 30 Evaluate.out")
            FileOpen(30, "Evaluate.out", OpenMode.Append)
            FileClose(30)
            FileOpen(30, "Evaluate.out", OpenMode.Input)
            If EOF(30) Then
                PrintLine(11, "    File not present")
                PrintLine(11, "   Closing file 30 Evaluate.out")
                FileClose(30)
                MsgBoxText = "Evaluate.out not present"
                MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
                PrintLine(11, "  Attempt to load plotting programme completed.")
                FileClose(11)
                Exit Sub
            End If
            PrintLine(11, "   Closing file 30 Evaluate.out")
            FileClose(30)
            ' Graphcfgev is used unmodified here, so the graph opens whichever file those
            ' arguments name.
            Edit = Graph & Graphcfgev
            PrintLine(11, "   Command and arguments:")
            PrintLine(11, "   " & Edit)
            Response = Shell(Edit, AppWinStyle.NormalFocus)
            PrintLine(11, "  Loading of plotting programme completed")
            FileClose(11)
        Finally
            FileClose(11)
        End Try
    End Sub

End Class

' Reruns the program's initialization from a menu click and brings the form back in line with the
' reloaded state. The general log on file number 11 records the start and end. It is closed before
' Geninit is called and reopened right after it. The method then rebuilds the experiment menu
' captions from Exp and Expnum, deletes empty model output files and hides their menu items, and
' recomputes the run count shown in tbxRuns. Reinitrun is "Y" only from just before Geninit until
' near the end of the handler.
Option Strict Off
Option Explicit On

Partial Friend Class fGencalc
	Inherits System.Windows.Forms.Form

	Private Sub MenuItem86_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuItem86.Click
        FileOpen(11, Genlogfile, OpenMode.Append)
        tbxRuns.Visible = True
        Refresh()

        PrintLine(11, "  ")
        PrintLine(11, "  RE-INITIALIZATION (from click) started.")

        ' The log is not held open across the Geninit call; it is reopened on the same file number
        ' straight afterwards so the later PrintLine calls still work.
        FileClose(11)
        Reinitrun = "Y"
        Geninit()
        FileOpen(11, Genlogfile, OpenMode.Append)

        ' With fewer than 11 experiments MenuItem36 is shown, otherwise MenuItem68. At most ten
        ' experiments get their own menu item below.
        If Expnum < 11 Then
            MenuItem36.Visible = True
            MenuItem68.Visible = False
        Else
            MenuItem36.Visible = False
            MenuItem68.Visible = True
        End If


        ' The caption takes 8 characters starting 11 from the end, then 2 characters starting 2
        ' from the end. For a trimmed length of 20 that is characters 9–16 plus 18–19. The trimmed
        ' length must be at least 12, because Mid raises an error for a start below 1.
        Lenx = Len(Trim(Exp(1)))
        MenuItem37.Text = Mid(Exp(1), Lenx - 11, 8) & Mid(Exp(1), Lenx - 2, 2)

        ' Exp(1) always gets a caption. Each following block shows the item for experiment k+1
        ' only when Expnum exceeds k, and hides it otherwise.
        If Expnum > 1 Then
            Lenx = Len(Trim(Exp(2)))
            MenuItem38.Text = Mid(Exp(2), Lenx - 11, 8) & Mid(Exp(2), Lenx - 2, 2)
            MenuItem38.Visible = True
        Else
            MenuItem38.Visible = False
        End If
        If Expnum > 2 Then
            Lenx = Len(Trim(Exp(3)))
            MenuItem43.Text = Mid(Exp(3), Lenx - 11, 8) & Mid(Exp(3), Lenx - 2, 2)
            MenuItem43.Visible = True
        Else
            MenuItem43.Visible = False
        End If
        If Expnum > 3 Then
            Lenx = Len(Trim(Exp(4)))
            MenuItem46.Text = Mid(Exp(4), Lenx - 11, 8) & Mid(Exp(4), Lenx - 2, 2)
            MenuItem46.Visible = True
        Else
            MenuItem46.Visible = False
        End If
        If Expnum > 4 Then
            Lenx = Len(Trim(Exp(5)))
            MenuItem49.Text = Mid(Exp(5), Lenx - 11, 8) & Mid(Exp(5), Lenx - 2, 2)
            MenuItem49.Visible = True
        Else
            MenuItem49.Visible = False
        End If
        If Expnum > 5 Then
            Lenx = Len(Trim(Exp(6)))
            MenuItem52.Text = Mid(Exp(6), Lenx - 11, 8) & Mid(Exp(6), Lenx - 2, 2)
            MenuItem52.Visible = True
        Else
            MenuItem52.Visible = False
        End If
        If Expnum > 6 Then
            Lenx = Len(Trim(Exp(7)))
            MenuItem55.Text = Mid(Exp(7), Lenx - 11, 8) & Mid(Exp(7), Lenx - 2, 2)
            MenuItem55.Visible = True
        Else
            MenuItem55.Visible = False
        End If
        If Expnum > 7 Then
            Lenx = Len(Trim(Exp(8)))
            MenuItem58.Text = Mid(Exp(8), Lenx - 11, 8) & Mid(Exp(8), Lenx - 2, 2)
            MenuItem58.Visible = True
        Else
            MenuItem58.Visible = False
        End If
        If Expnum > 8 Then
            Lenx = Len(Trim(Exp(9)))
            MenuItem61.Text = Mid(Exp(9), Lenx - 11, 8) & Mid(Exp(9), Lenx - 2, 2)
            MenuItem61.Visible = True
        Else
            MenuItem61.Visible = False
        End If
        If Expnum > 9 Then
            Lenx = Len(Trim(Exp(10)))
            MenuItem64.Text = Mid(Exp(10), Lenx - 11, 8) & Mid(Exp(10), Lenx - 2, 2)
            MenuItem64.Visible = True
        Else
            MenuItem64.Visible = False
        End If

        pnlProgress.Visible = False
        ' Per-file detail lines go to the log only when Initwrite is "Y".
        If Initwrite = "Y" Then PrintLine(11, "   Checking model output files and setting menu items:")
        If Initwrite = "Y" Then PrintLine(11, "    Reads.out")
        ' Opening in Append mode and closing at once creates the file if it is missing, so the
        ' Input open cannot fail for that reason. A file that is at EOF immediately is empty; it
        ' is deleted and its menu item hidden. A non-empty file leaves its item's visibility as it
        ' was.
        FileOpen(35, "Reads.out", OpenMode.Append)
        FileClose(35)
        FileOpen(35, "Reads.out", OpenMode.Input)
        If EOF(35) Then
            FileClose(35)
            Kill("Reads.out")
            MenuItem73.Visible = False
        Else
            FileClose(35)
        End If
        If Initwrite = "Y" Then PrintLine(11, "    Work.out")
        FileOpen(35, "Work.out", OpenMode.Append)
        FileClose(35)
        FileOpen(35, "Work.out", OpenMode.Input)
        If EOF(35) Then
            FileClose(35)
            Kill("Work.out")
            MenuItem70.Visible = False
        Else
            FileClose(35)
        End If
        If Initwrite = "Y" Then PrintLine(11, "    Info.out")
        FileOpen(35, "Info.out", OpenMode.Append)
        FileClose(35)
        FileOpen(35, "Info.out", OpenMode.Input)
        If EOF(35) Then
            FileClose(35)
            Kill("Info.out")
            MenuItem69.Visible = False
        Else
            FileClose(35)
        End If
        If Initwrite = "Y" Then PrintLine(11, "    Error.out")
        FileOpen(35, "Error.out", OpenMode.Append)
        FileClose(35)
        FileOpen(35, "Error.out", OpenMode.Input)
        If EOF(35) Then
            FileClose(35)
            Kill("Error.out")
            MenuItem24.Visible = False
        Else
            FileClose(35)
        End If
        If Initwrite = "Y" Then PrintLine(11, "    Gencalc2.rex")
        ' Same check, on file number 36 with the path held in GENCALC2REX.
        FileOpen(36, GENCALC2REX, OpenMode.Append)
        FileClose(36)
        FileOpen(36, GENCALC2REX, OpenMode.Input)
        If EOF(36) Then
            FileClose(36)
            Kill(GENCALC2REX)
            MenuItem74.Visible = False
        Else
            FileClose(36)
        End If
        If Initwrite = "Y" Then PrintLine(11, "    Overview(Old).out")
        FileOpen(35, "Overview(Old).out", OpenMode.Append)
        FileClose(35)
        FileOpen(35, "Overview(Old).out", OpenMode.Input)
        If EOF(35) Then
            FileClose(35)
            Kill("Overview(Old).out")
            MenuItem75.Visible = False
        Else
            FileClose(35)
        End If
        If Initwrite = "Y" Then PrintLine(11, "    Evaluate(Old).out")
        ' MenuItem75 is also hidden here, so it ends up hidden if either this file or
        ' Overview(Old).out is empty.
        FileOpen(35, "Evaluate(Old).out", OpenMode.Append)
        FileClose(35)
        FileOpen(35, "Evaluate(Old).out", OpenMode.Input)
        If EOF(35) Then
            FileClose(35)
            Kill("Evaluate(Old).out")
            MenuItem75.Visible = False
        Else
            FileClose(35)
        End If

        Setdone = "N"
		Text1.Text = Cultivar
		Text2.Text = UCase(File(1))

        ' The +1 terms make a control value of 0 count as one. For example, 3 × 2 × 1 × (0+1) ×
        ' (1+1) = 12. Option Strict Off lets the numeric product be assigned to Text.
        tbxRuns.Text = Loopnumtotsum * Xfilenum * Econum * (RulerControl + 1) * (RulecControl + 1)

        Label3.Visible = True
        tbxRuns.Visible = True
        Refresh()

        ' The flag is lowered only after all the menu and file updates are done.
        Reinitrun = "N"

        PrintLine(11, "  RE-INITIALIZATION completed.")
        FileClose(11)

	End Sub

    ''' <summary>
    ''' Clicks on Label3 have no effect.
    ''' </summary>
    Private Sub Label3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label3.Click
    End Sub


End Class

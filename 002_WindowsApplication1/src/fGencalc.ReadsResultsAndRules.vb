' Opens one of four text files (Reads.out, or the files at GENCALC2REX, Gcrules or Gcrulesb) in an
' external editor, logging each step to Genlogfile on channel 11. Each handler first opens the
' target in Append mode and closes it, which creates an empty file if none exists, then reopens it
' for Input. An immediate EOF means the file is empty, and it is reported as not present. The two
' rules handlers leave that empty file in place, while the other two delete it.
Option Strict Off
Option Explicit On
Partial Friend Class fGencalc
	Inherits System.Windows.Forms.Form
	
	
	Private Sub MenuItem73_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem73.Click
		FileOpen(11, Genlogfile, OpenMode.Append)
		Try
			PrintLine(11, " ")
			PrintLine(11, "  Loading READS.OUT file into editor.")
			PrintLine(11, "   Opening file 30 Reads.out")
			' Opening for Append and closing at once creates a zero-length Reads.out when it is
			' missing, so the Input open below does not fail on a missing file.
			FileOpen(30, "Reads.out", OpenMode.Append)
			FileClose(30)
			FileOpen(30, "Reads.out", OpenMode.Input)
			' EOF right after opening is True only when the file holds no data, so a present but
			' empty file also goes to the "not present" branch.
			If Not (EOF(30)) Then
				PrintLine(11, "   Closing file 30 Reads.out")
				FileClose(30)
				Edit = Ieditor & "Reads.out"
				' The command is Ieditor with the path appended directly, so Ieditor must already
				' end with any needed separator; Shell returns a process ID without waiting for
				' the editor to exit.
				Response = Shell(Edit, AppWinStyle.NormalFocus)
				PrintLine(11, "  Loading of READS.OUT file completed")
				FileClose(11)
			ElseIf EOF(30) Then 
				PrintLine(11, "    File not present")
				PrintLine(11, "   Closing file 30 Reads.out")
				FileClose(30)
				' Deletes the empty file, which the Append open creates when Reads.out is missing.
				Kill("Reads.out")
				MsgBoxText = "Reads.out file not present"
				MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
				PrintLine(11, "  Attempt to load of READS.OUT file completed.")
				FileClose(11)
			Else
				FileClose(11)
			End If
		Finally
			' Closes channel 11 even when a file call throws.
			FileClose(11)
		End Try
	End Sub
	
	
	Private Sub MenuItem74_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem74.Click
		FileOpen(11, Genlogfile, OpenMode.Append)
		Try
			PrintLine(11, " ")
			PrintLine(11, "  Loading GENCALC2.REX file into editor.")
			PrintLine(11, "   Opening file 30 " & GENCALC2REX)
			FileOpen(30, GENCALC2REX, OpenMode.Append)
			FileClose(30)
			FileOpen(30, GENCALC2REX, OpenMode.Input)
			If Not (EOF(30)) Then
				PrintLine(11, "   Closing file 30 Gencalc2.rex")
				FileClose(30)
				Edit = Ieditor & GENCALC2REX
				Response = Shell(Edit, AppWinStyle.NormalFocus)
				PrintLine(11, "  Loading of GENCALC2.REX file completed")
				FileClose(11)
			ElseIf EOF(30) Then 
				PrintLine(11, "    File not present")
				PrintLine(11, "   Closing file 30 Gencalc2.rex")
				FileClose(30)
				' As with Reads.out, the empty file the Append open creates when the file is
				' missing is removed.
				Kill(GENCALC2REX)
				MsgBoxText = "Gencalc2.rex file not present"
				MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
				PrintLine(11, "  Attempt to load GENCALC2.REX file completed.")
				FileClose(11)
			Else
				FileClose(11)
			End If
		Finally
			FileClose(11)
		End Try
	End Sub
	
	
	Private Sub MenuItem84_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem84.Click
		FileOpen(11, Genlogfile, OpenMode.Append)
		Try
			PrintLine(11, " ")
			PrintLine(11, "  Loading RULES file into editor.")
			PrintLine(11, "   Opening file 30 " & Gcrules)
			FileOpen(30, Gcrules, OpenMode.Append)
			FileClose(30)
			FileOpen(30, Gcrules, OpenMode.Input)
			' No Kill follows here, so an empty rules file created by the Append open stays on
			' disk.
			If EOF(30) Then
				PrintLine(11, "    File not present")
				PrintLine(11, "   Closing file 30 " & Gcrules)
				FileClose(30)
				MsgBoxText = Gcrules & " not present "
				MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
				PrintLine(11, "  Attempt to load RULES file completed.")
				FileClose(11)
			Else
				PrintLine(11, "   Closing file 30 " & Gcrules)
				FileClose(30)
				Edit = Ieditor & Gcrules
				Response = Shell(Edit, AppWinStyle.NormalFocus)
				PrintLine(11, "  Loading of RULES file completed.")
				FileClose(11)
			End If
		Finally
			FileClose(11)
		End Try
	End Sub
	
	
	Private Sub MenuItem85_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem85.Click
		FileOpen(11, Genlogfile, OpenMode.Append)
		Try
			PrintLine(11, " ")
			PrintLine(11, "  Loading RULES (Backup) file into editor.")
			PrintLine(11, "   Opening file 30 " & Gcrulesb)
			' Same Append-then-close step, creating an empty backup file at Gcrulesb if none
			' exists.
			FileOpen(30, Gcrulesb, OpenMode.Append)
			FileClose(30)
			FileOpen(30, Gcrulesb, OpenMode.Input)
			If EOF(30) Then
				PrintLine(11, "   File not present")
				PrintLine(11, "  Closing file 30 " & Gcrulesb)
				FileClose(30)
				PrintLine(11, "  File was: " & Gcrulesb)
				MsgBoxText = Gcrulesb & " not present"
				MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
				PrintLine(11, "  Attempt to load RULES (Backup) file completed.")
				FileClose(11)
			Else
				PrintLine(11, "   Closing file 30 " & Gcrulesb)
				FileClose(30)
				Edit = Ieditor & Gcrulesb
				Response = Shell(Edit, AppWinStyle.NormalFocus)
				PrintLine(11, "  Loading RULES (Backup) file completed.")
				FileClose(11)
			End If
		Finally
			FileClose(11)
		End Try
	End Sub
End Class

' Menu handlers on the form that open the program's results, log and output text files in an
' external editor. Each handler follows the same sequence: it appends progress lines to the log on
' file number 11, opens the target file on number 30 for Append and closes it so the file exists,
' and reopens it for Input. If EOF is already true, the file is reported as not present. Otherwise
' the command line Ieditor plus the file name is started with Shell. File numbers 11 and 30 are
' global VB file handles, so neither may already be open when a handler starts, or FileOpen raises
' an error.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports system
Imports system.globalization
Imports System.IO
Partial Friend Class fGencalc
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Opens the sorted results file named by GENCALC2RSR, logging each step to the log file.
	''' </summary>
	Private Sub MenuItem16_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuItem16.Click
		
		FileOpen(11, Genlogfile, OpenMode.Append)
		Try
			PrintLine(11, " ")
			PrintLine(11, "  " & "Loading SORTED RESULTS file into editor.")
			PrintLine(11, "   " & "Opening file 30 " & GENCALC2RSR)
			' Opening for Append creates the file when it is missing, so the Input open below
			' cannot fail for that reason. A missing file therefore turns into a zero-length file,
			' EOF is true at once, and it is treated exactly like an existing empty file.
			FileOpen(30, GENCALC2RSR, OpenMode.Append)
			FileClose(30)
			FileOpen(30, GENCALC2RSR, OpenMode.Input)
			If EOF(30) Then
				PrintLine(11, "    " & "File not present")
				PrintLine(11, "   " & "Closing file 30 " & "Gencalc2.rsr")
				FileClose(30)
				' Only this handler makes the message box depend on MsgBxControl; with any value
				' other than "Y" the empty case is only logged.
				If MsgBxControl = "Y" Then
					MsgBoxText = "Gencalc2.rsr not present"
					VB.MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
				End If
				PrintLine(11, "  " & "Attempt to load SORTED RESULTS file completed.")
				FileClose(11)
			Else
				PrintLine(11, "   " & "Closing file 30 " & GENCALC2RSR)
				FileClose(30)
				' No separator is added between editor and file name, so Ieditor must already end
				' with one. For example, "editor.exe " and "a.rsr" give "editor.exe a.rsr".
				Edit = Ieditor & GENCALC2RSR
				' Shell returns the started process id into Response and does not wait for the
				' editor to close, so the log lines below are written while the file is still open
				' in the editor.
				Response = Shell(Edit, AppWinStyle.NormalFocus)
				PrintLine(11, "  " & "Loading of SORTED RESULTS file completed.")
				FileClose(11)
			End If
		Finally
			' Also closes the log when a step above throws, for example when file 30 cannot be
			' opened.
			FileClose(11)
		End Try
	End Sub
	
	''' <summary>
	''' Same sequence for the minima results file GENCALC2RMN; here the not-present message is
	''' always shown.
	''' </summary>
	Private Sub MenuItem18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuItem18.Click
		
		FileOpen(11, Genlogfile, OpenMode.Append)
		Try
			PrintLine(11, " ")
			PrintLine(11, "  " & "Loading MINIMA RESULTS file into editor.")
			PrintLine(11, "   " & "Opening file 30 " & GENCALC2RMN)
			FileOpen(30, GENCALC2RMN, OpenMode.Append)
			FileClose(30)
			FileOpen(30, GENCALC2RMN, OpenMode.Input)
			If EOF(30) Then
				PrintLine(11, "    " & "File not present")
				PrintLine(11, "   " & "Closing file 30 " & GENCALC2RMN)
				FileClose(30)
				MsgBoxText = GENCALC2RMN & " not present"
				VB.MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
				PrintLine(11, "  " & "Attempt to load MINIMA RESULTS file completed.")
				FileClose(11)
			Else
				PrintLine(11, "   " & "Closing file 30 " & GENCALC2RMN)
				FileClose(30)
				Edit = Ieditor & GENCALC2RMN
				Response = Shell(Edit, AppWinStyle.NormalFocus)
				PrintLine(11, "  " & "Loading of MINIMA RESULTS file completed")
				FileClose(11)
			End If
		Finally
			FileClose(11)
		End Try
	End Sub
	
	''' <summary>
	''' Opens the log file itself in the editor. It uses On Error instead of Try, with Errorposition
	''' recording the stage that last began so the error message can report it.
	''' </summary>
	Private Sub MenuItem19_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuItem19.Click
		
		On Error GoTo LOGEDITERROR
		Errorposition = "LOGEDIT_1"
		' Each Append open creates the log if it is missing, so the Input open below always finds
		' a file.
		FileOpen(11, Genlogfile, OpenMode.Append)
		FileClose(11)
		FileOpen(11, Genlogfile, OpenMode.Append)
		FileClose(11)
		FileOpen(11, Genlogfile, OpenMode.Input)
		
		Errorposition = "LOGEDIT_2"
		' An empty log is reported as not present, because the Append opens above never leave the
		' file missing.
		If EOF(11) Then
			FileClose(11)
			MsgBoxText = Genlogfile & " not present"
			VB.MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
			FileClose(11)
			Exit Sub
		End If
		
		Errorposition = "LOGEDIT_3"
		Edit = Ieditor & Genlogfile
		' The log is closed before the editor starts, so this program holds no handle on it while
		' the editor has it open.
		FileClose(11)
		
		Response = Shell(Edit, AppWinStyle.NormalFocus)
		
		Errorposition = "LOGEDIT_4"
		' The loop only adds 1,000,000 to Counter, giving a short pause before the log is
		' reopened.
		For L = 1 To 1000000
			Counter = Counter + 1
		Next 
		
		Errorposition = "LOGEDIT_5"
		' The reopened log is closed again at the ok label, so both the normal path and the error
		' path end with file 11 closed.
		FileOpen(11, Genlogfile, OpenMode.Append)
		GoTo ok
' Reached on any runtime error after the On Error line; the message carries the last Errorposition
' and the editor command, then falls through to ok.
LOGEDITERROR: 
		MsgBoxText = "Some error has occurred! Errorposition = " & Errorposition & " Please send the Errorposition and a copy of the log file to the developer.Edit command was: " & Edit
		VB.MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
ok: 
		FileClose(11)
	End Sub
	
	''' <summary>
	''' Same sequence for the ecotype file named by Ecofile.
	''' </summary>
	Private Sub MenuItem20_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuItem20.Click
		
		FileOpen(11, Genlogfile, OpenMode.Append)
		Try
			PrintLine(11, "  ")
			PrintLine(11, "  " & "Loading ECOTYPE file into editor. ")
			PrintLine(11, "   " & "Opening file 30 " & Ecofile)
			FileOpen(30, Ecofile, OpenMode.Append)
			FileClose(30)
			FileOpen(30, Ecofile, OpenMode.Input)
			If EOF(30) Then
				PrintLine(11, "    " & "File not present")
				PrintLine(11, "   " & "Closing file 30 " & Ecofile)
				FileClose(30)
				MsgBoxText = Ecofile & " not present"
				VB.MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
				PrintLine(11, "  " & "Attempt to load ECOTYPE file completed.")
				FileClose(11)
			Else
				' Ecoedit is set to "Y" only on this branch, when the ecotype file has content and
				' is handed to the editor; the empty case leaves it unchanged.
				Ecoedit = "Y"
				PrintLine(11, "   " & "Closing file 30 " & Ecofile)
				FileClose(30)
				Edit = Ieditor & Ecofile
				Response = Shell(Edit, AppWinStyle.NormalFocus)
				PrintLine(11, "  " & "Loading OF ECOTYPE file completed")
				FileClose(11)
			End If
		Finally
			FileClose(11)
		End Try
	End Sub
	
	Private Sub MenuItem35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuItem35.Click
		
	End Sub
	
	''' <summary>
	''' Error.out is a relative name, so it is resolved against the process's current directory, not
	''' a configured path.
	''' </summary>
	Private Sub MenuItem24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuItem24.Click
		
		FileOpen(11, Genlogfile, OpenMode.Append)
		Try
			PrintLine(11, " ")
			PrintLine(11, "  " & "Loading ERROR.OUT file into editor.")
			PrintLine(11, "   " & "Opening file 30 error.out")
			FileOpen(30, "Error.out", OpenMode.Append)
			FileClose(30)
			FileOpen(30, "Error.out", OpenMode.Input)
		
			If EOF(30) Then
				PrintLine(11, "    " & "File not present")
				PrintLine(11, "   " & "Closing file 30 " & "Error.out")
				FileClose(30)
				MsgBoxText = "Error.out not present"
				VB.MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
				PrintLine(11, "  " & "Attempt to load ERROR.OUT file completed")
				FileClose(11)
			Else
				PrintLine(11, "   " & "Closing file 30 " & "Error.out")
				FileClose(30)
				Edit = Ieditor & "Error.out"
				Response = Shell(Edit, AppWinStyle.NormalFocus)
				PrintLine(11, "  " & "Loading of ERROR.OUT file completed")
				FileClose(11)
			End If
		Finally
			FileClose(11)
		End Try
	End Sub
	
	''' <summary>
	''' Opens Overview.out from the current directory.
	''' </summary>
	Private Sub MenuItem22_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuItem22.Click
		
		FileOpen(11, Genlogfile, OpenMode.Append)
		Try
			PrintLine(11, " ")
			PrintLine(11, "  " & "Loading OVERVIEW.OUT file into editor.")
			PrintLine(11, "   " & "Opening file 30 Overview.out")
			FileOpen(30, "Overview.out", OpenMode.Append)
			FileClose(30)
			FileOpen(30, "Overview.out", OpenMode.Input)
			If EOF(30) Then
				PrintLine(11, "    " & "File not present")
				PrintLine(11, "   " & "Closing file 30 " & "Overview.out")
				FileClose(30)
				MsgBoxText = "Overview.out not present"
				VB.MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
				PrintLine(11, "  " & "Attempt to load OVERVIEW.OUT file completed.")
				FileClose(11)
			Else
				PrintLine(11, "   " & "Closing file 30 " & "Overview.out")
				FileClose(30)
				Edit = Ieditor & "Overview.out"
				Response = Shell(Edit, AppWinStyle.NormalFocus)
				PrintLine(11, "  " & "Loading of OVERVIEW.OUT file completed")
				FileClose(11)
			End If
		Finally
			FileClose(11)
		End Try
	End Sub
	
	''' <summary>
	''' Opens the same Overview.out as the handler above; only the log text differs.
	''' </summary>
	Private Sub MenuItem76_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuItem76.Click
		
		FileOpen(11, Genlogfile, OpenMode.Append)
		Try
			PrintLine(11, " ")
			        PrintLine(11, "  " & "Loading OVERVIEW.OUT file from check or final calibration run into editor.")
			PrintLine(11, "   " & "Opening file 30 Overview.out")
			FileOpen(30, "Overview.out", OpenMode.Append)
			FileClose(30)
			FileOpen(30, "Overview.out", OpenMode.Input)
			If EOF(30) Then
				PrintLine(11, "    " & "File not present")
				PrintLine(11, "   " & "Closing file 30 " & "Overview.out")
				FileClose(30)
				MsgBoxText = "Overview.out not present"
				VB.MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
				PrintLine(11, "  " & "Attempt to load OVERVIEW.OUT file from check or final run completed")
				FileClose(11)
			Else
				PrintLine(11, "   " & "Closing file 30 " & "Overview.out")
				FileClose(30)
				Edit = Ieditor & "Overview.out"
				Response = Shell(Edit, AppWinStyle.NormalFocus)
				PrintLine(11, "  " & "Loading of OVERVIEW.OUT file from check or final run completed")
				FileClose(11)
			End If
		Finally
			FileClose(11)
		End Try
	End Sub
	
	''' <summary>
	''' Same sequence for Overview(Old).out in the current directory.
	''' </summary>
	Private Sub MenuItem75_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuItem75.Click
		
		
		FileOpen(11, Genlogfile, OpenMode.Append)
		Try
			PrintLine(11, " ")
			PrintLine(11, "  " & "Loading OVERVIEW.OUT file from runs with original coefficients into editor.")
			PrintLine(11, "   " & "Opening file 30 Overview(Old).out")
			FileOpen(30, "Overview(Old).out", OpenMode.Append)
			FileClose(30)
			FileOpen(30, "Overview(Old).out", OpenMode.Input)
			If EOF(30) Then
				PrintLine(11, "    " & "File not present")
				PrintLine(11, "   " & "Closing file 30 " & "Overview(Old).out")
				FileClose(30)
				MsgBoxText = "Overview(Old).out not present"
				VB.MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
				PrintLine(11, "  " & "Attempt to load OVERVIEW(Old).OUT file completed.")
				FileClose(11)
			Else
				PrintLine(11, "   " & "Closing file 30 " & "Overview(Old).out")
				FileClose(30)
				Edit = Ieditor & "Overview(Old).out"
				Response = Shell(Edit, AppWinStyle.NormalFocus)
				PrintLine(11, "  " & "Loading of OVERVIEW(OLD).OUT file completed.")
				FileClose(11)
			End If
		Finally
			FileClose(11)
		End Try
	End Sub
	
	
End Class

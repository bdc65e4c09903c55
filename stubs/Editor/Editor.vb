' Stand-in for the text editor (Notepad, or the TOE editor named in the configuration file) that
' Gencalc2 runs as  <editor> <file>. It shows no window: it writes the file to the standard output and
' exits at once, so a caller that waits for the editor goes on. A missing file gives a message on the
' error output and exit code 1.
Module Editor

    Sub Main()
        Dim Name As String = Trim(Command())
        If File.Exists(Name) Then
            Console.Write(File.ReadAllText(Name))
        Else
            Console.Error.WriteLine("Editor stand-in: " & Name & " not found")
            Environment.ExitCode = 1
        End If
    End Sub

End Module

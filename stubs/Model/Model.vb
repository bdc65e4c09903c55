' Stand-in for the DSSAT crop model (DSCSM045.EXE with a crop module such as MZCER045), which Gencalc2
' runs in its current folder as:  Model.exe <module> T <batch file> <control file>
' Inputs (plain text; lines starting "!" are comments):
'  - control file: a line " CUL <file>" names the working cultivar file, " ECO <file>" the working
'    ecotype file (read only when it exists).
'  - working cultivar (and ecotype) file: an "@" line of coefficient names, then the coefficient line;
'    each value is the field that ends under the end of its name, after the blanks before the name.
'  - batch file: after its "@" line, each entry holds the experiment details file in columns 1-92 and
'    the treatment number in columns 93-98.
'  - details file: an "@" table, treatment number first, with the planting day in a PDOY column.
'  - data file (the details file name with its last letter replaced by "A"): an "@" table, treatment
'    number first, with the measured ADAT and MDAT.
' Output: Evaluate.out in the current folder, a title with the first experiment code, a blank line, one
' "@" header (run, experiment, TN, RN and CR columns, as EasyGrapher reads them) and one row per batch entry, each
' row starting with a blank: ADAT simulated = PDOY + P1/5, MDAT simulated = ADAT simulated + P5/10,
' measured values from the data file, -99 where missing. On a failure it writes only Error.out, with
' the reason.
Module Model

    Sub Main()
        Dim Args() As String = Environment.GetCommandLineArgs()
        Try
            If Args.Length < 5 Then Throw New Exception("Usage: Model.exe <module> T <batch file> <control file>")
            Dim Coeff As New Dictionary(Of String, Double)
            For Each Ctrline As String In File.ReadAllLines(Args(4))
                Dim Words() As String = Fields(Ctrline)
                If Words.Length > 1 AndAlso Words(0) = "CUL" Then AddCoefficients(Words(1), Coeff)
                If Words.Length > 1 AndAlso Words(0) = "ECO" AndAlso File.Exists(Words(1)) Then AddCoefficients(Words(1), Coeff)
            Next
            If Not Coeff.ContainsKey("P1") Or Not Coeff.ContainsKey("P5") Then Throw New Exception("Coefficients P1 and P5 not found in the working cultivar file")

            Dim Rows As New List(Of String)
            Dim Atfound As Boolean = False
            For Each Entry As String In File.ReadAllLines(Args(3))
                If Left(Entry, 1) = "@" Then Atfound = True : Continue For
                If Not Atfound Or Left(Entry, 1) = "!" Or Len(Trim(Entry)) <= 5 Then Continue For
                Dim Xfile As String = Trim(Left(Entry, 92))
                Dim Trno As String = Trim(Mid(Entry, 93, 6))
                Dim Name As String = Mid(Xfile, Math.Max(InStrRev(Xfile, "\"), InStrRev(Xfile, "/")) + 1)
                Dim Details As Dictionary(Of String, String) = ReadRow(Xfile, Trno)
                Dim Data As Dictionary(Of String, String) = ReadRow(Left(Xfile, Len(Xfile) - 1) & "A", Trno)
                Dim Adats As String = "-99", Mdats As String = "-99"
                If Details.ContainsKey("PDOY") Then
                    Dim Adat As Double = Val(Details("PDOY")) + Coeff("P1") / 5
                    Adats = CStr(Math.Round(Adat))
                    Mdats = CStr(Math.Round(Adat + Coeff("P5") / 10))
                End If
                Rows.Add(RSet(CStr(Rows.Count + 1), 4) & " " & LSet(Left(Name, 8) & Mid(Name, 10, 2), 10) & RSet(Trno, 6) & "  0 " & Mid(Name, 10, 2) &
                         RSet(Adats, 6) & RSet(Measured(Data, "ADAT"), 6) & RSet(Mdats, 6) & RSet(Measured(Data, "MDAT"), 6))
            Next
            If Rows.Count = 0 Then Throw New Exception("No entries in batch file " & Args(3))
            Rows.Insert(0, "*EVALUATION : " & Mid(Rows(0), 6, 10) & " " & Args(3) & " " & Args(1))
            Rows.Insert(1, "")
            Rows.Insert(2, "@RUN EXCODE        TN RN CR ADATS ADATM MDATS MDATM")
            File.WriteAllLines("Evaluate.out", Rows)
        Catch ex As Exception
            File.WriteAllText("Error.out", " Model stand-in failed: " & ex.Message & vbLf)
            Environment.ExitCode = 1
        End Try
    End Sub

    ' Adds the values of the first line after the "@" line of a working cultivar or ecotype file.
    Sub AddCoefficients(ByVal Name As String, ByVal Coeff As Dictionary(Of String, Double))
        Dim Atline As String = ""
        For Each Line As String In File.ReadAllLines(Name)
            If Left(Line, 1) = "@" Then
                Atline = Line & " "
            ElseIf Atline <> "" And Left(Line, 1) <> "!" And Len(Trim(Line)) > 0 Then
                Dim Start As Integer = 1
                For J As Integer = 2 To Len(Atline)
                    ' A name ends where a blank follows a non-blank; its field starts after the
                    ' blank that ends the previous name.
                    If Mid(Atline, J, 1) = " " And Mid(Atline, J - 1, 1) <> " " Then
                        Dim Abv As String = Trim(Replace(Mid(Atline, Start, J - Start), "@", ""))
                        Coeff(UCase(Abv)) = Val(Trim(Mid(Line, Start, J - Start)))
                        Start = J
                    End If
                Next
                Exit For
            End If
        Next
    End Sub

    ' Returns the row of the first "@" table of a file whose first field is the treatment number,
    ' keyed by the column names; empty when the file or the row is missing.
    Function ReadRow(ByVal Name As String, ByVal Trno As String) As Dictionary(Of String, String)
        Dim Row As New Dictionary(Of String, String)
        If Not File.Exists(Name) Then Return Row
        Dim Head() As String = Nothing
        For Each Line As String In File.ReadAllLines(Name)
            Dim Words() As String = Fields(Line)
            If Left(Line, 1) = "@" And Head Is Nothing Then
                Head = Words
            ElseIf Head IsNot Nothing And Left(Line, 1) <> "!" And Left(Line, 1) <> "*" And Words(0) = Trno Then
                For K As Integer = 0 To Math.Min(Head.Length, Words.Length) - 1
                    Row(UCase(Replace(Head(K), "@", ""))) = Words(K)
                Next
                Exit For
            End If
        Next
        Return Row
    End Function

    ' The blank-separated words of a line.
    Function Fields(ByVal Line As String) As String()
        Return Split(Trim(System.Text.RegularExpressions.Regex.Replace(Line, "\s+", " ")))
    End Function

    Function Measured(ByVal Data As Dictionary(Of String, String), ByVal Abv As String) As String
        If Data.ContainsKey(Abv) Then Return Data(Abv)
        Return "-99"
    End Function

End Module

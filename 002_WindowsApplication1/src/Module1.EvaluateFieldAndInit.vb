Partial Module Module1

    Public Sub Datanumstring(ByVal Dataline, ByVal datanum)

        Dim datastart, dataend, spacenum, i

        spacenum = 0
        datastart = Nothing
        For i = 1 To Len(Dataline)
            If Mid(Dataline, i, 1) = " " Then
                If Mid(Dataline, i + 1, 1) <> " " Then
                    spacenum = spacenum + 1
                End If
                If spacenum = datanum Then
                    datastart = i + 1
                    Exit For
                End If
            End If
        Next i

        If datastart = 0 Then
            If i >= Len(Dataline) Then
                PrintLine(11, "  Variable not found in Evaluate.out!")
                PrintLine(11, "  Dataline = " & Dataline)
                PrintLine(11, "  Datanum = " & datanum)
            Else
                PrintLine(11, "  Some error in reading Evaluate.out! Datastart = " & datastart)
                PrintLine(11, "  Dataline = " & Dataline)
                PrintLine(11, "  Datanum = " & datanum)
            End If
            Numstring = "-99"
            Exit Sub
        End If

        'Find the next space after the one just found! With none, the field ends with the line.
        dataend = Len(Dataline) + 1
        For i = datastart To Len(Dataline)
            If Mid(Dataline, i, 1) = " " Then
                dataend = i
                Exit For
            End If
        Next i

        Numstring = "-99"

        'A field that would start past the end of the line (after a trailing blank) is missing
        If datastart > Len(Dataline) Then Exit Sub

        If dataend - datastart <= 0 Then
            PrintLine(11, "  Some error in reading Evaluate.out!")
            PrintLine(11, "  Dataend-datastart = " & dataend - datastart)
            PrintLine(11, "  Datastart = " & datastart)
            PrintLine(11, "  Dataend = " & dataend)
            PrintLine(11, "  Dataline = " & Dataline)
            PrintLine(11, "  Datanum = " & datanum)
        Else
            Numstring = Mid(Dataline, datastart, dataend - datastart)
        End If

    End Sub

    ''' <summary>
    ''' The initialization subroutine: reads the switches at the top of the rules file, the crop and
    ''' cultivar from the first line of the batch file File(1) ("$BATCH(CULTIVAR):", the crop in 2
    ''' characters, the cultivar code in 6, a blank and the name), the model, editor and cultivar
    ''' folder from the configuration file, the experiments (Trnumfind), the rules (Rulenumfind) and
    ''' the cultivar (and ecotype) coefficients, and sets the file names and strings the rest of the
    ''' program reads. Folders in the configuration file count from Configdir. Logs to Genlogfile,
    ''' which must be closed when this is called and is closed again on return.
    ''' </summary>
    Public Sub Geninit()
        Dim Cfgpath As String = "", Exec1 As String = "", Exec2 As String = "", Exec3 As String = "", Exec4 As String = ""
        Dim Gendir As String, Initline As String
        FileOpen(11, Genlogfile, OpenMode.Append)
        PrintLine(11, "   Initialization subroutine started.")

        'Switches, from the lines above the first crop model section of the rules file
        FileOpen(20, Gcrules, OpenMode.Append)
        FileClose(20)
        FileOpen(20, Gcrules, OpenMode.Input)
        Do While Not EOF(20)
            Initline = LineInput(20)
            If Left(Initline, 1) = "*" Then Exit Do
            Select Case Trim(Mid(Initline, 2, 8))
                Case "LOGWRITE" : LogWrite = Trim(Mid(Initline, 11))
                Case "INITWRIT" : Initwrite = Trim(Mid(Initline, 11))
                Case "MSGBXCTL" : MsgBxControl = Trim(Mid(Initline, 11))
                Case "MXMINCTL" : MxminControl = Trim(Mid(Initline, 11))
                Case "RULERCTL" : RulerControls = Trim(Mid(Initline, 11)) : RulerControl = Val(RulerControls)
                Case "RULECCTL" : RulecControls = Trim(Mid(Initline, 11)) : RulecControl = Val(RulecControls)
            End Select
        Loop
        FileClose(20)

        'Configuration file: the editor
        Cfgdirfile = System.IO.Path.Combine(Configdir, "DSSATPRO.V45")
        If Initwrite = "Y" Then PrintLine(11, "    Configuration file " & Cfgdirfile)
        Call GETPATH("TOE", Cfgpath, Exec1, Cfg)
        If Cfgpath <> "NOT FOUND" Then Ieditor = System.IO.Path.Combine(Configdir, Trim(Cfgpath), Exec1) & " "

        'Batch file: crop and cultivar from its first line; an empty file counts as missing
        If Len(Trim(File(1))) = 0 OrElse Not New System.IO.FileInfo(File(1)).Exists OrElse New System.IO.FileInfo(File(1)).Length = 0 Then
            Batchfilemissing = "Y"
            PrintLine(11, "    Batch file " & File(1) & " not found!")
            FileClose(11)
            Exit Sub
        End If
        Batchfilemissing = "N"
        FileOpen(10, File(1), OpenMode.Input)
        Initline = LineInput(10)
        FileClose(10)
        Lenx = InStr(Initline, ":")
        Crop = Mid(Initline, Lenx + 1, 2)
        Culcode = Mid(Initline, Lenx + 3, 6)
        Cultivar = Trim(Mid(Initline, Lenx + 10))
        File1short = File(1)

        'Configuration file: model and module, cultivar folder
        Call GETPATHL("M" & Crop, Cfgpath, Exec1, Exec2, Exec3, Exec4, Cfg)
        Simulator = System.IO.Path.Combine(Configdir, Trim(Cfgpath), Exec1)
        Cmodule = Exec2
        Cfile = Exec2
        Model = Exec2
        Call GETPATH("CRD", Cfgpath, Exec1, Cfg)
        Gendir = System.IO.Path.Combine(Configdir, Trim(Cfgpath))
        Genfile = System.IO.Path.Combine(Gendir, Cfile & ".CUL")
        Ecofile = System.IO.Path.Combine(Gendir, Cfile & ".ECO")
        Spfile = System.IO.Path.Combine(Gendir, Cfile & ".SPE")
        Cdedirfile = System.IO.Path.Combine(Configdir, "Data.CDE")
        'The grapher, started with its root folder (holding Data.CDE), data folder and file to graph
        Call GETPATH("GRA", Cfgpath, Exec1, Cfg)
        If Cfgpath <> "NOT FOUND" Then Graph = System.IO.Path.Combine(Configdir, Trim(Cfgpath), Exec1) & " "
        Graphcfgev = Configdir & "," & CurDir() & ",Evaluate.out"
        Cdedetfile = System.IO.Path.Combine(Configdir, "DETAIL.CDE")
        'Working, backup and option files in the current folder
        Gcddir = ""
        Gcfile = "Gencalc2.cul"
        Genfileb = "Backup.cul"
        Ecfile = "Gencalc2.eco"
        Ecofileb = "Backup.eco"
        Ecofilec = "Options.eco"
        Ctrdirfile = Gcsimctr
        If Initwrite = "Y" Then
            PrintLine(11, "    Crop " & Crop & "  Cultivar " & Culcode & " " & Cultivar)
            PrintLine(11, "    Model  " & Simulator & " " & Cmodule)
            PrintLine(11, "    Editor " & Ieditor)
        End If

        Call Trnumfind()
        Call Rulenumfind()

        'Cultivar coefficients: the line of Culcode and the @ line above it
        Culfilemissing = "N"
        Culfileculmissing = "N"
        Culmissing = "N"
        Gcoeffstr = ""
        Gcmaxstr = ""
        Gcminstr = ""
        Atline = ""
        FileOpen(10, Genfile, OpenMode.Append)
        FileClose(10)
        FileOpen(10, Genfile, OpenMode.Input)
        If EOF(10) Then Culfilemissing = "Y"
        Do While Not EOF(10)
            Cul = LineInput(10)
            If Left(Cul, 1) = "@" Then Atline = Cul
            If Left(Cul, 6) = "999991" Then Gcminstr = Cul
            If Left(Cul, 6) = "999992" Then Gcmaxstr = Cul
            If UCase(Mid(Cul, 1, 6)) = UCase(Culcode) Then
                Gcoeffstr = Cul
                Exit Do
            End If
        Loop
        FileClose(10)
        Gcoeffstrini = Gcoeffstr
        If Len(Gcoeffstr) = 0 Then
            Culfileculmissing = "Y"
            Culmissing = "Y"
            PrintLine(11, "    Cultivar " & Culcode & " not found in " & Genfile)
        End If
        ' The coefficients follow the ecotype code when the @ line has an ECO# column.
        Gcstartadd = 0
        If InStr(Atline, "ECO#") > 0 Then Gcstartadd = 6
        Gcnumstr = Mid(Gcoeffstr, 1, 30 + Gcstartadd)

        'Ecotype coefficients, used when the ecotype file exists and is not empty (the menu
        'probes leave an empty file behind)
        Ecoused = "N"
        Ecomissing = "N"
        Ecotype = ""
        Econame = ""
        Ecostr = ""
        Atlineeco = ""
        Econum = 1
        If Gcstartadd > 0 Then Ecotype = Mid(Gcoeffstr, 31, 6)
        If New System.IO.FileInfo(Ecofile).Exists AndAlso New System.IO.FileInfo(Ecofile).Length > 0 Then
            Ecoused = "Y"
            FileOpen(10, Ecofile, OpenMode.Input)
            Do While Not EOF(10)
                Eco = LineInput(10)
                If Left(Eco, 1) = "@" Then Atlineeco = Eco
                If Len(Ecotype) > 0 And Mid(Eco, 1, 6) = Ecotype Then
                    Ecostr = Eco
                    Econame = Trim(Mid(Eco, 8, 16))
                    Exit Do
                End If
            Loop
            FileClose(10)
            If Len(Ecostr) = 0 Then Ecomissing = "Y"
        End If
        If Initwrite = "Y" Then
            PrintLine(11, "    Coefficients " & Gcoeffstr)
            PrintLine(11, "    Ecotype used " & Ecoused & "  " & Ecotype & " " & Ecostr)
        End If
        PrintLine(11, "   Initialization subroutine completed.")
        FileClose(11)
    End Sub

End Module

''' <summary>
''' The helpers that read the batch, rules, configuration and Evaluate.out files, on small files in
''' an empty working folder.
''' </summary>
Public Class ParsingTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Cleanup()
    End Sub

    <Fact>
    Public Sub TrnumfindCountsPathEntriesAfterTheHeader()
        NewFolder(False)
        LogWrite = "N"
        Module1.File(1) = Path.Combine(Data, "TRNUM.MZB")
        Trnumfind()
        ' Drive, rooted and ./ paths count; the adjacent repeat of an experiment adds none.
        Assert.Equal(4, Xfilenum)
        Assert.Equal(3, Expnum)
        Assert.Equal("./UFGA8201.MZX", Trim(Exp(3)))
        Assert.Equal("UFGA8201MZ     2", Tchoice(2))
        Assert.Equal("UFGA8202MZ     1", Tchoice(3))
    End Sub

    <Fact>
    Public Sub TrnumfindClosesABatchFileWithoutEntries()
        NewFolder(False)
        LogWrite = "N"
        Module1.File(1) = Path.Combine(Data, "NOENTRY.MZB")
        Trnumfind()
        Assert.Equal(0, Xfilenum)
        FileOpen(10, Module1.File(1), OpenMode.Input)
        FileClose(10)
    End Sub

    <Fact>
    Public Sub RulenumfindReadsTheRulesOfTheCropModel()
        Start()
        IO.File.Copy(Path.Combine(Data, "RULES.RUL"), "GENCALC2.RUL", True)
        Geninit()
        ' The commented rule is skipped and the next section ends the rules: 3*2, and 2 ('E') * 2.
        Assert.Equal(2, Rulenuminit)
        Assert.Equal(10, Loopnumtotsum)
        Assert.StartsWith(" 2    MDAT", Rulesarray(2))
    End Sub

    <Fact>
    Public Sub GetpathJoinsDriveAndFolder()
        Dim Folder As String = "", Exec As String = ""
        Cfgdirfile = Path.Combine(Data, "CONFIG.V45")
        GETPATH("MMZ", Folder, Exec, Cfg)
        Assert.Equal("C:\DSSAT45", Folder)
        Assert.Equal("DSCSM045.EXE", Exec)
        GETPATH("CRD", Folder, Exec, Cfg)
        Assert.Equal("C:\DSSAT45\GENOTYPE", Folder)
        GETPATH("TOE", Folder, Exec, Cfg)
        Assert.Equal("NOT FOUND", Folder)
        ' Two blanks before a program name.
        GETPATH("GRA", Folder, Exec, Cfg)
        Assert.Equal("GRAPH.EXE", Exec)
        Dim Exec2 As String = "", Other As String = ""
        GETPATHL("MWH", Folder, Exec, Exec2, Other, Other, Cfg)
        Assert.Equal({"DSCSM045.EXE", "WHCER045"}, {Exec, Exec2})
    End Sub

    <Fact>
    Public Sub ReadevaluateFlagsAFileWithoutHeader()
        NewFolder(False)
        IO.File.WriteAllLines("Evaluate.out", {"*EVALUATION : TEST", "   1 UFGA8201MZ     1   140   150"})
        LogWrite = "N" : Evalerror = "N" : Evalnum = 0
        Readevaluate()
        Assert.Equal("Y", Evalerror)
        Assert.Equal(0, Evalnum)
    End Sub

    ' Evaluate.out of a model run with no rows, ending with a blank and a comment line.
    <Fact>
    Public Sub ReadevaluateStopsAtTrailingBlankAndCommentLines()
        NewFolder(False)
        IO.File.WriteAllLines("Evaluate.out", {"*EVALUATION : TEST", "", "@RUN EXCODE        TN RN CR ADATS ADATM", "", "! end"})
        LogWrite = "N" : Evalerror = "N" : Evalnum = 0 : Targetabv = "ADATS"
        Readevaluate()
        Assert.Equal("N", Evalerror)
        Assert.Equal(0, Evalnum)
    End Sub

    ' A field that ends its line is read whole; a value with an exponent is written out in full.
    <Fact>
    Public Sub EvaluateFieldsAreReadAndWrittenWhole()
        Datanumstring(" 1 UFGA8201MZ", 2)
        Assert.Equal("UFGA8201MZ", Numstring)
        Dim Value As String = "1.5E+02"
        STRING5(Value)
        Assert.Equal("150.0", Value)
    End Sub

End Class

Imports EasyGrapherVS2005

Public Class SummaryTests
    <Fact>
    Public Sub FormatSummaryFile_WritesOneRunWithYearDoyDasDapAndTreatment()
        ' A new folder under a GUID name, so the copied input and the Summary_new.OUT written
        ' beside it clash with no other test or earlier run.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim source As String = Path.Combine(dir, "Summary.OUT")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "Summary.OUT"), source)
        Dim target As String = Path.Combine(dir, "Summary_new.OUT")

        ' Runs on the lasting STA thread, because formatSummaryFile belongs to the splash form's
        ' default instance.
        UiThread.Run(Sub() Global.My.MyProject.Forms.EasyGrapherVS2005_frm5Splash.formatSummaryFile(source, target))

        Dim lines As String() = File.ReadAllLines(target)
        ' Index 2 holds the run header, 4 the experiment, 7 the column header, and 8 and 9 one row
        ' for each of the 2 treatments.
        Assert.Equal("*RUN  1", lines(2))
        Assert.Equal(" EXPERIMENT        : UFGA8201 MZ ", lines(4))
        Assert.Equal("@YEAR DOY  DAS   DAP    TREAT SDAT    PDAT    HDAT    HWAM    CWAM", lines(7).TrimEnd())
        Assert.Equal(" 1982 163  56   57        1   6     057     163    5000   19820", lines(8).TrimEnd())
        Assert.Equal(" 1982 170  56   57        2   6     057     170    7000   12000", lines(9).TrimEnd())
    End Sub
End Class

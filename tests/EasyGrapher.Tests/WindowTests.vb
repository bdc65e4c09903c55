Imports G = EasyGrapherVS2005

''' <summary>
''' The start window's and frm8Select's other jobs: an unsupported file, frm8Select's buttons and
''' messages, About, Exit, and the command line through frm7InputFile.
''' </summary>
Public Class WindowTests
    ''' <summary>
    ''' A picked file of a type the program does not take must not reach frm8Select and must leave
    ''' the start window usable.
    ''' </summary>
    <Fact>
    Public Sub UnsupportedFile_ShowsTheMessageThenTheDialogWhoseCancelReturnsToTheStartWindow()
        Dim file As String = Data("UFGA8201.MZT")
        Dim seen As New List(Of String)
        UiThread.Run(Sub()
                         ' PickFile gets Nothing instead of a frm8Select callback, because this
                         ' pick never shows that form; seen should get the message first and then
                         ' the marker for the file dialog.
                         Answering(seen, Sub() PickFile(file, Nothing))

                         Assert.Equal({"You have selected a file that is not supported. Please select another file.", "(dialog)"}, seen)
                         ' After the dialog is cancelled, the start window is still shown and its
                         ' Next button still enabled.
                         Assert.True(Splash.Visible)
                         Assert.True(Splash.btnNext.Enabled)
                     End Sub)
    End Sub

    ''' <summary>
    ''' Each Graph click here should meet one warning; btnBack is clicked outside Answering, so it
    ''' must raise no message.
    ''' </summary>
    <Fact>
    Public Sub SelectButtons_CheckAndClearTheListsWarnWhenNothingIsCheckedAndBackReturns()
        Dim file As String = Data("PlantGro.OUT")
        Dim seen As New List(Of String)
        UiThread.Run(Sub()
                         ' Set inside the callback and checked after it returns, because the
                         ' counts are read while frm8Select is still up.
                         Dim afterSelectAllRun As Integer() = Nothing, afterSelectAll As Integer() = Nothing
                         PickFile(file, Sub(sel)
                                            Answering(seen, Sub()
                                                                sel.btnReset.PerformClick()
                                                                sel.btnGraph.PerformClick()
                                                                Check(sel.chkVALUEbox, "DAS")
                                                                sel.btnGraph.PerformClick()
                                                                sel.btnReset.PerformClick()
                                                                sel.btnSelectAllRun.PerformClick()
                                                                ' SelectAllRun checks the 2 runs of PlantGro.OUT and
                                                                ' leaves all 6 Y values unchecked.
                                                                afterSelectAllRun = {sel.chkRUNbox.CheckedItems.Count, sel.chkVALUEbox.CheckedItems.Count}
                                                                sel.btnGraph.PerformClick()
                                                                sel.btnReset.PerformClick()
                                                                sel.btnSelectAll.PerformClick()
                                                                ' SelectAll checks the 2 runs and all 6 Y values.
                                                                afterSelectAll = {sel.chkRUNbox.CheckedItems.Count, sel.chkVALUEbox.CheckedItems.Count}
                                                            End Sub)
                                            sel.btnBack.PerformClick()
                                        End Sub)

                         Assert.Equal({"You have not selected any Y or Run Variables", "You have not selected any Run Variables", "You have not selected any Y  Variables"}, seen)
                         Assert.Equal({2, 0}, afterSelectAllRun)
                         Assert.Equal({2, 6}, afterSelectAll)
                         ' Only the data sheets are in the workbook; none of the Graph clicks made
                         ' a chart sheet.
                         Assert.Equal({"Simulated", "CDE"}, SheetNames())
                         Assert.True(Splash.Visible)
                         Assert.True(Splash.btnNext.Enabled)
                         ' Back leaves the global header list empty.
                         Assert.Empty(G.modData.g_headerList)
                     End Sub)
    End Sub

    <Fact>
    Public Sub About_ShowsFrm9AboutAndOkHidesIt()
        UiThread.Run(Sub()
                         ' The default instance is the one btnAbout shows, so its Visible and
                         ' TopMost can be checked after the click.
                         Dim about As G.frm9About = Global.My.MyProject.Forms.frm9About
                         Splash.Show()
                         Splash.btnAbout.PerformClick()
                         Assert.True(about.Visible)
                         Assert.True(about.TopMost)
                         about.btnOK.PerformClick()
                         Assert.False(about.Visible)
                     End Sub)
    End Sub

    ''' <summary>
    ''' Picking Summary.OUT writes Summary_new.OUT beside it; closing the start window must remove
    ''' that file and drop the Excel object.
    ''' </summary>
    <Fact>
    Public Sub Exit_ReleasesExcelAndDeletesTheTemporaryNewOut()
        Dim file As String = Data("Summary.OUT")
        Dim seen As New List(Of String)
        UiThread.Run(Sub()
                         PickFile(file, Sub(sel) sel.btnBack.PerformClick())
                         Assert.True(IO.File.Exists(file.Replace("Summary.OUT", "Summary_new.OUT")))

                         ' Exit's click handler closes the form and then calls End, which would end
                         ' the test host too; the test closes the form as that handler does, so
                         ' FormClosing does the work.
                         Answering(seen, Sub() Splash.Close())

                         ' The close must show no message box.
                         Assert.Empty(seen)
                         Assert.False(IO.File.Exists(file.Replace("Summary.OUT", "Summary_new.OUT")))
                         ' Nothing shows the Excel application reference was let go when the form
                         ' closed.
                         Assert.Null(G.modData.g_objExcel)
                     End Sub)
    End Sub

    ''' <summary>
    ''' The file comes in through frm7InputFile, as it would from a command-line argument, and is
    ''' graphed with the Data.CDE in the root folder.
    ''' </summary>
    <Fact>
    Public Sub CommandLine_Frm7InputFileNextGraphsTheFileWithRootDataCde()
        ' The root is the folder holding Data.CDE, and the data folder is the one holding
        ' PlantGro.OUT.
        Dim root As String = Path.GetDirectoryName(Data("Data.CDE"))
        Dim folder As String = Path.GetDirectoryName(Data("PlantGro.OUT"))
        UiThread.Run(Sub()
                         Dim loc As G.frm6DSSATLoc = Global.My.MyProject.Forms.frm6DSSATLoc
                         Dim input As G.frm7InputFile = Global.My.MyProject.Forms.frm7InputFile
                         Splash.Show()
                         ' What the start window's Load does with the argument
                         ' "root,folder,PlantGro.OUT" (it reads My.Application.CommandLineArgs,
                         ' which a test cannot set).
                         loc.lstCDEchoices.Items.Insert(0, root & "\Data.CDE")
                         ' Selecting index 0 makes the inserted path the chosen CDE file.
                         loc.lstCDEchoices.SelectedIndex = 0
                         input.txtDotOut_FileName.Text = folder & "\PlantGro.OUT"
                         input.lstCropDotOutFiles.Items.Add("PlantGro.OUT")
                         ' Enabled by hand, since no pick in the file list has turned it on.
                         input.btnNext.Enabled = True
                         input.Show()
                         Dim ys As String() = Nothing
                         ' Registered before Next is clicked, because that click is what brings
                         ' frm8Select up.
                         WhenSelectShown(Sub(sel)
                                             ys = sel.chkVALUEbox.Items.Cast(Of Object).Select(Function(o) o.ToString.Trim).ToArray()
                                             Check(sel.chkVALUEbox, "Leaf area (m2/m2)")
                                             sel.btnSelectAllRun.PerformClick()
                                             sel.btnGraph.PerformClick()
                                         End Sub)
                         input.btnNext.PerformClick()
                         ' The result is shown as after a dialog pick, and Back returns to the
                         ' start window as after such a pick.
                         Dim shown As Boolean() = {G.modData.g_objExcel.Visible, Splash.Visible, Splash.btnNext.Enabled, Splash.btnReGraph.Visible}
                         ' Second pass: the callback only presses Back, and the next Next click
                         ' shows frm8Select again.
                         WhenSelectShown(Sub(sel) sel.btnBack.PerformClick())
                         input.btnNext.PerformClick()
                         ' Later tests get fresh forms (Re-Graph runs twice while frm7InputFile
                         ' holds a file name).
                         input.Dispose()
                         ' Disposing both default instances makes later tests get new forms
                         ' instead of these filled-in ones.
                         loc.Dispose()

                         Assert.Equal({"YEAR", "Day of year", "DAS", "DAP", "Leaf area (m2/m2)", "CWAD"}, ys)
                         Assert.Equal("LAI", CStr(Cell("CDE", "B6")).Trim)
                         ' The graph adds the Chart2, Time-Graph and Note sheets around the
                         ' Simulated and CDE data sheets.
                         Assert.Equal({"Chart2", "Time-Graph", "Simulated", "CDE", "Note"}, SheetNames())
                         Assert.Equal({0.6, 2.9, 4.2}, Numbers(G.modData.g_objWorkBook.Sheets("Chart2").SeriesCollection()(2)))
                         ' Captured after the first Next and before Back, while the result is
                         ' still on screen.
                         Assert.Equal({True, True, True, True}, shown)
                         Assert.True(Splash.Visible)
                         Assert.True(Splash.btnNext.Enabled)
                     End Sub)
    End Sub
End Class

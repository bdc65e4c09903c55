Namespace EasyGrapherVS2005
Public Class frm7InputFile
    ''' <summary>
    ''' Graphs the file named in txtDotOut_FileName, with the label file selected in
    ''' frm6DSSATLoc.lstCDEchoices, through the splash screen's Next in its batch mode.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Me.Hide()
        str_CDEDir = frm6DSSATLoc.lstCDEchoices.SelectedItem.ToString
        frm5Splash.ofdDataSelect.FileName = txtDotOut_FileName.Text
        frm5Splash.testPressed = True
        frm5Splash.btnNext.PerformClick()
    End Sub
End Class
End Namespace

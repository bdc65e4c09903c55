' Asks the user to pick exactly one entry from each of two lists, then opens frm5Splash's shared
' file dialog on .OUT files, starting in the folder picked in the second list. A chosen path goes
' to frm7InputFile, which is shown at the position stored in modData; cancelling, or getting an
' empty name, leaves the user on this form. Closing this form, or clicking the first list while it
' is empty, returns to frm5Splash.
Namespace EasyGrapherVS2005
Public Class frm6DSSATLoc
    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click
        ' Or evaluates both counts, so a missing or extra selection in either list stops here.
        If lstCDEchoices.SelectedItems.Count <> 1 Or lstDSSATRootchoices.SelectedItems.Count <> 1 Then
            MsgBox("Please select one item from each list.")
            lstCDEchoices.Focus()
            Me.Show()
            Exit Sub
        End If

        Dim ofdResult As DialogResult
        frm7InputFile.Hide()
        ' Clears the file name left by earlier use of the shared dialog, so that name is not
        ' offered again.
        frm5Splash.ofdDataSelect.FileName = " "
        frm5Splash.ofdDataSelect.Title = "Open File"
        frm5Splash.ofdDataSelect.Filter = "DSSAT|*.OUT"
        frm5Splash.ofdDataSelect.RestoreDirectory = True
        ' The selected item's text becomes the starting folder, so items in this list are expected
        ' to be directory paths.
        frm5Splash.ofdDataSelect.InitialDirectory = lstDSSATRootchoices.SelectedItem.ToString
        ofdResult = frm5Splash.ofdDataSelect.ShowDialog()

        If ofdResult = Windows.Forms.DialogResult.OK Then
            If frm5Splash.ofdDataSelect.FileName = "" Then
                lstCDEchoices.Focus()
                Me.Show()
            Else
                frm7InputFile.txtDotOut_FileName.Text = frm5Splash.ofdDataSelect.FileName
                frm7InputFile.TopMost = True
                frm7InputFile.lstCropDotOutFiles.Items.Clear()
                ' The list is cleared first, so it holds only the short name of the one file just
                ' picked.
                frm7InputFile.lstCropDotOutFiles.Items.Add(modData.ExtractShortNameFrom(frm7InputFile.txtDotOut_FileName.Text))
                frm7InputFile.btnNext.Enabled = True
                ' Places frm7InputFile at the coordinates stored in modData.
                frm7InputFile.Top = modData.g_Top
                frm7InputFile.Left = modData.g_Left
                frm7InputFile.Show()
            End If
        Else
            lstCDEchoices.Focus()
            Me.Show()
        End If
    End Sub

    Private Sub lstCDEchoices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCDEchoices.Click
        ' An empty first list leaves nothing to choose here, so control goes back to the splash
        ' form.
        If lstCDEchoices.Items.Count = 0 Then
            Me.Hide()
            frm5Splash.btnNext.Focus()
            frm5Splash.Show()
        End If
    End Sub

    Private Sub frm6DSSATLoc_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        frm5Splash.Show()
    End Sub

    Private Sub mnuHelpContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpContents.Click
        System.Windows.Forms.Help.ShowHelp(Me, HelpProvider1.HelpNamespace)
    End Sub

    Private Sub mnuHelpIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpIndex.Click
        System.Windows.Forms.Help.ShowHelpIndex(Me, HelpProvider1.HelpNamespace)
    End Sub

    Private Sub mnuHelpTechnicalSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpTechnicalSupport.Click
        ' Technical support and About are opened as keyword-index lookups in the same help file.
        System.Windows.Forms.Help.ShowHelp(Me, HelpProvider1.HelpNamespace, HelpNavigator.KeywordIndex, "Technical support")
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        System.Windows.Forms.Help.ShowHelp(Me, HelpProvider1.HelpNamespace, HelpNavigator.KeywordIndex, "About EasyGrapher")
    End Sub

    Private Sub mnuHelpSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpSearch.Click
        System.Windows.Forms.Help.ShowHelp(Me, HelpProvider1.HelpNamespace, HelpNavigator.Find, "")
    End Sub

    Private Sub frm6DSSATLoc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace

' An about window whose buttons and menu items open a compiled help file, all through the path
' held in HelpProvider1.HelpNamespace, so changing that one property retargets every help action
' here. Closing only hides the form, which keeps the same instance for reuse.
Namespace EasyGrapherVS2005
Public Class frm9About

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Hide rather than Close leaves the form undisposed, so it can be shown again without
        ' being rebuilt.
        Me.Hide()
    End Sub


    Private Sub lnkEmail_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        System.Diagnostics.Process.Start("mailto:support@grapher.example")
        frm5Splash.TopMost = False
        Me.Hide()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' The F1 keystroke goes to the active window, which is this form just after the click, so
        ' its normal F1 help handling runs.
        SendKeys.Send("{F1}")
    End Sub

    Private Sub IndexToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndexToolStripMenuItem.Click
        Help.ShowHelpIndex(Me, Me.HelpProvider1.HelpNamespace)
    End Sub


    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        Help.ShowHelp(Me, Me.HelpProvider1.HelpNamespace)
    End Sub


    Private Sub SearchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchToolStripMenuItem.Click
        ' HelpNavigator.Find with an empty string opens the search page with no preset query.
        Help.ShowHelp(Me, Me.HelpProvider1.HelpNamespace, HelpNavigator.Find, "")
    End Sub


    Private Sub AboutEasyGrapherToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutEasyGrapherToolStripMenuItem.Click
        ' KeywordIndex opens the index at the given keyword, so the string must match an index
        ' entry in the help file.
        Help.ShowHelp(Me, Me.HelpProvider1.HelpNamespace, HelpNavigator.KeywordIndex, "About EasyGrapher")
    End Sub

    Private Sub TechnicalSupportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TechnicalSupportToolStripMenuItem.Click
        Help.ShowHelp(Me, Me.HelpProvider1.HelpNamespace, HelpNavigator.KeywordIndex, "Technical support")
    End Sub

    Private Sub frm9About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.btnOK.Focus()
        ' With HideSelection set, the text box stops highlighting its selection whenever focus is
        ' elsewhere, such as on the OK button.
        Me.txtInfo.HideSelection = True
    End Sub

    Private Sub txtInfo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub lblEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Quicksteps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Quicksteps.Click

        ' Opens the help file's index at the "Interface Design" entry.
        Help.ShowHelp(Me, Me.HelpProvider1.HelpNamespace, HelpNavigator.KeywordIndex, "Interface Design")


    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub

    Private Sub lblGeneralInstructions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGeneralInstructions.Click

    End Sub


End Class
End Namespace

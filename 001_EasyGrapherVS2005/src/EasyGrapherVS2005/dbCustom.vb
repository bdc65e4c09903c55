' Dialog whose OK button closes it with DialogResult.OK for the caller, and whose open-file button
' shows the ofdDATA file dialog.
Namespace EasyGrapherVS2005
Public Class dbCustom

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub dbCustom_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFile.Click

        ofdDATA.ShowDialog()

    End Sub
End Class
End Namespace

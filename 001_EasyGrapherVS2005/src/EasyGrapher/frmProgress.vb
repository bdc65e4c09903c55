' A progress form: its minimize button minimizes frm5Splash and hides frm8Select and itself, and
' loading resets the progress bar to its minimum.
Namespace EasyGrapherVS2005
Public Class frmProgress



    Private Sub btnMinimize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMinimize.Click
        frm5Splash.WindowState = FormWindowState.Minimized
        frm8Select.Hide()
        ' The forms are hidden, not closed, so each keeps its state.
        Me.Hide()

    End Sub

    Private Sub frmProgress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        prgsbrLoad.Value = prgsbrLoad.Minimum


    End Sub
End Class
End Namespace

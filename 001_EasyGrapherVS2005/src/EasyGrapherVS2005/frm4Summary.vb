' Shows a summary of treatment and description lines and lets the user print it, save it as text,
' or leave for the splash form. Printing passes the shared document to the print dialog, and that
' document's PrintPage handler draws the lines. Saving builds its own list with a header naming
' the file name from the input-file form. Both closing paths show the splash form.
Option Explicit On
Option Strict On

Namespace EasyGrapherVS2005
Public Class frm4Summary

    ''' <summary>
    ''' WithEvents binds the PrintPage handler below to this one instance, which is reused for every
    ''' print.
    ''' </summary>
    Dim WithEvents docToPrint As New Printing.PrintDocument


    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        PrintDialog1.AllowSomePages = True
        PrintDialog1.ShowHelp = True

        PrintDialog1.Document = docToPrint
        Dim result As DialogResult = PrintDialog1.ShowDialog
        ' Print raises PrintPage once; the handler never sets HasMorePages, so everything goes on
        ' a single page.
        If result = DialogResult.OK Then docToPrint.Print()

    End Sub

    Private Sub document_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles docToPrint.PrintPage

        Dim codeFont As New System.Drawing.Font("Courier", 8, System.Drawing.FontStyle.Regular)
        Dim codeList As New System.Collections.Generic.List(Of String)()

        For Each item As String In Me.lstTreatments.Items
            codeList.Add(item)
        Next
        codeList.Add(" ")
        ' Needs an item selected in that list, since ToString is called on SelectedItem directly.
        codeList.Add(frm6DSSATLoc.lstCDEchoices.SelectedItem.ToString)
        For Each item As String In Me.lstDescriptions.Items
            codeList.Add(item)
        Next
        For i As Integer = 0 To codeList.Count - 1
            ' Rows step down 15 units from y=15 at a fixed x of 20; for example, index 3 draws at
            ' y=60.
            e.Graphics.DrawString(codeList(i), codeFont, System.Drawing.Brushes.Black, 20.0F, 15 * (i + 1))
        Next i
        codeFont.Dispose()
    End Sub


    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim toSave As New List(Of String)
        ' Unlike the printout, the file gets this header and omits the selected choice from the
        ' other form.
        toSave.Add("EasyGrapher Input File Summary: " & frm7InputFile.txtDotOut_FileName.Text)
        toSave.Add(" ")
        For Each item As String In Me.lstTreatments.Items
            toSave.Add(item)
        Next
        toSave.Add(" ")    'blank line
        For Each item As String In Me.lstDescriptions.Items
            toSave.Add(item)
        Next
        toSave.Add(" ")     'blank line

        Dim oSaveFileDialog As SaveFileDialog
        oSaveFileDialog = New SaveFileDialog

        oSaveFileDialog.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        oSaveFileDialog.FilterIndex = 1
        oSaveFileDialog.RestoreDirectory = True
        oSaveFileDialog.FileName = "EGsummary.txt"

        If oSaveFileDialog.ShowDialog() = DialogResult.OK Then
            Call WriteListToDisk(oSaveFileDialog.FileName, toSave)
        End If
        oSaveFileDialog.Dispose()
    End Sub

    Private Sub frm4Summary_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        frm5Splash.Show()
    End Sub

    ''' <summary>
    ''' Hide does not raise FormClosed, so the splash form is shown here and not a second time.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        frm5Splash.Show()
        Me.Hide()
    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub
End Class
End Namespace

Namespace EasyGrapherVS2005
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm7InputFile
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtDotOut_FileName = New System.Windows.Forms.TextBox
        Me.lstCropDotOutFiles = New System.Windows.Forms.ListBox
        Me.btnNext = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Output file to graph"
        '
        'txtDotOut_FileName
        '
        Me.txtDotOut_FileName.Location = New System.Drawing.Point(15, 25)
        Me.txtDotOut_FileName.Name = "txtDotOut_FileName"
        Me.txtDotOut_FileName.Size = New System.Drawing.Size(404, 20)
        Me.txtDotOut_FileName.TabIndex = 1
        '
        'lstCropDotOutFiles
        '
        Me.lstCropDotOutFiles.FormattingEnabled = True
        Me.lstCropDotOutFiles.Location = New System.Drawing.Point(15, 51)
        Me.lstCropDotOutFiles.Name = "lstCropDotOutFiles"
        Me.lstCropDotOutFiles.Size = New System.Drawing.Size(404, 95)
        Me.lstCropDotOutFiles.TabIndex = 2
        '
        'btnNext
        '
        Me.btnNext.Enabled = False
        Me.btnNext.Location = New System.Drawing.Point(344, 152)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 3
        Me.btnNext.Text = "Next"
        '
        'frm7InputFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(431, 187)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.lstCropDotOutFiles)
        Me.Controls.Add(Me.txtDotOut_FileName)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frm7InputFile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "EasyGrapher - Input File"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDotOut_FileName As System.Windows.Forms.TextBox
    Friend WithEvents lstCropDotOutFiles As System.Windows.Forms.ListBox
    Friend WithEvents btnNext As System.Windows.Forms.Button
End Class
End Namespace

Namespace EasyGrapherVS2005
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProgress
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProgress))
        Me.btnMinimize = New System.Windows.Forms.Button
        Me.lblMessage = New System.Windows.Forms.Label
        Me.Panel = New System.Windows.Forms.Panel
        Me.prgsbrLoad = New System.Windows.Forms.ProgressBar
        Me.lblTfileMissing = New System.Windows.Forms.Label
        Me.lblEasyGrapher = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Panel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnMinimize
        '
        Me.btnMinimize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMinimize.BackColor = System.Drawing.Color.Gainsboro
        Me.btnMinimize.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMinimize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMinimize.Location = New System.Drawing.Point(393, 325)
        Me.btnMinimize.Name = "btnMinimize"
        Me.btnMinimize.Size = New System.Drawing.Size(70, 23)
        Me.btnMinimize.TabIndex = 0
        Me.btnMinimize.Text = "Minimize"
        Me.btnMinimize.UseVisualStyleBackColor = False
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.lblMessage.Font = New System.Drawing.Font("Arial", 18.0!)
        Me.lblMessage.ForeColor = System.Drawing.Color.Black
        Me.lblMessage.Location = New System.Drawing.Point(76, 130)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(350, 27)
        Me.lblMessage.TabIndex = 1
        Me.lblMessage.Text = "Please Wait, Processing Data..."
        '
        'Panel
        '
        Me.Panel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Panel.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.Panel.Controls.Add(Me.prgsbrLoad)
        Me.Panel.Controls.Add(Me.lblMessage)
        Me.Panel.Controls.Add(Me.lblTfileMissing)
        Me.Panel.Controls.Add(Me.lblEasyGrapher)
        Me.Panel.Location = New System.Drawing.Point(-3, 37)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(489, 284)
        Me.Panel.TabIndex = 4
        '
        'prgsbrLoad
        '
        Me.prgsbrLoad.Location = New System.Drawing.Point(109, 160)
        Me.prgsbrLoad.Name = "prgsbrLoad"
        Me.prgsbrLoad.Size = New System.Drawing.Size(266, 23)
        Me.prgsbrLoad.TabIndex = 4
        '
        'lblTfileMissing
        '
        Me.lblTfileMissing.AutoSize = True
        Me.lblTfileMissing.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.lblTfileMissing.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Italic)
        Me.lblTfileMissing.ForeColor = System.Drawing.Color.Black
        Me.lblTfileMissing.Location = New System.Drawing.Point(138, 189)
        Me.lblTfileMissing.Name = "lblTfileMissing"
        Me.lblTfileMissing.Size = New System.Drawing.Size(211, 19)
        Me.lblTfileMissing.TabIndex = 3
        Me.lblTfileMissing.Text = "Note:  No data found in T-file"
        Me.lblTfileMissing.Visible = False
        '
        'lblEasyGrapher
        '
        Me.lblEasyGrapher.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.lblEasyGrapher.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEasyGrapher.Font = New System.Drawing.Font("Arial", 22.0!, System.Drawing.FontStyle.Bold)
        Me.lblEasyGrapher.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblEasyGrapher.Location = New System.Drawing.Point(77, 44)
        Me.lblEasyGrapher.Name = "lblEasyGrapher"
        Me.lblEasyGrapher.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblEasyGrapher.Size = New System.Drawing.Size(322, 42)
        Me.lblEasyGrapher.TabIndex = 2
        Me.lblEasyGrapher.Text = "EasyGrapher v4.7.5"
        Me.lblEasyGrapher.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(-3, -2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(500, 34)
        Me.PictureBox1.TabIndex = 26
        Me.PictureBox1.TabStop = False
        '
        'frmProgress
        '
        Me.AcceptButton = Me.btnMinimize
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(472, 356)
        Me.Controls.Add(Me.btnMinimize)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Panel)
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(488, 395)
        Me.MinimumSize = New System.Drawing.Size(488, 395)
        Me.Name = "frmProgress"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Progress"
        Me.TopMost = True
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnMinimize As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents lblTfileMissing As System.Windows.Forms.Label
    Friend WithEvents lblEasyGrapher As System.Windows.Forms.Label
    Public WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents prgsbrLoad As System.Windows.Forms.ProgressBar
End Class
End Namespace

Namespace EasyGrapherVS2005
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm5Splash
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm5Splash))
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.lblProductName = New System.Windows.Forms.Label
        Me.lblPlatformName = New System.Windows.Forms.Label
        Me.lblCopyright = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Image3 = New System.Windows.Forms.PictureBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnReGraph = New System.Windows.Forms.Button
        Me.btnAbout = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.lblCopyRightDate = New System.Windows.Forms.Label
        Me.btnExit = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblCurrent = New System.Windows.Forms.Label
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.ofdDataSelect = New System.Windows.Forms.OpenFileDialog
        Me.ofdCDESelect = New System.Windows.Forms.OpenFileDialog
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        CType(Me.Image3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "EasyGrapher.chm"
        '
        'lblProductName
        '
        Me.lblProductName.AutoSize = True
        Me.lblProductName.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.lblProductName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProductName.Font = New System.Drawing.Font("Arial", 22.0!, System.Drawing.FontStyle.Bold)
        Me.lblProductName.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblProductName.Location = New System.Drawing.Point(104, 14)
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProductName.Size = New System.Drawing.Size(269, 35)
        Me.lblProductName.TabIndex = 3
        Me.lblProductName.Text = "EasyGrapher v4.5"
        Me.lblProductName.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblPlatformName
        '
        Me.lblPlatformName.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.lblPlatformName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPlatformName.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblPlatformName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPlatformName.Location = New System.Drawing.Point(13, 235)
        Me.lblPlatformName.Name = "lblPlatformName"
        Me.lblPlatformName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPlatformName.Size = New System.Drawing.Size(349, 17)
        Me.lblPlatformName.TabIndex = 6
        Me.lblPlatformName.Text = " Platform: Windows XP/Vista/7, Excel 2002/2007/2010"
        '
        'lblCopyright
        '
        Me.lblCopyright.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.lblCopyright.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCopyright.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblCopyright.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCopyright.Location = New System.Drawing.Point(13, 251)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCopyright.Size = New System.Drawing.Size(185, 17)
        Me.lblCopyright.TabIndex = 7
        Me.lblCopyright.Text = " Copyright: FENBELOR Canada"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(13, 211)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(217, 17)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = " Program designer: Dr Lorberix Brarano."
        '
        'Image3
        '
        Me.Image3.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.Image3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image3.Image = CType(resources.GetObject("Image3.Image"), System.Drawing.Image)
        Me.Image3.Location = New System.Drawing.Point(192, 206)
        Me.Image3.Name = "Image3"
        Me.Image3.Size = New System.Drawing.Size(102, 22)
        Me.Image3.TabIndex = 19
        Me.Image3.TabStop = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 14.25!)
        Me.Label4.ForeColor = System.Drawing.Color.MediumBlue
        Me.Label4.Location = New System.Drawing.Point(165, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(154, 25)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "for DSSAT v4.5"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnReGraph
        '
        Me.btnReGraph.BackColor = System.Drawing.Color.Gainsboro
        Me.btnReGraph.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnReGraph.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnReGraph.FlatAppearance.BorderSize = 6
        Me.btnReGraph.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnReGraph.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnReGraph.Location = New System.Drawing.Point(313, 334)
        Me.btnReGraph.Name = "btnReGraph"
        Me.btnReGraph.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnReGraph.Size = New System.Drawing.Size(75, 23)
        Me.btnReGraph.TabIndex = 4
        Me.btnReGraph.Text = "Re-Graph"
        Me.btnReGraph.UseVisualStyleBackColor = False
        '
        'btnAbout
        '
        Me.btnAbout.BackColor = System.Drawing.Color.Gainsboro
        Me.btnAbout.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnAbout.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnAbout.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAbout.Location = New System.Drawing.Point(95, 335)
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnAbout.Size = New System.Drawing.Size(75, 23)
        Me.btnAbout.TabIndex = 2
        Me.btnAbout.Text = "About"
        Me.btnAbout.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.Color.Gainsboro
        Me.btnNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnNext.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnNext.Location = New System.Drawing.Point(399, 334)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 0
        Me.btnNext.Text = "Next"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'lblCopyRightDate
        '
        Me.lblCopyRightDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.lblCopyRightDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCopyRightDate.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblCopyRightDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCopyRightDate.Location = New System.Drawing.Point(16, 268)
        Me.lblCopyRightDate.Name = "lblCopyRightDate"
        Me.lblCopyRightDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCopyRightDate.Size = New System.Drawing.Size(112, 17)
        Me.lblCopyRightDate.TabIndex = 8
        Me.lblCopyRightDate.Text = "August 26, 2011"
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.Color.Gainsboro
        Me.btnExit.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btnExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnExit.Location = New System.Drawing.Point(9, 335)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 23)
        Me.btnExit.TabIndex = 1
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.Panel1.Controls.Add(Me.lblCurrent)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.lblProductName)
        Me.Panel1.Controls.Add(Me.PictureBox4)
        Me.Panel1.Controls.Add(Me.Image3)
        Me.Panel1.Controls.Add(Me.PictureBox3)
        Me.Panel1.Controls.Add(Me.lblCopyRightDate)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.lblPlatformName)
        Me.Panel1.Controls.Add(Me.lblCopyright)
        Me.Panel1.Controls.Add(Me.PictureBox2)
        Me.Panel1.ForeColor = System.Drawing.Color.PowderBlue
        Me.Panel1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Panel1.Location = New System.Drawing.Point(-2, 38)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(487, 288)
        Me.Panel1.TabIndex = 20
        '
        'lblCurrent
        '
        Me.lblCurrent.AutoSize = True
        Me.lblCurrent.ForeColor = System.Drawing.Color.Black
        Me.lblCurrent.Location = New System.Drawing.Point(13, 381)
        Me.lblCurrent.Name = "lblCurrent"
        Me.lblCurrent.Size = New System.Drawing.Size(0, 14)
        Me.lblCurrent.TabIndex = 21
        '
        'PictureBox4
        '
        Me.PictureBox4.BackColor = System.Drawing.SystemColors.Control
        Me.PictureBox4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox4.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureBox4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PictureBox4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(192, 90)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PictureBox4.Size = New System.Drawing.Size(102, 95)
        Me.PictureBox4.TabIndex = 7
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox3.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(53, 90)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(100, 95)
        Me.PictureBox3.TabIndex = 18
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(336, 90)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(103, 95)
        Me.PictureBox2.TabIndex = 17
        Me.PictureBox2.TabStop = False
        '
        'ofdDataSelect
        '
        Me.ofdDataSelect.FileName = "OpenFileDialog1"
        '
        'ofdCDESelect
        '
        Me.ofdCDESelect.FileName = "DATA.CDE"
        Me.ofdCDESelect.Filter = "CDE files | *.CDE"
        Me.ofdCDESelect.Title = "Find DATA.CDE"
        '
        'BackgroundWorker1
        '
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(-2, 2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(487, 34)
        Me.PictureBox1.TabIndex = 25
        Me.PictureBox1.TabStop = False
        '
        'frm5Splash
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(482, 373)
        Me.ControlBox = False
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnReGraph)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnAbout)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(17, 94)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(490, 400)
        Me.MinimumSize = New System.Drawing.Size(490, 400)
        Me.Name = "frm5Splash"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EasyGrapher V4.5"
        CType(Me.Image3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Public WithEvents lblProductName As System.Windows.Forms.Label
    Public WithEvents lblPlatformName As System.Windows.Forms.Label
    Public WithEvents lblCopyright As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Image3 As System.Windows.Forms.PictureBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents btnReGraph As System.Windows.Forms.Button
    Public WithEvents btnAbout As System.Windows.Forms.Button
    Public WithEvents btnNext As System.Windows.Forms.Button
    Public WithEvents lblCopyRightDate As System.Windows.Forms.Label
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ofdDataSelect As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblCurrent As System.Windows.Forms.Label
    Friend WithEvents ofdCDESelect As System.Windows.Forms.OpenFileDialog
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Public WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Public WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Public WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Public WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
End Namespace

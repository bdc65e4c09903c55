Namespace EasyGrapher
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm8Select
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm8Select))
        Me.cboXbox1 = New System.Windows.Forms.ComboBox()
        Me.lblXaxis = New System.Windows.Forms.Label()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.chkVALUEbox = New System.Windows.Forms.CheckedListBox()
        Me.chkRUNbox = New System.Windows.Forms.CheckedListBox()
        Me.btnGraph = New System.Windows.Forms.Button()
        Me.mnuHelp = New System.Windows.Forms.MenuStrip()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpContents = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpIndex = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpTechnicalSupport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.lblYaxis = New System.Windows.Forms.Label()
        Me.lblTreatment = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblEvaluate = New System.Windows.Forms.Label()
        Me.chkVALUEbox2 = New System.Windows.Forms.CheckedListBox()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.btnSelectAllRun = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblFrm8Title = New System.Windows.Forms.Label()
        Me.mnuHelp.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboXbox1
        '
        Me.cboXbox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboXbox1.FormattingEnabled = True
        Me.cboXbox1.Location = New System.Drawing.Point(21, 286)
        Me.cboXbox1.Name = "cboXbox1"
        Me.cboXbox1.Size = New System.Drawing.Size(238, 21)
        Me.cboXbox1.TabIndex = 22
        '
        'lblXaxis
        '
        Me.lblXaxis.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblXaxis.AutoSize = True
        Me.lblXaxis.Location = New System.Drawing.Point(18, 270)
        Me.lblXaxis.Name = "lblXaxis"
        Me.lblXaxis.Size = New System.Drawing.Size(75, 13)
        Me.lblXaxis.TabIndex = 21
        Me.lblXaxis.Text = "X-axis variable"
        '
        'btnReset
        '
        Me.btnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnReset.BackColor = System.Drawing.Color.Gainsboro
        Me.btnReset.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReset.Location = New System.Drawing.Point(355, 417)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(101, 27)
        Me.btnReset.TabIndex = 19
        Me.btnReset.Text = "Clear Selected"
        Me.btnReset.UseVisualStyleBackColor = False
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSelectAll.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectAll.Location = New System.Drawing.Point(123, 417)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(101, 27)
        Me.btnSelectAll.TabIndex = 18
        Me.btnSelectAll.Text = "Select All"
        Me.btnSelectAll.UseVisualStyleBackColor = False
        '
        'chkVALUEbox
        '
        Me.chkVALUEbox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkVALUEbox.CheckOnClick = True
        Me.chkVALUEbox.FormattingEnabled = True
        Me.chkVALUEbox.HorizontalScrollbar = True
        Me.chkVALUEbox.Location = New System.Drawing.Point(21, 35)
        Me.chkVALUEbox.Name = "chkVALUEbox"
        Me.chkVALUEbox.Size = New System.Drawing.Size(238, 184)
        Me.chkVALUEbox.TabIndex = 15
        '
        'chkRUNbox
        '
        Me.chkRUNbox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkRUNbox.CheckOnClick = True
        Me.chkRUNbox.FormattingEnabled = True
        Me.chkRUNbox.HorizontalScrollbar = True
        Me.chkRUNbox.Location = New System.Drawing.Point(307, 35)
        Me.chkRUNbox.Name = "chkRUNbox"
        Me.chkRUNbox.Size = New System.Drawing.Size(250, 184)
        Me.chkRUNbox.TabIndex = 14
        Me.chkRUNbox.ThreeDCheckBoxes = True
        '
        'btnGraph
        '
        Me.btnGraph.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGraph.BackColor = System.Drawing.Color.Gainsboro
        Me.btnGraph.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGraph.Location = New System.Drawing.Point(471, 417)
        Me.btnGraph.Name = "btnGraph"
        Me.btnGraph.Size = New System.Drawing.Size(101, 27)
        Me.btnGraph.TabIndex = 13
        Me.btnGraph.Text = "Graph"
        Me.btnGraph.UseVisualStyleBackColor = False
        '
        'mnuHelp
        '
        Me.mnuHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.mnuHelp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem})
        Me.mnuHelp.Location = New System.Drawing.Point(0, 0)
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(578, 24)
        Me.mnuHelp.TabIndex = 23
        Me.mnuHelp.Text = "MenuStrip1"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpContents, Me.mnuHelpIndex, Me.mnuHelpTechnicalSupport, Me.mnuHelpAbout, Me.mnuHelpSearch})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'mnuHelpContents
        '
        Me.mnuHelpContents.Name = "mnuHelpContents"
        Me.mnuHelpContents.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuHelpContents.Size = New System.Drawing.Size(170, 22)
        Me.mnuHelpContents.Text = "&Contents..."
        '
        'mnuHelpIndex
        '
        Me.mnuHelpIndex.Name = "mnuHelpIndex"
        Me.mnuHelpIndex.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.mnuHelpIndex.Size = New System.Drawing.Size(170, 22)
        Me.mnuHelpIndex.Text = "&Index"
        '
        'mnuHelpTechnicalSupport
        '
        Me.mnuHelpTechnicalSupport.Name = "mnuHelpTechnicalSupport"
        Me.mnuHelpTechnicalSupport.Size = New System.Drawing.Size(170, 22)
        Me.mnuHelpTechnicalSupport.Text = "&Technical Support"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(170, 22)
        Me.mnuHelpAbout.Text = "&About"
        '
        'mnuHelpSearch
        '
        Me.mnuHelpSearch.Name = "mnuHelpSearch"
        Me.mnuHelpSearch.Size = New System.Drawing.Size(170, 22)
        Me.mnuHelpSearch.Text = "&Search"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "C:\EasyGrapher\EasyGrapher DSSAT\EG4.7 22DEC2017\EGVS2013\EasyGrapher.chm"
        '
        'lblYaxis
        '
        Me.lblYaxis.AutoSize = True
        Me.lblYaxis.Location = New System.Drawing.Point(18, 19)
        Me.lblYaxis.Name = "lblYaxis"
        Me.lblYaxis.Size = New System.Drawing.Size(86, 13)
        Me.lblYaxis.TabIndex = 17
        Me.lblYaxis.Text = "Y-axis variable(s)"
        '
        'lblTreatment
        '
        Me.lblTreatment.AutoSize = True
        Me.lblTreatment.Location = New System.Drawing.Point(304, 19)
        Me.lblTreatment.Name = "lblTreatment"
        Me.lblTreatment.Size = New System.Drawing.Size(106, 13)
        Me.lblTreatment.TabIndex = 24
        Me.lblTreatment.Text = "Treatment Number(s)"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.Panel1.Controls.Add(Me.chkRUNbox)
        Me.Panel1.Controls.Add(Me.lblEvaluate)
        Me.Panel1.Controls.Add(Me.cboXbox1)
        Me.Panel1.Controls.Add(Me.lblTreatment)
        Me.Panel1.Controls.Add(Me.lblXaxis)
        Me.Panel1.Controls.Add(Me.lblYaxis)
        Me.Panel1.Controls.Add(Me.chkVALUEbox)
        Me.Panel1.Controls.Add(Me.chkVALUEbox2)
        Me.Panel1.Location = New System.Drawing.Point(0, 72)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(587, 339)
        Me.Panel1.TabIndex = 25
        '
        'lblEvaluate
        '
        Me.lblEvaluate.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEvaluate.Location = New System.Drawing.Point(19, 285)
        Me.lblEvaluate.Name = "lblEvaluate"
        Me.lblEvaluate.Size = New System.Drawing.Size(517, 40)
        Me.lblEvaluate.TabIndex = 28
        Me.lblEvaluate.Text = "Evaluation file has been selected:  Only XY-Graphs will be plotted with correspon" & _
            "ding simulated and measured data"
        Me.lblEvaluate.Visible = False
        '
        'chkVALUEbox2
        '
        Me.chkVALUEbox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkVALUEbox2.CheckOnClick = True
        Me.chkVALUEbox2.FormattingEnabled = True
        Me.chkVALUEbox2.Location = New System.Drawing.Point(307, 35)
        Me.chkVALUEbox2.Name = "chkVALUEbox2"
        Me.chkVALUEbox2.Size = New System.Drawing.Size(250, 184)
        Me.chkVALUEbox2.TabIndex = 27
        Me.chkVALUEbox2.Visible = False
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBack.BackColor = System.Drawing.Color.Gainsboro
        Me.btnBack.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnBack.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBack.Location = New System.Drawing.Point(7, 417)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(101, 27)
        Me.btnBack.TabIndex = 26
        Me.btnBack.Text = "Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'btnSelectAllRun
        '
        Me.btnSelectAllRun.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAllRun.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSelectAllRun.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectAllRun.Location = New System.Drawing.Point(239, 417)
        Me.btnSelectAllRun.Name = "btnSelectAllRun"
        Me.btnSelectAllRun.Size = New System.Drawing.Size(101, 27)
        Me.btnSelectAllRun.TabIndex = 25
        Me.btnSelectAllRun.Text = "Select All Run"
        Me.btnSelectAllRun.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1
        '
        'lblFrm8Title
        '
        Me.lblFrm8Title.AutoSize = True
        Me.lblFrm8Title.Font = New System.Drawing.Font("Arial", 16.0!)
        Me.lblFrm8Title.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblFrm8Title.Location = New System.Drawing.Point(176, 37)
        Me.lblFrm8Title.Name = "lblFrm8Title"
        Me.lblFrm8Title.Size = New System.Drawing.Size(226, 25)
        Me.lblFrm8Title.TabIndex = 29
        Me.lblFrm8Title.Text = "Select Data to Display"
        '
        'frm8Select
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(578, 455)
        Me.Controls.Add(Me.lblFrm8Title)
        Me.Controls.Add(Me.mnuHelp)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnSelectAllRun)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.btnGraph)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(600, 510)
        Me.MinimumSize = New System.Drawing.Size(490, 400)
        Me.Name = "frm8Select"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Data to Display"
        Me.TopMost = True
        Me.mnuHelp.ResumeLayout(False)
        Me.mnuHelp.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboXbox1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblXaxis As System.Windows.Forms.Label
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents chkVALUEbox As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkRUNbox As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnGraph As System.Windows.Forms.Button
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuStrip
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpContents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpIndex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpTechnicalSupport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents lblYaxis As System.Windows.Forms.Label
    Friend WithEvents lblTreatment As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnSelectAllRun As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents chkVALUEbox2 As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblFrm8Title As System.Windows.Forms.Label
    Friend WithEvents lblEvaluate As System.Windows.Forms.Label
End Class
End Namespace

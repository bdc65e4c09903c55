Namespace EasyGrapherVS2005
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm9About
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm9About))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.IndexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TechnicalSupportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutEasyGrapherToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Quicksteps = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtInfo = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblGeneralInstructions = New System.Windows.Forms.Label
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(482, 24)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.IndexToolStripMenuItem, Me.TechnicalSupportToolStripMenuItem, Me.AboutEasyGrapherToolStripMenuItem, Me.SearchToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.ShortcutKeyDisplayString = "F1"
        Me.ContentsToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.ContentsToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.ContentsToolStripMenuItem.Text = "&Contents..."
        '
        'IndexToolStripMenuItem
        '
        Me.IndexToolStripMenuItem.Name = "IndexToolStripMenuItem"
        Me.IndexToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+Z"
        Me.IndexToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.IndexToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.IndexToolStripMenuItem.Text = "&Index"
        '
        'TechnicalSupportToolStripMenuItem
        '
        Me.TechnicalSupportToolStripMenuItem.Name = "TechnicalSupportToolStripMenuItem"
        Me.TechnicalSupportToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.TechnicalSupportToolStripMenuItem.Text = "&Technical Support"
        '
        'AboutEasyGrapherToolStripMenuItem
        '
        Me.AboutEasyGrapherToolStripMenuItem.Name = "AboutEasyGrapherToolStripMenuItem"
        Me.AboutEasyGrapherToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.AboutEasyGrapherToolStripMenuItem.Text = "&About EasyGrapher"
        '
        'SearchToolStripMenuItem
        '
        Me.SearchToolStripMenuItem.Name = "SearchToolStripMenuItem"
        Me.SearchToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.SearchToolStripMenuItem.Text = "&Search"
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.Color.Gainsboro
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(395, 337)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHelp.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHelp.Location = New System.Drawing.Point(12, 337)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnHelp.TabIndex = 9
        Me.btnHelp.Text = "&Help"
        Me.btnHelp.UseVisualStyleBackColor = False
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "EasyGrapher.chm"
        '
        'Quicksteps
        '
        Me.Quicksteps.BackColor = System.Drawing.Color.Gainsboro
        Me.Quicksteps.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Quicksteps.Location = New System.Drawing.Point(93, 337)
        Me.Quicksteps.Name = "Quicksteps"
        Me.Quicksteps.Size = New System.Drawing.Size(75, 23)
        Me.Quicksteps.TabIndex = 10
        Me.Quicksteps.Text = "Quick Steps"
        Me.Quicksteps.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(0, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(482, 274)
        Me.Label2.TabIndex = 13
        '
        'txtInfo
        '
        Me.txtInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.txtInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtInfo.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtInfo.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.txtInfo.ForeColor = System.Drawing.Color.Black
        Me.txtInfo.HideSelection = False
        Me.txtInfo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.txtInfo.Location = New System.Drawing.Point(50, 75)
        Me.txtInfo.Multiline = True
        Me.txtInfo.Name = "txtInfo"
        Me.txtInfo.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtInfo.ReadOnly = True
        Me.txtInfo.Size = New System.Drawing.Size(374, 138)
        Me.txtInfo.TabIndex = 14
        Me.txtInfo.TabStop = False
        Me.txtInfo.Text = resources.GetString("txtInfo.Text")
        Me.txtInfo.UseSystemPasswordChar = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(90, 208)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(300, 105)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'lblGeneralInstructions
        '
        Me.lblGeneralInstructions.AutoSize = True
        Me.lblGeneralInstructions.BackColor = System.Drawing.Color.White
        Me.lblGeneralInstructions.Font = New System.Drawing.Font("Arial", 16.0!)
        Me.lblGeneralInstructions.ForeColor = System.Drawing.Color.MediumBlue
        Me.lblGeneralInstructions.Location = New System.Drawing.Point(101, 26)
        Me.lblGeneralInstructions.Name = "lblGeneralInstructions"
        Me.lblGeneralInstructions.Size = New System.Drawing.Size(249, 25)
        Me.lblGeneralInstructions.TabIndex = 16
        Me.lblGeneralInstructions.Text = "About EasyGrapher v4.5"
        Me.lblGeneralInstructions.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frm9About
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(482, 366)
        Me.Controls.Add(Me.lblGeneralInstructions)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtInfo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Quicksteps)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.MenuStrip1)
        Me.HelpButton = True
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frm9About"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Text = "About EasyGrapher v4.5"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IndexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TechnicalSupportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutEasyGrapherToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SearchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Quicksteps As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents txtInfo As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblGeneralInstructions As System.Windows.Forms.Label
End Class
End Namespace

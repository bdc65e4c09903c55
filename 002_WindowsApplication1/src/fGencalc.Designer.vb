Partial Class fGencalc
    Inherits System.Windows.Forms.Form


    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbxRuns As System.Windows.Forms.TextBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox

    'Required by the Windows Form Designer: creates the menus and controls declared in fGencalc.vb and here.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem19 = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MenuItem12 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem27 = New System.Windows.Forms.MenuItem()
        Me.MenuItem28 = New System.Windows.Forms.MenuItem()
        Me.MenuItem67 = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.MenuItem86 = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.MenuItem36 = New System.Windows.Forms.MenuItem()
        Me.MenuItem37 = New System.Windows.Forms.MenuItem()
        Me.MenuItem40 = New System.Windows.Forms.MenuItem()
        Me.MenuItem41 = New System.Windows.Forms.MenuItem()
        Me.MenuItem38 = New System.Windows.Forms.MenuItem()
        Me.MenuItem39 = New System.Windows.Forms.MenuItem()
        Me.MenuItem42 = New System.Windows.Forms.MenuItem()
        Me.MenuItem43 = New System.Windows.Forms.MenuItem()
        Me.MenuItem44 = New System.Windows.Forms.MenuItem()
        Me.MenuItem45 = New System.Windows.Forms.MenuItem()
        Me.MenuItem46 = New System.Windows.Forms.MenuItem()
        Me.MenuItem47 = New System.Windows.Forms.MenuItem()
        Me.MenuItem48 = New System.Windows.Forms.MenuItem()
        Me.MenuItem49 = New System.Windows.Forms.MenuItem()
        Me.MenuItem50 = New System.Windows.Forms.MenuItem()
        Me.MenuItem51 = New System.Windows.Forms.MenuItem()
        Me.MenuItem52 = New System.Windows.Forms.MenuItem()
        Me.MenuItem53 = New System.Windows.Forms.MenuItem()
        Me.MenuItem54 = New System.Windows.Forms.MenuItem()
        Me.MenuItem55 = New System.Windows.Forms.MenuItem()
        Me.MenuItem56 = New System.Windows.Forms.MenuItem()
        Me.MenuItem57 = New System.Windows.Forms.MenuItem()
        Me.MenuItem58 = New System.Windows.Forms.MenuItem()
        Me.MenuItem59 = New System.Windows.Forms.MenuItem()
        Me.MenuItem60 = New System.Windows.Forms.MenuItem()
        Me.MenuItem61 = New System.Windows.Forms.MenuItem()
        Me.MenuItem62 = New System.Windows.Forms.MenuItem()
        Me.MenuItem63 = New System.Windows.Forms.MenuItem()
        Me.MenuItem64 = New System.Windows.Forms.MenuItem()
        Me.MenuItem65 = New System.Windows.Forms.MenuItem()
        Me.MenuItem66 = New System.Windows.Forms.MenuItem()
        Me.MenuItem68 = New System.Windows.Forms.MenuItem()
        Me.MenuItem21 = New System.Windows.Forms.MenuItem()
        Me.MenuItem14 = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.MenuItem35 = New System.Windows.Forms.MenuItem()
        Me.MenuItem20 = New System.Windows.Forms.MenuItem()
        Me.MenuItem30 = New System.Windows.Forms.MenuItem()
        Me.MenuItem29 = New System.Windows.Forms.MenuItem()
        Me.MenuItem31 = New System.Windows.Forms.MenuItem()
        Me.MenuItem33 = New System.Windows.Forms.MenuItem()
        Me.MenuItem34 = New System.Windows.Forms.MenuItem()
        Me.MenuItem84 = New System.Windows.Forms.MenuItem()
        Me.MenuItem85 = New System.Windows.Forms.MenuItem()
        Me.MenuItem71 = New System.Windows.Forms.MenuItem()
        Me.MenuItem72 = New System.Windows.Forms.MenuItem()
        Me.MenuItem23 = New System.Windows.Forms.MenuItem()
        Me.MenuItem74 = New System.Windows.Forms.MenuItem()
        Me.MenuItem16 = New System.Windows.Forms.MenuItem()
        Me.MenuItem18 = New System.Windows.Forms.MenuItem()
        Me.MenuItem17 = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuItem79 = New System.Windows.Forms.MenuItem()
        Me.MenuItem82 = New System.Windows.Forms.MenuItem()
        Me.MenuItem83 = New System.Windows.Forms.MenuItem()
        Me.MenuItem78 = New System.Windows.Forms.MenuItem()
        Me.MenuItem80 = New System.Windows.Forms.MenuItem()
        Me.MenuItem81 = New System.Windows.Forms.MenuItem()
        Me.MenuItem77 = New System.Windows.Forms.MenuItem()
        Me.MenuItem22 = New System.Windows.Forms.MenuItem()
        Me.MenuItem76 = New System.Windows.Forms.MenuItem()
        Me.MenuItem75 = New System.Windows.Forms.MenuItem()
        Me.MenuItem73 = New System.Windows.Forms.MenuItem()
        Me.MenuItem70 = New System.Windows.Forms.MenuItem()
        Me.MenuItem69 = New System.Windows.Forms.MenuItem()
        Me.MenuItem32 = New System.Windows.Forms.MenuItem()
        Me.MenuItem24 = New System.Windows.Forms.MenuItem()
        Me.mMenu = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Text2 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbxRuns = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.TbxWorking = New System.Windows.Forms.TextBox()
        Me.cbCancel = New System.Windows.Forms.Button()
        Me.pnlProgress = New System.Windows.Forms.Panel()
        Me.lblCompleted = New System.Windows.Forms.Label()
        Me.lblAt = New System.Windows.Forms.Label()
        Me.lblOf = New System.Windows.Forms.Label()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlProgress.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItem10, Me.MenuItem23, Me.mMenu})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem19, Me.MenuItem5, Me.MenuItem12, Me.MenuItem4})
        Me.MenuItem1.Text = "&File"
        '
        'MenuItem19
        '
        Me.MenuItem19.Index = 0
        Me.MenuItem19.Text = "View &log"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 1
        Me.MenuItem5.Text = "&Configuration file"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 2
        Me.MenuItem12.Text = "&Simulation control file"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 3
        Me.MenuItem4.Text = "E&xit"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem27, Me.MenuItem28, Me.MenuItem67, Me.MenuItem15, Me.MenuItem86})
        Me.MenuItem2.Text = "&Action"
        '
        'MenuItem27
        '
        Me.MenuItem27.Index = 0
        Me.MenuItem27.Text = "&Check"
        '
        'MenuItem28
        '
        Me.MenuItem28.Index = 1
        Me.MenuItem28.Text = "&Run (calibrate)"
        '
        'MenuItem67
        '
        Me.MenuItem67.Index = 2
        Me.MenuItem67.Text = "&Add default cultivar"
        Me.MenuItem67.Visible = False
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 3
        Me.MenuItem15.Text = "&Upgrade cultivar file with results"
        '
        'MenuItem86
        '
        Me.MenuItem86.Index = 4
        Me.MenuItem86.Text = "Re-&initialize"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 2
        Me.MenuItem10.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem11, Me.MenuItem36, Me.MenuItem68, Me.MenuItem21, Me.MenuItem35, Me.MenuItem33, Me.MenuItem34, Me.MenuItem71, Me.MenuItem72})
        Me.MenuItem10.Text = "&Inputs"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 0
        Me.MenuItem11.Text = "&Batch (experiment/treatment list) file"
        '
        'MenuItem36
        '
        Me.MenuItem36.Index = 1
        Me.MenuItem36.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem37, Me.MenuItem38, Me.MenuItem43, Me.MenuItem46, Me.MenuItem49, Me.MenuItem52, Me.MenuItem55, Me.MenuItem58, Me.MenuItem61, Me.MenuItem64})
        Me.MenuItem36.Text = "&Experiments"
        '
        'MenuItem37
        '
        Me.MenuItem37.Index = 0
        Me.MenuItem37.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem40, Me.MenuItem41})
        Me.MenuItem37.Text = "Experiment 1"
        '
        'MenuItem40
        '
        Me.MenuItem40.Index = 0
        Me.MenuItem40.Text = "&Details"
        '
        'MenuItem41
        '
        Me.MenuItem41.Index = 1
        Me.MenuItem41.Text = "D&ata"
        '
        'MenuItem38
        '
        Me.MenuItem38.Index = 1
        Me.MenuItem38.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem39, Me.MenuItem42})
        Me.MenuItem38.Text = "Experiment 2"
        '
        'MenuItem39
        '
        Me.MenuItem39.Index = 0
        Me.MenuItem39.Text = "&Details"
        '
        'MenuItem42
        '
        Me.MenuItem42.Index = 1
        Me.MenuItem42.Text = "D&ata"
        '
        'MenuItem43
        '
        Me.MenuItem43.Index = 2
        Me.MenuItem43.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem44, Me.MenuItem45})
        Me.MenuItem43.Text = "Experiment 3"
        '
        'MenuItem44
        '
        Me.MenuItem44.Index = 0
        Me.MenuItem44.Text = "&Details"
        '
        'MenuItem45
        '
        Me.MenuItem45.Index = 1
        Me.MenuItem45.Text = "D&ata"
        '
        'MenuItem46
        '
        Me.MenuItem46.Index = 3
        Me.MenuItem46.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem47, Me.MenuItem48})
        Me.MenuItem46.Text = "Experiment 4"
        '
        'MenuItem47
        '
        Me.MenuItem47.Index = 0
        Me.MenuItem47.Text = "&Details"
        '
        'MenuItem48
        '
        Me.MenuItem48.Index = 1
        Me.MenuItem48.Text = "D&ata"
        '
        'MenuItem49
        '
        Me.MenuItem49.Index = 4
        Me.MenuItem49.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem50, Me.MenuItem51})
        Me.MenuItem49.Text = "Experiment 5"
        '
        'MenuItem50
        '
        Me.MenuItem50.Index = 0
        Me.MenuItem50.Text = "&Details"
        '
        'MenuItem51
        '
        Me.MenuItem51.Index = 1
        Me.MenuItem51.Text = "D&ata"
        '
        'MenuItem52
        '
        Me.MenuItem52.Index = 5
        Me.MenuItem52.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem53, Me.MenuItem54})
        Me.MenuItem52.Text = "Experiment 6"
        '
        'MenuItem53
        '
        Me.MenuItem53.Index = 0
        Me.MenuItem53.Text = "&Details"
        '
        'MenuItem54
        '
        Me.MenuItem54.Index = 1
        Me.MenuItem54.Text = "D&ata"
        '
        'MenuItem55
        '
        Me.MenuItem55.Index = 6
        Me.MenuItem55.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem56, Me.MenuItem57})
        Me.MenuItem55.Text = "Experiment 7"
        '
        'MenuItem56
        '
        Me.MenuItem56.Index = 0
        Me.MenuItem56.Text = "&Details"
        '
        'MenuItem57
        '
        Me.MenuItem57.Index = 1
        Me.MenuItem57.Text = "D&ata"
        '
        'MenuItem58
        '
        Me.MenuItem58.Index = 7
        Me.MenuItem58.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem59, Me.MenuItem60})
        Me.MenuItem58.Text = "Experiment 8"
        '
        'MenuItem59
        '
        Me.MenuItem59.Index = 0
        Me.MenuItem59.Text = "&Details"
        '
        'MenuItem60
        '
        Me.MenuItem60.Index = 1
        Me.MenuItem60.Text = "D&ata"
        '
        'MenuItem61
        '
        Me.MenuItem61.Index = 8
        Me.MenuItem61.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem62, Me.MenuItem63})
        Me.MenuItem61.Text = "Experiment 9"
        '
        'MenuItem62
        '
        Me.MenuItem62.Index = 0
        Me.MenuItem62.Text = "&Details"
        '
        'MenuItem63
        '
        Me.MenuItem63.Index = 1
        Me.MenuItem63.Text = "D&ata"
        '
        'MenuItem64
        '
        Me.MenuItem64.Index = 9
        Me.MenuItem64.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem65, Me.MenuItem66})
        Me.MenuItem64.Text = "Experiment 10"
        '
        'MenuItem65
        '
        Me.MenuItem65.Index = 0
        Me.MenuItem65.Text = "&Details"
        '
        'MenuItem66
        '
        Me.MenuItem66.Index = 1
        Me.MenuItem66.Text = "D&ata"
        '
        'MenuItem68
        '
        Me.MenuItem68.Index = 2
        Me.MenuItem68.Text = "E&xperiments..."
        '
        'MenuItem21
        '
        Me.MenuItem21.Index = 3
        Me.MenuItem21.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem14, Me.MenuItem8, Me.MenuItem13, Me.MenuItem9})
        Me.MenuItem21.Text = "C&ultivar"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 0
        Me.MenuItem14.Text = "&Cultivar file"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 1
        Me.MenuItem8.Text = "&Edit cultivar file and reload"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 2
        Me.MenuItem13.Text = "&Working cultivar file"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 3
        Me.MenuItem9.Text = "&Backup cultivar file"
        '
        'MenuItem35
        '
        Me.MenuItem35.Index = 4
        Me.MenuItem35.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem20, Me.MenuItem30, Me.MenuItem29, Me.MenuItem31})
        Me.MenuItem35.Text = "Ec&otype"
        '
        'MenuItem20
        '
        Me.MenuItem20.Index = 0
        Me.MenuItem20.Text = "&Ecotype file"
        '
        'MenuItem30
        '
        Me.MenuItem30.Index = 1
        Me.MenuItem30.Text = "&Working ecotype file"
        '
        'MenuItem29
        '
        Me.MenuItem29.Index = 2
        Me.MenuItem29.Text = "&Backup ecotype file"
        '
        'MenuItem31
        '
        Me.MenuItem31.Index = 3
        Me.MenuItem31.Text = "Ecotype &options file"
        '
        'MenuItem33
        '
        Me.MenuItem33.Index = 5
        Me.MenuItem33.Text = "&Species file"
        '
        'MenuItem34
        '
        Me.MenuItem34.Index = 6
        Me.MenuItem34.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem84, Me.MenuItem85})
        Me.MenuItem34.Text = "&Rules"
        '
        'MenuItem84
        '
        Me.MenuItem84.Index = 0
        Me.MenuItem84.Text = "&Rules file"
        '
        'MenuItem85
        '
        Me.MenuItem85.Index = 1
        Me.MenuItem85.Text = "Rules &backup file"
        '
        'MenuItem71
        '
        Me.MenuItem71.Index = 7
        Me.MenuItem71.Text = "DETAIL.CDE file"
        '
        'MenuItem72
        '
        Me.MenuItem72.Index = 8
        Me.MenuItem72.Text = "DATA.CDE file"
        '
        'MenuItem23
        '
        Me.MenuItem23.Index = 3
        Me.MenuItem23.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem74, Me.MenuItem16, Me.MenuItem18, Me.MenuItem17, Me.MenuItem7, Me.MenuItem79, Me.MenuItem78, Me.MenuItem77, Me.MenuItem73, Me.MenuItem70, Me.MenuItem69, Me.MenuItem32, Me.MenuItem24})
        Me.MenuItem23.Text = "&Outputs"
        '
        'MenuItem74
        '
        Me.MenuItem74.Index = 0
        Me.MenuItem74.Text = "&Results (GENCALC2.REX)"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 1
        Me.MenuItem16.Text = "&Sorted results"
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = 2
        Me.MenuItem18.Text = "&Minima results"
        '
        'MenuItem17
        '
        Me.MenuItem17.Index = 3
        Me.MenuItem17.Text = "&Details results"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 4
        Me.MenuItem7.Text = "Results &comparison"
        '
        'MenuItem79
        '
        Me.MenuItem79.Index = 5
        Me.MenuItem79.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem82, Me.MenuItem83})
        Me.MenuItem79.Text = "&Evaluate.out"
        '
        'MenuItem82
        '
        Me.MenuItem82.Index = 0
        Me.MenuItem82.Text = "&View"
        '
        'MenuItem83
        '
        Me.MenuItem83.Index = 1
        Me.MenuItem83.Text = "&Graph"
        '
        'MenuItem78
        '
        Me.MenuItem78.Index = 6
        Me.MenuItem78.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem80, Me.MenuItem81})
        Me.MenuItem78.Text = "Evaluate with &original coefficients"
        '
        'MenuItem80
        '
        Me.MenuItem80.Index = 0
        Me.MenuItem80.Text = "&View"
        '
        'MenuItem81
        '
        Me.MenuItem81.Index = 1
        Me.MenuItem81.Text = "&Graph"
        '
        'MenuItem77
        '
        Me.MenuItem77.Index = 7
        Me.MenuItem77.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem22, Me.MenuItem76, Me.MenuItem75})
        Me.MenuItem77.Text = "O&verview"
        '
        'MenuItem22
        '
        Me.MenuItem22.Index = 0
        Me.MenuItem22.Text = "&Overview.out"
        '
        'MenuItem76
        '
        Me.MenuItem76.Index = 1
        Me.MenuItem76.Text = "Overview.out of check or &final run"
        '
        'MenuItem75
        '
        Me.MenuItem75.Index = 2
        Me.MenuItem75.Text = "Overview with &original coefficients"
        '
        'MenuItem73
        '
        Me.MenuItem73.Index = 8
        Me.MenuItem73.Text = "Rea&ds.out"
        '
        'MenuItem70
        '
        Me.MenuItem70.Index = 9
        Me.MenuItem70.Text = "&Work.out"
        '
        'MenuItem69
        '
        Me.MenuItem69.Index = 10
        Me.MenuItem69.Text = "&Info.out"
        '
        'MenuItem32
        '
        Me.MenuItem32.Index = 11
        Me.MenuItem32.Text = "W&arning.out"
        '
        'MenuItem24
        '
        Me.MenuItem24.Index = 12
        Me.MenuItem24.Text = "Error.ou&t"
        '
        'mMenu
        '
        Me.mMenu.Index = 4
        Me.mMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem6})
        Me.mMenu.Text = "&Help"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 0
        Me.MenuItem6.Text = "&About"
        '
        'Label1
        '
        Me.Label1.Text = "Cultivar:"
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 20)
        Me.Label1.TabIndex = 0
        '
        'Text1
        '
        Me.Text1.ReadOnly = True
        Me.Text1.Location = New System.Drawing.Point(96, 8)
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(320, 20)
        Me.Text1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Text = "Batch file:"
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 20)
        Me.Label2.TabIndex = 2
        '
        'Text2
        '
        Me.Text2.ReadOnly = True
        Me.Text2.Location = New System.Drawing.Point(96, 36)
        Me.Text2.Name = "Text2"
        Me.Text2.Size = New System.Drawing.Size(320, 20)
        Me.Text2.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Text = "Runs:"
        Me.Label3.Location = New System.Drawing.Point(8, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 20)
        Me.Label3.TabIndex = 4
        '
        'tbxRuns
        '
        Me.tbxRuns.ReadOnly = True
        Me.tbxRuns.Location = New System.Drawing.Point(96, 64)
        Me.tbxRuns.Name = "tbxRuns"
        Me.tbxRuns.Size = New System.Drawing.Size(80, 20)
        Me.tbxRuns.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.Text = "Choose default"
        Me.Label4.Location = New System.Drawing.Point(8, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 20)
        Me.Label4.TabIndex = 6
        '
        'ListBox1
        '
        Me.ListBox1.BackColor = System.Drawing.SystemColors.Info
        Me.ListBox1.HorizontalScrollbar = True
        Me.ListBox1.Location = New System.Drawing.Point(8, 116)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(200, 95)
        Me.ListBox1.TabIndex = 7
        '
        'TbxWorking
        '
        Me.TbxWorking.ReadOnly = True
        Me.TbxWorking.Text = "WORKING.  PLEASE WAIT."
        Me.TbxWorking.Location = New System.Drawing.Point(216, 116)
        Me.TbxWorking.Name = "TbxWorking"
        Me.TbxWorking.Size = New System.Drawing.Size(200, 20)
        Me.TbxWorking.TabIndex = 8
        '
        'cbCancel
        '
        Me.cbCancel.Text = "Cancel"
        Me.cbCancel.Visible = False
        Me.cbCancel.Location = New System.Drawing.Point(336, 184)
        Me.cbCancel.Name = "cbCancel"
        Me.cbCancel.Size = New System.Drawing.Size(80, 24)
        Me.cbCancel.TabIndex = 9
        '
        'lblCompleted
        '
        Me.lblCompleted.Text = "Runs completed"
        Me.lblCompleted.Location = New System.Drawing.Point(8, 8)
        Me.lblCompleted.Name = "lblCompleted"
        Me.lblCompleted.Size = New System.Drawing.Size(104, 20)
        Me.lblCompleted.TabIndex = 0
        '
        'lblAt
        '
        Me.lblAt.Text = "0"
        Me.lblAt.Location = New System.Drawing.Point(112, 8)
        Me.lblAt.Name = "lblAt"
        Me.lblAt.Size = New System.Drawing.Size(48, 20)
        Me.lblAt.TabIndex = 1
        '
        'lblOf
        '
        Me.lblOf.Text = "of"
        Me.lblOf.Location = New System.Drawing.Point(160, 8)
        Me.lblOf.Name = "lblOf"
        Me.lblOf.Size = New System.Drawing.Size(24, 20)
        Me.lblOf.TabIndex = 2
        '
        'lblTo
        '
        Me.lblTo.Text = "0"
        Me.lblTo.Location = New System.Drawing.Point(184, 8)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(48, 20)
        Me.lblTo.TabIndex = 3
        '
        'pnlProgress
        '
        Me.pnlProgress.Controls.Add(Me.lblCompleted)
        Me.pnlProgress.Controls.Add(Me.lblAt)
        Me.pnlProgress.Controls.Add(Me.lblOf)
        Me.pnlProgress.Controls.Add(Me.lblTo)
        Me.pnlProgress.Visible = False
        Me.pnlProgress.Location = New System.Drawing.Point(184, 64)
        Me.pnlProgress.Name = "pnlProgress"
        Me.pnlProgress.Size = New System.Drawing.Size(240, 32)
        Me.pnlProgress.TabIndex = 10
        '
        'fGencalc
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(428, 221)
        Me.Controls.Add(Me.cbCancel)
        Me.Controls.Add(Me.TbxWorking)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.pnlProgress)
        Me.Controls.Add(Me.tbxRuns)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Text2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Label1)
        Me.Menu = Me.MainMenu1
        Me.Name = "fGencalc"
        Me.Text = "Gencalc2"
        Me.pnlProgress.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

' Lists the experiments held in the shared Exp array (entries 1 to Expnum) and opens the selected
' one, or a companion file ending in "A", in the external editor Ieditor. GetExp fills the list
' and then shows the form modally. List index 0 maps to Exp(1).
Option Strict Off
Option Explicit On
Public Class Form2

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Dim L As Object
    Dim Editnum As Object
    Dim Editopen As String

    Public Sub GetExp()
        For Me.L = 1 To Expnum
            Lenx = Len(Trim(Exp(L)))
            ' The display drops the third-from-last and last characters, e.g. "ABCDEFGH" (Lenx 8)
            ' gives "ABCD" & "FG" = "ABCDFG".
            Line = Mid$(Exp(L), 1, Lenx - 4) & Mid$(Exp(L), Lenx - 2, 2)
            With ListBox1.Items
                .Add((Line))
            End With
        Next L
        Me.ShowDialog()
    End Sub

    Private Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Preselects the first experiment so the menu commands work without a click.
        ListBox1.SelectedIndex = 0
    End Sub

    Private Sub miDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        If ListBox1.SelectedIndex > -1 And Editopen <> "Y" Then
            Editopen = "Y"
            Edit = Ieditor & Exp(ListBox1.SelectedIndex + 1)
            ' Waiting for the editor to exit keeps Editopen "Y" meanwhile, blocking a second
            ' launch.
            Response = Shell(Edit, AppWinStyle.NormalFocus, True)
            Editopen = "N"
        Else
            MsgBoxText = _
                    "You must first highlight one of the experiments. " & _
                    "Use the mouse or the arrow keys to do this."
            MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
        End If
    End Sub

    Private Sub miData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        If ListBox1.SelectedIndex > -1 And Editopen <> "Y" Then
            Editopen = "Y"
            Lenx = Len(Trim(Exp(ListBox1.SelectedIndex + 1)))
            ' Swaps the final character of the trimmed name for "A", e.g. "RUN1.EXP" becomes
            ' "RUN1.EXA".
            Edit = Ieditor & Mid$(Exp(ListBox1.SelectedIndex + 1), 1, Lenx - 1) & "A"
            Response = Shell(Edit, AppWinStyle.NormalFocus, True)
            Editopen = "N"
        Else
            MsgBoxText = "You must first highlight one of the experiments. " & _
                            "Use the mouse or the arrow keys to do this."
            MsgBox(MsgBoxText, MsgBoxStyle.Information, "Gencalc2")
        End If
    End Sub

    Private Sub miAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' No selection or Editopen check applies here.
        Edit = Ieditor & Appdir & "\EXPLIST.ABT"
        Response = Shell(Edit, AppWinStyle.NormalFocus, True)
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

    End Sub
End Class

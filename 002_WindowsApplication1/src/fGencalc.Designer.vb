Partial Class fGencalc
    Inherits System.Windows.Forms.Form


    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbxRuns As System.Windows.Forms.TextBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
End Class

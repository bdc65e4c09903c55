Partial Friend Class fGencalc
	Inherits System.Windows.Forms.Form
End Class

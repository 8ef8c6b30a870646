Partial Public Class Form2
	Inherits System.Windows.Forms.Form
	
	
End Class

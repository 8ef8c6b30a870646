Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Druck und Export

    Private Sub Export(ByVal flag As Boolean)
    End Sub

End Class

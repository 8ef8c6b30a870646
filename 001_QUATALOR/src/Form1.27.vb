Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Katalogliste, Suche und Plausibilitätsfenster

    Private Function FindID(ByVal ID As String) As Integer
        Return -1
    End Function

    Public Sub JumpPL(ByVal Index As Integer)
    End Sub

End Class

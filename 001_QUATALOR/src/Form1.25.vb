Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Handler der Parameterseite

    Private Sub StandbyClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub LChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub AHClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub AHchanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub VOClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub PCClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

End Class

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Position of product ID in DVProducts as the list shows it (the view is not re-sorted), -1
    ''' if it is not listed.
    ''' </summary>
    Private Function FindID(ByVal ID As String) As Integer
        Dim i As Integer
        For i = 0 To DVProducts.Count - 1
            If DVProducts(i).Item("ID") = ID Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Click on a hint in the PL window: shows the product the hint is about.
    ''' </summary>
    Public Sub JumpPL(ByVal Index As Integer)
        If Index < 0 Or Index > PLList.Count - 1 Then Exit Sub
        SearchProduct(PLList(Index))
    End Sub

End Class

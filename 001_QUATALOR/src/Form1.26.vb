Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Produkte, Loops und das Eigenschaftsfenster

    Private Sub AddProduct(ByVal zID As Long, ByVal LoopNr As Integer, ByVal ProductID As String, ByVal xType As String)
    End Sub

    Private Sub RemoveProduct(ByVal zID As Long, ByVal LoopNr As Integer, ByVal ProductID As String)
    End Sub

    Private Sub AddChildProducts(ByVal zID As Long, ByVal LoopNr As Integer, ByVal ParentID As String)
    End Sub

    Private Sub RemoveChildProducts(ByVal zID As Long, ByVal LoopNr As Integer, ByVal ParentID As String)
    End Sub

    Private Sub ZentraleProperties(ByVal zID As Long, ByVal ShowForm As Boolean, ByVal LoopPosition As Integer)
    End Sub

    Private Sub LoopProperties(ByVal zID As Long, ByVal LoopNR As Integer, ByVal Art As String, ByVal ShowForm As Boolean)
    End Sub

    Private Sub ErweiterungsProperties(ByVal zID As Long, ByVal Art As String, ByVal ShowForm As Boolean)
    End Sub

    Private Sub AddLSNiCount()
    End Sub

    Private Sub deleteLoop(ByVal zID As Integer, ByVal LoopNR As Integer)
    End Sub

    Private Sub copyLoopMelder(ByVal zID As Integer, ByVal oldLoopNR As Integer, ByVal newLoopNR As Integer)
    End Sub

End Class

''' <summary>
''' Dialog that lets the user pick one of two redundancy options, shown on two buttons. On load, the
''' button labels are chosen by Form1.DefInstance.Wallmounted. Button1 calls
''' Form1.DefInstance.SwitchRedundanz(1) and Button2 calls it with 2, and both then close the dialog
''' with Yes. Button3 closes with Cancel without switching, so a caller can use the dialog result to
''' tell whether a switch happened.
''' </summary>
Public Class RedundanzAbfrage
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Form1.DefInstance.SwitchRedundanz(1)
        Me.DialogResult = DialogResult.Yes
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Form1.DefInstance.SwitchRedundanz(2)
        Me.DialogResult = DialogResult.Yes
    End Sub

    Private Sub RedundanzAbfrage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Form1.DefInstance.Wallmounted Then
            Button1.Text = "HCP 0006 A"
            Button2.Text = "HBC 0010 A"
        Else
            Button1.Text = "CPH 0006 A"
            Button2.Text = "MPH 0010 A"
        End If

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class

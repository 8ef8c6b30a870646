''' <summary>
''' A modal dialog that asks how many copies to make. Its captions come from
''' Form1.DefInstance.TString lookups on load. Both the OK button and the Enter key run ClickOK,
''' which checks the typed count against xMaxCopy and stores the accepted value in
''' Form1.LoopcopyAnzahl before closing with OK. Cancel stores zero.
''' </summary>
Public Class CopyAbfrage

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ClickOK()
    End Sub

    Private Sub ClickOK()
        ' Val yields 0 for empty or non-numeric text, which counts as False here, so such input
        ' closes with a count of zero.
        If Val(Anzahl.Text) Then
            ' With a max of 5, typing 9 shows the message, resets the box to 5 and leaves the
            ' dialog open.
            If Val(Anzahl.Text) > xMaxCopy Then
                MsgBox(Form1.DefInstance.TString("CPToomany") & " " & xMaxCopy)
                Anzahl.Text = xMaxCopy
            Else
                Form1.LoopcopyAnzahl = Val(Anzahl.Text)
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Else
            Form1.LoopcopyAnzahl = 0
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Form1.LoopcopyAnzahl = 0
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub CopyAbfrage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Form1.DefInstance.TString("CM6")
        Label1.Text = Form1.DefInstance.TString("CPAnzahl")
        Button1.Text = Form1.DefInstance.TString("YNBYes")
        Button2.Text = Form1.DefInstance.TString("YNBCancel")
        maxLabel.Text = "max: " & xMaxCopy
    End Sub

    Private xMaxCopy As Integer
    ''' <summary>
    ''' The getter returns Nothing. Set this property before showing the dialog so that both the
    ''' limit and the label use the value.
    ''' </summary>
    Property MaxCopy() As String
        Get
            Return Nothing
        End Get
        Set(ByVal Value As String)
            xMaxCopy = CInt(Value)
        End Set
    End Property

    Private Sub Anzahl_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Anzahl.TextChanged
    End Sub

    Private Sub Anzahl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Anzahl.KeyDown
        If e.KeyData = Keys.Enter Then ClickOK()
    End Sub

End Class

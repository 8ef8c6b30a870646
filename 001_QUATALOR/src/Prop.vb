Public Class Prop

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

	dim rsize As Single = 8/Form1.DPI * 96

  Dim drawFontMittel As New Font("Tahoma", rsize, FontStyle.Regular)

    Private Sub Prop_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The fixed width of 384 replaces the designer size; the client area is 357 high, so the
        ' painted bands from 300 to 357 end at its bottom edge, whatever the frame takes.
        Me.Size = New Size(384, 384)
        Me.ClientSize = New Size(Me.ClientSize.Width, 357)
        Product.BackColor = Form1.GrauHell.Color
        PName.BackColor = Form1.GrauHell.Color
        Pnummer.BackColor = Form1.GrauHell.Color
        Beschr.BackColor = Form1.GrauHell.Color

        Me.Invalidate() ' Redraw screen
        ' Load runs only on first show and closing only hides the form, so these labels keep the
        ' language in force at that time.
        Label1.Text = Form1.DefInstance.TString("FPropPR")
        Label2.Text = Form1.DefInstance.TString("FPropSN")

    End Sub
    Private Sub Prop_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.hide()
        e.Cancel = True
        Form1.DefInstance.Focus()
    End Sub

    Private Sub Text1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ShowPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowPDF.Click
    End Sub
    Private Sub readpdf()
        Dim startInfo As New ProcessStartInfo
        startInfo.UseShellExecute = True
        Try
            startInfo.FileName = Application.StartupPath & "\pdf\fap-500.pdf"
            ' The shell opens the file with its associated program; any failure is shown in a
            ' message box instead of raised.
            Process.Start(startInfo)
        Catch
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub Prop_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim g As Graphics = e.Graphics
        g.Clear(Color.White)
        g.FillRectangle(Form1.Blau, 0, 40, Me.Width, 25)
        g.DrawImage(Form1.LogoIxdalin, 220, 5, 140, 30)
        g.DrawString(Form1.DefInstance.TString("F2Product"), Form1.drawFontMittel, Form1.BlauMarine, 16, 45)
        g.FillRectangle(Form1.GrauDunkel, 0, 300, Me.Width, 37)
        g.FillRectangle(Form1.Blau, 0, 337, Me.Width, 20)

    End Sub

End Class

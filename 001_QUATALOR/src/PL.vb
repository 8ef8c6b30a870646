''' <summary>
''' A fixed 384 by 384 window that paints a white background with blue and dark grey bands, a logo
''' and a translated heading, and lists entries whose text colour comes from the matching position
''' in Form1.PLColor. Clicking an entry passes its index to Form1.DefInstance.JumpPL, and closing
''' only hides the window so the same instance is shown again.
''' </summary>
Public Class PL

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' Scales 8 points by 96 / Form1.DPI, so at 96 DPI the size stays 8 and at 144 DPI it becomes
    ''' about 5.33.
    ''' </summary>
    Dim rsize = 8 / Form1.DPI * 96
    Dim drawFontMittel As New Font("Arial", CSng(rsize), FontStyle.Regular)

    Private Sub PL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Size = New Size(384, 384)
    End Sub
    Private Sub PL_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim g As Graphics = e.Graphics

        g.Clear(Color.White)
        g.FillRectangle(Form1.Blau, 0, 40, Me.Width, 25)
        g.DrawImage(Form1.LogoIxdalin, 220, 5, 140, 30)
        g.DrawString(Form1.DefInstance.TString("FPL"), Form1.drawFontMittel, Form1.BlauMarine, 16, 45)
        g.FillRectangle(Form1.GrauDunkel, 0, 300, Me.Width, 37)
        g.FillRectangle(Form1.Blau, 0, 337, Me.Width, 20)
    End Sub

    Private Sub PL_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.hide()
        ' Cancelling the close keeps the form and its list alive for the next time it is shown.
        e.Cancel = True
        Form1.DefInstance.Focus()
    End Sub

    Private Sub ListBox1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox1.DrawItem
        Dim brushFg As Brush
        If e.Index < 0 Then Exit Sub
        ' Items without a matching PLColor entry are not drawn at all.
        If e.Index > Form1.PLColor.Count - 1 Then Exit Sub
        ' Colour names must match these uppercase strings exactly, and "GREEN" is drawn with the
        ' BlauMarine brush.
        If Form1.PLColor(e.Index) = "RED" Then
            brushFg = Brushes.Red
        End If
        If Form1.PLColor(e.Index) = "GREEN" Then
            brushFg = Form1.BlauMarine
        End If
        If Form1.PLColor(e.Index) = "BLUE" Then
            brushFg = Form1.BlauBlau
        End If

        If (e.Index Mod 2 = 0) Then
            If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
                e.Graphics.FillRectangle(Brushes.White, e.Bounds)

            Else
                e.Graphics.FillRectangle(Form1.GrauDunkel, e.Bounds)

            End If
        Else
            If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
                e.Graphics.FillRectangle(Brushes.White, e.Bounds)
            Else
                e.Graphics.FillRectangle(Form1.GrauDunkel, e.Bounds)
            End If
        End If

        e.Graphics.DrawString(sender.Items.Item(e.Index), drawFontMittel, brushFg, e.Bounds.Left, e.Bounds.Top + 1)
    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
    End Sub

    Private Sub ListBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.Click
        ' SelectedIndex is passed on unchecked, so it is -1 when a click leaves nothing selected.
        Form1.DefInstance.JumpPL(ListBox1.SelectedIndex)
    End Sub
End Class

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Nächste Zeile der Stückliste, die gedruckt wird.
    Dim DruckZeile As Integer

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Mono's printer Graphics takes text positions as points and drops text laid out in a
        ' RectangleF, so the page is drawn as for the PDF export into an image that is printed.
        Dim Seite As New Bitmap(e.PageBounds.Width * 2, e.PageBounds.Height * 2)
        Dim gr As Graphics = Graphics.FromImage(Seite)
        gr.ScaleTransform(2, 2)
        e.HasMorePages = SeiteZeichnen(gr, e.MarginBounds, True)
        gr.Dispose()
        e.Graphics.DrawImage(Seite, e.PageBounds)
    End Sub

    ''' <summary>
    ''' Zeichnet die nächste Seite (Druckseite + 1) in rect: Logo, Projektname und Seitenzahl als
    ''' Kopf, bei alles zuerst je Zentrale eine Seite mit ihrem Plan, dann die Stückliste. Gibt True
    ''' zurück, solange weitere Seiten folgen. Druckseite = 0 beginnt von vorn.
    ''' </summary>
    Private Function SeiteZeichnen(ByVal gr As Graphics, ByVal rect As Rectangle, ByVal alles As Boolean) As Boolean
        If Druckseite = 0 Then
            DruckZeile = 0
            If alles Then
                ' GenerateSList filters and sorts the catalogue view the step on screen lists and drags from.
                Dim Filter As String = DVProducts.RowFilter, Sortierung As String = DVProducts.Sort
                GenerateSList(-1)
                DVProducts.RowFilter = Filter : DVProducts.Sort = Sortierung
            End If
        End If
        Druckseite = Druckseite + 1

        Dim LogoBreite As Integer = DruckLogo.Width * 40 / DruckLogo.Height
        gr.DrawImage(DruckLogo, rect.X, rect.Y, LogoBreite, 40)
        gr.DrawString(ProjektBez.Text, drawFontHeadline, Brushes.Black, rect.X + LogoBreite + 20, rect.Y + 10)
        gr.DrawString(CStr(Druckseite), drawFontBold, Brushes.Black, rect.Right - 30, rect.Y + 10)
        gr.DrawLine(Pens.Gray, rect.X, rect.Y + 50, rect.Right, rect.Y + 50)
        Dim y As Single = rect.Y + 60

        ' Plan der Zentrale Druckseite - 1, so wie Plan_Paint ihn für den gewählten Tab zeichnet,
        ' bei Zoom 1 in ein Bild, das auf die Seite verkleinert wird.
        If alles And Druckseite <= ZView.Count Then
            Dim Bild As New Bitmap(870, 5000)
            Dim Tab As Integer = TabControl1.SelectedIndex
            Dim Zoom As Single = ZoomFaktor
            ZoomFaktor = 1
            TabControl1.SelectedIndex = Druckseite - 1
            Dim grBild As Graphics = Graphics.FromImage(Bild)
            Plan_Paint(Plan, New PaintEventArgs(grBild, New Rectangle(0, 0, 870, 5000)))
            grBild.Dispose()
            TabControl1.SelectedIndex = Tab
            ZoomFaktor = Zoom
            Plan.Invalidate()
            Dim s As Single = Math.Min(rect.Width / 870, (rect.Bottom - y) / Offset)
            gr.DrawImage(Bild, New RectangleF(rect.X, y, 870 * s, Offset * s), New RectangleF(0, 0, 870, Offset), GraphicsUnit.Pixel)
            Return True
        End If

        ' Stückliste mit den Spalten des Grids, auf die Seitenbreite gestreckt
        Dim Spalten As GridColumnStylesCollection = Stückliste.TableStyles("SListe").GridColumnStyles
        Dim Breite As Integer = 0
        For Each Spalte As DataGridColumnStyle In Spalten
            Breite = Breite + Spalte.Width
        Next
        Dim zh As Single = drawFont.GetHeight(gr) + 4
        Dim x As Single = rect.X
        For Each Spalte As DataGridColumnStyle In Spalten
            gr.DrawString(Spalte.HeaderText, drawFontBold, Brushes.Black, New RectangleF(x, y, Spalte.Width * rect.Width / Breite, zh))
            x = x + Spalte.Width * rect.Width / Breite
        Next
        y = y + zh
        gr.DrawLine(Pens.Gray, rect.X, y, rect.Right, y)
        Do While DruckZeile < dtStView.Count And y + zh <= rect.Bottom
            x = rect.X
            For Each Spalte As DataGridColumnStyle In Spalten
                gr.DrawString(dtStView(DruckZeile).Item(Spalte.MappingName).ToString, drawFont, Brushes.Black, New RectangleF(x, y, Spalte.Width * rect.Width / Breite, zh))
                x = x + Spalte.Width * rect.Width / Breite
            Next
            DruckZeile = DruckZeile + 1
            y = y + zh
        Loop
        If DruckZeile < dtStView.Count Then Return True
        ' GenerateSList(-1) above replaced the list of the parts-list tab on screen.
        If alles And XStep = "Stückliste" Then TabControl1_Click(TabControl1, Nothing)
        Return False
    End Function

    ''' <summary>
    ''' alles True: das ganze Projekt (Pläne und Stückliste), False: die gezeigte Stückliste.
    ''' </summary>
    Private Sub Export(ByVal alles As Boolean)
        Dim SaveDialog1 As New System.Windows.Forms.SaveFileDialog
        SaveDialog1.Filter = "PDF files (*.PDF)|*.PDF"
        SaveDialog1.FilterIndex = 1
        SaveDialog1.RestoreDirectory = True
        If SaveDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ExportPDF(SaveDialog1.FileName, alles)
        End If
    End Sub

    ' Jede Seite wird wie beim Druck in ein Bild (A4, 200 dpi) gezeichnet und als Seite ins PDF gestellt.
    Private Sub ExportPDF(ByVal Dateiname As String, ByVal alles As Boolean)
        Dim pdf As New PdfSharp.Pdf.PdfDocument
        Dim weiter As Boolean = True
        Druckseite = 0
        Do While weiter
            Dim Seite As New Bitmap(1654, 2339)
            Dim gr As Graphics = Graphics.FromImage(Seite)
            gr.Clear(Color.White)
            gr.ScaleTransform(2, 2)
            weiter = SeiteZeichnen(gr, New Rectangle(50, 50, 727, 1069), alles)
            gr.Dispose()
            Dim ms As New IO.MemoryStream
            Seite.Save(ms, Imaging.ImageFormat.Png)
            Dim xgr As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(pdf.AddPage())
            xgr.DrawImage(PdfSharp.Drawing.XImage.FromStream(ms), 0, 0, xgr.PageSize.Width, xgr.PageSize.Height)
            xgr.Dispose()
        Loop
        pdf.Save(Dateiname)
    End Sub

End Class

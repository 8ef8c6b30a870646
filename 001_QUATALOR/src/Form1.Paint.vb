' Repaints the whole form off-screen. On each Paint event it replaces the MainBackbuffer bitmap
' and draws onto it the background bars, the headings of the visible panel, the logo, the banner,
' the left main menu, the submenu and the top menu. It then copies the bitmap to the screen in one
' call. Along the way it rebuilds the hit rectangles MainMenuRect, SubMenuRect, TopMenuRect and
' Balken7, 9, 14 and 15 from the current Submenu, SubMenuChoice and TopMenuChoice values, so any
' click test that reads them sees the layout of the last paint.
Imports System.Drawing.Imaging
Partial Public Class Form1
    Inherits System.Windows.Forms.Form
#Region "GUI"

    Private Sub Form1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim g As Graphics
        Dim charsFitted As Integer
        Dim linesFilled As Integer
        ' innerWidth is the window width minus both vertical frame borders. The last top menu
        ' entry and the date are right-aligned against it.
        Dim innerWidth As Integer = Me.Width - SystemInformation.FrameBorderSize.Width * 2
        Dim layoutSize As New SizeF(1024, 40)
        Dim uPos As Integer
        Dim format As New StringFormat()
        Dim textSize As SizeF
        ' With LineLimit, MeasureString counts only lines that fit whole into layoutSize's
        ' 40-pixel height. The widths measured this way size the top menu rectangles.
        format.FormatFlags = StringFormatFlags.LineLimit
        ' The old back buffer is disposed and a new one is sized to the current form, so every
        ' paint picks up a resize and old bitmaps do not pile up.
        If MainBackbuffer IsNot Nothing Then MainBackbuffer.Dispose()
        MainBackbuffer = New Bitmap(Me.Width, Me.Height)
        g = Graphics.FromImage(MainBackbuffer)


        g.FillRectangle(BlauHell, Balken1)
        g.FillRectangle(Blau, Balken5)
        g.FillRectangle(BlauDunkel, Balken8)
        g.FillRectangle(Blau, Balken6)
        g.FillRectangle(Blau, Balken10)
        ' The white area behind the explanation text is filled only while at least one of these
        ' five panels is visible.
        If DataPanel.Visible = True Or NormPanel.Visible = True Or PlanPanel.Visible = True Or ListPanel.Visible = True Or StromPanel.Visible = True Then
            g.FillRectangle(Brushes.White, Balken11)
        Else
        End If

        If NormPanel.Visible Then
            g.FillRectangle(BlauMarine, Balken13)
            g.FillRectangle(GrauHell, Balken17)
            g.DrawString(TString("D1J"), drawFontMittelBold, Brushes.White, Balken13.X + 20, Balken13.Y + 3)
            g.DrawString(TString("D1K"), drawFontMittelBold, BlauMarine, Balken17.X + 20, Balken17.Y + 3)
            g.DrawString(TString("D1L"), drawFontMittelBold, BlauMarine, Balken17.X + 240, Balken17.Y + 3)
            ' uPos is a vertical offset from Balken13's top. Each section draws a colored header
            ' bar with white text 3 pixels down. Its light gray body is either 25 pixels lower
            ' with Balken13's size, or at the same offset with Balken17's geometry.
            uPos = 105
            g.FillRectangle(BlauMarine, Balken13.X, Balken13.Y + uPos, Balken13.width, Balken13.height)
            g.DrawString(TString("D1B"), drawFontMittelBold, Brushes.White, Balken13.X + 20, Balken13.Y + 3 + uPos)
            g.FillRectangle(GrauHell, Balken13.X, Balken13.Y + uPos + 25, Balken13.width, Balken13.height)

            uPos = 155
            g.FillRectangle(Blau, Balken13.X, Balken13.Y + uPos, Balken13.width, Balken13.height)
            g.DrawString(TString("D1R"), drawFontMittelBold, Brushes.White, Balken13.X + 20, Balken13.Y + 3 + uPos)
            g.FillRectangle(GrauHell, Balken17.X, Balken17.Y + uPos, Balken17.width, Balken17.height)

            uPos = 260
            g.FillRectangle(Blau, Balken13.X, Balken13.Y + uPos, Balken13.width, Balken13.height)
            g.DrawString(TString("D1S"), drawFontMittelBold, Brushes.White, Balken13.X + 20, Balken13.Y + 3 + uPos)
            g.DrawString(TString("D1S1"), drawFontMittelBold, Brushes.White, Balken13.X + 300, Balken13.Y + 3 + uPos)
            g.DrawString(TString("D1S2"), drawFontMittelBold, Brushes.White, Balken13.X + 450, Balken13.Y + 3 + uPos)
            g.FillRectangle(GrauHell, Balken13.X, Balken13.Y + uPos + 25, Balken13.width, Balken13.height)

            uPos = 310
            g.FillRectangle(Blau, Balken13.X, Balken13.Y + uPos, Balken13.width, Balken13.height)
            g.DrawString(TString("D1T"), drawFontMittelBold, Brushes.White, Balken13.X + 20, Balken13.Y + 3 + uPos)
            g.DrawString(TString("D1U"), drawFontMittelBold, Brushes.White, Balken13.X + 20 + 240, Balken13.Y + 3 + uPos)

            g.FillRectangle(GrauHell, Balken17.X, Balken17.Y + uPos, Balken17.width, Balken17.height)

            uPos = 415
            g.FillRectangle(Blau, Balken13.X, Balken13.Y + uPos, Balken13.width, Balken13.height)
            g.DrawString(TString("D1V"), drawFontMittelBold, Brushes.White, Balken13.X + 20, Balken13.Y + 3 + uPos)
            g.FillRectangle(GrauHell, Balken13.X, Balken13.Y + uPos + 25, Balken13.width, Balken13.height)
        End If

        ' The explanation box is reset to fixed coordinates on every paint. DrawString wraps
        ' sErklärung inside the 567 by 70 box and clips what does not fit.
        Balken11Layout.X = 285
        Balken11Layout.Y = 210
        Balken11Layout.Width = 567
        Balken11Layout.Height = 70

        g.DrawString(sErklärung, drawFontMittel, BlauMarine, Balken11Layout)
        g.FillRectangle(BlauMarine, Balken12)
        If ListBox1.Visible Then
            g.FillRectangle(BlauMarine, Balken16)
            g.DrawString("Drag & Drop", drawFontMittel, Brushes.White, Balken16.X + 33, Balken16.Y + 5)
        End If

        g.DrawString(sTitle, drawFontGrossBold, BlauMarine, Balken6.X + 20, Balken6.Y + 3)

        textSize = e.Graphics.MeasureString(sProjektName, drawFontGross, layoutSize, format, charsFitted, linesFilled)

        g.DrawImage(LogoIxdalin, Logo)
        ' The font and brush are created for each paint and released by Using.
        Using versionFont As New Font("Arial Black", 60), versionBrush As New SolidBrush(Color.FromArgb(250, 250, 250))
            g.DrawString("2.5", versionFont, versionBrush, 60, 0)
        End Using
        ' Whenever a submenu choice is set, meaning SubMenuChoice is nonzero, the blue banner
        ' variant replaces the normal one.
        If SubMenuChoice = 0 Then
            g.DrawImage(Banner, Balken2)
        Else
            g.DrawImage(BannerBlue, Balken2)
        End If

        Dim y As Integer = 157
        Dim CellHeight As Integer = 23
        Dim i1 As Integer

        Dim xPos As Integer

        ' MainMenuEntries is forced to 3 on every paint. Balken9's height follows from it: 74 + 3
        ' * 23 + 23 = 166 pixels.
        MainMenuEntries = 3

        Balken9 = New Rectangle(23, 83, 228, 74 + MainMenuEntries * CellHeight + CellHeight)
        g.FillRectangle(BlauDunkel, Balken9)
        g.DrawImage(Lupe, Luperect)
        g.DrawLine(MenuLines, 0 + 24, y + 1 + 44, 224 + 26, y + 1 + 44)
        If Submenu > 0 Then
            ' Submenu counts from 1. With Submenu = 2 the highlight row starts at y = 157 + 23 =
            ' 180.
            Balken15 = New Rectangle(23, y + (Submenu - 1) * CellHeight, 228, CellHeight)
            g.FillRectangle(Blau, Balken15)
        End If
        For i1 = 2 To MainMenuEntries - 1
            ' & binds looser than +, so i1 + 1 is added first. With MainMenuEntries = 3 the loop
            ' runs only for i1 = 2, drawing key "MM3" at y = 3 + 157 + 46 = 206.
            g.DrawString("► " & TString("MM" & i1 + 1), drawFontMenuTitle, BlauMarine, 3 + 25, 3 + y + i1 * CellHeight)
            MainMenuRect(i1) = New Rectangle(24, y + i1 * CellHeight, 250, CellHeight)
            g.DrawLine(MenuLines, 0 + 24, y + (i1 + 1) * CellHeight, 224 + 26, y + (i1 + 1) * CellHeight)
        Next i1
        '==========================
        If Submenu > 0 Then
            ' The submenu block starts below the main menu at 157 + 4 * 23 = 249. Its height is 23
            ' pixels for each entry in SubMenuEntries(Submenu - 1), plus 50.
            Balken7 = New Rectangle(23, 157 + (MainMenuEntries + 1) * CellHeight, 228, CellHeight * SubMenuEntries(Submenu - 1) + 50)
            g.FillRectangle(BlauMarine, Balken7)
            If SubMenuChoice > 0 Then
                ' The selected submenu row sits at 152 + 92 + 50 + (SubMenuChoice - 1) * 23. For
                ' choice 1 that is 294, five pixels above the row text at 299. The two lines that
                ' follow frame its top and bottom edges.
                Balken14 = New Rectangle(23, 152 + (MainMenuEntries + 1) * CellHeight + 50 + (SubMenuChoice - 1) * CellHeight, 228, CellHeight)
                g.FillRectangle(BlauBlau, Balken14)
                g.DrawLine(SubMenuLines, 23, 152 + (MainMenuEntries + 1) * CellHeight + 50 + (SubMenuChoice - 1) * CellHeight, 251, 152 + (MainMenuEntries + 1) * CellHeight + 50 + (SubMenuChoice - 1) * CellHeight)
                g.DrawLine(SubMenuLines, 23, 152 + (MainMenuEntries + 1) * CellHeight + 50 + (SubMenuChoice - 1) * CellHeight + CellHeight, 251, 152 + (MainMenuEntries + 1) * CellHeight + 50 + (SubMenuChoice - 1) * CellHeight + CellHeight)
            End If

        For i1 = 0 To SubMenuEntries(Submenu - 1) - 1
                ' Only as many SubMenuRect slots as the current submenu has entries are rewritten.
                ' Higher slots keep the rectangles from earlier paints.
                SubMenuRect(i1) = New Rectangle(28, 157 + (MainMenuEntries + 1) * CellHeight + 50 + i1 * CellHeight, 250, CellHeight)
                g.DrawString(SubmenuString(Submenu - 1, i1), drawFontSubmenu, Brushes.White, 28, 157 + (MainMenuEntries + 1) * CellHeight + 50 + i1 * CellHeight)
        Next i1
        End If
        '===========================
        TopMenuEntries = 12
        xPos = 0
        'draw
        If TopMenuChoiceSel Mod 2 = 0 Then
        Else
            ' An odd TopMenuChoiceSel highlights the chosen entry. TopMenuChoice counts from 1,
            ' and the TopMenuRect it reads still holds the previous paint's rectangles, because
            ' the loop below recomputes them only afterwards.
            g.FillRectangle(BlauHell, TopMenuRect(TopMenuChoice - 1))
        End If
        For i1 = 0 To TopMenuEntries - 1
            ' Entries 1, 6 and 7 switch between dark and light gray text. The color is the only
            ' difference; their rectangles are stored like all the others.
            If i1 = 1 Or i1 = 6 Or i1 = 7 Then
                If i1 = 1 Then
                    ' And evaluates both operands. Entry 1 is dark only when ZView has items and
                    ' MontageNet is checked.
                    If ZView.Count > 0 And MontageNet.CheckState = CheckState.Checked Then
                        g.DrawString(TString("TM" & i1 + 1), drawFontTopMenu, BlauMarine, 30 + xPos, 5)
                    Else
                        g.DrawString(TString("TM" & i1 + 1), drawFontTopMenu, Brushes.LightGray, 30 + xPos, 5)
                    End If
                End If
                If i1 = 6 Then
                    ' Entry 6 is dark only while XStep equals "Stückliste".
                    If XStep = "Stückliste" Then
                        g.DrawString(TString("TM" & i1 + 1), drawFontTopMenu, BlauMarine, 30 + xPos, 5)
                    Else
                        g.DrawString(TString("TM" & i1 + 1), drawFontTopMenu, Brushes.LightGray, 30 + xPos, 5)
                    End If

                End If
                If i1 = 7 Then
                    ' Entry 7 is the reverse case: gray for "Parameter" or "Batteries", dark for
                    ' any other XStep.
                    If XStep = "Parameter" Or XStep = "Batteries" Then
                        g.DrawString(TString("TM" & i1 + 1), drawFontTopMenu, Brushes.LightGray, 30 + xPos, 5)
                    Else
                        g.DrawString(TString("TM" & i1 + 1), drawFontTopMenu, BlauMarine, 30 + xPos, 5)
                    End If
                End If
            Else
                g.DrawString(TString("TM" & i1 + 1), drawFontTopMenu, BlauMarine, 30 + xPos, 5)
            End If
            ' The width measured on e.Graphics plus 16 pixels of padding sets both the click
            ' rectangle and the step to the next entry. A width of 60 gives a 76-pixel rectangle,
            ' and xPos advances by 76.
            textSize = e.Graphics.MeasureString(TString("TM" & i1 + 1), drawFontTopMenu, layoutSize, format, charsFitted, linesFilled)
            TopMenuRect(i1) = New Rectangle(23 + xPos, 0, CInt(textSize.Width + 16), 23)
            ' After the second-to-last entry, the offset jumps so the last entry sits at the right
            ' edge. With innerWidth 1024 and a measured width of 60, xPos becomes 834. A divider is
            ' drawn at the old position first.
            If i1 = TopMenuEntries - 2 Then
                g.DrawLine(SubMenuLines, 22 + xPos + textSize.Width + 16, 0, 22 + xPos + textSize.Width + 16, CellHeight)
                xPos = CInt(innerWidth - 130 - textSize.Width)
            Else
                xPos = CInt(xPos + textSize.Width + 16)
            End If
            ' A divider line is drawn after every entry, at the updated offset.
            g.DrawLine(SubMenuLines, 22 + xPos, 0, 22 + xPos, CellHeight)
        Next i1
        ' The date uses the current culture's short format and is placed 95 pixels left of
        ' innerWidth.
        g.DrawString(Date.Now.ToShortDateString, drawFontTopMenu, BlauMarine, innerWidth - 95, 5)
        ' Only the bitmap Graphics and the StringFormat are disposed here. e.Graphics belongs to
        ' the paint event.
        g.Dispose()
        format.Dispose()
        ' The finished bitmap is copied unscaled at the origin, so the screen receives a single
        ' draw call.
        e.Graphics.DrawImageUnscaled(MainBackbuffer, 0, 0) 'Hintergrund zeichnen
    End Sub

#End Region
End Class

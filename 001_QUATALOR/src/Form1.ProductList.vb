' Lays out the form's drawing rectangles and panels whenever the window is resized, and drives the
' owner-drawn product list that shows DVProducts rows. Each list entry is painted according to the
' mode string XStep. It also starts drag-and-drop operations from the list and opens the Prop
' window with a product's details on double-click. The list entries and DVProducts are read by the
' same index, so the view's sort order must line up with the list order while drawing and
' double-clicking.
Imports System.IO
Imports Microsoft.DirectX.AudioVideoPlayback
Imports System.Drawing.Printing
Imports System.Math
Imports VB = Microsoft.VisualBasic

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Recomputes every rectangle and panel size from the current form size; positions are either
    ''' fixed pixel offsets from the left or offsets from the usable width, so right-aligned parts
    ''' move while left parts stay put.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Dim Width As Integer = Me.Width
        Dim Height As Integer = Me.Height

        Dim wid, hgt As Integer

        ' Usable width after removing both frame borders. For example, a 1200-pixel form with
        ' 4-pixel borders gives wid 1192, which places Balken2 at X 369 and makes Balken8 1146
        ' wide.
        wid = Width - (SystemInformation.FrameBorderSize.Width * 2)

        hgt = Height - (SystemInformation.FrameBorderSize.Height * 2)

        ' Balken1 grows with the form height; a 900-pixel-high form gives it a height of 690.
        Balken1.X = 23 : Balken1.Y = 150 : Balken1.Height = Me.Height - 210 : Balken1.Width = 228

        Balken2.Y = 96 : Balken2.X = wid - 823 : Balken2.Width = 800 : Balken2.Height = 80

        ' Balken3 is positioned from Me.Width rather than wid, so its offset includes the frame
        ' borders, unlike Balken16 and Logo.
        Balken3.X = Me.Width - 195 : Balken3.Y = 150 : Balken3.Width = 163 : Balken3.Height = 110
        Balken4.X = 45 : Balken4.Y = Me.Height - 85 : Balken4.Width = 225 : Balken4.Height = 25
        Balken5.X = 256 : Balken5.Y = Me.Height - 83 : Balken5.Width = wid - 46 - 240 : Balken5.Height = 23
        Balken6.X = 256 : Balken6.Y = 180 : Balken6.Width = wid - 256 - 23 : Balken6.Height = 25

        Balken8.X = 23 : Balken8.Y = 83 : Balken8.Width = wid - 46 : Balken8.Height = 13

        Balken9.X = 23 : Balken9.Y = 83 : Balken9.Height = 150 : Balken9.Width = 228

        Balken10.X = 23 : Balken10.Y = 0 : Balken10.Height = 23 : Balken10.Width = wid - 46

        Balken11.X = 275 : Balken11.Y = 210 : Balken11.Width = wid - 455 : Balken11.Height = 70

        Balken12.Y = 96 : Balken12.X = 251 : Balken12.Width = wid - 251 - 23 : Balken12.Height = 5

        Balken13.X = 256 : Balken13.Y = 250 : Balken13.Width = wid - 256 - 23 : Balken13.Height = 25

        Balken17.X = 256 : Balken17.Y = 275 : Balken17.Width = wid - 256 - 23 : Balken17.Height = 80
        Balken18.X = 256 : Balken18.Y = 304 : Balken18.Width = wid - 256 - 23 : Balken18.Height = 50

        Balken14.X = 275 : Balken14.Y = 110 : Balken14.Width = 270 : Balken14.Height = 40
        Balken15.X = 545 : Balken15.Y = 110 : Balken15.Width = 280 : Balken15.Height = 39

        Balken16.X = wid - 148 - 23 : Balken16.Y = 210 : Balken16.Width = 148 : Balken16.Height = 29
        Logo.X = wid - 163 - 23 : Logo.Y = 35 : Logo.Width = 163 : Logo.Height = 36

        Search.Left = wid - 170

        Fire.X = 270 : Fire.Y = 180 : Fire.Width = 722 : Fire.Height = 328
        Luperect.X = wid - 195 : Luperect.Y = 180 : Luperect.Width = 25 : Luperect.Height = 25
        ' All content panels share the height hgt - 370, so they shrink together; the width of the
        ' remaining panels is measured from each panel's own Left edge.
        PlanPanel.Size = New Size(wid - 432, hgt - 370)
        DataPanel.Size = New Size(wid - DataPanel.Left - 30, hgt - 370)

        ListPanel.Size = New Size(wid - ListPanel.Left - 30, hgt - 370)
        StromPanel.Size = New Size(wid - StromPanel.Left - 30, hgt - 370)
        ' Stückliste takes its width from ListPanel.Left, not from its own Left, so it matches
        ' ListPanel's width.
        Stückliste.Size = New Size(wid - ListPanel.Left - 30, hgt - 370)
        ' The tab strip is 146 pixels wider when ListPanel is visible than when it is hidden.
        If ListPanel.Visible = True Then
            TabControl1.Size = New Size(wid - 290, 22)
        Else
            TabControl1.Size = New Size(wid - 436, 22)
        End If


        ' Forces a repaint so anything drawn from the Balken rectangles and other layout values
        ' picks up the new geometry.
        Me.Invalidate()

        ' Keeps a 90-pixel strip below the list box at any form height.
        ListBox1.Height = Me.Height - ListBox1.Top - 90

    End Sub

#Region "Listbox Zentrale"

    ' Zeichnet eine Listboxzeile mit Bild, Kurz- und Langtext
    ' sowie den Kennzeichnungs-Icons des Artikels


    Private Sub ListBox1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox1.DrawItem

        ' Langtext and PDFKennung are filled from the DVProducts row with the same index as the
        ' list entry, so the list and the view must be in the same order.
        Dim strText As String, Langtext As String, PDFKennung As String
        ' DrawItem is raised with index -1 when the list is empty; there is nothing to paint then.
        If e.Index < 0 Then
            Return
        End If
        '
        If (e.Index Mod 2 = 0) Then
            e.Graphics.FillRectangle(GrauHell, e.Bounds)
        Else
            e.Graphics.FillRectangle(GrauDunkel, e.Bounds)
        End If

        Dim myBrush As Brush = Brushes.Black
        ' Frame pen for the row border; its color is chosen at the end according to the selection
        ' state.
        Dim myPenhell As New Pen(GrauHell)
        myPenhell.Width = 5
        Dim myPenRed As New Pen(Color.Tomato)
        myPenRed.Width = 3
        '
        strText = CStr(ListBox1.Items.Item(e.Index))
        If XStep <> "Zentrale" Then
            If Not IsDBNull(DVProducts.Item(e.Index).Item(1)) Then
                Langtext = CStr(DVProducts.Item(e.Index).Item(1))
            Else
                Langtext = ""
            End If
            If Not IsDBNull(DVProducts.Item(e.Index).Item(11)) Then
                PDFKennung = CStr(DVProducts.Item(e.Index).Item(11))
            Else
                PDFKennung = ""
            End If
        End If
        ' In "Zubehör" mode the picture is drawn first and the text beside it. An entry that
        ' parses as a number shows the long text as its first line instead of the number itself.
        If XStep = "Zubehör" Then
            e.Graphics.DrawImage(ImageList4.Images(e.Index), e.Bounds.X + 7, e.Bounds.Y + 5, 50, 50)
            If Not IsDBNull(ListBox1.Items.Item(e.Index)) Then
                If isNumeric(strText, System.Globalization.NumberStyles.Number) Then
                    e.Graphics.DrawString(Langtext, drawFont, myBrush, New RectangleF(e.Bounds.X + 57, e.Bounds.Y + 5, e.Bounds.Width - 59, 50)) '' Liste 1 neu
                Else
                    e.Graphics.DrawString(CStr(ListBox1.Items.Item(e.Index)), drawFont, myBrush, New RectangleF(e.Bounds.X + 57, e.Bounds.Y + 5, e.Bounds.Width - 59, 50)) '' Liste 2 neu
                End If
            End If
            ' Second, gray line of the entry, drawn 55 pixels below the row top under the picture.
            e.Graphics.DrawString(Langtext, drawFont, Brushes.Gray, New RectangleF(e.Bounds.X + 7, e.Bounds.Y + 55, e.Bounds.Width - 15, 25))
        Else
            If isNumeric(strText, System.Globalization.NumberStyles.Number) Then
                e.Graphics.DrawString(Langtext, drawFont, myBrush, New RectangleF(e.Bounds.X + 57, e.Bounds.Y + 5, e.Bounds.Width - 59, 50)) '' Liste 1 neu
            Else
                e.Graphics.DrawString(CStr(ListBox1.Items.Item(e.Index)), drawFont, myBrush, New RectangleF(e.Bounds.X + 57, e.Bounds.Y + 5, e.Bounds.Width - 59, 50)) '' Liste 2 neu
            End If
            ' In "Zentrale" mode the long text is looked up by short name instead of by position.
            ' The sort is switched to Kurzname so that Find can search that column; Find returns
            ' -1 when no row matches, and then no second line is drawn.
            If XStep = "Zentrale" Then
                Dim nr As Integer
                DVProducts.Sort = "Kurzname"
                nr = DVProducts.Find(ListBox1.Items.Item(e.Index))
                If nr > -1 Then
                    If Not IsDBNull(DVProducts.Item(nr).Item(1)) Then
                        e.Graphics.DrawString(CStr(DVProducts.Item(nr).Item(1)), drawFont, Brushes.Gray, New RectangleF(e.Bounds.X + 7, e.Bounds.Y + 55, e.Bounds.Width - 15, 25))
                    End If
                End If
                ' Restores the regular sort. The code below indexes DVProducts by e.Index again
                ' and relies on this order matching the list.
                DVProducts.Sort = "Langtext ASC, Kurzname ASC"
            Else
                ' In "Feuerwehr" mode a non-empty column 11 value is shown with the localized
                ' label from TString("LB1"); otherwise the long text is shown.
                If XStep = "Feuerwehr" Then
                    If PDFKennung <> "" Then
                        e.Graphics.DrawString(TString("LB1") + ": " + PDFKennung, drawFont, Brushes.Gray, New RectangleF(e.Bounds.X + 7, e.Bounds.Y + 55, e.Bounds.Width - 15, 25))
                    Else
                        e.Graphics.DrawString(Langtext, drawFont, Brushes.Gray, New RectangleF(e.Bounds.X + 7, e.Bounds.Y + 55, e.Bounds.Width - 15, 25))
                    End If
                Else
                    e.Graphics.DrawString(Langtext, drawFont, Brushes.Gray, New RectangleF(e.Bounds.X + 7, e.Bounds.Y + 55, e.Bounds.Width - 15, 25))
                End If
            End If
        End If
        ' The product picture from ImageList4 at the same index is drawn only for the modes listed
        ' here; any other mode shows text without a picture.
        If XStep = "Zentrale" Then
            e.Graphics.DrawImage(ImageList4.Images(e.Index), e.Bounds.X + 7, e.Bounds.Y + 5, 50, 50)
        End If
        If XStep = "Interface" Then
            e.Graphics.DrawImage(ImageList4.Images(e.Index), e.Bounds.X + 7, e.Bounds.Y + 5, 50, 50)
        End If
        If XStep = "Loops" Then
            e.Graphics.DrawImage(ImageList4.Images(e.Index), e.Bounds.X + 7, e.Bounds.Y + 5, 50, 50)
        End If
        If XStep = "Melder" Then
            e.Graphics.DrawImage(ImageList4.Images(e.Index), e.Bounds.X + 7, e.Bounds.Y + 5, 50, 50)
        End If
        If XStep = "RAS" Then
            e.Graphics.DrawImage(ImageList4.Images(e.Index), e.Bounds.X + 7, e.Bounds.Y + 5, 50, 50)
        End If
        If XStep = "MelderErw" Then
            e.Graphics.DrawImage(ImageList4.Images(e.Index), e.Bounds.X + 7, e.Bounds.Y + 5, 50, 50)
        End If
        If XStep = "Koppler" Then
            e.Graphics.DrawImage(ImageList4.Images(e.Index), e.Bounds.X + 7, e.Bounds.Y + 5, 50, 50)
        End If
        If XStep = "Manuelle Melder" Then
            e.Graphics.DrawImage(ImageList4.Images(e.Index), e.Bounds.X + 7, e.Bounds.Y + 5, 50, 50)
        End If
        If XStep = "Signalgeber" Then
            e.Graphics.DrawImage(ImageList4.Images(e.Index), e.Bounds.X + 7, e.Bounds.Y + 5, 50, 50)
        End If
        If XStep = "Feuerwehr" Then
            e.Graphics.DrawImage(ImageList4.Images(e.Index), e.Bounds.X + 7, e.Bounds.Y + 5, 50, 50)
        End If
        If XStep = "FeuerwehrLSN" Then
            e.Graphics.DrawImage(ImageList4.Images(e.Index), e.Bounds.X + 7, e.Bounds.Y + 5, 50, 50)
        End If
        ' "GLT" entries also get a red frame around the picture.
        If XStep = "GLT" Then
            e.Graphics.DrawImage(ImageList4.Images(e.Index), e.Bounds.X + 7, e.Bounds.Y + 5, 50, 50)
            e.Graphics.DrawRectangle(myPenRed, e.Bounds.X + 7, e.Bounds.Y + 5, 47, 47)
        End If
        ' Column 18 is treated as a flag; when it is true, the LSNIicon badge is drawn at the
        ' lower left of the picture.
        If Not IsDBNull(DVProducts.Item(e.Index).Item(18)) Then
            If DVProducts.Item(e.Index).Item(18) = True Then
                e.Graphics.DrawImage(LSNIicon, e.Bounds.X + 8, e.Bounds.Y + 40, 27, 12)
            End If
        End If
        ' Badges at offset (8,8) can overlap; the later ones in this method (Warnicon for
        ' "Feuerwehr", then LoeschIcon) are drawn on top of earlier ones. A column 0 value
        ' containing "EXP" gets EXPicon; otherwise, in "Koppler" mode, the two listed numbers get
        ' Warnicon.
        If InStr(CStr(DVProducts.Item(e.Index).Item(0)), "EXP") > 0 Then
            e.Graphics.DrawImage(EXPicon, e.Bounds.X + 8, e.Bounds.Y + 8, 25, 25)
        Else
            If XStep = "Koppler" Then
                If DVProducts.Item(e.Index).Item(0) = "4.998.117.756" Or _
                        DVProducts.Item(e.Index).Item(0) = "4.998.117.757" Then
                    e.Graphics.DrawImage(Warnicon, e.Bounds.X + 8, e.Bounds.Y + 8, 25, 25)
                End If

            End If
        End If

        ' A PDF column containing "OUT" adds OUTIcon over the middle of the picture.
        If Not IsDBNull(DVProducts.Item(e.Index).Item("PDF")) Then
            If InStr(CStr(DVProducts.Item(e.Index).Item("PDF")), "OUT") > 0 Then
                e.Graphics.DrawImage(OUTIcon, e.Bounds.X + 18, e.Bounds.Y + 14, 30, 30)

            End If
        End If
        ' In "Feuerwehr" mode, entries whose text begins with "FNSK" get Warnicon.
        If XStep = "Feuerwehr" Then
            If Not IsDBNull(ListBox1.Items.Item(e.Index)) Then
                If Mid(CStr(ListBox1.Items.Item(e.Index)), 1, 4) = "FNSK" Then e.Graphics.DrawImage(Warnicon, e.Bounds.X + 8, e.Bounds.Y + 8, 25, 25)
            End If
        End If
        If InStr(CStr(DVProducts.Item(e.Index).Item(0)), "EA") > 0 Then
            e.Graphics.DrawImage(LoeschIcon, e.Bounds.X + 8, e.Bounds.Y + 8, 25, 25)
        End If
        ' A selected row gets a dark blue 5-pixel frame; other rows get a white one, which also
        ' clears the frame of a row that has just been deselected.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            myPenhell.Color = BlauDunkel.Color
        Else
            myPenhell.Color = Color.White
        End If
        e.Graphics.DrawRectangle(myPenhell, e.Bounds.X + 2, e.Bounds.Y + 2, e.Bounds.Width - 4, e.Bounds.Height - 4)
        ' Both pens are created on every draw call, so they are disposed here.
        myPenhell.Dispose()
        myPenRed.Dispose()

    End Sub


    ' In diesem Fall wird MouseDown zum Start einer Dragvorganges verwendet, 
    ' da ein Zisp. MouseMove beim klick auch immer eine Bewegung auslöst
    ' Zunächst wird der Index des Items ermittelt welches sich unter der
    ' Stelle befindet auf das geklickt wurde
    '
    Private Sub ListBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDown
        '
        ' Get the index of the item the mouse is below.
        ' als DListbox wird noch gesondert deklariert,d a sonst falscher Index wegen Scrollung
        ListBox1.dragItemIndex = ListBox1.IndexFromPoint(New Point(e.X, e.Y))
        ' Clears the three mark values and records "Listbox" as the drag source before any drag
        ' starts.
        MarkLine = 0
        MarkZentrale = 0
        MarkLineZ = 0
        PlanDragSource = "Listbox"
        ' Stored separately so the second drag in MouseMove sends this index as its payload.
        indexOfItemUnderMouseToDrag = ListBox1.IndexFromPoint(e.X, e.Y)
        '
        ' Remember the point where the mouse down occurred. 
        ' The DragSize indicates the size that the mouse can move 
        ' before a drag event should be started.                
        Dim dragSize As Size = SystemInformation.DragSize
        '
        ' Create a rectangle using the DragSize, with the mouse position being
        ' at the center of the rectangle.
        dragBoxFromMouseDown = New Rectangle(New Point(CInt(e.X - (dragSize.Width / 2)), _
                                                            CInt(e.Y - (dragSize.Height / 2))), dragSize)
    End Sub

    ' End the drag-and-drop operation. 

    Private Sub ListBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseUp
        ' Reset the rectangle if the mouse is not pressed anymore.  

        dragBoxFromMouseDown = Rectangle.Empty


    End Sub
    '
    ' In MouseMove wird nun die Bewegung verarbeitet
    '
    Private Sub ListBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseMove
        ' Where is the mouse relative to the ListBox?
        Dim indexOfItemUnderMouseToMove As Integer = ListBox1.IndexFromPoint(New Point(e.X, e.Y))
        ' Outside "Zentrale" mode, a left-button move onto another row starts a drag that carries
        ' the entry's text. If the result is Move, the original entry is removed from the list.
        If XStep <> "Zentrale" Then
            If ((e.Button And MouseButtons.Left) = MouseButtons.Left) AndAlso _
                (indexOfItemUnderMouseToMove <> ListBox1.dragItemIndex) AndAlso (ListBox1.dragItemIndex > -1) Then
                Dim myDragDropEffects As System.Windows.Forms.DragDropEffects

                ' Startet DragDrop mit Copy und Move
                ' und weist das Ergebnis myDragDropEffects zu
                ListBox1.dropIndex = -1
                ' dragItemIndex comes from IndexFromPoint in MouseDown and is -1 when the press
                ' was below the last entry; then no entry is dragged here.
                myDragDropEffects = MyBase.DoDragDrop(ListBox1.Items.Item(ListBox1.dragItemIndex).ToString, DragDropEffects.Copy Or DragDropEffects.Move)
                ' If the drop inserted the entry above its original position, the original has
                ' moved down by one. For example, with dragItemIndex 5 and dropIndex 2, the entry
                ' to remove is now at 6.
                If myDragDropEffects = DragDropEffects.Move Then
                    If ((ListBox1.dropIndex > -1) AndAlso _
                    (ListBox1.dragItemIndex > ListBox1.dropIndex)) Then
                        ListBox1.dragItemIndex += 1
                    End If
                    ListBox1.Items.RemoveAt(ListBox1.dragItemIndex)
                End If

                ' Re-synchronizes the drag index with the current selection after the list has
                ' changed.
                ListBox1.dragItemIndex = ListBox1.SelectedIndex
            End If
        End If
        ' DragDrop  starten -------------------------------------------------------------------
        If ((e.Button And MouseButtons.Left) = MouseButtons.Left) Then
            ' If the a drag/drop opeation hasn't already started AND...
            If ((dragBoxFromMouseDown <> Rectangle.Empty) And (Not dragBoxFromMouseDown.Contains(e.X, e.Y))) Then
                ' the drag/drop operation should begin.
                Try ' The screen offset would effect the position in screen coordinates
                    ' when getting the mouse position, so we need the screen offset.
                    '
                    Me.screenOffset = SystemInformation.WorkingArea.Location
                    ' Second drag, which carries the integer row index instead of the text and
                    ' allows every effect including Link.
                    Dim MyDropEffect As DragDropEffects = ListBox1.DoDragDrop(indexOfItemUnderMouseToDrag, DragDropEffects.All Or DragDropEffects.Link)

                    ' Both cursors are disposed once the blocking DoDragDrop call returns.
                    If Not MyNormalCursor Is Nothing Then
                        MyNormalCursor.Dispose()
                    End If
                    If Not MyNoDropCursor Is Nothing Then
                        MyNoDropCursor.Dispose()
                    End If

                Catch
                    ' An error can occur if you drag outside the application
                    ' and the OnDragDrop operation is handled by another process.
                    ' In this case the Default drop effect can't be resolved
                    ' and an EXCEPTION is thrown  DoDragDrop method of the 
                    ' ListBox.

                Finally
                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancels the drag as soon as the mouse pointer, shifted by the working-area origin stored in
    ''' MouseMove, leaves the form's desktop bounds.
    ''' </summary>
    Private Sub ListBox1_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles ListBox1.QueryContinueDrag
        Dim lb As ListBox = CType(sender, ListBox)
        Dim parentForm As Form

        If Not lb Is Nothing Then
            parentForm = lb.FindForm()
            If ((System.Windows.Forms.Control.MousePosition.X - screenOffset.X) < parentForm.DesktopBounds.Left) _
            Or _
                ((System.Windows.Forms.Control.MousePosition.X - screenOffset.X) > parentForm.DesktopBounds.Right) _
            Or _
                ((System.Windows.Forms.Control.MousePosition.Y - screenOffset.Y) < parentForm.DesktopBounds.Top) _
            Or _
                ((System.Windows.Forms.Control.MousePosition.Y - screenOffset.Y) > parentForm.DesktopBounds.Bottom) Then

                e.Action = DragAction.Cancel
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the selected product in the Prop window: column 0 as the number, 1 as the name, 2 as
    ''' the product text and 4 as the description.
    ''' </summary>
    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        Dim Index As Integer
        Dim pn As String, Benennung As String, Beschreibung As String, LangProd As String
        If XStep = "Zentrale" Then
            Index = ListBox1.SelectedIndex
        Else
            Index = ListBox1.SelectedIndex
        End If
        ' With no selection, SelectedIndex is -1, the row access throws, and the Catch block shows
        ' the error message instead of filling Prop.
        Try
            If Not IsDBNull(DVProducts.Item(Index).Row.Item(0)) Then
                pn = CStr(DVProducts.Item(Index).Row.Item(0))
            End If
            If Not IsDBNull(DVProducts.Item(Index).Row.Item(2)) Then
                Beschreibung = CStr(DVProducts.Item(Index).Row.Item(2))
            End If
            If Not IsDBNull(DVProducts.Item(Index).Row.Item(4)) Then
                Benennung = CStr(DVProducts.Item(Index).Row.Item(4))
            End If
            If Not IsDBNull(DVProducts.Item(Index).Row.Item(1)) Then
                LangProd = CStr(DVProducts.Item(Index).Row.Item(1))
            End If

            Prop.Product.Text = Beschreibung
            Prop.Pnummer.Text = pn
            Prop.PName.Text = LangProd
            Prop.Beschr.Text = Benennung
            ' The previous picture is detached first and then disposed, so Prop never keeps a
            ' disposed image.
            Dim oldImage As System.Drawing.Image = Prop.Picture1.Image
            Prop.Picture1.Image = Nothing
            If oldImage IsNot Nothing Then oldImage.Dispose()
            ' Column 3 holds the picture as a byte array. An empty array is skipped by the length
            ' check.
            If Not IsDBNull(DVProducts.Item(Index).Item(3)) Then

                Dim array() As Byte
                array = CType(DVProducts.Item(Index).Item(3), Byte())
                Dim ms As Object
                ms = New System.IO.MemoryStream(array)
                If (ms.length <> 0) Then
                    Using streamImage As System.Drawing.Image = System.Drawing.Image.FromStream(ms)
                        ' Image.FromStream needs its stream for the image's lifetime; copying it
                        ' into a new Bitmap lets the stream-based image be disposed right away.
                        Dim bmp As New System.Drawing.Bitmap(streamImage)
                        Prop.Picture1.Image = bmp
                    End Using
                End If
            End If
        Catch
            MsgBox(Err.Description)

        End Try
        ' The Prop window is positioned only while hidden, so a window that is already open keeps
        ' its place. Abs keeps the Y value non-negative: a form Top of 50 gives 50 instead of -50.
        If Prop.Visible = False Then
            Prop.Location = New Point(Left + 600, Abs(Top - 100))
        End If
        Prop.Show()

    End Sub

    ''' <summary>
    ''' Sets the form's cursor to the hand whenever the mouse enters the list.
    ''' </summary>
    Private Sub ListBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub
#End Region
End Class

' Lets the user reorder ListBox1 by dragging, with the order kept in the SortProducts column of
' DVProducts. DragEnter accepts only an Integer payload while XStep is one of its listed step
' names, and it resets ListBox1.lastLine so that no old cue is erased. DragOver scrolls the list
' near its edges and moves the drop-line cue. It picks Copy when Ctrl is held, Move otherwise, and
' Scroll over the dragged item. DragLeave clears the cue. DragDrop renumbers SortProducts,
' re-sorts the view, refills the list from it, calls ReadPictures and selects the dropped
' position.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Holds the current step name, and DragEnter allows a drop only for the names it lists.
    ''' </summary>
    Private XStep As String


#Region "Drag & Drop"

    Private Sub ListBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub ListBox1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBox1.DragDrop
        If e.Effect = DragDropEffects.Move OrElse e.Effect = DragDropEffects.Copy Then
            Dim p As Point = ListBox1.PointToClient(New Point(e.X, e.Y))
            Dim Index As Integer = ListBox1.IndexFromPoint(p)
            ' Below the last item, where DragOver draws the line under it, the drop goes to the end.
            If Index < 0 Then Index = ListBox1.Items.Count - 1
            If Index > -1 AndAlso Index < ListBox1.Items.Count Then
                ' The drag data carries the dragged item's row position in DVProducts.
                Dim indexSource As Integer = CType(e.Data.GetData(GetType(Integer)), Integer)
                Debug.WriteLine("OP: " & indexSource & " - index = " & Index)
                ' The loops assume each row's SortProducts equals its position. Rows being
                ' renumbered get 2000 added, so they sort after all untouched rows, and the last
                ' loop then takes those rows off the end of the view. Example: moving row 5 to 2
                ' sets it to 2002 and rows 4, 3 and 2 to 2005, 2004 and 2003, and subtracting 2000
                ' gives 2, 3, 4, 5.
                DVProducts(indexSource)("SortProducts") = Index + 2000
                If indexSource > Index Then
                    ' The loop runs downward because a row given an offset value moves to the end
                    ' of the sorted view, while the lower positions still to be visited stay in
                    ' place.
                    For i As Integer = indexSource - 1 To Index Step -1
                        Debug.WriteLine(DVProducts(i)("SortProducts") & "--" & i + 1)
                        DVProducts(i)("SortProducts") = i + 1 + 2000
                    Next
                    ' The renumbered rows are the last source−target+1 rows of the view, and this
                    ' loop removes their offset.
                    For i As Integer = DVProducts.Count - (indexSource - Index) - 1 To DVProducts.Count - 1
                        DVProducts(i)("SortProducts") -= 2000
                    Next
                Else
                    ' When moving down, the dragged row has already gone to the end, so positions
                    ' source..target−1 now hold its former lower neighbours, and each moves up one
                    ' slot. Example: source 2, target 5 gives the dragged row 5 and rows 3 to 5
                    ' become 2 to 4.
                    For i As Integer = Index - 1 To indexSource Step -1
                        Debug.WriteLine(DVProducts(i)("SortProducts") & "--" & i)
                        DVProducts(i)("SortProducts") = i + 2000
                    Next
                    For i As Integer = DVProducts.Count - (Index - indexSource) - 1 To DVProducts.Count - 1
                        DVProducts(i)("SortProducts") -= 2000
                    Next
                End If
                DVProducts.Sort = "SortProducts"
                ListBox1.SuspendLayout()
                ListBox1.Items.Clear()
                For i As Integer = 0 To DVProducts.Count - 1
                    Debug.WriteLine(DVProducts(i)("SortProducts") & " - " & DVProducts(i)("ID"))
                    ' The list is rebuilt from column 2 of each row, in the new sort order.
                    ListBox1.Items.Add(DVProducts(i).Item(2))
                Next
                Call ReadPictures()
                ListBox1.ResumeLayout()
                ' The selection is moved to the dropped item's new position.
                ListBox1.SelectedIndex = Index
            Else
            End If
        End If
    End Sub
    Private Sub ListBox1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBox1.DragEnter
        If e.Data.GetDataPresent(GetType(Integer)) AndAlso (XStep = "Melder" Or XStep = "RAS" Or XStep = "MelderErw" Or XStep = "Koppler" Or XStep = "Manuelle Melder" Or XStep = "Signalgeber" Or XStep = "Feuerwehr" Or XStep = "FeuerwehrLSN" Or XStep = "Zubehör" Or XStep = "GLT" Or XStep = "Interface") Then
            ' Holding Ctrl chooses Copy, but DragDrop treats Copy and Move the same way.
            e.Effect = IIf((Control.ModifierKeys And Keys.Control) = Keys.Control, DragDropEffects.Copy, DragDropEffects.Move)
        Else
            e.Effect = DragDropEffects.None
        End If
        ' A value of −1 means no cue line is drawn yet.
        ListBox1.lastLine = -1
    End Sub
    Private Sub ListBox1_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DragLeave
        If ListBox1.lastLine > -1 Then
            ' A cue line is erased by redrawing it in white.
            ListBox1.DrawVisualCue(Color.White, ListBox1.GetItemRectangle(0))
        End If
    End Sub
    Private Sub ListBox1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListBox1.DragOver
        'scroll when dragged over the top or bottom of the window

        Dim Mouse As Point = PointToClient(New Point(e.X, e.Y))
        ' Mouse is in form coordinates, so it is measured against ListBox1.Top. Within 40 pixels
        ' of either edge, the list scrolls one item, and the 200 ms sleep limits how fast repeated
        ' DragOver events scroll.
        If Mouse.Y - ListBox1.Top < 40 Then
            Dim DelScrollStep As Integer = 1
            If ListBox1.TopIndex > 0 Then
                ListBox1.TopIndex = ListBox1.TopIndex - DelScrollStep
                Threading.Thread.Sleep(200)
            End If
        End If
        Mouse = PointToClient(New Point(e.X, e.Y))
        If Mouse.Y - ListBox1.Top > ListBox1.Height - 40 Then
            Dim ScrollStep As Integer = 1
            ' The division is floating-point. Example: a Height of 200 and an ItemHeight of 16
            ' give 12.5 visible rows, so with 30 items scrolling continues while TopIndex < 17.5.
            If ListBox1.TopIndex < ListBox1.Items.Count - (ListBox1.Height / ListBox1.ItemHeight) Then
                ListBox1.TopIndex = ListBox1.TopIndex + ScrollStep
                Threading.Thread.Sleep(200)
            End If
        End If


        If e.Effect <> DragDropEffects.None Then
            Dim outOfBounds As Boolean
            Dim p As Point = ListBox1.PointToClient(New Point(e.X, e.Y))
            Dim Index As Integer = ListBox1.IndexFromPoint(p)
            If Index < 0 OrElse Index >= ListBox1.Items.Count Then
                Index = ListBox1.Items.Count - 1
                outOfBounds = True
            End If

            'check if the item is out of bounds (beneath the last item)
            Dim r As Rectangle = ListBox1.GetItemRectangle(Index)
            'remove last visual cue
            If ListBox1.lastLine > -1 Then
                ' The previous cue is erased before a new line is drawn. When the pointer is below
                ' the last item, the line goes under that item's rectangle, for example at 160+16
                ' = 176.
                ListBox1.DrawVisualCue(Color.White, r)
            End If
            If Index <> ListBox1.dragItemIndex Then
                'visualize the drop location
                ListBox1.lastLine = r.Y + IIf(outOfBounds, r.Height, 0)
                e.Effect = IIf((Control.ModifierKeys And Keys.Control) = Keys.Control, DragDropEffects.Copy, DragDropEffects.Move)
            Else
                ' Scroll over the dragged item itself makes DragDrop ignore a drop there, since it
                ' acts only on Move or Copy.
                e.Effect = DragDropEffects.Scroll
            End If
        End If
    End Sub
#End Region

#Region "Formulararbeiten" 'Felder lesen etc.


    Private Melder() As Integer
    Private Signalgeber() As Integer



#End Region
End Class

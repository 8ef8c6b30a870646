' Part of the main form that places BCM modules among a central's loop positions, hit-tests
' pointer positions against drawn plan elements and menus, builds the product image list and
' duplicates a loop. The DataView fields are re-filtered and re-sorted inside each method that
' uses them, so each call depends only on the central ID it receives, but the views keep that
' filter afterwards. Plan hit-tests turn a screen point into scrolled plan coordinates and compare
' it with a rectangle scaled by ZoomFaktor. CopyLoop raises a type count, takes the
' highest-numbered loop of that type as the target, copies the source settings into it, then
' recalculates batteries and repaints.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.IO
Imports System.Data.OleDb
Imports System.EventArgs
Imports System.Object
Imports System.Math

#End Region


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList4 As System.Windows.Forms.ImageList

#Region " Erklärung der Variablen "
    ''' <summary>
    ''' Scale factor the plan hit-tests multiply rectangle bounds by, because rectangles are held
    ''' unscaled while the pointer is measured on the zoomed surface.
    ''' </summary>
    Dim ZoomFaktor As Single                    ' Zoom - Faktor

    ''' <summary>
    ''' In CopyLoop, filtered to the Loop = 0 rows of a central and searched by MelderName to find
    ''' the row whose column 5 counts loops of a given type.
    ''' </summary>
    Dim DView1 As DataView
    Dim LoopViewNummer As DataView

    Dim LoopviewBCM As DataView
    Dim LoopviewRest As DataView
    Dim LoopViewCopy As DataView
    Dim LoopviewFNBCM As DataView
    Dim ZViewBCM As DataView
    ''' <summary>
    ''' Snapshot of the source loop row's values, with some columns zeroed before they are written
    ''' into the new loop row.
    ''' </summary>
    Dim CopyLoopArray As Array
    ''' <summary>
    ''' LoopNR of the loop that CopyLoop writes the copied values into.
    ''' </summary>
    Dim newLoop As Integer
#End Region

#Region "  /* Leerstellen in der BCM Baugruppe finden oder schaffen  */  "
    ''' <summary>
    ''' Scans positions from the highest slot down to 3 and returns the first LoopPosition holding a
    ''' loop that is not a BCM-0000-B and does not directly follow an "LSN 1500 A". Its LoopNR comes
    ''' back through the ByRef argument, and -1 is returned when no position qualifies.
    ''' </summary>
    Private Function FindNextBCMSlot(ByVal bzID As Integer, ByVal itemname As String, ByRef LoopNR As Integer) As Integer

        LoopviewFNBCM.RowFilter = "Zentrale = " & bzID
        LoopviewFNBCM.Sort = "LoopPosition"

        Dim anzBCM, F, anzSlots, Pos, P As Integer
        ZViewFNFS.Sort = "ZentraleID"
        Dim pos2 As Integer
        pos2 = ZViewFNFS.Find(bzID)
        anzBCM = 3
        Dim ZentraleArt As Integer = CInt(ZViewFNFS(pos2)(3))

        If ZentraleArt = 0 Or ZentraleArt = 2 Then
            anzSlots = 6
        Else
            anzSlots = 10
        End If
        ' Example: ZentraleArt 1 with column 6 = 1 gives 10 + 3*12 + 4 = 50, so positions 50 down
        ' to 3 are scanned.
        If ZViewFNFS(pos2)(6) = 1 Then
            anzSlots = anzSlots + anzBCM * 12 + 4
        ElseIf ZViewFNFS(pos2)(6) = 2 Then
            anzSlots = anzSlots + anzBCM * 12 + 8
        Else
            anzSlots = anzSlots + anzBCM * 12
        End If

        If FPA1200 Then
            anzSlots = 6
        End If

        For F = anzSlots To 3 Step -1

            ' Handtableau
            If F = 2 And Mid(itemname, 1, 3) = "RMH" Then
                F = 3
            End If

            ' Feuerwehr
            If F = 2 And Mid(itemname, 1, 3) = "LSN" Then
                F = 3
            End If
            If F = 2 And Mid(itemname, 1, 3) = "CZM" Then
                F = 3
            End If
            If F = 2 And Mid(itemname, 1, 3) = "NZM" Then
                F = 3
            End If
            If F = 2 And Mid(itemname, 1, 3) = "ANI" Then
                F = 3
            End If
            P = LoopviewFNBCM.Find(F)
            If P = -1 Then
                Continue For
            Else
                If LoopviewFNBCM(P)(2) = "BCM-0000-B" Then
                    Continue For
                End If
                ' check for LSN 1500 nested 
                Pos = LoopviewFNBCM.Find(F - 1)
                If Pos <> -1 Then
                    ' Chr(160) is a non-breaking space, replaced so the type matches whether it
                    ' was stored with that or a normal space.
                    If Replace(LoopviewFNBCM(Pos)("LoopType"), Chr(160), " ") = "LSN 1500 A" Then
                        Continue For
                    End If
                End If
                Debug.WriteLine(LoopviewFNBCM(P)("LoopType"))
                Debug.WriteLine(LoopviewFNBCM(P)("LoopNR"))
                Debug.WriteLine("FNBCM SINGLE = " & P)
                LoopNR = LoopviewFNBCM(P)(1)
                Return LoopviewFNBCM(P)("LoopPosition")
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Moves the central's BCM-0000-B loops, taken in LoopNR order, to fixed positions: first to 1,
    ''' second to the last slot, third to 2, fourth to the last slot minus 1, and the next four to
    ''' computed positions. A loop found on a target position usually takes the BCM's old position.
    ''' Only the first eight BCMs are placed.
    ''' </summary>
    Private Sub ReOrderBCM(ByVal bzID As Integer)

        ZViewBCM.Sort = "ZentraleID"
        Dim pos As Integer = ZViewBCM.Find(bzID)
        ' Unlike FindNextBCMSlot, the BCM count here comes from column 5 of the central's row.
        Dim anzBCM As Integer = CInt(ZViewBCM(pos)(5))
        Dim ZentraleArt As Integer = CInt(ZViewBCM(pos)(3))
        Dim anzSlots As Integer

        If ZentraleArt = 0 Or ZentraleArt = 2 Then
            anzSlots = 6
        Else
            anzSlots = 10
        End If
        If ZViewBCM(pos)(6) = 1 Then
            anzSlots = anzSlots + anzBCM * 12 + 4
        ElseIf ZViewBCM(pos)(6) = 2 Then
            anzSlots = anzSlots + anzBCM * 12 + 8
        Else
            anzSlots = anzSlots + anzBCM * 12
        End If

        If FPA1200 Then
            anzSlots = 6
        End If
        LoopviewBCM.RowFilter = "Zentrale = " & bzID & " AND Looptype = 'BCM-0000-B'"
        LoopviewBCM.Sort = "LoopNR"
        Dim I, newpos, P As Integer

        Dim AnzBaugruppen As Integer = LoopviewBCM.Count

        LoopviewRest.RowFilter = "Zentrale = " & bzID
        LoopviewRest.Sort = "LoopPosition"
        ' Needs at least one BCM row for the central; the first one goes to position 1 without any
        ' swap.
        LoopviewBCM(0)("LoopPosition") = 1
        For I = 1 To AnzBaugruppen - 1
            Debug.WriteLine("BCM = " & AnzBaugruppen & " - Slots = " & anzSlots)
            If I = 1 And Not LoopviewBCM(I)("LoopPosition") = anzSlots Then
                P = LoopviewRest.Find(anzSlots)

                If Not P = -1 Then
                    Debug.WriteLine("Tauschen von " & LoopviewRest(P)("LoopPosition") & " nach " & LoopviewBCM(I)("LoopPosition"))
                    If LoopviewBCM(I)("LoopPosition") = 2 Then
                        ' When the second BCM leaves position 2, a loop of these types is not put
                        ' on position 2; it gets a FindNextFreeSlot position instead. The product
                        ' F.01U.500.374 is removed whenever a BCM leaves position 2 and added at I
                        ' = 2 when one newly takes it.
                        If Mid(LoopviewRest(P)("LoopType"), 1, 3) = "RMH" Or Mid(LoopviewRest(P)("LoopType"), 1, 3) = "LSN" Or Mid(LoopviewRest(P)("LoopType"), 1, 3) = "CZM" Or Mid(LoopviewRest(P)("LoopType"), 1, 3) = "NZM" Or Mid(LoopviewRest(P)("LoopType"), 1, 3) = "ANI" Then
                            LoopviewRest(P)("LoopPosition") = FindNextFreeSlot(bzID, LoopviewRest(P)("LoopName"))
                            RemoveProduct(bzID, 0, "F.01U.500.374")
                        Else
                            LoopviewRest(P)("LoopPosition") = LoopviewBCM(I)("LoopPosition")
                        End If
                        Debug.WriteLine(FindNextFreeSlot(bzID, LoopviewRest(P)("LoopName")))

                    Else
                        LoopviewRest(P)("LoopPosition") = LoopviewBCM(I)("LoopPosition")
                    End If
                    LoopviewBCM(I)("LoopPosition") = anzSlots
                Else
                    If LoopviewBCM(I)("LoopPosition") = 2 Then
                        RemoveProduct(bzID, 0, "F.01U.500.374")
                    End If
                    LoopviewBCM(I)("LoopPosition") = anzSlots
                End If
            End If
            If I = 2 Then
                P = LoopviewRest.Find(2)
                If Not P = -1 Then
                    Debug.WriteLine("Tauschen von " & LoopviewRest(P)("LoopPosition") & " nach " & LoopviewBCM(I)("LoopPosition"))
                    LoopviewRest(P)("LoopPosition") = LoopviewBCM(I)("LoopPosition")
                End If
                If Not LoopviewBCM(I)("LoopPosition") = 2 Then
                    AddProduct(bzID, 0, "F.01U.500.374", "")
                End If

                LoopviewBCM(I)("LoopPosition") = 2
            End If
            If I = 3 Then
                P = LoopviewRest.Find(anzSlots - 1)
                If Not P = -1 Then
                    Debug.WriteLine("Tauschen von " & LoopviewRest(P)("LoopPosition") & " nach " & LoopviewBCM(I)("LoopPosition"))
                    LoopviewRest(P)("LoopPosition") = LoopviewBCM(I)("LoopPosition")
                End If
                LoopviewBCM(I)("LoopPosition") = anzSlots - 1
            End If
            If I = 4 Or I = 5 Then
                If anzSlots > 6 Then
                    ' Assigning the result of / to an Integer rounds half to even. With 50 slots:
                    ' 48/8 = 6, so I = 4 goes to (6-1)*4+5 = 25 and I = 5 to 26. A 6-slot central
                    ' skips this step.
                    newpos = (anzSlots - 2) / 8
                    newpos = ((newpos - 1) * 4) + I + 1
                    P = LoopviewRest.Find(newpos)
                    If Not P = -1 Then
                        LoopviewRest(P)("LoopPosition") = LoopviewBCM(I)("LoopPosition")
                    End If
                    LoopviewBCM(I)("LoopPosition") = newpos
                End If
            End If
            If I = 6 Or I = 7 Then
                ' With 50 slots: 6*4+5 gives 29 and 30; with 10 slots: 1*4+5 gives 9 and 10; with
                ' 6 slots: 0.5 rounds to 0, giving 5 and 6.
                newpos = (anzSlots - 2) / 8
                newpos = (newpos * 4) + (I - 1)
                P = LoopviewRest.Find(newpos)
                If Not P = -1 Then
                    If Not LoopviewRest(P)("LoopType") = "BCM-0000-B" Then
                        LoopviewRest(P)("LoopPosition") = LoopviewBCM(I)("LoopPosition")
                        LoopviewBCM(I)("LoopPosition") = newpos
                    Else
                        ' If the target already holds a BCM and the central has only its base 6 or
                        ' 10 slots, ZentraleErweitern is called and reordering stops; larger
                        ' layouts leave this BCM where it is.
                        If anzSlots = 6 Or anzSlots = 10 Then
                            ZentraleErweitern(bzID)
                            Exit For
                        End If
                    End If
                Else

                    LoopviewBCM(I)("LoopPosition") = newpos
                End If
            End If
        Next
    End Sub
#End Region

#Region "/* Modul Markierungen */"

    ''' <summary>
    ''' The screen point goes to form client coordinates, minus the PlanPanel location, minus
    ''' AutoScrollPosition (zero or negative, so scrolling adds the offset), giving a position on
    ''' the scrolled plan. It is compared with R widened by margins (left +5, right +10, top +3,
    ''' bottom +10), then scaled. Example: R.Left = 100 and zoom 2 need x &gt; 210. All comparisons
    ''' are strict, so edges miss.
    ''' </summary>
    Private Function CheckModule(ByVal R As Rectangle, ByVal P As Point) As Boolean

        If (((Me.PointToClient(P).X - Me.PlanPanel.Left) - PlanPanel.AutoScrollPosition.X > (R.Left + 5) * ZoomFaktor) And ((Me.PointToClient(P).X - Me.PlanPanel.Left) - PlanPanel.AutoScrollPosition.X < (R.Right + 10) * ZoomFaktor)) _
            And ((((Me.PointToClient(P).Y - Me.PlanPanel.Top) - PlanPanel.AutoScrollPosition.Y > (R.Top + 3) * ZoomFaktor) And ((Me.PointToClient(P).Y - Me.PlanPanel.Top) - PlanPanel.AutoScrollPosition.Y < (R.Bottom + 10) * ZoomFaktor))) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Only R.Y is used vertically: the hit band runs from Y+5 to Y+70 whatever R's height, and
    ''' horizontally from X+10 to Right+550.
    ''' </summary>
    Private Function CheckLine(ByVal R As Rectangle, ByVal P As Point) As Boolean

        If (((Me.PointToClient(P).X - Me.PlanPanel.Left) - PlanPanel.AutoScrollPosition.X > (R.X + 10) * ZoomFaktor) And ((Me.PointToClient(P).X - Me.PlanPanel.Left) - PlanPanel.AutoScrollPosition.X < (R.Right + 550) * ZoomFaktor)) _
            And ((((Me.PointToClient(P).Y - Me.PlanPanel.Top) - PlanPanel.AutoScrollPosition.Y > (R.Y + 5) * ZoomFaktor) And ((Me.PointToClient(P).Y - Me.PlanPanel.Top) - PlanPanel.AutoScrollPosition.Y < (R.Y + 70) * ZoomFaktor))) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same conversion as CheckModule, but against R's exact scaled bounds with no margins.
    ''' </summary>
    Private Function CheckZentrale(ByVal R As Rectangle, ByVal P As Point) As Boolean

        If (((Me.PointToClient(P).X - Me.PlanPanel.Left) - PlanPanel.AutoScrollPosition.X > R.Left * ZoomFaktor) And ((Me.PointToClient(P).X - Me.PlanPanel.Left) - PlanPanel.AutoScrollPosition.X < R.Right * ZoomFaktor)) _
            And ((((Me.PointToClient(P).Y - Me.PlanPanel.Top) - PlanPanel.AutoScrollPosition.Y > R.Top * ZoomFaktor) And ((Me.PointToClient(P).Y - Me.PlanPanel.Top) - PlanPanel.AutoScrollPosition.Y < R.Bottom * ZoomFaktor))) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function CheckFMR(ByVal R As Rectangle, ByVal P As Point) As Boolean

        If (((Me.PointToClient(P).X - Me.PlanPanel.Left) - PlanPanel.AutoScrollPosition.X > R.Left * ZoomFaktor) And ((Me.PointToClient(P).X - Me.PlanPanel.Left) - PlanPanel.AutoScrollPosition.X < R.Right * ZoomFaktor)) _
            And ((((Me.PointToClient(P).Y - Me.PlanPanel.Top) - PlanPanel.AutoScrollPosition.Y > R.Top * ZoomFaktor) And ((Me.PointToClient(P).Y - Me.PlanPanel.Top) - PlanPanel.AutoScrollPosition.Y < R.Bottom * ZoomFaktor))) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Exact horizontal bounds, with both vertical bounds shifted down by 10 before scaling.
    ''' </summary>
    Private Function CheckBox(ByVal R As Rectangle, ByVal P As Point) As Boolean

        If (((Me.PointToClient(P).X - Me.PlanPanel.Left) - PlanPanel.AutoScrollPosition.X > R.Left * ZoomFaktor) And ((Me.PointToClient(P).X - Me.PlanPanel.Left) - PlanPanel.AutoScrollPosition.X < R.Right * ZoomFaktor)) _
            And ((((Me.PointToClient(P).Y - Me.PlanPanel.Top) - PlanPanel.AutoScrollPosition.Y > (R.Top + 10) * ZoomFaktor) And ((Me.PointToClient(P).Y - Me.PlanPanel.Top) - PlanPanel.AutoScrollPosition.Y < (R.Bottom + 10) * ZoomFaktor))) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Menus are tested in form client coordinates with no panel offset, scroll or zoom, so R must
    ''' already be in form client coordinates.
    ''' </summary>
    Private Function CheckMainMenu(ByVal R As Rectangle, ByVal P As Point) As Boolean

        If ((Me.PointToClient(P).X > R.Left) And (Me.PointToClient(P).X < R.Right)) And ((Me.PointToClient(P).Y > R.Top) And (Me.PointToClient(P).Y < R.Bottom)) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function CheckSubMenu(ByVal R As Rectangle, ByVal P As Point) As Boolean

        If ((Me.PointToClient(P).X > R.Left) And (Me.PointToClient(P).X < R.Right)) And ((Me.PointToClient(P).Y > R.Top) And (Me.PointToClient(P).Y < R.Bottom)) Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Function CheckTopMenu(ByVal R As Rectangle, ByVal P As Point) As Boolean

        If ((Me.PointToClient(P).X > R.Left) And (Me.PointToClient(P).X < R.Right)) And ((Me.PointToClient(P).Y > R.Top) And (Me.PointToClient(P).Y < R.Bottom)) Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

    ''' <summary>
    ''' Rebuilds ImageList4 with exactly one image per DVProducts row, in row order, so an image
    ''' index equals the row index in the view's current order. Column 3 holds the image bytes.
    ''' </summary>
    Private Sub ReadPictures()
        ImageList4.Images.Clear()
        Dim i As Integer
        Dim myStream As MemoryStream
        Dim myBitmap As Bitmap
        Dim myReadValue As Byte()

        For i = 0 To DVProducts.Count - 1
            If Not IsDBNull(DVProducts(i)(3)) Then
                myReadValue = DVProducts(i)(3)
                myStream = New MemoryStream(myReadValue)
            Else
                ' A null value becomes an empty stream, so the single length test below handles
                ' both DBNull and a zero-length byte array.
                myReadValue = Nothing
                myStream = New MemoryStream
                myStream.SetLength(0)
            End If
            If Not myStream.Length = 0 Then
                ' The new Bitmap copies the decoded image, so it does not depend on myStream
                ' staying open, and the decoded image is disposed after the copy.
                Using decodedImage As System.Drawing.Image = Bitmap.FromStream(myStream)
                    myBitmap = New Bitmap(decodedImage)
                End Using
                ImageList4.Images.Add(myBitmap)
            Else
                ' Products without picture data get image 28 of ImageList1, which keeps the index
                ' alignment with DVProducts.
                myBitmap = CType(ImageList1.Images(28), Bitmap)
                ImageList4.Images.Add(myBitmap)
            End If
        Next
    End Sub
    ''' <summary>
    ''' LoopID is matched against LoopNR within the central. If it is not found, f is -1, indexing
    ''' throws and the Catch shows the message; the recalculation at the end still runs.
    ''' </summary>
    Private Sub CopyLoop(ByVal zID As Integer, ByVal LoopID As Integer)
        Try

            LoopViewCopy.RowFilter = "Zentrale = " & zID
            LoopViewCopy.Sort = "LoopNR"

            Dim f, typIndex As Integer
            f = LoopViewCopy.Find(LoopID)


            Dim LoopTyp As String = CStr(LoopViewCopy(f)("LoopType"))

            DView1.RowFilter = "Loop = 0 AND Zentrale = " & zID
            DView1.Sort = "MelderName"
            If DView1.Count > 0 Then
                Try
                    typIndex = DView1.Find(LoopTyp)
                Catch
                End Try
            Else
                ' With no count rows, or no row named like the loop type, nothing is copied, but
                ' marking, batteries and repaint below still run.
                typIndex = -1
            End If
            If typIndex > -1 Then
                ' Column 5 of the matching Loop = 0 row counts loops of this type. The row is
                ' found again after the increment, and if the count did not change the method
                ' returns early, skipping the reset, battery calculation and repaint at the end.
                Dim oldAnzahl As Integer = DView1(typIndex)(5)
                DView1(typIndex)(5) += 1
                typIndex = DView1.Find(LoopTyp)

                If oldAnzahl = DView1(typIndex)(5) Then Return

                Debug.WriteLine("DView1: " & DView1(typIndex)(5))

                Dim oldLoopNR As Integer = LoopViewCopy(f)("LoopNR")

                Dim x, i As Integer
                CopyLoopArray = LoopViewCopy(f).Row.ItemArray


                ' Columns 5 to 12, 17 and 18 are zeroed in the snapshot, so the new loop gets the
                ' source's other settings but not these values.
                CopyLoopArray(5) = 0
                CopyLoopArray(6) = 0
                CopyLoopArray(7) = 0
                CopyLoopArray(8) = 0
                CopyLoopArray(9) = 0
                CopyLoopArray(10) = 0
                CopyLoopArray(11) = 0
                CopyLoopArray(12) = 0
                CopyLoopArray(17) = 0
                CopyLoopArray(18) = 0
                LoopViewNummer.RowFilter = "Zentrale = " & zID & "AND LoopType = '" & LoopTyp & "'"
                LoopViewNummer.Sort = "LoopNR"
                ' The view is sorted by LoopNR ascending, so the last row is the loop of this type
                ' with the highest LoopNR, used as the copy target.
                newLoop = LoopViewNummer(LoopViewNummer.Count - 1)("LoopNR")

                Debug.WriteLine("copyloop : " & oldLoopNR & " - " & newLoop & " -pos  " & f & " cnt = " & LoopViewNummer.Count)
                x = LoopViewNummer.Find(newLoop)

                ' Columns 0 and 1 are never written, and column 1 is the LoopNR that
                ' FindNextBCMSlot reads, so the target keeps its own number. Column 13 is skipped
                ' too: for a 20-column row, columns 2 to 12 and 14 to 19 are copied.
                For i = 2 To CopyLoopArray.Length - 1
                    If i = 13 Then i = 14
                    LoopViewNummer(x).Row(i) = CopyLoopArray(i)
                Next
                ' Passes the old and new LoopNR so the detectors of the source loop can be copied
                ' onto the new loop.
                copyLoopMelder(zID, oldLoopNR, newLoop)
            End If

        Catch
            MsgBox("CopyLoop Error: " & Err.Description)
        End Try
        ' Reached after a copy, after a missing type row or after a caught error, but not after
        ' the early Return above.
        MarkModule = 0
        CalcBatteries(False)
        Me.Plan.Invalidate()
    End Sub

End Class

' Manages the loop modules of a fire alarm panel plan and the mouse handling on the plan drawing.
' AddLoop either raises the count of an existing loop-module row or builds a new row in tMelder
' from the product catalogue, and asks FindNextFreeSlot for a module slot. FillLoops places a
' number of devices onto LSN loops through AddProduct, and opens a new loop with AddLoop whenever
' a loop turns invalid. Plan_MouseDown hit-tests the panel, its modules, the extension boxes and
' each loop's category boxes to open the matching properties view or start a drag, and
' Plan_MouseUp clears the marks it sets.
Imports System.Data.OleDb
Imports System.Buffer
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports dbAutoTrack.PDFWriter
Imports Microsoft.DirectX.AudioVideoPlayback
Imports System.ComponentModel

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' ----- Drag and Drop Kompo

    Dim LFeuer() As Rectangle
    ''' <summary>
    ''' Like LFeuer, these hold one hit box per panel, indexed by the selected tab index, and
    ''' Plan_MouseDown tests them to open the extension properties.
    ''' </summary>
    Dim LErweit() As Rectangle
    Dim LGLT() As Rectangle

    Dim ModulePosition As Integer

    ''' <summary>
    ''' True only while FillLoops runs its AddProduct loop, so code elsewhere can tell
    ''' planner-driven adds from manual ones.
    ''' </summary>
    Dim PlanerFlag As Boolean
    ''' <summary>
    ''' The RowFilter on this view is replaced on each click before its Count is checked, so no
    ''' filter outlives a single hit test.
    ''' </summary>
    Dim MelderView1 As DataView
    Dim LoopView1 As DataView
    Dim LoopviewFNFS As DataView
    Dim LoopViewPlaner1 As DataView
    Dim ZViewFNFS As DataView

    ' ----- Drag and Drop Variablen

    Private DrawConnection As Boolean

    ''' <summary>
    ''' Panel index and loop index of the loop line hit in Plan_MouseDown; they matter only while
    ''' DrawConnection is True, which Plan_MouseUp resets.
    ''' </summary>
    Private DrawConnectionZ As Integer
    Private DrawConnectionL As Integer

    ''' <summary>
    ''' Adds one loop module to panel zID: if DView already holds a row for the module's ID, that
    ''' row's column 5 is incremented, otherwise a new tMelder row is filled from the catalogue
    ''' entry, after which batteries are recalculated and the Form2 grid is refreshed.
    ''' </summary>
    Public Sub AddLoop(ByVal size As Integer, ByVal zID As Long)
        Dim indexDView As Integer
        Dim indexAdd As Integer
        Dim strProdID As String

        ' A size of 0 selects the first catalogue ID and any other value selects the second;
        ' FillLoops always passes 0.
        If size = 0 Then
            strProdID = "4.998.137.277"
        Else
            strProdID = "4.998.137.278"
        End If

        DView.Sort = "MelderID"

        ' The loop module is looked up also when DView holds no rows, since a new row needs it too.
        ADDProducts.RowFilter = "Kategorie = 'Loops'"
        ADDProducts.Sort = "ID"
        indexAdd = ADDProducts.Find(strProdID)
        ' With DView empty no existing row can match, so indexDView is forced to -1 and a new row
        ' is built.
        If DView.Count > 0 Then
            strProdID = CType(ADDProducts.Item(indexAdd).Item(0), String)
            Try
                indexDView = DView.Find(strProdID)
            Catch
            End Try
        Else
            indexDView = -1
        End If

        ' A match only raises the existing count, so no new row is added and no slot is searched.
        If indexDView > -1 Then
            DView.Item(indexDView).Item(5) += 1
        Else
            Try
                ' Catalogue columns 13 to 16 hold the quiescent and alarm currents; a DBNull among
                ' them is stored as 0 so later current sums stay numeric.
                newRow1 = tMelder.NewRow

                newRow1.Item("Art") = "Loops"
                newRow1.Item("MelderID") = ADDProducts.Item(indexAdd).Item(0)
                newRow1.Item("MelderName") = ADDProducts.Item(indexAdd).Item(2)
                newRow1.Item("Loop") = 0
                newRow1.Item("Zentrale") = zID

                ' Nur für Loops
                If IsDBNull(ADDProducts.Item(indexAdd).Item(13)) Then
                    newRow1.Item("Ruhestrom") = 0
                Else
                    newRow1.Item("Ruhestrom") = ADDProducts.Item(indexAdd).Item(13)
                End If

                If IsDBNull(ADDProducts.Item(indexAdd).Item(14)) Then
                    newRow1.Item("Alarmstrom") = 0
                Else
                    newRow1.Item("Alarmstrom") = ADDProducts.Item(indexAdd).Item(14)
                End If

                If IsDBNull(ADDProducts.Item(indexAdd).Item(15)) Then
                    newRow1.Item("RuhestromAux") = 0
                Else
                    newRow1.Item("RuhestromAux") = ADDProducts.Item(indexAdd).Item(15)
                End If

                If IsDBNull(ADDProducts.Item(indexAdd).Item(16)) Then
                    newRow1.Item("AlarmstromAux") = 0
                Else
                    newRow1.Item("AlarmstromAux") = ADDProducts.Item(indexAdd).Item(16)
                End If

                newRow1.Item("LSNi") = ADDProducts.Item(indexAdd).Item(18)
                newRow1.Item("MelderText") = ADDProducts.Item(indexAdd).Item(1)
                newRow1.Item("PLtype") = ADDProducts.Item(indexAdd).Item(11)
                newRow1.Item("XArt") = ADDProducts.Item(indexAdd).Item(6)
                newRow1.Item("Vepos") = ADDProducts.Item(indexAdd).Item(19)
                newRow1.Item("Hide") = False
                newRow1.Item("HideAnzahl") = 0

                ' Out becomes True only for the three PDF codes OUT, OUTEXPO and OUTEXPB; a DBNull
                ' or any other code gives False.
                If IsDBNull(ADDProducts.Item(indexAdd).Item("PDF")) Then
                    newRow1.Item("Out") = False
                Else
                    If ADDProducts.Item(indexAdd).Item("PDF") = "OUT" Or _
                        ADDProducts.Item(indexAdd).Item("PDF") = "OUTEXPO" Or _
                        ADDProducts.Item(indexAdd).Item("PDF") = "OUTEXPB" Then
                        newRow1.Item("Out") = True
                    Else
                        newRow1.Item("Out") = False
                    End If
                End If
                ' The catalogue column 2 name is passed on, so an LSN 1500 A gets the paired-slot
                ' search in FindNextFreeSlot; the result, -1 when no slot is free, goes into
                ' MarkModule.
                MarkModule = FindNextFreeSlot(CInt(zID), ADDProducts.Item(indexAdd).Item(2))

                newRow1.Item("MelderAnzahl") = 1

                ' The row is only added to tMelder when column 5 is non-zero.
                If newRow1.Item(5) <> 0 Then
                    ' Hinzufügen
                    tMelder.Rows.Add(newRow1)
                End If

                ' zID is overwritten with the ID of the panel on the selected tab, so the
                ' plausibility check runs on the displayed panel, not necessarily on the one
                ' passed in.
                zID = ZView.Item(TabControl1.SelectedIndex).Item(0)
                CheckPlausibilities(zID)

            Catch exp As Exception
                MsgBox(Err.Description)
            End Try
        End If
        DView.Sort = "MelderID"
        ' CalcBatteries and the grid update run on both paths, because the loop module's currents
        ' change the battery load whether a row was added or a count raised.
        CalcBatteries(False)
        Form2.DataGrid1.Update()
    End Sub

    ''' <summary>
    ''' Adds Anzahl devices of product ProdID to LSN loops of panel zID, starting on an existing
    ''' valid loop and moving to a new loop each time the current one becomes invalid.
    ''' </summary>
    Public Sub FillLoops(ByVal zID As Integer, ByVal ProdID As String, ByVal Anzahl As Integer, ByVal xType As String)
        Dim lIndex As Integer
        Dim nrLoop As Integer


        LoopViewPlaner1.Sort = "LoopNR"
        LoopViewPlaner1.RowFilter = "SUBSTRING(LoopType,1,3) = 'LSN'"

        ' Loop finden
        For lIndex = 0 To LoopViewPlaner1.Count - 1
            If LoopViewPlaner1.Item(lIndex).Item("Loopvalid") = False Then
                Exit For
            End If
        Next

        ' The scan leaves lIndex at the first invalid loop, or at Count when all are valid.
        ' Example with four LSN loops: all valid gives lIndex 4 and the loop at index 3 is used;
        ' the first invalid at index 2 uses index 1; invalid at index 0 or 3 creates a new loop.
        ' An empty view also gives lIndex 0 and so creates a loop first.
        If lIndex = LoopViewPlaner1.Count - 1 Or lIndex = 0 Then
            ' Kein Loop vorhanden oder nicht valid
            ' Neuen erzeugen

            AddLoop(0, zID)

            ' jetzt noch die Nummer vom letzen LSN Loop
            nrLoop = LoopViewPlaner1.Item(LoopViewPlaner1.Count - 1).Item("LoopNR")
        Else
            ' Loop mit vorhandener Nummer suchen spart Zeit
            ' erhöhen lohnt nicht
            nrLoop = LoopViewPlaner1.Item(lIndex - 1).Item("LoopNR")
        End If

        ' PlanerFlag stays True only across the fill loop below and is reset after the last
        ' device.
        PlanerFlag = True
        ' Loop Valid.  auffüllen
        For lIndex = 0 To Anzahl - 1

            AddProduct(zID, nrLoop, ProdID, xType)

            ' Validity is checked on the loop just filled, nrLoop. The device that made it invalid
            ' is moved to a new loop.
            If LoopViewPlaner1.Item(LoopViewPlaner1.Find(nrLoop)).Item("Loopvalid") = False Then

                ' The device is removed again and placed on a freshly added loop; the new loop is
                ' taken as the last entry of the view, which is sorted by LoopNR.
                RemoveProduct(zID, nrLoop, ProdID)
                '  AddProduct führt bereits Reindexierung aus

                AddLoop(0, zID)

                ' This relies on the new loop having the highest LoopNR, so it sorts last in
                ' LoopViewPlaner1.
                nrLoop = LoopViewPlaner1.Item(LoopViewPlaner1.Count - 1).Item("LoopNR")
                AddProduct(zID, nrLoop, ProdID, xType)
                System.Diagnostics.Debug.WriteLine("FillLoops: New Loop -" & nrLoop)
            End If
        Next
        PlanerFlag = False

    End Sub

    ''' <summary>
    ''' Handles a left click on the plan: a hit on the panel body selects a module and may prepare a
    ''' drag, hits on extension boxes or loop category boxes open properties, and a hit on a loop
    ''' line starts the connection highlight.
    ''' </summary>
    Private Sub Plan_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Plan.MouseDown

        Dim lIndex As Integer
        Dim ModId As Integer
        Dim tmpRect As Rectangle
        Dim LKoordinate As Integer
        Dim size As Size
        Dim Zindex As Long
        Dim lZentraleID As Long

        PlanDragSource = "Plan"                         ' Dragsource Plan
        ' Right clicks leave PlanDragSource set but do no hit testing and reset no marks.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Exit Sub
        End If

        ' remember the item under the mouse cursor
        dragBoxFromMouseDown = Rectangle.Empty

        ' The selected tab index is used as a row index into ZView sorted by ZentraleID, so tab
        ' order must match ascending panel IDs.
        ZView.Sort = "ZentraleID"

        If ZView.Count > 0 Then
            Zindex = TabControl1.SelectedIndex
            ' Im Bereich des Bildschirms  Zentrale gedrückt
            lZentraleID = ZView.Item(TabControl1.SelectedIndex).Item(0)
            LoopView.RowFilter = "Zentrale = " & lZentraleID & " AND LoopVisible = True"

            ' Hit tests read MousePosition from the sender through late binding, while the drag
            ' box below is built from e.X and e.Y.
            If CheckZentrale(Zentrale(Zindex), New Point(sender.mouseposition.x, sender.mouseposition.y)) Then   ' Mouse auf Zentrale
                MarkZentrale = Zindex + 1
                MarkzentraleID = lZentraleID

                ' Modules are indexed from 1. When no module is hit, ModId ends at modCount(Zindex)
                ' + 1.
                For ModId = 1 To modCount(Zindex)            'loopt durch Module Zentralen
                    If CheckModule(Modules(Zindex, ModId), New Point(sender.mouseposition.x, sender.mouseposition.y)) Then       ' Mouse auf Module
                        Exit For
                    End If
                Next

                LoopView1.RowFilter = "Zentrale = " & lZentraleID
                LoopView1.Sort = "LoopPosition"

                ' ModId equals modCount + 1 when no module was hit; in that case, or when no loop
                ' sits at that LoopPosition, the panel's own properties are shown with module 0.
                If ModId = modCount(Zindex) + 1 Or LoopView1.Find(ModId) = -1 Then
                    ZentraleProperties(lZentraleID, True, 0)
                Else
                    ' Zentrale identifizieren => Devices anzeigen
                    ZentraleProperties(lZentraleID, True, ModId)
                    indexOfItemUnderMouseToDrag = ModId

                    size = SystemInformation.DragSize

                    ' The drag box is the system drag size centred on the click, e.g. a 4 by 4
                    ' drag size at (100, 50) gives a box from (98, 48); a drag starts only once
                    ' the mouse leaves it.
                    tmpRect = New Rectangle(New Point(CInt(e.X - (size.Width / 2)), _
                                                            CInt(e.Y - (size.Height / 2))), _
                                                        size)
                    dragBoxFromMouseDown = tmpRect
                End If

                MarkLine = 0
                MarkZentrale = 0
                MarkLineZ = 0

                Exit Sub
            End If

            ' Im Bereich des Bildschirms  Feuerwher gedrückt
            If CheckBox(LFeuer(Zindex), New Point(sender.mouseposition.x, sender.mouseposition.y)) Then ' LFeuer
                ' The three extension boxes are not exclusive: each one hit with matching Loop = 0
                ' rows opens its view, and processing then goes on to the loop tests.
                MelderView1.RowFilter = "Loop = 0 AND Zentrale = " & lZentraleID & " AND Art = 'Feuerwehr' "
                If MelderView1.Count > 0 Then
                    ErweiterungsProperties(lZentraleID, "Feuerwehr", True)
                End If
            End If

            If CheckBox(LErweit(Zindex), New Point(sender.mouseposition.x, sender.mouseposition.y)) Then ' LErweit
                MelderView1.RowFilter = "Loop = 0 AND Zentrale = " & lZentraleID & " AND (Art = 'Zubehör' OR Art = 'MelderErw')"
                If MelderView1.Count > 0 Then
                    ErweiterungsProperties(lZentraleID, "Zubehör", True)
                End If
            End If

            If CheckBox(LGLT(Zindex), New Point(sender.mouseposition.x, sender.mouseposition.y)) Then ' LGLT
                MelderView1.RowFilter = "Loop = 0 AND Zentrale = " & lZentraleID & " AND Art = 'GLT'"
                If MelderView1.Count > 0 Then
                    ErweiterungsProperties(lZentraleID, "GLT", True)
                End If
            End If

            ' Each visible loop of the panel is tested, first against its five category boxes,
            ' then against its line.
            For LKoordinate = 0 To LoopView.Count - 1

                For lIndex = 1 To 5

                    ' Box lIndex starts at the loop's X plus 60 per index plus 60 and is 50 by 90,
                    ' starting 35 above the line. For a loop at X = 100, box 1 spans x 220 to 270
                    ' and box 5 spans x 460 to 510. A box opens its category only if that loop's
                    ' count in columns 6 to 10 is above zero.
                    tmpRect = New Rectangle(LLoop(Zindex, LKoordinate).X + ((lIndex) * 60) + 60, LLoop(Zindex, LKoordinate).Y - 35, 50, 90)
                    If CheckBox(tmpRect, New Point(sender.mouseposition.x, sender.mouseposition.y)) Then
                        If lIndex = 1 And LoopView.Item(LKoordinate).Item(6) > 0 Then      ' Melde
                            LoopProperties(lZentraleID, LoopView.Item(LKoordinate).Item(1), "Melder", True)
                            Exit Sub
                        End If
                        If lIndex = 2 And LoopView.Item(LKoordinate).Item(7) > 0 Then      ' Koppler
                            LoopProperties(lZentraleID, LoopView.Item(LKoordinate).Item(1), "Koppler", True)
                            Exit Sub
                        End If
                        If lIndex = 3 And LoopView.Item(LKoordinate).Item(8) > 0 Then      ' Manuelle Melder
                            LoopProperties(lZentraleID, LoopView.Item(LKoordinate).Item(1), "Manuelle Melder", True)
                            Exit Sub
                        End If
                        If lIndex = 4 And LoopView.Item(LKoordinate).Item(9) > 0 Then      ' Signalgeber
                            LoopProperties(lZentraleID, LoopView.Item(LKoordinate).Item(1), "Signalgeber", True)
                            Exit Sub
                        End If
                        If lIndex = 5 And LoopView.Item(LKoordinate).Item(10) > 0 Then      ' Sonstige
                            LoopProperties(lZentraleID, LoopView.Item(LKoordinate).Item(1), "Sonstiges", True)
                            Exit Sub
                        End If
                    End If
                Next

                ' Vorsicht begrenzen mit LoopView.Count  oder break statt exit
                If CheckLine(LLoop(Zindex, LKoordinate), New Point(sender.mouseposition.x, sender.mouseposition.y)) Then
                    Exit For
                End If

            Next


            ' If the inner loop ran to completion no loop line was hit and LKoordinate equals
            ' Count, so nothing is marked.
            If LKoordinate = LoopView.Count Then
                Exit Sub
            End If

            ' Stores the hit loop and requests a repaint, then shows that loop's devices.
            DrawConnectionZ = Zindex
            DrawConnectionL = LKoordinate
            DrawConnection = True
            Plan.Invalidate()

            LoopProperties(lZentraleID, LoopView.Item(LKoordinate).Item(1), "Devices", True)
        End If
    End Sub

    ''' <summary>
    ''' Ends any connection highlight and clears every mark set on mouse down, then returns focus to
    ''' the plan panel so keyboard input reaches it.
    ''' </summary>
    Private Sub Plan_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Plan.MouseUp
        DrawConnection = False
        Plan.Invalidate()
        MarkLine = 0                'Markierung zurücknehmen
        MarkZentrale = 0             'Markierung zurücknehmen
        MarkLineZ = 0
        PlanPanel.Focus()
    End Sub

    ''' <summary>
    ''' Returns True only when ModulePosition is free in LoopViewDO and the entry on the position
    ''' before allows it. An LSN 1500 A needs a position above 2 with (position + 1) Mod 4 = 0, such
    ''' as 3, 7, 11 or 15, plus a free following position, since it uses two slots.
    ''' </summary>
    Private Function CheckFreeModule(ByVal ModulePosition As Integer, ByVal xItem As String) As Boolean
        ' check ob Loop dort schon einer liegt.

        Dim Index As Integer

        ' Every occupied position returns False at once, whatever the item.
        If LoopViewDO.Find(ModulePosition) = -1 Then    ' Moduleposition noch frei

            Index = LoopViewDO.Find(ModulePosition - 1)
            If Index = -1 Then                          ' Erster Eintrag in Loop
                If Replace(xItem, Chr(160), " ") = "LSN 1500 A" Then       ' Fall LSN 1500
                    ' Example: position 15 gives 16 Mod 4 = 0, so it is accepted if 16 is free;
                    ' position 16 gives 17 Mod 4 = 1 and is refused.
                    If ModulePosition > 2 And (ModulePosition + 1) Mod 4 = 0 Then
                        If LoopViewDO.Find(ModulePosition + 1) = -1 Then ' Moduleposition noch frei
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return True
                End If
            Else                        ' Es ist schon ein Loop Eintrag vorhanden

                ' When a predecessor exists, its column 15 must equal 1 for the position to be
                ' usable; any other value returns False.
                If LoopViewDO.Item(Index).Item(15) = 1 Then   ' Maximale Anzahl erreicht
                    If Replace(xItem, Chr(160), " ") = "LSN 1500 A" Then       ' Fall LSN 1500

                        If ModulePosition > 2 And (ModulePosition + 1) Mod 4 = 0 Then
                            If LoopViewDO.Find(ModulePosition + 1) = -1 Then ' Moduleposition noch frei
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return True
                    End If
                Else    ' Anzahl noch nicht erreicht
                    Return False
                End If
            End If
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Returns the first free module slot of panel bzID for item itemname, or -1 when none is free.
    ''' The slot count comes from the panel type and its extension.
    ''' </summary>
    Private Function FindNextFreeSlot(ByVal bzID As Integer, ByVal itemname As String) As Integer
        Dim Index As Integer
        Dim anzBCM As Integer = 3
        Dim anzSlots As Integer
        Dim ZentraleArt As Integer
        Dim indexloop As Integer
        ' check ob Loop dort schon einer liegt.

        LoopviewFNFS.RowFilter = "Zentrale = " & bzID
        LoopviewFNFS.Sort = "LoopPosition"
        ZViewFNFS.Sort = "ZentraleID"
        Index = ZViewFNFS.Find(bzID)

        anzBCM = 3

        ' Panel type 0 or 2 starts with 6 slots and any other type with 10; the three BCM groups
        ' add 12 slots each.
        ZentraleArt = CType(ZViewFNFS.Item(Index).Item(3), Integer)
        If ZentraleArt = 0 Or ZentraleArt = 2 Then
            anzSlots = 6
        Else
            anzSlots = 10
        End If

        ' Größe der Zentrale Modultyp addieren

        If ZViewFNFS.Item(Index).Item(6) = 1 Then    ' Feuerwehr paneel zusätzlich
            ' Example: type 0 with column 6 equal to 1 gives 6 + 36 + 4 = 46 slots, and column 6
            ' equal to 2 gives 50.
            anzSlots += (anzBCM * 12) + 4
        ElseIf ZViewFNFS.Item(Index).Item(6) = 2 Then ' Grenzflächen Modul
            anzSlots += (anzBCM * 12) + 8
        Else
            anzSlots += (anzBCM * 12)
        End If

        ' When FPA1200 is set, the computed count is discarded and only slots 2 to 6 are searched.
        If FPA1200 Then ' hack für sup  -  zentralen nur groß
            anzSlots = 6
        End If

        ' The search starts at slot 2, and names beginning with RMH, LSN, CZM, NZM or ANI skip it
        ' by moving the loop variable to 3.
        For indexloop = 2 To anzSlots              ' zählt bis erster freier Slot
            If indexloop = 2 And Mid(itemname, 1, 3) = "RMH" Then indexloop = 3
            If indexloop = 2 And Mid(itemname, 1, 3) = "LSN" Then indexloop = 3
            If indexloop = 2 And Mid(itemname, 1, 3) = "CZM" Then indexloop = 3
            If indexloop = 2 And Mid(itemname, 1, 3) = "NZM" Then indexloop = 3
            If indexloop = 2 And Mid(itemname, 1, 3) = "ANI" Then indexloop = 3

            If Replace(itemname, Chr(160), " ") = "LSN 1500 A" Then       ' Fall LSN 1500
                ' An LSN 1500 A only takes a slot where (slot + 1) Mod 4 = 0, i.e. 3, 7, 11, 15,
                ' 19, 23, and both that slot and the next one must be empty.
                If (indexloop + 1) Mod 4 = 0 Then   ' Slot 16,20,24
                    If LoopviewFNFS.Find(indexloop) = -1 Then ' Moduleposition noch frei
                        Index = LoopviewFNFS.Find(indexloop + 1)
                        If Index = -1 Then      ' kein Module auf der geraden slotnummer 17,21,25
                            System.Diagnostics.Debug.WriteLine("FNFS LSN 1500 = " & indexloop)
                            Return indexloop
                        End If
                    End If
                End If
            Else
                ' For other items a free slot is taken unless the slot before it holds an LSN 1500
                ' A, whose second half occupies it; non-breaking spaces are normalised before
                ' comparing.
                If LoopviewFNFS.Find(indexloop) = -1 Then ' Moduleposition
                    Index = LoopviewFNFS.Find(indexloop - 1)    ' Vorgänger mit wert suchen
                    If Index <> -1 Then
                        If Replace(LoopviewFNFS.Item(Index)("LoopType"), Chr(160), " ") <> "LSN 1500 A" Then       ' Fall LSN 1500
                            System.Diagnostics.Debug.WriteLine("FNFS SINGLE = " & indexloop)
                            Return indexloop
                        End If
                    Else
                        System.Diagnostics.Debug.WriteLine("FNFS = " & indexloop)
                        Return indexloop
                    End If
                End If
            End If
        Next

        ' Reached when every slot up to anzSlots is taken or unsuitable; callers get -1 rather
        ' than a slot number.
        Return -1
    End Function

End Class

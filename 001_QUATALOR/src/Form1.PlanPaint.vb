' Draws the installation plan of the panel selected in TabControl1 onto the Plan control and
' stores the rectangles it lays out in form-level arrays indexed by that panel. Plan_Paint reads
' one ZView row for the housing variant, sums ModuleView rows for slot, box and keypad counts, and
' walks LoopView for loop modules, loop bars and coupler boxes. It re-filters the shared
' ModuleView and LoopView many times, so their RowFilter afterwards is whatever the last step set.
' The housing is stacked top to bottom by growing the offsets space, addheight and akkuOffset.
' Modules must be rebuilt before loop modules are drawn, because their positions are looked up
' there, and the plan is resized to fit at the end.
Option Strict Off
Option Explicit On

Imports System.text
Imports System.io
Imports Microsoft.DirectX
Imports Microsoft.DirectX.AudioVideoPlayback
Imports dbAutoTrack
Imports DataSetHelper
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Set while a paint error is reported and until a paint succeeds, so the repaints that follow
    ' the message box do not report the same error again.
    Private PlanPaintError As Boolean

    ''' <summary>
    ''' Runs on every Paint of Plan. When ZView has no rows it draws a dashed placeholder box.
    ''' Otherwise it draws the full layout of the selected panel, refreshing Zentrale, Modules,
    ''' LLoop, LFeuer, LErweit, LGLT and FMRect along the way.
    ''' </summary>
    Private Sub Plan_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Plan.Paint
        Try


            ' Top Y of each stacked expansion housing, indexed by erw, plus one entry at index
            ' emptys for the display housing. The slot formulas below read these values back. The
            ' array has 11 entries, indices 0 to 10.
            Dim Offlist(10) As Integer
            ' Summed from the ADR rows further down. The housing heights in the Select Case below
            ' are computed while it is still 0.
            Dim adrnull As Integer = 0
            Dim myFormat As New StringFormat()
            myFormat.Alignment = StringAlignment.Center
            Dim gr As Graphics = e.Graphics
            gr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' The scale is set before any drawing, so every coordinate below is in unzoomed units.
            ' A ZoomFaktor of 2 doubles every drawn size and position.
            gr.ScaleTransform(ZoomFaktor, ZoomFaktor)
            gr.Clear(Color.White)
            ' Offset and ZBoxHeight are reset on each paint, so the panel always starts at Y 40.
            ' Both grow during the paint, and Offset finally decides Plan.Height.
            Offset = 0
            ZBoxHeight = 0


            ' Sorting makes the row position in ZView follow ZentraleID order. That position is
            ' then addressed by the tab index.
            ZView.Sort = "ZentraleID"

            Dim zID As Integer
            Dim sml As Boolean
            Dim emptys, space, FMREC, bcount As Integer
            Dim k As Long

            ' With no panel rows there is nothing to lay out, so only a dashed outline of a basic
            ' housing is shown, with the panel caption centred in it.
            If ZView.Count = 0 Then
                Dim MyPen As New Pen(Color.Gainsboro)
                MyPen.DashStyle = Drawing2D.DashStyle.Dash
                MyPen.Width = 1.5

                Dim miFormat As New StringFormat()
                miFormat.Alignment = StringAlignment.Center
                miFormat.LineAlignment = StringAlignment.Center

                Dim ZBox As New RectangleF(20, 40 + Offset, 100, 156)

                gr.DrawRectangle(MyPen, 20, 40 + Offset, 100, 156)
                gr.DrawString(TString("F2Label1"), drawFont, Brushes.Gainsboro, ZBox, miFormat)
                ' The pen and format were created in this branch, so they are disposed here. The
                ' shared pens and brushes used elsewhere are not.
                MyPen.Dispose()
                miFormat.Dispose()
            End If

            If ZView.Count > 0 Then
                ' The tab index Z addresses the per-panel arrays. Column 0 (zID) is the id used
                ' in every RowFilter.
                zID = ZView(TabControl1.SelectedIndex).Item(0)
                ' The same index Z selects the ZView row and the slot in every per-panel array
                ' (Zentrale, modCount, Overload, Batteries, Modules, LLoop).
                Dim Z As Long = TabControl1.SelectedIndex
                ' Form-level totals, rebuilt on each paint. Item(3) is compared against the same
                ' values as Art in the filter, and Item(5) is added up as a quantity.
                icount = 0
                lcount = 0
                AllCount = 0
                ModuleView.RowFilter = "Loop = 0 AND Zentrale = " & zID & " AND (Art = 'Interface' OR Art = 'Loops')"
                For CountView As Long = 0 To ModuleView.Count - 1
                    If ModuleView.Item(CountView).Item(3) = "Interface" Then
                        icount += ModuleView.Item(CountView).Item(5)
                    End If
                    If ModuleView.Item(CountView).Item(3) = "Loops" Then
                        lcount += ModuleView.Item(CountView).Item(5)
                    End If
                Next

                AllCount = lcount + icount

                ' Caps the number of loop modules drawn in slots. For example, 30 loops plus 20
                ' interfaces gives 50, which is cut to 46; it is later also cut to LoopView.Count.
                If AllCount > 46 Then AllCount = 46

                ' Computing Offset from empty positions
                emptys = ZView(Z).Item(5)
                ' ZView column 3 selects the housing variant. 0 means wall only, 1 means wall and
                ' sml, 2 means neither, and 3 means sml only.
                If ZView(Z).Item(3) = 1 Or ZView(Z).Item(3) = 3 Then ' cross info module
                    sml = True
                Else
                    sml = False
                End If
                If ZView(Z).Item(3) = 0 Or ZView(Z).Item(3) = 1 Then ' cross wall module
                    Wallmounted = True
                Else
                    Wallmounted = False
                End If

                ' Each variant places the main housing at (20, 40) and builds it from 52-high
                ' strips. 0 and 2 give three strips (156 high) with 6 slots. 1 gives four strips
                ' (208 high) with 10 slots. 3 gives three strips, two of them slot strips, with 10
                ' slots. Any other value leaves Zentrale(Z), modCount(Z) and space as they were.
                Select Case ZView(Z).Item(3)
                    Case 0, 2 ' ein Akkuträger
                        Zentrale(Z) = New Rectangle(20, 40 + Offset, 100, 156)
                        ' A red frame marks an overloaded panel. Only variant 1 also takes
                        ' Overload1 into account.
                        If Overload(Z) = True Then
                            gr.DrawRectangle(RedMarker, Zentrale(Z))
                        Else
                            gr.DrawRectangle(Pens.Gray, Zentrale(Z))
                        End If
                        gr.DrawImage(PanelDisplay, Zentrale(Z).X, Zentrale(Z).Y, 100, 52)
                        gr.DrawImage(PanelSlots, Zentrale(Z).X, Zentrale(Z).Y + 52, 100, 52)
                        gr.DrawImage(PanelAkku, Zentrale(Z).X, Zentrale(Z).Y + 104, 100, 52)
                        modCount(Z) = 6
                        ' Starting height of the grey outer frame drawn at the end. It only grows
                        ' from here, never shrinks.
                        ZBoxHeight = 186
                        space = 10
                    Case 1 ' 2 Akkuträger
                        Zentrale(Z) = New Rectangle(20, 40 + Offset, 100, 208 + adrnull * 52)
                        If Overload(Z) = True Or Overload1(Z) = True Then
                            gr.DrawRectangle(RedMarker, Zentrale(Z))
                        Else
                            gr.DrawRectangle(Pens.Gray, Zentrale(Z))
                        End If
                        gr.DrawImage(PanelDisplay, Zentrale(Z).X, Zentrale(Z).Y, 100, 52)
                        gr.DrawImage(PanelSlots, Zentrale(Z).X, Zentrale(Z).Y + 52, 100, 52)
                        gr.DrawImage(PanelSlots, Zentrale(Z).X, Zentrale(Z).Y + 104, 100, 52)
                        gr.DrawImage(PanelAkku, Zentrale(Z).X, Zentrale(Z).Y + 156, 100, 52)
                        modCount(Z) = 10
                        ZBoxHeight = 298
                        space = 10
                    Case 3 ' ein Akkuträger groß
                        Zentrale(Z) = New Rectangle(20, 40 + Offset, 100, 156 + adrnull * 52)
                        If Overload(Z) = True Then
                            gr.DrawRectangle(RedMarker, Zentrale(Z))
                        Else
                            gr.DrawRectangle(Pens.Gray, Zentrale(Z))
                        End If
                        gr.DrawImage(PanelDisplay, Zentrale(Z).X, Zentrale(Z).Y, 100, 52)
                        gr.DrawImage(PanelSlots, Zentrale(Z).X, Zentrale(Z).Y + 52, 100, 52)
                        gr.DrawImage(PanelSlots, Zentrale(Z).X, Zentrale(Z).Y + 104, 100, 52)
                        modCount(Z) = 10
                        ZBoxHeight = 246
                        space = 10
                End Select


                ' Adr Box zeichnen
                ModuleView.RowFilter = "Zentrale = " & zID & " AND (PLtype = 'ADR')"
                ' Adds up the ADR quantities so the indicator row below knows how many to show as
                ' filled.
                For CountView As Long = 0 To ModuleView.Count - 1
                    adrnull += ModuleView.Item(CountView).Item(5)
                Next

                ' There are always four indicator positions, 20 apart, 24 above the housing. The
                ' first adrnull are filled and the rest are empty. For example, adrnull 2 fills
                ' positions 0 and 1 and leaves 2 and 3 empty. A count above 4 still shows only
                ' four.
                For adrcount As Long = 0 To 3 Step 1
                    If adrcount < adrnull Then
                        gr.DrawImage(PanelADC, Zentrale(Z).X + 11 + adrcount * 20, Zentrale(Z).Y - 24, 16, 21)
                    Else
                        gr.DrawImage(PanelADCLeer, Zentrale(Z).X + 11 + adrcount * 20, Zentrale(Z).Y - 24, 16, 21)
                    End If
                Next adrcount
                ' The caption suffix is chosen by the FPA1200 flag first and by CheckMPCA only
                ' when that flag is off.
                If FPA1200 = True Then
                    gr.DrawString(TString("F2Label1") & "  (FPA-1200) ", drawFont, Brushes.Black, Zentrale(Z).X + 5, Zentrale(Z).Y - 40)
                Else
                    If CheckMPCA.Checked = True Then
                        gr.DrawString(TString("F2Label1") & "  (MPC-A) ", drawFont, Brushes.Black, Zentrale(Z).X + 5, Zentrale(Z).Y - 40)
                    Else
                        gr.DrawString(TString("F2Label1") & "  (MPC-B) ", drawFont, Brushes.Black, Zentrale(Z).X + 5, Zentrale(Z).Y - 40)
                    End If
                End If
                ' ZView column 1 is printed as the panel name, 150 to the right of the caption.
                gr.DrawString(ZView(Z).Item(1), drawFont, Brushes.Gray, Zentrale(Z).X + 150, Zentrale(Z).Y - 40)

                ' Schatten

                gr.DrawLine(SchattenLinie, Zentrale(Z).X + 3, Zentrale(Z).Bottom + 4, Zentrale(Z).Right + 3, Zentrale(Z).Bottom + 4)
                gr.DrawLine(SchattenLinie, Zentrale(Z).Right + 3, Zentrale(Z).Bottom, Zentrale(Z).Right + 3, Zentrale(Z).Top + 3)

                ' bei FBF-2010 + Tue : empty*wert, hier 12
                If emptys > 0 Then

                    ' Each expansion housing adds 12 slots to the base count. For example, sml
                    ' with emptys 2 gives 10 + 24 = 34, while non-sml gives 6 + 24 = 30.
                    If sml = True Then
                        modCount(Z) = 10 + emptys * 12
                    Else
                        modCount(Z) = 6 + emptys * 12
                    End If

                    space = 10


                    ' Expansion housings are stacked below the main one, starting at
                    ' Zentrale.Bottom + space. Wall housings are 208 high and others 156, each
                    ' followed by a 10 gap. For example, a non-wall panel with Y 40, Height 156
                    ' and emptys 2 puts the first housing at 206 with space now 176, and the
                    ' second at 372 with space now 342.
                    For erw = 0 To emptys - 1

                        If Wallmounted = True Then
                            gr.DrawImage(PanelSlots, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + space, 100, 52)
                            gr.DrawImage(PanelSlots, Zentrale(Z).X, Zentrale(Z).Y + 52 + Zentrale(Z).Height + space, 100, 52)
                            gr.DrawImage(PanelSlots, Zentrale(Z).X, Zentrale(Z).Y + 104 + Zentrale(Z).Height + space, 100, 52)
                            gr.DrawImage(PanelAkku, Zentrale(Z).X, Zentrale(Z).Y + 156 + Zentrale(Z).Height + space, 100, 52)
                            gr.DrawLine(SchattenLinie, Zentrale(Z).X + 3, Zentrale(Z).Y + 208 + Zentrale(Z).Height + space + bcount * 52 + 3, Zentrale(Z).Right + 3, Zentrale(Z).Y + 208 + Zentrale(Z).Height + space + bcount * 52 + 3)
                            gr.DrawLine(SchattenLinie, Zentrale(Z).Right + 3, Zentrale(Z).Y + 208 + Zentrale(Z).Height + space + bcount * 52, Zentrale(Z).Right + 3, Zentrale(Z).Y + Zentrale(Z).Height + space + 3)
                            ' Records the top of this expansion housing. The slot rectangles for
                            ' slots 11 and up (sml) or 7 and up (non-sml) are positioned from it.
                            Offlist(erw) = Zentrale(Z).Y + Zentrale(Z).Height + space
                            space = space + 208 + 10
                        Else
                            gr.DrawImage(PanelSlots, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + space, 100, 52)
                            gr.DrawImage(PanelSlots, Zentrale(Z).X, Zentrale(Z).Y + 52 + Zentrale(Z).Height + space, 100, 52)
                            gr.DrawImage(PanelSlots, Zentrale(Z).X, Zentrale(Z).Y + 104 + Zentrale(Z).Height + space, 100, 52)
                            gr.DrawLine(SchattenLinie, Zentrale(Z).X + 3, Zentrale(Z).Y + 156 + Zentrale(Z).Height + space + bcount * 52 + 3, Zentrale(Z).Right + 3, Zentrale(Z).Y + 156 + Zentrale(Z).Height + space + bcount * 52 + 3)
                            gr.DrawLine(SchattenLinie, Zentrale(Z).Right + 3, Zentrale(Z).Y + 156 + Zentrale(Z).Height + space + bcount * 52, Zentrale(Z).Right + 3, Zentrale(Z).Y + Zentrale(Z).Height + space + 3)
                            Offlist(erw) = Zentrale(Z).Y + Zentrale(Z).Height + space
                            space = space + 156 + 10
                        End If
                    Next erw
                End If

                'display
                If ZView(Z).Item(6) = 1 Then
                    ' ZView column 6 adds a display housing below the expansions. Value 1 is one
                    ' slot strip with 4 slots, and value 2 (handled next) is two slot strips with
                    ' 8 slots.
                    gr.DrawImage(PanelDisplay, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + space, 100, 52)
                    gr.DrawImage(PanelSlots, Zentrale(Z).X, Zentrale(Z).Y + 52 + Zentrale(Z).Height + space, 100, 52)
                    gr.DrawImage(PanelAkku, Zentrale(Z).X, Zentrale(Z).Y + 104 + Zentrale(Z).Height + space, 100, 52)
                    If sml = False Then
                        ' The stored Offlist value is shifted by -52 here and +52 for sml, so the
                        ' slot formula lands on the slot strip. For example, non-sml with emptys 0
                        ' gives m 7 to 10, eOffset 0, and row Int(((m+1) Mod 12)/4) = 2. That
                        ' yields Y = (top - 52) + 104 + 18 = top + 70, which is inside the strip
                        ' at top + 52.
                        modCount(Z) = 6 + emptys * 12 + 4
                        Offlist(emptys) = Zentrale(Z).Y + Zentrale(Z).Height + space - 52
                    Else
                        modCount(Z) = 10 + emptys * 12 + 4
                        Offlist(emptys) = Zentrale(Z).Y + Zentrale(Z).Height + space + 52
                    End If
                    space = space + 156 + 10
                End If


                ' Value 2 draws a display and two slot strips, plus a battery strip on wall
                ' housings. Offlist is the housing top for non-sml and top + 52 for sml, matching
                ' the row terms used in the slot formulas.
                If ZView(Z).Item(6) = 2 Then
                    If Wallmounted = True Then
                        gr.DrawImage(PanelDisplay, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + space, 100, 52)
                        gr.DrawImage(PanelSlots, Zentrale(Z).X, Zentrale(Z).Y + 52 + Zentrale(Z).Height + space, 100, 52)
                        gr.DrawImage(PanelSlots, Zentrale(Z).X, Zentrale(Z).Y + 104 + Zentrale(Z).Height + space, 100, 52)
                        gr.DrawImage(PanelAkku, Zentrale(Z).X, Zentrale(Z).Y + 156 + Zentrale(Z).Height + space, 100, 52)
                        If sml = False Then
                            modCount(Z) = 6 + emptys * 12 + 8
                            Offlist(emptys) = Zentrale(Z).Y + Zentrale(Z).Height + space
                        Else
                            modCount(Z) = 10 + emptys * 12 + 8
                            Offlist(emptys) = Zentrale(Z).Y + Zentrale(Z).Height + space + 52
                        End If
                        space = space + 208 + 10
                    Else
                        gr.DrawImage(PanelDisplay, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + space, 100, 52)
                        gr.DrawImage(PanelSlots, Zentrale(Z).X, Zentrale(Z).Y + 52 + Zentrale(Z).Height + space, 100, 52)
                        gr.DrawImage(PanelSlots, Zentrale(Z).X, Zentrale(Z).Y + 104 + Zentrale(Z).Height + space, 100, 52)
                        If sml = False Then
                            modCount(Z) = 6 + emptys * 12 + 8
                            Offlist(emptys) = Zentrale(Z).Y + Zentrale(Z).Height + space
                        Else
                            modCount(Z) = 10 + emptys * 12 + 8
                            Offlist(emptys) = Zentrale(Z).Y + Zentrale(Z).Height + space + 52
                        End If
                        space = space + 156 + 10
                    End If
                End If



                ' Erweiterungsboxen zeichnen

                Dim Leerfeld, addheight, akkuOffset As Integer
                ' addheight and akkuOffset both start at the height used so far. addheight tracks
                ' the running bottom for everything that follows. akkuOffset is only the base the
                ' battery images are placed from, and it grows by 32 per box where addheight grows
                ' by 30.
                Leerfeld = 0
                addheight = space
                akkuOffset = space

                ' There are three passes: Feuerwehr, then Zubehör or MelderErw, then GLT. A pass
                ' with matching rows draws a 26-high box with the summed quantity and stores its
                ' rectangle in LFeuer, LErweit or LGLT. A pass without rows draws nothing and
                ' leaves that rectangle unchanged. Two shown boxes, for example, add 60 to
                ' addheight and 64 to akkuOffset.
                For i As Long = 0 To 2

                    If i = 0 Then ModuleView.RowFilter = "Loop = 0 AND Zentrale = " & zID & " AND Art = 'Feuerwehr' "
                    If i = 1 Then ModuleView.RowFilter = "Loop = 0 AND Zentrale = " & zID & " AND (Art = 'Zubehör'  OR Art = 'MelderErw') " : Leerfeld = 0
                    If i = 2 Then ModuleView.RowFilter = "Loop = 0 AND Zentrale = " & zID & " AND Art = 'GLT'  " : Leerfeld = 0

                    If (ModuleView.Count > 0) Then
                        ' ErwPen is shared, so its dash style is set here before every use.
                        ErwPen.DashStyle = Drawing2D.DashStyle.Dash
                        For j As Long = 0 To ModuleView.Count - 1
                            Leerfeld += ModuleView.Item(j).Item(5)
                        Next

                        gr.FillRectangle(Brushes.WhiteSmoke, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + addheight, 100, 26)
                        gr.FillRectangle(Brushes.LightGray, Zentrale(Z).X + 70, Zentrale(Z).Y + Zentrale(Z).Height + addheight, 30, 26)
                        gr.DrawRectangle(ErwPen, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + addheight, 100, 26)
                        ' The summed quantity goes into the light grey right part of the box (X +
                        ' 70 to X + 100). The caption is written in the left 70 units.
                        gr.DrawString(Leerfeld, drawFont, Brushes.Black, Zentrale(Z).X + 72, Zentrale(Z).Y + Zentrale(Z).Height + addheight + 7)


                        If i = 0 Then
                            gr.DrawString(TString("EIcon1"), drawFontmini, Brushes.Gray, New RectangleF(Zentrale(Z).X + 3, Zentrale(Z).Y + Zentrale(Z).Height + addheight + 2, 70, 22))
                            LFeuer(Z) = New Rectangle(Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + addheight, 100, 26)
                            akkuOffset = akkuOffset + 32
                            addheight = addheight + 30
                        End If

                        If i = 1 Then
                            gr.DrawString(TString("EIcon2"), drawFontmini, Brushes.Gray, New RectangleF(Zentrale(Z).X + 3, Zentrale(Z).Y + Zentrale(Z).Height + addheight + 2, 70, 22))
                            LErweit(Z) = New Rectangle(Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + addheight, 100, 26)
                            akkuOffset = akkuOffset + 32
                            addheight = addheight + 30
                        End If


                        If i = 2 Then
                            gr.DrawString(TString("EIcon3"), drawFontmini, Brushes.Gray, New RectangleF(Zentrale(Z).X + 3, Zentrale(Z).Y + Zentrale(Z).Height + addheight + 2, 70, 22))
                            LGLT(Z) = New Rectangle(Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + addheight, 100, 26)
                            akkuOffset = akkuOffset + 32
                            addheight = addheight + 30
                        End If

                    End If
                Next i

                ' Akkus zeichnen
                If Wallmounted = True Then
                    ' Each loop step handles two batteries: a full pair is drawn as one 104-high
                    ' image and a leftover single as a 52-high one. The start value sets how many
                    ' batteries are counted as already shown in the housings. For wall housings,
                    ' emptys is also taken off Batteries(Z). For example, wall, column 6 = 0,
                    ' Batteries 6 and emptys 1 gives bcount 1 and 3, and two big images at
                    ' akkuOffset and akkuOffset + 104.
                    If ZView(Z).Item(6) = 1 Or ZView(Z).Item(6) = 2 Then
                        For bcount = 2 To Batteries(Z) - emptys - 1 Step 2
                            If (bcount + 1) < (Batteries(Z) - emptys) Then
                                ' Starting at 2, the -104 cancels the first pair. So bcount 2 is
                                ' drawn at akkuOffset, and bcount 4 as a single at akkuOffset -
                                ' 104 + 208 = akkuOffset + 104, directly under it.
                                gr.DrawImage(PanelAkkuBig, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + akkuOffset - 104 + (bcount \ 2) * 104, 100, 104)
                                addheight += 104
                            Else
                                gr.DrawImage(PanelAkku, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + akkuOffset - 104 + bcount * 52, 100, 52)
                                addheight += 52
                            End If
                        Next bcount
                    Else
                        ' Starting at 1, (bcount \ 2) * 104 puts bcount 1 at akkuOffset and bcount
                        ' 3 at +104. A single is drawn at -52 + bcount * 52, so bcount 3 also
                        ' lands at +104.
                        For bcount = 1 To Batteries(Z) - emptys - 1 Step 2
                            If (bcount + 1) < (Batteries(Z) - emptys) Then
                                gr.DrawImage(PanelAkkuBig, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + akkuOffset + (bcount \ 2) * 104, 100, 104)
                                addheight += 104
                            Else
                                gr.DrawImage(PanelAkku, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + akkuOffset - 52 + bcount * 52, 100, 52)
                                addheight += 52
                            End If
                        Next bcount
                    End If
                Else
                    If sml = False Then
                        If ZView(Z).Item(6) = 1 Then
                            For bcount = 2 To Batteries(Z) - 1 Step 2
                                If (bcount + 1) < Batteries(Z) Then
                                    gr.DrawImage(PanelAkkuBig, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + akkuOffset - 104 + (bcount \ 2) * 104, 100, 104)
                                    addheight += 104
                                Else
                                    gr.DrawImage(PanelAkku, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + akkuOffset - 104 + bcount * 52, 100, 52)
                                    addheight += 52
                                End If
                            Next bcount
                        Else
                            ' Same pairing as the wall branch, but without subtracting emptys.
                            ' When Batteries(Z) is at or below the start value the loop does not
                            ' run and nothing is added to addheight.
                            For bcount = 1 To Batteries(Z) - 1 Step 2
                                If (bcount + 1) < Batteries(Z) Then
                                    gr.DrawImage(PanelAkkuBig, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + akkuOffset + (bcount \ 2) * 104, 100, 104)
                                    addheight += 104
                                Else
                                    gr.DrawImage(PanelAkku, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + akkuOffset - 52 + bcount * 52, 100, 52)
                                    addheight += 52
                                End If
                            Next bcount
                        End If
                    Else
                        If ZView(Z).Item(6) = 1 Then
                            For bcount = 1 To Batteries(Z) - 1 Step 2
                                If (bcount + 1) < Batteries(Z) Then
                                    gr.DrawImage(PanelAkkuBig, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + akkuOffset + (bcount \ 2) * 104, 100, 104)
                                    addheight += 104
                                Else
                                    gr.DrawImage(PanelAkku, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height - 52 + akkuOffset + bcount * 52, 100, 52)
                                    addheight += 52
                                End If
                            Next bcount
                        Else
                            ' Starting at 0, no battery is counted as already shown. A single at
                            ' bcount 2 goes to akkuOffset + 104, under the first pair.
                            For bcount = 0 To Batteries(Z) - 1 Step 2
                                If (bcount + 1) < Batteries(Z) Then
                                    gr.DrawImage(PanelAkkuBig, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + akkuOffset + (bcount \ 2) * 104, 100, 104)
                                    addheight += 104
                                Else
                                    gr.DrawImage(PanelAkku, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + akkuOffset + bcount * 52, 100, 52)
                                    addheight += 52
                                End If
                            Next bcount
                        End If
                    End If

                    ' An extra battery strip is drawn at the current bottom when EmptyPSF is set;
                    ' this is done only for non-wall housings.
                    If EmptyPSF(Z) > 0 Then
                        gr.DrawImage(PanelAkku, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + addheight, 100, 52)
                        addheight = addheight + 52
                    End If
                End If


                ' Keypad rows are matched on MelderID equal to RemoteKeyPad. Only the first
                ' matching row is read, and its column 5 gives how many keypad images to stack,
                ' each 52 high at a 54 pitch and recorded in FMRect(FMREC).
                Dim FilterFM As String = "Loop = 0 AND Zentrale = " & zID & " AND MelderID = '" & RemoteKeyPad & "' "
                ModuleView.RowFilter = FilterFM

                ' Leaves a 5-unit gap between the housing stack and the keypads.
                addheight = addheight + 5
                If ModuleView.Count > 0 Then
                    If ((ModuleView.Item(0).Item(5)) > 0) Then
                        For k = 0 To ModuleView.Item(0).Item(5) - 1
                            gr.DrawImage(PanelFMR, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + addheight, 100, 52)
                            FMRect(FMREC) = New Rectangle(Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + addheight, 100, 52)
                            addheight = addheight + 54
                            FMREC = FMREC + 1
                        Next k
                    End If
                Else
                    FMREC = 0
                End If

                ' The EXP rows use the same layout. FMREC is not reset, so their rectangles are
                ' appended after the plain keypads in FMRect.
                FilterFM = "Loop = 0 AND Zentrale = " & zID & " AND MelderID = '" & RemoteKeyPad & "EXP' "
                ModuleView.RowFilter = FilterFM

                If ModuleView.Count > 0 Then
                    If ((ModuleView.Item(0).Item(5)) > 0) Then
                        For k = 0 To ModuleView.Item(0).Item(5) - 1
                            gr.DrawImage(PanelFMR, Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + addheight, 100, 52)
                            FMRect(FMREC) = New Rectangle(Zentrale(Z).X, Zentrale(Z).Y + Zentrale(Z).Height + addheight, 100, 52)
                            addheight = addheight + 54
                            FMREC = FMREC + 1
                        Next k
                    End If
                End If

                ' Grows the frame height to cover the stack. bcount holds what the battery loop
                ' left: one step past its last pass, or its start value if it never ran, or 0 when
                ' no battery loop was run. For example, Y 40, Height 156, space 10, bcount 0 and
                ' no keypads gives 414.
                If Zentrale(Z).Y + (208) + Zentrale(Z).Height + space + bcount * 52 + FMREC * 54 > ZBoxHeight Then
                    ZBoxHeight = Zentrale(Z).Y + (208) + Zentrale(Z).Height + space + bcount * 52 + FMREC * 54
                End If

                ' MarkZentrale is 1-based. The frame is drawn before Height is widened just below,
                ' so it outlines only the main housing.
                If Z = MarkZentrale - 1 Then
                    gr.DrawRectangle(ActiveMarker, Zentrale(MarkZentrale - 1).X, Zentrale(MarkZentrale - 1).Y, Zentrale(MarkZentrale - 1).Width, Zentrale(MarkZentrale - 1).Height)
                End If

                ' Höhe der Zentralebox anpassen
                Zentrale(Z).Height = Zentrale(Z).Height + space - 10
                ' Modulare Slots Rectangle (Zur Position der Module in der DB)

                For m As Long = 1 To modCount(Z)
                    ' Height has now been widened by the expansion stack less its trailing gap.
                    ' Slots 1 and 2 sit on the top strip at Y + 20, with slot 2 at X + 40. Every
                    ' other slot gets a 15-square rectangle that the loop modules and the
                    ' connection arrow use.
                    If m = 1 Or m = 2 Then
                        Modules(Z, m) = New Rectangle(Zentrale(Z).X + 20 + (((m - 1) Mod 4) * 20), Zentrale(Z).Y + 20 + Int((m - 1) / 4) * 52, 15, 15)
                    Else
                        ' With a two-strip display housing the last 8 slots go there. For non-sml
                        ' with emptys 0 (modCount 14), m 7 to 14 gives eOffset 0 and row
                        ' Int(((m-3) Mod 12)/4), which is 1 for m 7 to 10 and 2 for m 11 to 14.
                        ' That puts them on the strips at top + 52 and top + 104.
                        If ZView(Z).Item(6) = 2 And m > (modCount(Z) - 8) Then
                            If sml = True Then
                                ' For sml the row term uses m + 1 because Offlist already holds
                                ' top + 52. For example, m 11 to 14 gives row 0 at top + 70, and m
                                ' 15 to 18 gives row 1 at top + 122.
                                eOffset = CInt(((m + 1) \ 12) - 1)
                                Modules(Z, m) = New Rectangle(Zentrale(Z).X + 10 + (((m - 11) Mod 4) * 20), Offlist(eOffset) + Int(((m + 1) Mod 12) / 4) * 52 + 18, 15, 15)
                            Else
                                eOffset = CInt(((m + 5) \ 12) - 1)
                                Modules(Z, m) = New Rectangle(Zentrale(Z).X + 10 + (((m - 7) Mod 4) * 20), Offlist(eOffset) + Int(((m - 3) Mod 12) / 4) * 52 + 18, 15, 15)
                            End If
                        Else
                            ' With a one-strip display housing only the last 4 slots go there.
                            ' Non-sml m 7 to 10 gives eOffset 0, X steps 0, 20, 40, 60 from (m-7)
                            ' Mod 4, and Y equal to Offlist(0) + 104 + 18.
                            If ZView(Z).Item(6) = 1 And m > (modCount(Z) - 4) Then
                                If sml = True Then
                                    eOffset = CInt(((m + 1) \ 12) - 1)
                                    Modules(Z, m) = New Rectangle(Zentrale(Z).X + 10 + (((m - 11) Mod 4) * 20), Offlist(eOffset) + Int(((m + 1) Mod 12) / 4) * 52 + 18, 15, 15)
                                Else
                                    eOffset = CInt(((m + 5) \ 12) - 1)
                                    Modules(Z, m) = New Rectangle(Zentrale(Z).X + 10 + (((m - 7) Mod 4) * 20), Offlist(eOffset) + Int(((m + 1) Mod 12) / 4) * 52 + 18, 15, 15)
                                End If
                            Else

                                ' Base slots fill the main housing strips from Y + 70, four per
                                ' row, 52 apart: slots 3 to 10 for sml and 3 to 6 otherwise. For
                                ' example, m 7 (sml) gives (7-3) Mod 4 = 0 and row 1, which is X +
                                ' 10 and Y + 122.
                                If sml = True Then
                                    If m <= 10 Then
                                        Modules(Z, m) = New Rectangle(Zentrale(Z).X + 10 + (((m - 3) Mod 4) * 20), Zentrale(Z).Y + 70 + Int((m - 3) / 4) * 52, 15, 15)
                                    Else
                                        ' Each expansion housing holds 12 slots, three rows of
                                        ' four. For sml, m 11 to 22 gives eOffset 0 and m 23 gives
                                        ' 1; m 22 gives row Int(11/4) = 2, so Y = Offlist(0) +
                                        ' 122.
                                        eOffset = CInt(((m + 1) \ 12) - 1)
                                        Modules(Z, m) = New Rectangle(Zentrale(Z).X + 10 + (((m - 11) Mod 4) * 20), Offlist(eOffset) + Int(((m + 1) Mod 12) / 4) * 52 + 18, 15, 15)
                                    End If
                                Else
                                    If m <= 6 Then
                                        Modules(Z, m) = New Rectangle(Zentrale(Z).X + 10 + (((m - 3) Mod 4) * 20), Zentrale(Z).Y + 70 + Int((m - 3) / 4) * 52, 15, 15)
                                    Else
                                        ' Non-sml counts are shifted by 4 relative to sml. m 7 to
                                        ' 18 belong to expansion 0, m 19 starts expansion 1, and m
                                        ' 7 is row 0 at Offlist(0) + 18.
                                        eOffset = CInt(((m + 5) \ 12) - 1)
                                        Modules(Z, m) = New Rectangle(Zentrale(Z).X + 10 + (((m - 7) Mod 4) * 20), Offlist(eOffset) + Int(((m + 5) Mod 12) / 4) * 52 + 18, 15, 15)
                                    End If

                                End If
                            End If
                        End If
                    End If
                Next m


                ' Loops zeichnen
                '***************
                LoopView.RowFilter = "Zentrale = " & zID

                ' ModulePen is shared and restyled before each use. This dash-dot outline marks
                ' slot 2 on the top strip; Int(0.25) is 0, so the row term vanishes.
                ModulePen.Width = 1
                ModulePen.Color = Color.Gray
                ModulePen.DashStyle = Drawing2D.DashStyle.DashDot
                gr.DrawRectangle(ModulePen, Zentrale(Z).X + 20 + 20, Zentrale(Z).Y + 19 + CInt(Int(0.25)) * 52, 15, 15)
                '*****
                If AllCount > LoopView.Count Then AllCount = LoopView.Count
                ' Each of the first AllCount loop rows is coloured by the first three characters
                ' of column 2 and drawn at the slot given by column 13. Slots 1 and 2 get a
                ' coloured dashed outline, and the rest get a filled Modules rectangle with the
                ' slot number.
                For n As Long = 1 To AllCount
                    ModulePosition = LoopView(n - 1).Item(13)

                    Dim ModuleStype As String = Mid(LoopView(n - 1).Item(2), 1, 3)

                    If ModuleStype = "LSN" Then
                        ModuleColor = Moongreen
                    ElseIf ModuleStype = "NZM" OrElse ModuleStype = "CZM" Then
                        ModuleColor = BlauHell
                    ElseIf ModuleStype = "BCM" Then
                        ModuleColor = Brushes.Orange
                    Else
                        ModuleColor = Brushes.Yellow
                    End If

                    If ModulePosition = 1 Or ModulePosition = 2 Then
                        ModulePen.Width = 2
                        ModulePen.Color = ModuleColor.Color
                        ModulePen.DashStyle = Drawing2D.DashStyle.Dash
                        gr.DrawRectangle(ModulePen, Zentrale(Z).X + 20 + ((ModulePosition - 1) Mod 4) * 20, Zentrale(Z).Y + 20 + CInt(Int((ModulePosition - 1) / 4)) * 52, 15, 15)
                        gr.DrawString(LoopView(n - 1).Item(13), drawFontmini, Brushes.Black, Zentrale(Z).X + 22 + ((ModulePosition - 1) Mod 4) * 20, Zentrale(Z).Y + 20 + Int((ModulePosition - 1) / 4) * 52)
                    Else ' m > 3
                        ' Non-breaking spaces (Chr(160)) are turned into spaces before comparing.
                        ' This type is drawn hatched and 36 wide, covering its own slot and the
                        ' next one 20 to the right, with a divider at 18.
                        If Replace(LoopView(n - 1).Item(2), Chr(160), " ") = "LSN 1500 A" Then
                            gr.FillRectangle(Schraffiert1500, Modules(Z, ModulePosition).X, Modules(Z, ModulePosition).Y, 36, 15)
                            gr.DrawLine(Pens.Gray, Modules(Z, ModulePosition).X + 18, Modules(Z, ModulePosition).Y, Modules(Z, ModulePosition).X + 18, Modules(Z, ModulePosition).Y + 15)
                        Else
                            gr.FillRectangle(ModuleColor, Modules(Z, ModulePosition))
                        End If
                        gr.DrawString(LoopView(n - 1).Item(13), drawFontmini, Brushes.Black, Modules(Z, ModulePosition).X + 1, Modules(Z, ModulePosition).Y + 2)

                        ' A null Loesch value is skipped. A positive value adds a 6-unit blue
                        ' corner triangle, the same mark the next type check draws.
                        If Not IsDBNull(LoopView(n - 1).Item("Loesch")) Then
                            If LoopView(n - 1).Item("Loesch") > 0 Then
                                gr.FillPolygon(Brushes.RoyalBlue, New Point() {New Point(Modules(Z, ModulePosition).X, Modules(Z, ModulePosition).Y), New Point(Modules(Z, ModulePosition).X + 6, Modules(Z, ModulePosition).Y), New Point(Modules(Z, ModulePosition).X, Modules(Z, ModulePosition).Y + 6)})
                            End If
                        End If

                        If Replace(LoopView(n - 1).Item(2), Chr(160), " ") = "RMH 0002 A EA" Then
                            gr.FillPolygon(Brushes.RoyalBlue, New Point() {New Point(Modules(Z, ModulePosition).X, Modules(Z, ModulePosition).Y), New Point(Modules(Z, ModulePosition).X + 6, Modules(Z, ModulePosition).Y), New Point(Modules(Z, ModulePosition).X, Modules(Z, ModulePosition).Y + 6)})
                        End If
                    End If

                Next n


                ' Loops zeichnen
                LoopView.RowFilter = "Zentrale = " & zID & " AND LoopVisible = True"
                For k = 0 To LoopView.Count - 1

                    If LoopView.Count = 0 Then Exit For

                    ' Rectangle links neben Loopicon
                    LLoop(Z, k) = New Rectangle(140, k * 100 + (Zentrale(Z).Y + 40), 100, 40)

                    ' When column 12 is null the left box keeps whatever ModuleColor was last set,
                    ' which comes from the previous loop's bar colour or from the slot loop above.
                    If Not IsDBNull(LoopView(k).Item(12)) Then
                        If LoopView(k).Item(19) = False Then
                            ModuleColor = Brushes.Crimson
                        Else ' Kommentar
                            ModuleColor = Brushes.DarkSeaGreen
                        End If
                    End If


                    gr.FillRectangle(ModuleColor, LLoop(Z, k))
                    gr.DrawRectangle(Pens.Gray, LLoop(Z, k))

                    ' A light strip behind the loop name line, inside the coloured left box.
                    gr.FillRectangle(Brushes.WhiteSmoke, New Rectangle(142, k * 100 + (Zentrale(Z).Y + 60), 80, 13))

                    ' LoopBar neu zeichnen 
                    Dim LoopBar As New Rectangle(LLoop(Z, k).X + 90, LLoop(Z, k).Y + 17, LLoop(Z, k).Width + 450, LLoop(Z, k).Height - 23)

                    ' The bar colour is chosen again from the type prefix, separately from the
                    ' left box colour above.
                    Dim ModuleStype As String = Mid(LoopView(k).Item(2), 1, 3)

                    If ModuleStype = "LSN" Then
                        ModuleColor = Moongreen
                    ElseIf ModuleStype = "NZM" OrElse ModuleStype = "CZM" Then
                        ModuleColor = BlauHell
                    ElseIf ModuleStype = "BCM" Then
                        ModuleColor = Brushes.Orange
                    Else
                        ModuleColor = Brushes.Yellow
                    End If

                    ' A matching MarkLine against column 1, together with MarkLineZ equal to the
                    ' 1-based panel number, gives the bar a thick grey frame instead of the thin
                    ' one.
                    If MarkLine = LoopView(k).Item(1) And MarkLineZ = (Z + 1) Then
                        If Replace(LoopView(k).Item(2), Chr(160), " ") = "LSN 1500 A" Then
                            gr.FillRectangle(Schraffiert1500, LoopBar)
                        Else
                            gr.FillRectangle(ModuleColor, LoopBar)
                        End If
                        ActivePen.Color = Color.Gray
                        ActivePen.Width = 3
                        gr.DrawRectangle(ActivePen, LoopBar)
                    Else
                        If Replace(LoopView(k).Item(2), Chr(160), " ") = "LSN 1500 A" Then
                            gr.FillRectangle(Schraffiert1500, LoopBar)
                        Else
                            gr.FillRectangle(ModuleColor, LoopBar)
                        End If
                        gr.DrawRectangle(Pens.Gray, LoopBar)
                    End If

                    If Not IsDBNull(LoopView(k).Item("Loesch")) Then
                        If LoopView(k).Item("Loesch") > 0 Then
                            ' A positive Loesch frames the whole loop row, 700 wide from X 130, in
                            ' LoeschPen.
                            gr.DrawRectangle(LoeschPen, New Rectangle(130, k * 100 + (Zentrale(Z).Y + 40) - 5, 700, 55))
                        End If
                    End If

                    gr.DrawLine(SchattenLinie, LLoop(Z, k).X + 3, LLoop(Z, k).Bottom + 4, LLoop(Z, k).Right + 3, LLoop(Z, k).Bottom + 4)
                    gr.DrawLine(SchattenLinie, LLoop(Z, k).Right + 3, LLoop(Z, k).Bottom, LLoop(Z, k).Right + 3, LLoop(Z, k).Bottom - 5)

                    gr.DrawLine(SchattenLinie, LoopBar.X + 3, LoopBar.Bottom + 4, LoopBar.Right + 3, LoopBar.Bottom + 4)
                    gr.DrawLine(SchattenLinie, LoopBar.Right + 3, LoopBar.Bottom, LoopBar.Right + 3, LoopBar.Top + 3)

                    ' The type and slot position are written in white on the coloured left box.
                    gr.DrawString(LoopView(k).Item(2) & " Pos:" & LoopView(k).Item(13), drawFont, Brushes.White, LLoop(Z, k).X + 2, LLoop(Z, k).Y + 3)

                    LoopNameString = LoopView(k).Item(3)
                    ' Long names are cut to 12 characters with " .." so they fit the 100-wide box.
                    ' For example, a 15-character name shows its first 12 characters plus the
                    ' suffix.
                    If LoopNameString.Length > 12 Then
                        LoopNameString = (Mid(LoopNameString, 1, 12) & " ..")
                    End If
                    gr.DrawString(LoopNameString, drawFont, Brushes.Black, LLoop(Z, k).X, LLoop(Z, k).Y + 20)


                    ' Column 16 is treated as a Boolean that picks the small label under the box.
                    If LoopView(k).Item(16) = True Then
                        gr.DrawString("LSNi", drawFontmini, Brushes.Gray, LLoop(Z, k).X + 80, LLoop(Z, k).Y + 44)
                    Else
                        gr.DrawString("LSN", drawFontmini, Brushes.Gray, LLoop(Z, k).X + 80, LLoop(Z, k).Y + 44)
                    End If


                    ' Both length columns must be non-null. The smaller of columns 25 and 29 is
                    ' shown as the max length.
                    If Not IsDBNull(LoopView(k).Item(25)) And Not IsDBNull(LoopView(k).Item(29)) Then
                        If LoopView(k).Item(25) < LoopView(k).Item(29) Then
                            gr.DrawString("max: " & LoopView(k).Item(25) & " m", drawFont, Brushes.Gray, LLoop(Z, k).X, LLoop(Z, k).Y + 42)
                        Else
                            gr.DrawString("max: " & LoopView(k).Item(29) & " m", drawFont, Brushes.Gray, LLoop(Z, k).X, LLoop(Z, k).Y + 42)
                        End If
                    End If



                    If Not IsDBNull(LoopView(k).Item("GLTLength")) Then
                        If LoopView(k).Item("GLTLength") > 0 Then
                            gr.DrawString("GLT: " & LoopView(k).Item("GLTLength") & " m", drawFont, Brushes.Gray, LLoop(Z, k).X, LLoop(Z, k).Y + 53)
                        End If
                    End If

                    ' When CheckEN54 is on, a count line is printed above the box, using 0 when
                    ' LoopStiche is null.
                    If CheckEN54.Checked = True Then
                        If Not IsDBNull(LoopView(k).Item("LoopStiche")) Then
                            gr.DrawString(LoopView(k).Item("LoopStiche") & " x FLM-420-EOL2W-W", drawFontmini, Brushes.LightGray, LLoop(Z, k).X - 1, LLoop(Z, k).Y - 12)
                        Else
                            gr.DrawString("0 x FLM-420-EOL2W-W", drawFontmini, Brushes.LightGray, LLoop(Z, k).X - 1, LLoop(Z, k).Y - 12)
                        End If
                    End If


                    ' Up to five coupler boxes per loop take their counts from columns 6 to 10. A
                    ' count below 1 bumps i to the next kind, and the checks run in order, so
                    ' zeros in columns 6 and 7 move i from 1 to 3 in one pass. Each kind keeps a
                    ' fixed X of LLoop.X + i * 60 + 50, so kind 2 is at 310 and a skipped kind
                    ' leaves a gap. A zero at kind 5 ends the loop.
                    For i As Long = 1 To 5
                        If LoopView(k).Item(6) < 1 And i = 1 Then i = i + 1
                        If LoopView(k).Item(7) < 1 And i = 2 Then i = i + 1
                        If LoopView(k).Item(8) < 1 And i = 3 Then i = i + 1
                        If LoopView(k).Item(9) < 1 And i = 4 Then i = i + 1
                        If LoopView(k).Item(10) < 1 And i = 5 Then Exit For
                        Dim KoppelRect As New Rectangle(LLoop(Z, k).X + i * 60 + 50, LLoop(Z, k).Y - 35, 50, 90)

                        gr.FillRectangle(Brushes.DarkSeaGreen, KoppelRect)
                        ' The box has three bands: a 20-high grey header with the caption, the
                        ' picture in the middle, and a 20-high grey footer with the count.
                        gr.FillRectangle(Brushes.LightGray, New Rectangle(KoppelRect.X, KoppelRect.Y, KoppelRect.Width, KoppelRect.Height - 70))
                        Dim ikone As New RectangleF(KoppelRect.X, KoppelRect.Y + 5, 50, 20)

                        If i = 1 Then gr.DrawString(TString("Icon1"), drawFont, Brushes.Black, ikone, myFormat)
                        If i = 2 Then gr.DrawString(TString("Icon2"), drawFont, Brushes.Black, ikone, myFormat)
                        If i = 3 Then gr.DrawString(TString("Icon3"), drawFont, Brushes.Black, ikone, myFormat)
                        If i = 4 Then gr.DrawString(TString("Icon4"), drawFont, Brushes.Black, ikone, myFormat)
                        If i = 5 Then gr.DrawString(TString("Icon5"), drawFont, Brushes.Black, ikone, myFormat)

                        gr.FillRectangle(Brushes.LightGray, New Rectangle(KoppelRect.X, KoppelRect.Y + 70, KoppelRect.Width, KoppelRect.Height - 70))
                        ikone = New RectangleF(KoppelRect.X, KoppelRect.Y + 75, 50, 20)

                        If i = 1 Then gr.DrawString(LoopView(k).Item(6), drawFont, Brushes.Black, ikone, myFormat)
                        If i = 2 Then gr.DrawString(LoopView(k).Item(7), drawFont, Brushes.Black, ikone, myFormat)
                        If i = 3 Then gr.DrawString(LoopView(k).Item(8), drawFont, Brushes.Black, ikone, myFormat)
                        If i = 4 Then gr.DrawString(LoopView(k).Item(9), drawFont, Brushes.Black, ikone, myFormat)
                        If i = 5 Then gr.DrawString(LoopView(k).Item(10), drawFont, Brushes.Black, ikone, myFormat)

                        gr.DrawRectangle(Pens.Gray, KoppelRect)
                        ' ImageList1 entries 8 to 12 hold the pictures for the five kinds, in
                        ' order.
                        If i = 1 Then gr.DrawImage(ImageList1.Images(8), KoppelRect.X + 2, KoppelRect.Y + 22, KoppelRect.Width - 2, KoppelRect.Height - 42)
                        If i = 2 Then gr.DrawImage(ImageList1.Images(9), KoppelRect.X + 2, KoppelRect.Y + 22, KoppelRect.Width - 2, KoppelRect.Height - 42)
                        If i = 3 Then gr.DrawImage(ImageList1.Images(10), KoppelRect.X + 2, KoppelRect.Y + 22, KoppelRect.Width - 2, KoppelRect.Height - 42)
                        If i = 4 Then gr.DrawImage(ImageList1.Images(11), KoppelRect.X + 2, KoppelRect.Y + 22, KoppelRect.Width - 2, KoppelRect.Height - 42)
                        If i = 5 Then gr.DrawImage(ImageList1.Images(12), KoppelRect.X + 2, KoppelRect.Y + 22, KoppelRect.Width - 2, KoppelRect.Height - 42)

                        'Schatten

                        gr.DrawLine(SchattenLinie, KoppelRect.X + 3, KoppelRect.Bottom + 4, KoppelRect.Right + 3, KoppelRect.Bottom + 4)
                        gr.DrawLine(SchattenLinie, KoppelRect.Right + 3, KoppelRect.Bottom, KoppelRect.Right + 3, KoppelRect.Top + 3)

                    Next i


                Next k

                ' After the For loop, k equals LoopView.Count, so the frame is at least count *
                ' 100 + 20 high. For example, 5 visible loops need 520.
                If (k * 100) + 20 > ZBoxHeight Then
                    ZBoxHeight = (k * 100) + 20
                End If

                ' Offset carries the frame height plus a 20 gap into the Plan.Height calculation
                ' below.
                Offset = Offset + ZBoxHeight + 20

                ' The outer frame starts 15 left of and 27 above the housing and is 850 wide.
                gr.DrawRectangle(Pens.LightGray, Zentrale(Z).X - 15, Zentrale(Z).Y - 27, 850, ZBoxHeight)

                ' The arrow runs from the left edge of loop row DrawConnectionL to about the
                ' centre of the 15-square slot named by that loop's column 13. LoopView is still
                ' filtered to visible loops, so DrawConnectionL indexes that filtered view.
                If DrawConnection = True And DrawConnectionZ = Z Then
                    DrawConnectionPen.Color = Moongreen.Color
                    DrawConnectionPen.EndCap = Drawing2D.LineCap.ArrowAnchor
                    DrawConnectionPen.StartCap = Drawing2D.LineCap.Round
                    DrawConnectionPen.Width = 3
                    DrawConnectionPen.DashStyle = Drawing2D.DashStyle.Solid

                    gr.DrawLine(DrawConnectionPen, LLoop(DrawConnectionZ, DrawConnectionL).X - 3, LLoop(DrawConnectionZ, DrawConnectionL).Y + 20, Modules(DrawConnectionZ, LoopView(DrawConnectionL).Item(13)).X + 7, Modules(DrawConnectionZ, LoopView(DrawConnectionL).Item(13)).Y + 7)
                End If
            End If

            ' Plan is never made shorter than 536, and it grows to Offset when the content is
            ' taller.
            If Offset > 536 Then
                Plan.Height = Offset
            Else
                Plan.Height = 536
            End If
            myFormat.Dispose()
            ' Clearing the flag on success lets a later error be reported again.
            PlanPaintError = False

        Catch
            ' Any exception stops painting at that point. The rest is not drawn and Plan.Height is
            ' not updated. The error is shown once until a paint succeeds again.
            If Not PlanPaintError Then
                PlanPaintError = True
                ' Err.GetException returns the caught exception, and its stack trace is shown
                ' under the description.
                MsgBox("Plan.Paint Error " & Err.Description & vbCrLf & Err.GetException().StackTrace)
            End If
        End Try

    End Sub



End Class

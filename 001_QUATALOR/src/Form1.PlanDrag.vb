' Handles pointer work on the Plan picture box: hovering with no button pressed shows a tooltip
' for the loop under the cursor, a left-button move that leaves dragBoxFromMouseDown starts a drag
' of indexOfItemUnderMouseToDrag, and DragOver picks the allowed drop effect. PlanDragSource
' ("Plan" or "Listbox") selects which rules DragOver applies, and the dragged Int32 index is read
' back there as numData. Hit tests run through CheckZentrale, CheckModule and CheckLine against
' the Zentrale, Modules and LLoop rectangles of the selected tab. The chosen target is kept in the
' Mark fields, where 0 means none, and DragLeave clears the line and Zentrale marks.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents PlanPanel As System.Windows.Forms.Panel
    Friend WithEvents Plan As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Compared with "Plan" and "Listbox" to choose between the plan-drag and list-drag rules in
    ''' both handlers.
    ''' </summary>
    Private PlanDragSource As String

    Private Loops As Integer
    ''' <summary>
    ''' Hit rectangles indexed by tab index first; LLoop's second index is the row of the filtered
    ''' LoopViewDO, while Modules' second index is a module number from 1 to modCount of that tab.
    ''' </summary>
    Private LLoop(,) As Rectangle
    Private Modules(,) As Rectangle
    ''' <summary>
    ''' Number of modules per tab index, used as the upper bound when looping over Modules.
    ''' </summary>
    Private modCount() As Integer

    Private PLDragViewMelder As DataView
    Private LoopView As DataView
    ''' <summary>
    ''' Its RowFilter and Sort are reassigned on every DragOver call, so Find always looks up
    ''' LoopPosition within the current Zentrale.
    ''' </summary>
    Private LoopViewDO As DataView
    ''' <summary>
    ''' MarkLine takes column 1 of the hit loop row; MarkLineZ is the tab index plus 1, so 0 means
    ''' no line target.
    ''' </summary>
    Private MarkLine, MarkLineZ As Integer
    Private MarkZentrale As Integer
    Private MarkzentraleID As Long
    ''' <summary>
    ''' Module number under the pointer during a drag, 0 when no acceptable module was hit.
    ''' </summary>
    Private MarkModule As Integer
    Private LSN() As Integer
    Private indexOfItemUnderMouseToDrag As Integer
    Private dragBoxFromMouseDown As Rectangle
    Private screenOffset As Point
    Private MyNoDropCursor As Cursor, MyNormalCursor As Cursor
    Private toolTip1 As ToolTip

    Private Sub Plan_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Plan.MouseMove
        ' A fresh view over tLoops on each move, so filter changes here never touch the shared
        ' LoopView.
        Dim dv As New DataView(tLoops)
        With e
            ' A bitwise test is used, so the left button still counts while other buttons are held
            ' down.
            If (CInt(.Button) And CInt(MouseButtons.Left)) = CInt(MouseButtons.Left) And (PlanDragSource = "Plan") Then
                ' If the mouse moves outside the rectangle, start the drag.
                If dragBoxFromMouseDown <> Rectangle.Empty And Not dragBoxFromMouseDown.Contains(.X, .Y) Then
                    ' Begins the drag-and-drop operation.
                    Dim dropEffect As DragDropEffects

                    Try
                    Catch
                    Finally
                        screenOffset = SystemInformation.WorkingArea.Location
                        ' DoDragDrop blocks until the drop ends; the integer payload is what
                        ' DragOver reads back as numData, and the added flags equal a bitwise Or
                        ' because each value is distinct.
                        dropEffect = ListBox1.DoDragDrop(indexOfItemUnderMouseToDrag, DragDropEffects.Move + DragDropEffects.Copy + DragDropEffects.Link + DragDropEffects.Scroll)
                        If MyNormalCursor IsNot Nothing Then MyNormalCursor.Dispose()
                        If MyNoDropCursor IsNot Nothing Then MyNoDropCursor.Dispose()
                    End Try
                End If
            ElseIf .Button = MouseButtons.None Then
                ' Tooltips only make sense once at least one Zentrale row exists to index by tab.
                If ZView.Count > 0 Then

                    Dim p As Integer, zID As Long, mID As Integer
                    Dim Index As Long
                    Index = TabControl1.SelectedIndex ' Loops zur Zentrale
                    ' Column 0 of the ZView row at the selected tab index is taken as the Zentrale
                    ' id.
                    zID = CLng(ZView.Item(TabControl1.SelectedIndex).Item(0))
                    LoopView.RowFilter = "Zentrale = " & zID & " AND LoopVisible = True"

                    ' MousePosition is screen based, matching the screen coordinates DragOver
                    ' passes from DragEventArgs to the same hit tests.
                    If CheckZentrale(Zentrale(Index), New Point(sender.mouseposition.x, sender.mouseposition.y)) Then
                        ' When no module is hit the loop runs out and leaves mID at modCount + 1;
                        ' with modCount 4 that is 5, which the check below turns into a hidden
                        ' tooltip.
                        For mID = 1 To modCount(Index)

                            If CheckModule(Modules(Index, mID), New Point(sender.mouseposition.x, sender.mouseposition.y)) = True Then
                                Exit For
                            End If
                        Next
                        dv.RowFilter = "Zentrale = " & zID
                        dv.Sort = "LoopPosition"
                        ' Module numbers are matched against LoopPosition, so p is -1 when no loop
                        ' sits at that position.
                        p = dv.Find(mID)
                        If mID = modCount(Index) + 1 Or p = -1 Then
                            toolTip1.Active = False
                        Else
                            toolTip1.Active = True
                            ' Loops with Loesch above 0 get a localized suffix, with the text key
                            ' chosen by whether Devices is above 0.
                            If Not IsDBNull(dv.Item(p).Item("Loesch")) Then
                                If dv.Item(p).Item("Loesch") > 0 Then
                                    If dv.Item(p).Item("Devices") > 0 Then
                                        toolTip1.SetToolTip(Plan, dv.Item(p).Item("LoopType") & " (" & TString("F1LOESCH1") & ")")
                                    Else
                                        toolTip1.SetToolTip(Plan, dv.Item(p).Item("LoopType") & " (" & TString("F2LOESCH1") & ")")
                                    End If
                                Else
                                    toolTip1.SetToolTip(Plan, dv.Item(p).Item("LoopType"))
                                End If
                            Else
                                toolTip1.SetToolTip(Plan, dv.Item(p).Item("LoopType"))
                            End If
                        End If

                    End If
                End If

            End If
        End With
    End Sub
    Private Sub Plan_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Plan.DragOver
        Dim ModId As Integer, ModulAnzahl As Integer, r As Long
        Dim numData As Object

        ' Both drag sources send an Int32, so any other payload leaves numData unset.
        If e.Data.GetDataPresent(GetType(System.Int32)) Then
            numData = e.Data.GetData(GetType(System.Int32))
        End If

        ' Every branch below can only raise the effect from None, so a drop is refused unless a
        ' rule accepts it.
        e.Effect = DragDropEffects.None

        Dim scrollStep As Integer
        ' Scrolling up starts within 20 pixels of the panel top and doubles its step within 10; a
        ' pointer 8 pixels below the top scrolls by 20.
        If PointToClient(New Point(e.X, e.Y)).Y - PlanPanel.Top < 20 Then
            scrollStep = 10
            If PointToClient(New Point(e.X, e.Y)).Y - PlanPanel.Top < 10 Then scrollStep = 20
            If PlanPanel.AutoScrollPosition.Y < 0 Then
                ' The AutoScrollPosition getter returns negative offsets but the setter takes
                ' positive ones, hence the negation. Example: Y = -150 with scrollStep 10 sets
                ' 140, scrolling up by 10 pixels.
                PlanPanel.AutoScrollPosition = New Point(0 - PlanPanel.AutoScrollPosition.X, 0 - PlanPanel.AutoScrollPosition.Y - scrollStep)
                Plan.Refresh()
            End If
        End If
        ' The bottom band is measured above the horizontal scrollbar so that the bar itself does
        ' not trigger scrolling.
        If PointToClient(New Point(e.X, e.Y)).Y - PlanPanel.Top > PlanPanel.Height - SystemInformation.HorizontalScrollBarHeight - 20 Then
            scrollStep = 10
            If PointToClient(New Point(e.X, e.Y)).Y - PlanPanel.Top > PlanPanel.Height - SystemInformation.HorizontalScrollBarHeight - 10 Then scrollStep = 20
            PlanPanel.AutoScrollPosition = New Point(0 - PlanPanel.AutoScrollPosition.X, 0 - PlanPanel.AutoScrollPosition.Y + scrollStep)
            Plan.Refresh()
        End If

        If (PlanDragSource = "Plan") And (numData <> 0) Then
            Dim row As Integer, InZentraleIndex As Long
            Dim zID As Long
            Dim ArtName As String
            zID = ZView.Item(TabControl1.SelectedIndex).Item(0)

            InZentraleIndex = TabControl1.SelectedIndex
            LoopViewDO.RowFilter = "Zentrale = " & CStr(zID)
            LoopViewDO.Sort = "LoopPosition"
            ' numData here is the LoopPosition of the dragged loop, and column 2 of its row gives
            ' the article name checked against modules.
            row = LoopViewDO.Find(numData)

            ArtName = LoopViewDO.Item(row).Item(2)

            If CheckZentrale(Zentrale(InZentraleIndex), New Point(e.X, e.Y)) Then
                ' Stored as tab index plus 1 so that 0 can mean no Zentrale target.
                MarkZentrale = InZentraleIndex + 1
                MarkzentraleID = zID
                For ModId = 1 To modCount(InZentraleIndex)
                    If CheckModule(Modules(InZentraleIndex, ModId), New Point(e.X, e.Y)) Then
                        ' Module 2 rejects articles whose names begin with LSN, RMH, CZM or NZM;
                        ' the empty branch leaves the effect at None and the search continues.
                        If (ModId = 2) And (Mid(ArtName, 1, 3) = "LSN" Or Mid(ArtName, 1, 3) = "RMH" Or Mid(ArtName, 1, 3) = "CZM" Or Mid(ArtName, 1, 3) = "NZM") Then
                        Else

                            If CheckFreeModule(ModId, ArtName) Then
                                ' KeyState bit 8 is the Ctrl key: Ctrl copies the loop, otherwise
                                ' it is moved. Mono passes KeyState 0, so ModifierKeys is read too.
                                If (e.KeyState And 8) = 8 Or (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                                    e.Effect = DragDropEffects.Copy
                                Else
                                    e.Effect = DragDropEffects.Move
                                End If
                                MarkModule = ModId
                                Exit For
                            End If
                        End If
                    Else
                        ' Each missed module resets the mark, so it survives only when an accepted
                        ' module ends the loop through Exit For.
                        MarkModule = 0
                    End If
                Next
                If MarkModule = 0 Then MarkZentrale = 0
            Else
                MarkZentrale = 0
            End If

        End If
        If PlanDragSource = "Listbox" Then
            ' Re-sorting keeps ZView in ZentraleID order for the tab-index lookups below.
            ZView.Sort = "ZentraleID"
            Dim ZAdd As Integer
            If FPA1200Visible = False Then ZAdd = 1 Else ZAdd = 2
            ' And binds tighter than Or, so numData > ZAdd limits only the "Zentrale" step.
            If XStep = "Loops" Or XStep = "Interface" Or XStep = "Feuerwehr" Or _
               XStep = "Zubehör" Or XStep = "Zentrale" And numData > ZAdd Or _
               XStep = "MelderErw" Or XStep = "GLT" Then
                If ZView.Count > 0 Then

                    Dim zID As Long, Index As Long

                    Index = TabControl1.SelectedIndex
                    zID = ZView.Item(TabControl1.SelectedIndex).Item(0)

                    LoopViewDO.RowFilter = "Zentrale = " & zID
                    LoopViewDO.Sort = "LoopPosition"
                    If CheckZentrale(Zentrale(Index), New Point(e.X, e.Y)) Then
                        MarkZentrale = Index + 1
                        MarkzentraleID = zID
                        If XStep = "Feuerwehr" Or XStep = "Zubehör" Or _
                           XStep = "Zentrale" And numData > ZAdd Or _
                           XStep = "MelderErw" Or XStep = "GLT" Then

                            ' With ZAdd 1, list items 2 and 3 under MontageNet are copied only
                            ' while GetZCount is under 4 for FPA1200, otherwise under 32, or under
                            ' 8 when checkBus is set.
                            If XStep = "Zentrale" And (numData = ZAdd + 1 Or numData = ZAdd + 2) And MontageNet.CheckState = CheckState.Checked Then
                                If FPA1200 Then
                                    If GetZCount() < 4 Then e.Effect = DragDropEffects.Copy
                                Else
                                    If (GetZCount() < 32 And Not Me.checkBus) Or (GetZCount() < 8 And Me.checkBus) Then e.Effect = DragDropEffects.Copy
                                End If
                            ElseIf FPA1200 And XStep = "Zentrale" Then
                                If MontageNet.CheckState = CheckState.Checked Then
                                    If numData = ZAdd + 8 Then e.Effect = DragDropEffects.Copy
                                Else
                                    If numData = ZAdd + 6 Then e.Effect = DragDropEffects.Copy
                                End If
                            Else
                                e.Effect = DragDropEffects.Copy
                            End If
                        Else
                            For ModId = 1 To modCount(Index)
                                If CheckModule(Modules(Index, ModId), New Point(e.X, e.Y)) Then
                                    If ModId = 2 And (Mid(ListBox1.Items(numData), 1, 3) = "LSN" Or Mid(ListBox1.Items(numData), 1, 3) = "RMH" Or Mid(ListBox1.Items(numData), 1, 3) = "CZM" Or Mid(ListBox1.Items(numData), 1, 3) = "NZM") Then
                                    Else
                                        If CheckFreeModule(ModId, CStr(ListBox1.Items(numData))) Then
                                            ' Column 5 is summed over unassigned Interface and
                                            ' Loops rows of this Zentrale, and Link is offered
                                            ' only while that sum stays below 46.
                                            PLDragViewMelder.RowFilter = "Loop = 0 AND Zentrale = " & zID & " AND (Art = 'Interface' OR Art = 'Loops')"
                                            ModulAnzahl = 0
                                            For r = 0 To PLDragViewMelder.Count - 1
                                                ModulAnzahl += PLDragViewMelder.Item(r).Item(5)
                                            Next
                                            If ModulAnzahl < 46 Then
                                                ' List item 0 in the Loops step without FPA1200 also
                                                ' needs the following position free; for ModId 3, no
                                                ' loop may sit at position 4.
                                                If numData = 0 And XStep = "Loops" And FPA1200 = False Then
                                                    If LoopViewDO.Find(ModId + 1) = -1 Then
                                                        e.Effect = DragDropEffects.Link
                                                        MarkModule = ModId
                                                        Exit For
                                                    End If
                                                Else
                                                    e.Effect = DragDropEffects.Link
                                                    MarkModule = ModId
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    MarkModule = 0
                                End If
                            Next
                            If MarkModule = 0 Then MarkZentrale = 0
                        End If
                    Else
                        MarkZentrale = 0
                    End If
                End If
            End If

            ' These steps drop devices onto loop lines rather than onto modules.
            If XStep = "Melder" Or XStep = "Koppler" Or XStep = "Manuelle Melder" _
               Or XStep = "Signalgeber" Or XStep = "FeuerwehrLSN" Or XStep = "RAS" Then
                Dim zID As Long, Index As Long

                Index = TabControl1.SelectedIndex
                zID = ZView.Item(TabControl1.SelectedIndex).Item(0)
                LoopViewDO.RowFilter = "Zentrale = " & zID & " AND LoopVisible = True"
                LoopViewDO.Sort = "LoopPosition"
                ' When no line is hit, r ends equal to LoopViewDO.Count, which the test below
                ' treats as no target.
                For r = 0 To LoopViewDO.Count - 1
                    If CheckLine(LLoop(Index, r), New Point(e.X, e.Y)) Then Exit For
                Next
                ' AndAlso keeps the row access from running when r is past the end; a null Loesch
                ' is written back as 0 in the row itself.
                If r < LoopViewDO.Count AndAlso IsDBNull(LoopViewDO.Item(r).Item("Loesch")) Then LoopViewDO.Item(r).Item("Loesch") = 0
                ' letzter Eintrag in einer Modulgruppe
                If r = LoopViewDO.Count Or DVProducts.Item(numData).Item(0) = "F.01U.096.884" Then
                    MarkLine = 0 : MarkLineZ = 0
                Else
                    e.Effect = DragDropEffects.Copy
                    MarkLine = LoopViewDO.Item(r).Item(1)
                    MarkzentraleID = zID
                    MarkLineZ = Index + 1
                End If
            End If
            ' Adding a Zentrale is offered as Move; with MontageNet checked and no FPA1200 the
            ' same count limits apply, otherwise only while no Zentrale exists.
            If XStep = "Zentrale" Then

                If MontageNet.CheckState = CheckState.Checked And FPA1200 = False Then
                    If (GetZCount() < 32 And Not Me.checkBus) Or (GetZCount() < 8 And Me.checkBus) Then
                        If FPA1200Visible Then
                            If numData < 2 Then
                                e.Effect = DragDropEffects.Move
                            ElseIf ZView.Count = 0 Then
                                e.Effect = DragDropEffects.Move
                            End If
                        Else
                            If numData < 2 Then
                                e.Effect = DragDropEffects.Move
                            End If
                        End If
                    End If

                Else
                    If ZView.Count = 0 Then
                        e.Effect = DragDropEffects.Move

                    End If
                End If
            End If

        End If
        ' Requests a repaint on each DragOver so the current marks are redrawn as the pointer
        ' moves.
        Plan.Invalidate()

    End Sub
    Private Sub Plan_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Plan.DragLeave
        MarkLine = 0
        MarkZentrale = 0
        Plan.Invalidate()
        ' Update paints at once instead of waiting for the next paint message, so the cleared
        ' marks disappear immediately.
        Plan.Update()
    End Sub
End Class

' Handles the main window's top-menu commands and the plan's right-click menu for one partial part
' of Form1. TopMenuClicked dispatches on TopMenuChoice to open, import, new, save, print, export,
' zoom and help actions, asking first whether to save pending DSet changes where that applies.
' ContextMenu1_Popup hit-tests the mouse against the selected tab's Zentrale drawing and loop
' lines, fills the menu, and stores the target in MarkContextZentrale, MarkContextZ and
' MarkContext. The MenuItem click handlers then read those fields to delete, copy, extend, shrink
' or switch the Zentrale or loop. The calculator buttons flash white, and a one-shot timer
' restores their colour and then opens a workbook through the shell.
Imports dbAutoTrack.PDFWriter
Imports System.Drawing.Printing
Imports System.Math
Imports System.Data.OleDb
Imports Microsoft.DirectX
Imports Microsoft.DirectX.AudioVideoPlayback
Imports System.Threading
Imports DataSetHelper
Imports System.ComponentModel
Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing.Imaging

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Set by ContextMenu1_Popup: True when the right-click hit the Zentrale body or an empty
    ''' module, False when it hit a loop; each MenuItem handler branches on it.
    ''' </summary>
    Dim MarkContextZentrale As Boolean
    Dim LoopViewErw As DataView
    Dim LoopViewContext As DataView
    Dim delViewLoop As DataView
    Dim delViewMelder As DataView
    Dim LoopCopyTemp As DataView
    Dim LoopPropView As DataView
    Dim ZView1 As DataView
    ''' <summary>
    ''' Holds the value of the clicked loop row's second column; MenuItem2 and MenuItem3 later
    ''' search for it in views sorted by LoopNR.
    ''' </summary>
    Dim MarkContext As Integer
    ''' <summary>
    ''' ZentraleID of the tab that was active when the context menu opened.
    ''' </summary>
    Dim MarkContextZ As Integer
    Dim TopMenuChoice As Integer
    Private GLTCalcButton As System.Windows.Forms.Label
    Private PLCalcButton As System.Windows.Forms.Label
    Dim Druckseite As Integer
    Private Copyabfrage As CopyAbfrage
    ''' <summary>
    ''' Shared so the Copyabfrage dialog can hand back the requested number of copies; 0 makes
    ''' MenuItem2 stop without copying.
    ''' </summary>
    Public Shared LoopcopyAnzahl As Integer
    Public Shared BlauHell As SolidBrush

    Friend WithEvents Stückliste As System.Windows.Forms.DataGrid
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu

    ''' <summary>
    ''' Cases 1 and 3 share a save prompt: Yes saves, No discards, and Cancel or a save that sets
    ''' SpeichernAbbruch stops the command. Cases 4 and 5 call Speichern with False and True, and
    ''' any unexpected error ends in the outer MsgBox.
    ''' </summary>
    Private Sub TopMenuClicked()
        Try
            Select Case TopMenuChoice
                Case 1
                    ' Opening prompts only when there are unsaved changes and tMelder has rows;
                    ' with no tMelder rows, changes are dropped without asking.
                    If DSet.HasChanges = True And tMelder.Rows.Count > 0 Then
                        YNBRes = YNB.ShowDialog()
                        ' Reset before saving so that a value left over from an earlier save
                        ' cannot cancel this command.
                        SpeichernAbbruch = False
                        Select Case YNBRes
                            Case DialogResult.Yes
                                Speichern(False)
                            Case DialogResult.No
                                'do nothing
                            Case DialogResult.Cancel
                                Exit Sub
                        End Select
                        If SpeichernAbbruch = True Then Exit Sub
                    End If
                    If Form2.Visible = True Then Form2.Hide()
                    If PL.Visible Then PL.Hide()
                    If Prop.Visible Then Prop.Hide()
                    OpenXML()
                Case 2
                    ' Import does nothing unless at least one Zentrale exists and MontageNet is
                    ' checked.
                    If ZView.Count > 0 And MontageNet.CheckState = CheckState.Checked Then
                        If Form2.Visible = True Then Form2.Hide()
                        If PL.Visible Then PL.Hide()
                        If Prop.Visible Then Prop.Hide()
                        ImportXML()
                    End If
                Case 3
                    If tMelder.Rows.Count = 0 Then Exit Sub
                    If DSet.HasChanges = True Then
                        YNBRes = YNB.ShowDialog()
                        SpeichernAbbruch = False
                        Select Case YNBRes
                            Case DialogResult.Yes
                                Speichern(False)
                            Case DialogResult.No
                                'do nothing
                            Case DialogResult.Cancel
                                Exit Sub
                        End Select
                        If SpeichernAbbruch = True Then Exit Sub
                    End If
                    If Form2.Visible = True Then Form2.Hide()
                    If PL.Visible Then PL.Hide()
                    If Prop.Visible Then Prop.Hide()
                    ' Starts a new document: the tab strip is rebuilt with a single page numbered
                    ' 1, DSet is emptied, the load state and file name are cleared, and defaults
                    ' and settings are reloaded.
                    TabControl1.TabPages.Clear()
                    TabControl1.Visible = False
                    Dim newPage As New System.Windows.Forms.TabPage
                    newPage.Text = TString("F2Label1") & " " & 1
                    TabControl1.TabPages.Add(newPage)
                    DSet.Clear()
                    ' Update after Invalidate forces an immediate repaint, so the cleared plan
                    ' shows before the rest of the reset runs.
                    Plan.Invalidate()
                    Plan.Update()
                    Loops = 0
                    LoadFlag = False
                    QUATALORFilename = ""
                    EnableParameter()
                    SetDefault()
                    Me.Text = MainWindowText
                    FPA1200 = False
                    LoadSettings()
                Case 4
                    Speichern(False)
                Case 5
                    Speichern(True)
                Case 6
                    Try
                        ' Fresh PageSettings and PrinterSettings make the dialog start from
                        ' defaults each time. Any failure, such as having no printer, is caught
                        ' below and shown as the Print1 message.
                        PageSetupDialog1.PageSettings = New PageSettings
                        PageSetupDialog1.PrinterSettings = New PrinterSettings
                        PageSetupDialog1.ShowNetwork = True
                        'OK Button was clicked
                        If PageSetupDialog1.ShowDialog() = DialogResult.OK Then
                            ' Cleared before PrintDocument1.Print so that a new job does not carry
                            ' over a value from an earlier job.
                            Druckseite = 0
                            'Reset the default PrinterSettings
                            'with the user chosen printer settings
                            PrintDocument1.PrinterSettings = PageSetupDialog1.PrinterSettings
                            'Print MyDocument
                            PrintDocument1.Print()
                        End If
                    Catch
                        MsgBox(TString("Print1"))
                    End Try

                Case 7
                    ' Export(False) runs only while XStep is "Stückliste"; Case 8 calls
                    ' Export(True) unconditionally.
                    If XStep = "Stückliste" Then Export(False)
                Case 8
                    Export(True)
                Case 9
                    ' Zoom changes in steps of 0.2. Zoom-out subtracts only while above 0.4.
                    ' Zoom-in adds only while below 1.5, so starting from 1 the steps are 1.2, 1.4
                    ' and then 1.6, because 1.4 still passes the test.
                    If ZoomFaktor > 0.4 Then
                        ZoomFaktor = ZoomFaktor - 0.2
                    End If
                    Plan.Invalidate()
                Case 10
                    ZoomFaktor = 1
                    Plan.Invalidate()
                Case 11
                    If ZoomFaktor < 1.5 Then
                        ZoomFaktor = ZoomFaktor + 0.2
                    End If
                    Plan.Invalidate()
                Case 12
                    'Help starten
                    Dim ps As New System.Diagnostics.ProcessStartInfo
                    ps.UseShellExecute = True
                    If Sprache = "DE" Then
                        ps.FileName = Application.StartupPath & "\DATA\Help_DE.chm"
                        System.Diagnostics.Process.Start(ps)
                    Else
                        Try
                            ps.FileName = Application.StartupPath & "\DATA\Help_" & Sprache & ".chm"
                            System.Diagnostics.Process.Start(ps)
                        Catch
                            ps.FileName = Application.StartupPath & "\DATA\Help_EN.chm"
                            System.Diagnostics.Process.Start(ps)
                        End Try

                    End If
            End Select
        Catch
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub GLTCalcButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' sender is used late-bound. The button turns white now, and Timer3's tick restores the
        ' colour and launches the workbook, so the highlight can paint before the spreadsheet
        ' starts.
        sender.backcolor = Color.White
        Timer3.Enabled = True

        'Excel starten
    End Sub

    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        ' The timer disables itself in its first tick, so each click restores the colour and opens
        ' the workbook once.
        GLTCalcButton.BackColor = QUATALOR.Form1.BlauHell.Color
        Me.Invalidate()
        Timer3.Enabled = False


        Dim ps As New System.Diagnostics.ProcessStartInfo
        ps.UseShellExecute = True

        Try
            ' Same language rule as help: DE opens the DE workbook, and other languages try their
            ' own file and then fall back to the EN workbook.
            If Sprache = "DE" Then
                ps.FileName = Application.StartupPath & "\data\GLT-Calculator_DE.xls"
                System.Diagnostics.Process.Start(ps)
            Else
                Try
                    ps.FileName = Application.StartupPath & "\data\GLT-Calculator_" & Sprache & ".xls"
                    System.Diagnostics.Process.Start(ps)
                Catch
                    ps.FileName = Application.StartupPath & "\data\GLT-Calculator_EN.xls"
                    System.Diagnostics.Process.Start(ps)
                End Try

            End If
        Catch
            MsgBox(Err.Description)
        End Try

    End Sub

    Private Sub PLCalcButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same flash-then-launch pattern as GLTCalcButtonClicked, with Timer5 doing the work.
        sender.backcolor = Color.White
        Timer5.Enabled = True

        'Excel starten
    End Sub

    Private Sub Timer5_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer5.Tick
        PLCalcButton.BackColor = QUATALOR.Form1.BlauHell.Color
        Me.Invalidate()
        Timer5.Enabled = False
        Dim ps As New System.Diagnostics.ProcessStartInfo
        ps.UseShellExecute = True
        Try
            ' Both branches name the same workbook, so the file opened does not depend on Sprache.
            If Sprache = "DE" Then
                ps.FileName = Application.StartupPath & "\data\QUATALOR_calculator.xls"
            Else
                ps.FileName = Application.StartupPath & "\data\QUATALOR_calculator.xls"
            End If
            System.Diagnostics.Process.Start(ps)


        Catch
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' The menu is emptied and rebuilt on every popup; if no Zentrale exists or nothing relevant is
    ''' hit, it stays empty.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

        ContextMenu1.MenuItems.Clear()
        Dim zi As Integer
        Dim i As Integer
        If ZView.Count = 0 Then Exit Sub
        ' With ZView sorted by ZentraleID, the selected tab index is used as a row index, so tab
        ' order is expected to follow ZentraleID order.
        ZView.Sort = "ZentraleID"
        Dim ZentraleID As Long
        Dim ZIndex As Long
        ZentraleID = ZView(TabControl1.SelectedIndex)(0)
        ZIndex = TabControl1.SelectedIndex
        If CheckZentrale(Zentrale(ZIndex), Control.MousePosition) = True Then
            ' If no module is hit, the For variable ends at modCount + 1. For example, with
            ' modCount 18, zi is 19, and the Zentrale menu is chosen below.
            For zi = 1 To modCount(ZIndex)
                If CheckModule(Modules(ZIndex, zi), Control.MousePosition) = True Then Exit For
            Next
            LoopViewContext.RowFilter = "Zentrale = " & ZentraleID
            LoopViewContext.Sort = "LoopPosition"
            Dim t As Integer
            ' Find on the LoopPosition sort gives -1 when no loop sits at module position zi.
            t = LoopViewContext.Find(zi)
            ' A click on the Zentrale body or on an empty module gives the Zentrale menu: delete,
            ' extend, shrink and switch type.
            If zi = modCount(ZIndex) + 1 Or t = -1 Then
                Dim zart As Object
                MenuItem1.Text = TString("CM1")
                MenuItem2.Text = TString("CM2")
                MenuItem3.Text = TString("CM3")
                zart = ZView(ZIndex).Item("ZentraleArt")
                ' For ZentraleArt values 0 to 3, MenuItem4 names the type to switch to; any other
                ' value leaves its previous text.
                If zart = 0 Then
                    MenuItem4.Text = "Change to HBC" 'HCBSEditor.zentrale
                ElseIf zart = 1 Then
                    MenuItem4.Text = "Change to HCP" 'HCBSMasterEditor.zentrale
                ElseIf zart = 2 Then
                    MenuItem4.Text = "Change to MPH"
                ElseIf zart = 3 Then
                    MenuItem4.Text = "Change to CPH"
                End If
                ContextMenu1.MenuItems.Add(MenuItem1)


                ' When FPA1200 is set, only the delete entry is offered.
                If FPA1200 = False Then
                    ContextMenu1.MenuItems.Add(MenuItem2)
                    ContextMenu1.MenuItems.Add(MenuItem3)
                    ContextMenu1.MenuItems.Add(MenuItem4)
                End If
                MarkContextZentrale = True
                MarkContextZ = ZentraleID
                MarkZentrale = 0
                MarkLine = 0
                MarkLineZ = 0
            Else
                ' A loop at module position 1 gets no menu at all.
                If zi = 1 Then Exit Sub
                MenuItem1.Text = TString("CM4")
                ContextMenu1.MenuItems.Add(MenuItem1)
                MarkContext = LoopViewContext.Item(t)(1)
                MarkContextZentrale = False
                MarkContextZ = ZentraleID
                MarkLine = 0
                MarkZentrale = 0
                MarkLineZ = 0
            End If
        Else
            ' The click was outside the Zentrale, so each loop line is tested; if none is hit, i
            ' ends at LoopView.Count and no menu appears.
            For i = 0 To LoopView.Count - 1
                If CheckLine(LLoop(ZIndex, i), Control.MousePosition) = True Then Exit For
            Next
            If i = LoopView.Count Then Exit Sub
            MenuItem1.Text = TString("CM5")
            ContextMenu1.MenuItems.Add(MenuItem1)
            MenuItem2.Text = TString("CM6")
            If FPA1200 = False Then ContextMenu1.MenuItems.Add(MenuItem2)
            MenuItem3.Text = TString("CM7")
            ContextMenu1.MenuItems.Add(MenuItem3)
            ' The hit index i is reused as a row index here, so the view is limited to visible
            ' loops in LoopPosition order to line up with the order of the drawn lines.
            LoopViewContext.RowFilter = "Zentrale = " & ZentraleID & " AND LoopVisible = True"
            LoopViewContext.Sort = "LoopPosition"
            MarkContext = LoopViewContext.Item(i)(1)
            MarkContextZentrale = False
            MarkContextZ = ZentraleID
            MarkLine = 0
            MarkZentrale = 0
            MarkLineZ = 0
        End If


    End Sub

    ''' <summary>
    ''' Deletes either the whole Zentrale, after a system-modal Yes/No prompt, or the single marked
    ''' loop through deleteLoop.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click

        Dim ResultMsg As MsgBoxResult
        Dim i As Integer
        Dim Ind As Long
        QUATALOR.Form1.ManualInput = False

        If MarkContextZentrale = True Then
            ' 4100 is Yes/No (4) plus system modal (4096).
            ResultMsg = MsgBox(TString("MBZentrale1"), 4100, TString("MBZentrale1"))
            If ResultMsg = MsgBoxResult.Yes Then
                delViewMelder.RowFilter = "Zentrale = " & MarkContextZ
                ' Rows are deleted from the end backwards, because each deleted row leaves the
                ' filtered view and would shift the indexes of later rows.
                For i = delViewMelder.Count - 1 To 0 Step -1
                    delViewMelder.Item(i).Delete()
                Next
                delViewLoop.RowFilter = "Zentrale = " & MarkContextZ
                For i = delViewLoop.Count - 1 To 0 Step -1
                    delViewLoop.Item(i).Delete()
                Next
                ZView.Sort = "ZentraleID"
                Ind = ZView.Find(MarkContextZ)
                ZView.Item(Ind).Delete()
                If ZView.Count > 0 Then
                    Dim index As Long
                    index = Ind
                    ' The tab at the deleted row's index is removed and the remaining tabs are
                    ' renumbered from 1. The selection moves to the tab that took its place; if
                    ' the last tab was removed, the index equals TabCount and the selection is
                    ' left as it is.
                    TabControl1.TabPages.RemoveAt(Ind)
                    For i = 0 To TabControl1.TabPages.Count - 1
                        TabControl1.TabPages.Item(i).Text = TString("F2Label1") & " " & i + 1
                    Next
                    If index > -1 And index < TabControl1.TabCount Then TabControl1.SelectedIndex = index
                Else
                    TabControl1.Visible = False
                End If
                ' Only tZentrale is committed here; the deleted Melder and loop rows stay pending
                ' in their tables.
                tZentrale.AcceptChanges()
                If ZView.Count = 0 Then
                    EnableParameter()
                End If

                If Form2.Visible = True Then Form2.Hide()
                If PL.Visible Then PL.Hide()
                If Prop.Visible Then Prop.Hide()
                FPA1200 = False
                Me.Invalidate()

            Else
                'Nein gewählt

            End If
        Else
            deleteLoop(MarkContextZ, MarkContext)
        End If
        Plan.Invalidate()
    End Sub

    ''' <summary>
    ''' Extends the marked Zentrale, or copies the marked loop as many times as the user chooses
    ''' within a computed limit.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click

        Dim aa1500 As Boolean
        Dim cnt As Integer
        Dim maxcnt As Integer
        Dim taa1500 As Integer
        Dim tsigna1500 As Integer
        Dim hz As Integer
        Dim co As Integer
        Dim progressForm As Bar1
        progressForm = New Bar1()
        Try
            If MarkContextZentrale = True Then
                'Zentrale erweitern
                ZentraleErweitern(MarkContextZ)
            Else
                LoopCopyTemp.RowFilter = "Zentrale = " & MarkContextZ & " AND LoopVisible = true"
                LoopCopyTemp.Sort = "LoopNR"
                Dim k As Integer
                k = LoopCopyTemp.Find(MarkContext)
                'Ermitteln ob es sich um einen Loop A 1500 handelt

                If Replace(LoopCopyTemp.Item(k).Item("LoopType"), Chr(160), " ") = "LSN 1500 A" Then
                    aa1500 = True
                Else
                    aa1500 = False
                End If

                'Anzahl Loops ab Version > A ermitteln 
                Dim lc As Integer
                ' Counts the visible loops: "LSN 1500 A" loops go to taa1500 and all others to
                ' tsigna1500.
                For lc = 0 To LoopCopyTemp.Count - 1
                    If Replace(LoopCopyTemp.Item(lc).Item("LoopType"), Chr(160), " ") = "LSN 1500 A" Then
                        taa1500 = taa1500 + 1
                    Else
                        tsigna1500 = tsigna1500 + 1
                    End If
                Next
                'Maximalwert für zu erzeugende Copy bestimmen
                If aa1500 = True Then
                    ' Out of 32 units, an A loop uses 2 and any other loop uses 1, and copying an
                    ' A loop halves what is left. Example: 4 A loops and 6 others give 32 - 6 - 8
                    ' = 18 units, which is 9 copies of an A loop.
                    maxcnt = (32 - tsigna1500 - (2 * taa1500)) \ 2
                Else
                    maxcnt = 32 - tsigna1500 - (2 * taa1500)
                End If
                LoopCopyTemp.RowFilter = "Zentrale = " & MarkContextZ & " AND LoopVisible = false"

                cnt = LoopCopyTemp.Count
                ' Hidden loops count toward a limit of 46. The formula reduces to maxcnt + 13 -
                ' cnt; for example, cnt 30 and maxcnt 18 give 1.
                If cnt + maxcnt >= 46 Then
                    maxcnt = 46 - cnt - 32 + maxcnt - 1
                End If
                ' A-loop copies are also capped at 13 - taa1500; with 4 A loops that gives 9, and
                ' negative results become 0 below.
                If aa1500 = True And maxcnt > 13 - taa1500 Then maxcnt = 13 - taa1500

                If maxcnt < 0 Then maxcnt = 0
                Copyabfrage.MaxCopy = CStr(maxcnt)
                ' The modal dialog sets LoopcopyAnzahl; Hide runs after it returns.
                Copyabfrage.ShowDialog()
                Copyabfrage.Hide()
                If LoopcopyAnzahl = 0 Then Exit Sub
                progressForm.ProgressMax = LoopcopyAnzahl
                co = LoopcopyAnzahl
                ' Dropping the visibility condition lets the count include hidden loops, so the
                ' copy loop stops once the Zentrale has 46 loop rows.
                LoopCopyTemp.RowFilter = "Zentrale = " & MarkContextZ
                progressForm.Show()
                progressForm.Left = Me.Left + (Me.Width / 2) - (progressForm.Width / 2)
                progressForm.Top = Me.Top + (Me.Height / 2) - (progressForm.Height / 2)
                For hz = 0 To co - 1
                    If LoopCopyTemp.Count >= 46 Then Exit For
                    MarkModule = 0
                    ' MarkModule is cleared before each copy, and nothing is copied when no loop
                    ' is marked.
                    If MarkContext <> 0 Then CopyLoop(MarkContextZ, MarkContext)
                    progressForm.ProgressValue = hz
                    progressForm.Refresh()
                Next hz
                progressForm.Close()
                progressForm = Nothing
                MarkContext = 0
            End If
        Catch
            MsgBox("LoopCopy Error : " & Err.Description)
            ' On error, the progress window is closed so it does not stay open after the message.
            If Not progressForm Is Nothing Then
                progressForm.Close()
                progressForm = Nothing

            End If
        End Try
    End Sub

    ''' <summary>
    ''' Shrinks the Zentrale, or opens ZentraleProperties at the marked loop's LoopPosition; if the
    ''' loop is not found, nothing happens.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        If MarkContextZentrale = True Then
            ZentraleVerkleinern(MarkContextZ)
        Else
            LoopPropView.RowFilter = "Zentrale = " & MarkContextZ
            LoopPropView.Sort = "LoopNR"
            Dim x As Integer
            x = LoopPropView.Find(MarkContext)
            If x > -1 Then
                ZentraleProperties(MarkContextZ, True, LoopPropView.Item(x).Item("LoopPosition"))
            End If

        End If
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        ' Acts only when the menu was opened on a Zentrale; for a loop, MenuItem4 is never added.
        If MarkContextZentrale = True Then ZentraleTauschen(MarkContextZ)


    End Sub

    ''' <summary>
    ''' Adds one extension to the Zentrale with ID zID. Nothing happens while FPA1200 is set or once
    ''' the row's sixth column has reached 3. The Zentrale row is found through ZView1 sorted by
    ''' ZentraleID, and that row index is also used as the modCount index.
    ''' </summary>
    Public Sub ZentraleErweitern(ByVal zID As Integer)
        If FPA1200 = True Then Exit Sub
        Dim installFlag As Boolean
        Dim i As Integer
        Dim zentralenpos As Long
        Dim lz As Integer

        ZView1.Sort = "ZentraleID"
        zentralenpos = ZView1.Find(zID)
        LoopViewErw.RowFilter = "Zentrale = " & zID
        LoopViewErw.Sort = "LoopPosition"


        If ZView1.Item(zentralenpos).Item(3) = 0 Or ZView1.Item(zentralenpos).Item(3) = 2 Then
            installFlag = True
        Else
            installFlag = False
        End If

        ' The sixth column counts extensions, and this check plus the increment below keep it at 3
        ' or lower.
        If ZView1.Item(zentralenpos).Item(5) < 3 Then
            If ZView1.Item(zentralenpos).Item(6) = 1 Then
                ' When the seventh column is 1, loops at the last four module positions move up by
                ' 12. For example, with modCount 18, positions 15 to 18 become 27 to 30. When it
                ' is 2, the last eight positions move.
                For lz = modCount(zentralenpos) - 3 To modCount(zentralenpos)
                    i = LoopViewErw.Find(lz)
                    If Not i = -1 Then LoopViewErw.Item(i).Item("LoopPosition") += 12

                Next
            End If

            If ZView1.Item(zentralenpos).Item(6) = 2 Then
                For lz = modCount(zentralenpos) - 7 To modCount(zentralenpos)
                    i = LoopViewErw.Find(lz)
                    If Not i = -1 Then LoopViewErw.Item(i).Item("LoopPosition") += 12
                Next
            End If

            ZView1.Item(zentralenpos).Item(5) += 1
            If (ZView1.Item(zentralenpos).Item(3) = 1 Or ZView1.Item(zentralenpos).Item(3) = 3) Then
                ' modCount is rebuilt from the extension count. Types 1 and 3 start at 10 modules
                ' and types 0 and 2 at 6; for example, type 1 with two extensions gives 10 + 24 =
                ' 34.
                modCount(zentralenpos) = 10 + (12 * ZView1.Item(zentralenpos).Item(5))
            Else
                modCount(zentralenpos) = 6 + (12 * ZView1.Item(zentralenpos).Item(5))
            End If
            'LOOPS:       
            If Wandmontage Then
                AddProduct(zID, 0, "4.998.137.287", "")
                AddChildProducts(zID, 0, "4.998.137.287")
            Else
                AddProduct(zID, 0, "4.998.137.292", "")
                AddChildProducts(zID, 0, "4.998.137.292")
            End If

            ' Battery values, SwitchNZZ and the Zentrale properties are refreshed after the
            ' extension.
            CalcBatteries(True)

            SwitchNZZ()
            ZentraleProperties(zID, False, 0)
        End If
        ' The plan is repainted even when no extension was made.
        Plan.Invalidate()

    End Sub
End Class

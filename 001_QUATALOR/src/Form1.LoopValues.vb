' Handles Form2 edits to the current loop row and context-menu actions on a panel row. Most Fill
' methods follow one order: read a Form2 text box or checkbox, write into the LoopView1 row at
' LoopCurrencyManager.Position, commit with EndCurrentEdit, recalculate with CalcBatteries or
' CalcVoltage, then redraw. The panel methods look up ZView1 sorted by ZentraleID. Before changing
' module count or type they test LoopViewErw filters for occupied loop positions, and they keep
' the product list in step through AddProduct and RemoveProduct. Form1_MouseDown maps clicks onto
' the menu rectangles held in the fields declared here.
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports dbautotrack.PDFWriter

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the ListChanged handler below is wired; its Position picks the loop
    ''' row that every Fill method reads and writes.
    ''' </summary>
    Dim WithEvents LoopCurrencyManager As CurrencyManager 
    ''' <summary>
    ''' Its Position picks the ZView row whose first column FillStiche uses as the panel ID for
    ''' product changes.
    ''' </summary>
    Dim ZentraleCurrencyManager As CurrencyManager 
    Dim MainMenuEntries As Integer 
    Dim MainMenuRect() As Rectangle 
    ''' <summary>
    ''' Entry counts per main menu, indexed by Submenu - 1; the mouse handler uses the count to
    ''' bound its hit test over SubMenuRect.
    ''' </summary>
    Dim SubMenuEntries() As Integer 
    Dim SubMenuRect() As Rectangle 
    ''' <summary>
    ''' Indexed as (submenu, entry); FillSubmenus fills only submenu index 2.
    ''' </summary>
    Dim SubmenuString(,) As String 
    Dim TopMenuEntries As Integer 
    Dim TopMenuRect() As Rectangle 
    ''' <summary>
    ''' While True, clicks on submenu entries are ignored, so SubMenuChoice cannot change.
    ''' </summary>
    Dim ParameterError As Boolean 

    ''' <summary>
    ''' A change to the shown loop row goes to Form2's bound labels at once; Mono's CurrencyManager
    ''' passes it on only while a binding edits the row.
    ''' </summary>
    Private Sub LoopCurrencyManager_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles LoopCurrencyManager.ListChanged
        ' Only an in-place change to the row at the current position forces a Refresh; changes to
        ' other rows, additions and deletions pass through untouched.
        If e.ListChangedType = System.ComponentModel.ListChangedType.ItemChanged AndAlso e.NewIndex = LoopCurrencyManager.Position Then LoopCurrencyManager.Refresh()
    End Sub

    ''' <summary>
    ''' Removes one module from panel zID, but only if no loop sits on that module's positions.
    ''' Loops above it are moved down 12 positions, its products are removed, and batteries are
    ''' recalculated.
    ''' </summary>
    Public Sub ZentraleVerkleinern(ByVal zID As Integer)
        ' Find searches the sort key, so the view must be sorted by ZentraleID before zIndex is
        ' looked up.
        ZView1.Sort = "ZentraleID"
        Dim modstart As Integer
        Dim Index As Long
        Dim modend As Integer
        Dim i As Integer
        Dim zIndex As Integer
        Dim iRow As Integer

        'note	26.07.06	Funktion zur bearbeitung bei kontextmenu falls Zentrale verkleinert werden soll
        zIndex = ZView1.Find(zID)
        If MarkContextZentrale Then
            If ZView1(zIndex).Item(5) > 0 Then
                If ZView1(zIndex).Item(3) = 0 Or ZView1(zIndex).Item(3) = 2 Then
                    ' Module range for types 0 and 2. Example: Item(5) = 2 gives modstart 18 and
                    ' modend 31, so the strict filter below checks positions 19 to 30. Other types
                    ' shift both bounds up by 4: 22 and 35, checking 23 to 34.
                    modstart = 6 + (ZView1(zIndex).Item(5) - 1) * 12
                    modend = 19 + (ZView1(zIndex).Item(5) - 1) * 12
                Else
                    modstart = 10 + (ZView1(zIndex).Item(5) - 1) * 12
                    modend = 23 + (ZView1(zIndex).Item(5) - 1) * 12
                End If
                'note	26.07.06	LoopView nach Loop mit gewünschter Zentrale durchsuchen
                'note Koppler werden nicht durchsucht
                LoopViewErw.RowFilter = "Zentrale = " & zID & " AND (LoopPosition > " & modstart & " AND LoopPosition < " & modend & ")"
                ' Any loop inside the range blocks the change with a message; nothing in ZView1 or
                ' the product list is touched.
                If LoopViewErw.Count > 0 Then
                    MsgBox(TString("MBModLV"))
                Else
                    ' The filter is widened to all loops of the panel and sorted by LoopPosition,
                    ' so Find(i) below searches by position.
                    LoopViewErw.RowFilter = "Zentrale = " & zID
                    'note	26.07.06	LoopPosition um 12 verringern für alle Loops, die eins höher als die zu verkleinernde Zentrale liegen
                    LoopViewErw.Sort = "LoopPosition"
                    ' Item(6) = 1 shifts the four positions modCount - 3 to modCount down by 12,
                    ' and Item(6) = 2 shifts the eight positions modCount - 7 to modCount. Empty
                    ' positions (Find returns -1) are skipped. A moved row lands below Index, so
                    ' the rising loop never finds it twice.
                    If ZView1(zIndex).Item(6) = 1 Then
                        Index = (modCount(zIndex) - 3)
                        For i = Index To modCount(zIndex)
                            iRow = LoopViewErw.Find(i)
                            If iRow <> -1 Then
                                With LoopViewErw(iRow)
                                    .Item("LoopPosition") -= 12
                                End With
                            End If
                        Next i
                    End If
                    If ZView1(zIndex).Item(6) = 2 Then
                        Index = (modCount(zIndex) - 7)
                        For i = Index To modCount(zIndex)
                            iRow = LoopViewErw.Find(i)
                            If iRow <> -1 Then
                                With LoopViewErw(iRow)
                                    .Item("LoopPosition") -= 12
                                End With
                            End If
                        Next i
                    End If
                    With ZView1(zIndex)
                        ' Module count goes down only after every position shift has been made.
                        .Item(5) -= 1
                    End With
                    ' Which products are removed depends on Wandmontage first. Otherwise
                    ' Neunzehnzoll takes priority over DIN, and each adds one extra product
                    ' removal to the shared pair.
                    If Wandmontage Then
                        RemoveProduct(zID, 0, "4.998.137.287")
                        RemoveChildProducts(zID, 0, "4.998.137.287")
                    Else
                        If Form2.Neunzehnzoll.CheckState = CheckState.Checked Then
                            RemoveProduct(zID, 0, "4.998.137.292")
                            RemoveChildProducts(zID, 0, "4.998.137.292")
                            RemoveProduct(zID, 0, "4.998.139.498")
                            'note added 4.998.139.498
                        ElseIf Form2.DIN.CheckState = CheckState.Checked Then
                            RemoveProduct(zID, 0, "4.998.137.292")
                            RemoveChildProducts(zID, 0, "4.998.137.292")
                            RemoveProduct(zID, 0, "4.998.139.490")
                        Else
                            RemoveProduct(zID, 0, "4.998.137.292")
                            RemoveChildProducts(zID, 0, "4.998.137.292")
                        End If
                    End If
                    ' Refreshes panel-level properties with loop number 0 after the product list
                    ' has changed.
                    ZentraleProperties(zID, False, 0)
                End If
            End If
            ' Runs whenever MarkContextZentrale is set, including when the removal was refused or
            ' the module count was already 0.
            CalcBatteries(True)
            Plan.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Switches panel type Item(3) between 2 and 3 and swaps the matching products. Any other type
    ''' changes nothing, but batteries are still recalculated.
    ''' </summary>
    Public Sub ZentraleTauschen(ByVal zID As Integer)
        ZView1.Sort = "ZentraleID"
        Dim zIndex As Integer

        'note	27.07.06	Funktion zur bearbeitung bei kontextmenü um Zentrale zu tauschen
        zIndex = ZView1.Find(zID)
        If MarkContextZentrale Then
            Select Case ZView1(zIndex).Item(3)

                Case 2 'note	27.07.06	von blau nach grau
                    ' Going from 2 to 3 removes one product and adds two others plus four entries
                    ' of F.01U.500.374; the reverse case removes exactly those four again.
                    ZView1(zIndex).Item(3) = 3
                    RemoveProduct(zID, 0, "4.998.137.290")
                    AddProduct(zID, 0, "4.998.137.291", "")
                    AddProduct(zID, 0, "4.998.137.280", "")
                    AddProduct(zID, 0, "F.01U.500.374", "")
                    AddProduct(zID, 0, "F.01U.500.374", "")
                    AddProduct(zID, 0, "F.01U.500.374", "")
                    AddProduct(zID, 0, "F.01U.500.374", "")

                Case 3 'note	27.07.06	von grau nach blau
                    'note	27.07.06	Loopkarten müssen im Slot 7,8,9,10 entfernt werden
                    LoopViewErw.RowFilter = "Zentrale = " & zID & " AND (LoopPosition > 6 AND LoopPosition < 11)"
                    If LoopViewErw.Count > 0 Then
                        MsgBox(TString("MBModLV"))
                    Else
                        ZView1(zIndex).Item(3) = 2
                        RemoveProduct(zID, 0, "4.998.137.291")
                        RemoveProduct(zID, 0, "4.998.137.280")
                        RemoveProduct(zID, 0, "F.01U.500.374")
                        RemoveProduct(zID, 0, "F.01U.500.374")
                        RemoveProduct(zID, 0, "F.01U.500.374")
                        RemoveProduct(zID, 0, "F.01U.500.374")
                        AddProduct(zID, 0, "4.998.137.290", "")
                    End If
            End Select
            CalcBatteries(True)
            Plan.Invalidate()
        End If
    End Sub


    ''' <summary>
    ''' Cycles by matching the label's current literal text: 2x goes to factor 0.8, 4x goes to 0.6,
    ''' and 1x goes to 1. The new label text comes from TString, so a later click matches a case
    ''' only if that text equals one of these literals.
    ''' </summary>
    Private Sub ZoomLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomLabel.Click
        Select Case ZoomLabel.Text
            Case "ZOOM 2x"
                ZoomLabel.Text = TString("Zoom4")
                ZoomFaktor = 0.8
            Case "ZOOM 4x"
                ZoomLabel.Text = TString("Zoom1")
                ZoomFaktor = 0.6
            Case "ZOOM 1x"
                ZoomLabel.Text = TString("Zoom2")
                ZoomFaktor = 1
        End Select
        Plan.Invalidate()
    End Sub

    ''' <summary>
    ''' Hit tests run in priority order (top menu, then main menu, then the open submenu), and the
    ''' first match wins. The point comes from late-bound sender.MousePosition, which Control gives
    ''' in screen coordinates, not e's client coordinates.
    ''' </summary>
    Private Sub Form1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim a As Integer
        For a = 0 To TopMenuEntries - 1
            If CheckTopMenu(TopMenuRect(a), New Point(sender.mouseposition.x, sender.mouseposition.y)) Then
                TopMenuChoice = a + 1
                ' A top-menu hit stores a 1-based choice and starts Timer2.
                Timer2.Enabled = True
                Me.Invalidate()
                Exit Sub
            End If
        Next
        For a = 0 To MainMenuEntries - 1
            If CheckMainMenu(MainMenuRect(a), New Point(sender.mouseposition.x, sender.mouseposition.y)) Then
                ' Opening a main menu resets the submenu choice, so no entry is selected until the
                ' next click.
                Submenu = a + 1
                SubMenuChoice = 0
                Me.Invalidate()
                Exit Sub
            End If
        Next
        If Submenu > 0 Then
            ' SubMenuRect is indexed only by entry number, so it holds the rectangles of whichever
            ' submenu is open.
            For a = 0 To SubMenuEntries(Submenu - 1) - 1
                If CheckSubMenu(SubMenuRect(a), New Point(sender.mouseposition.x, sender.mouseposition.y)) Then
                    If ParameterError Then
                        Exit For
                    End If
                    ' Leaving entry 1 for another entry recalculates batteries first.
                    If SubMenuChoice = 1 Then
                        CalcBatteries(False)
                    End If
                    ' Choice is stored 1-based before SubMenuClicked runs, which reads it.
                    SubMenuChoice = a + 1
                    SubMenuClicked()
                    Me.Invalidate()
                    Exit For
                End If
            Next
        End If
    End Sub


    Private Sub FillSubmenus()
        Dim a As Integer

        ' Only the third submenu is set here: 16 entries labelled "► " plus TString("D1") through
        ' TString("D16").
        SubMenuEntries(2) = 16

        For a = 0 To SubMenuEntries(2) - 1
            SubmenuString(2, a) = "► " & TString("D" & CStr(a + 1))
        Next a


    End Sub

    ''' <summary>
    ''' Sets the loop's quiescent aux current from Form2. If the panel reports overload after
    ''' recalculation, it puts the value back to 0, recalculates again, and clears the text box too.
    ''' </summary>
    Public Sub FillBCRuhe()
        Dim Index As Integer
        If Form2.BCAuxstromRuhe.Text <> "" Then
            Index = LoopCurrencyManager.Position
            LoopView1.Item(Index)("RuhestromAux") = Val(Form2.BCAuxstromRuhe.Text)
            LoopCurrencyManager.EndCurrentEdit()
            CalcBatteries(False)

            ' ZView is sorted so Find can look up the loop's panel ID (column 0 of the loop row)
            ' and give the index that Overload expects.
            ZView.Sort = "ZentraleID"

            Index = LoopCurrencyManager.Position()
            Dim RowIndex As Integer = ZView.Find(LoopView1.Item(Index).Item(0))
            Debug.WriteLine("Overload = " & Overload(RowIndex))
            If Overload(RowIndex) Then
                Form2.BCAuxstromRuhe.Text = "0"
                LoopView1.Item(Index)("RuhestromAux") = 0
                LoopCurrencyManager.EndCurrentEdit()
                CalcBatteries(False)
            End If
            Me.Invalidate()
        Else
            ' Empty input writes 0 without EndCurrentEdit or recalculation.
            Index = LoopCurrencyManager.Position
            LoopView1.Item(Index)("RuhestromAux") = 0

        End If
    End Sub
    Public Sub FillGLT()
        If Form2.LSNGLT.Text <> "" Then
            Dim Index As Integer = LoopCurrencyManager.Position
            ' Val reads only the leading number, so text such as "12m" stores 12 and non-numeric
            ' text stores 0.
            LoopView1.Item(Index)("GLTLength") = Val(Form2.LSNGLT.Text)
            LoopCurrencyManager.EndCurrentEdit()
            CalcBatteries(False)
            ' The length change affects every voltage, so all are recalculated before the panel
            ' properties are refreshed for this loop's panel and position.
            CalcVoltageAll()
            Me.Invalidate()
            ZentraleProperties(LoopView1.Item(Index)("Zentrale"), False, LoopView1.Item(Index)("LoopPosition"))

        End If
    End Sub
    Public Sub FillBCAux()
        If Form2.BCAuxstromAlarm.Text <> "" Then
            Dim Index As Integer = LoopCurrencyManager.Position
            LoopView1.Item(Index)("AlarmstromAux") = Val(Form2.BCAuxstromAlarm.Text)
            LoopCurrencyManager.EndCurrentEdit()

            CalcBatteries(False)
            Me.Invalidate()
        End If
    End Sub
    Public Sub FillBCAuxunbuffered()
        If Form2.BCAuxunbuffered.Text <> "" Then
            Dim Index As Integer = LoopCurrencyManager.Position
            LoopView1.Item(Index)("AuxExtraunbuffered") = Val(Form2.BCAuxunbuffered.Text)
            LoopCurrencyManager.EndCurrentEdit()

            CalcBatteries(False)
            Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Applies only the change in the extra quiescent value to RuhestromAux, so other contributions
    ''' stay. Example: old 10, RuhestromAux 50, input 30 gives dif 20, so RuhestromAux becomes 70.
    ''' </summary>
    Public Sub FillLSNAuxR()
        If Form2.LSNAUXR.Text <> "" Then
            Dim Index As Integer = LoopCurrencyManager.Position
            Dim dif, altWert As Integer
            altWert = LoopView1.Item(Index)("AuxExtraRuhe")
            dif = Val(Form2.LSNAUXR.Text) - altWert
            LoopView1.Item(Index)("AuxExtraRuhe") = Val(Form2.LSNAUXR.Text)
            LoopView1.Item(Index)("RuhestromAux") += dif


            ' Loopvalid is True only while the total stays at or below 500; the flag is set again
            ' on every edit.
            If LoopView1.Item(Index)("RuhestromAux") > 500 Then
                LoopView1.Item(Index)("Loopvalid") = False
            Else
                LoopView1.Item(Index)("Loopvalid") = True
            End If
            LoopCurrencyManager.EndCurrentEdit()
            CalcBatteries(False)
            Plan.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Same difference method as FillLSNAuxR, applied to the alarm current, and the 500 limit also
    ''' sets Loopvalid.
    ''' </summary>
    Public Sub FillLSNAuxA()
        If Form2.LSNAUXA.Text <> "" Then
            Dim Index As Integer = LoopCurrencyManager.Position
            Dim dif, altWert As Integer
            altWert = LoopView1.Item(Index)("AuxExtraAlarm")
            dif = Val(Form2.LSNAUXA.Text) - altWert
            LoopView1.Item(Index)("AuxExtraAlarm") = Val(Form2.LSNAUXA.Text)
            LoopView1.Item(Index)("AlarmstromAux") += dif

            If LoopView1.Item(Index)("AlarmstromAux") > 500 Then
                LoopView1.Item(Index)("Loopvalid") = False
            Else
                LoopView1.Item(Index)("Loopvalid") = True

            End If
            ' The first two columns of the loop row are passed to CalcVoltage; the voltage is
            ' recalculated before the commit.
            CalcVoltage(LoopView1.Item(Index).Item(0), LoopView1.Item(Index).Item(1))
            LoopCurrencyManager.EndCurrentEdit()
            CalcBatteries(False)
            Plan.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Sets the symmetry flag from the checkbox and recalculates only this loop's voltage, with no
    ''' EndCurrentEdit or battery recalculation.
    ''' </summary>
    Public Sub FillSymmetry()
        Dim Index As Integer = LoopCurrencyManager.Position

        If Form2.CheckSymmetry.CheckState = CheckState.Checked Then
            LoopView1.Item(Index)("LoopSymmetrisch") = True
        Else
            LoopView1.Item(Index)("LoopSymmetrisch") = False
        End If

        CalcVoltage(LoopView1(Index)(0), LoopView1.Item(Index)(1))

        Plan.Invalidate()
    End Sub

    ''' <summary>
    ''' Same pattern as FillSymmetry for the ATEX flag.
    ''' </summary>
    Public Sub FillATEX()
        Dim Index As Integer = LoopCurrencyManager.Position

        If Form2.CheckATEX.CheckState = CheckState.Checked Then
            LoopView1.Item(Index)("LoopATEX") = True
        Else
            LoopView1.Item(Index)("LoopATEX") = False
        End If

        CalcVoltage(LoopView1(Index)(0), LoopView1.Item(Index)(1))

        Plan.Invalidate()
    End Sub

    ''' <summary>
    ''' Adds or removes one F.01U.096.884 product per unit of change from OldWert, then stores the
    ''' new count. The panel ID comes from ZentraleCurrencyManager, not from the loop row.
    ''' </summary>
    Public Sub FillStiche(ByVal OldWert As Integer)
        Dim LoopNr, ende, Index As Integer
        Dim zIndex, i, ZentraleID, stichediff, stichealt As Integer
        zIndex = ZentraleCurrencyManager.Position
        ZentraleID = ZView.Item(zIndex)(0)
        ' Negative input is reset to 0. Empty text has Val 0, so it passes this check and is
        ' skipped by the test below.
        If Val(Form2.LSNStiche.Text) < 0 Then
            Form2.LSNStiche.Text = 0

        End If
        If Form2.LSNStiche.Text <> "" And Val(Form2.LSNStiche.Text) >= 0 Then

            Index = LoopCurrencyManager.Position
            LoopNr = LoopView1.Item(Index).Item(1)
            stichealt = LoopView1.Item(Index).Item("LoopStiche")

            stichediff = Val(Form2.LSNStiche.Text) - OldWert
            If stichediff < 0 Then
                ' Removals are capped at the stored count. Example: OldWert 5, stored 3, input 1
                ' gives stichediff -4, so ende is capped at 3 and three products are removed.
                ende = Math.Abs(stichediff)
                If ende > stichealt Then ende = stichealt

                For i = 0 To ende - 1
                    RemoveProduct(ZentraleID, LoopNr, "F.01U.096.884")
                Next
            End If
            If stichediff > 0 Then

                For i = 0 To stichediff - 1
                    ' Each added product is tagged "Koppler" under this loop number.
                    AddProduct(ZentraleID, LoopNr, "F.01U.096.884", "Koppler")
                Next
            End If

            LoopView1.Item(Index).Item("LoopStiche") = Val(Form2.LSNStiche.Text)
            LoopCurrencyManager.EndCurrentEdit()
            Plan.Invalidate()
        End If

    End Sub


    ''' <summary>
    ''' Toggles the Loesch flag only for a loop with no devices; LoopVisible is always set to the
    ''' opposite. The checkbox is flipped to match, and a loop with devices gets a warning instead.
    ''' </summary>
    Public Sub FillLoesch()
        Dim Index As Integer = LoopCurrencyManager.Position

        If LoopView1.Item(Index)("Devices") = 0 Then
            If Form2.chkLoesch.CheckState = CheckState.Unchecked Then
                LoopView1.Item(Index)("Loesch") = True
                LoopView1.Item(Index)("LoopVisible") = False
                Form2.chkLoesch.CheckState = CheckState.Checked
            Else
                LoopView1.Item(Index)("Loesch") = False
                LoopView1.Item(Index)("LoopVisible") = True
                Form2.chkLoesch.CheckState = CheckState.Unchecked
            End If
        Else
            MsgBox(TString("F1LOESCH2"), MsgBoxStyle.Exclamation, "Fire System Designer")
        End If
        Plan.Invalidate()
    End Sub

    ''' <summary>
    ''' Rebuilds the aux currents from scratch. Each checked zone adds 3.8 quiescent and 7.6 alarm,
    ''' and both NAC values are added to alarm whether checked or not. AuxExtraCZM holds bit flags 1
    ''' and 2. Example: both checked with 10 and 20 gives 7.6 quiescent, 45.2 alarm and cnt 3.
    ''' </summary>
    Public Sub FillNAC()
        If Form2.NAC1.Text <> "" Then
            Dim Index As Integer = LoopCurrencyManager.Position
            Dim RuhestromAux1, AlarmstromAux1 As Single
            Dim cnt As Integer

            RuhestromAux1 = 0
            AlarmstromAux1 = 0

            If Form2.Zone1Check.Checked Then
                cnt += 1
                RuhestromAux1 += 3.8
                AlarmstromAux1 += 3.8 * 2
                LoopView1.Item(Index)("AuxExtraRuhe") = Val(Form2.NAC1.Text)
            End If
            If Form2.Zone2Check.Checked Then
                cnt += 2
                RuhestromAux1 += 3.8
                AlarmstromAux1 += 3.8 * 2
                LoopView1.Item(Index)("AuxExtraAlarm") = Val(Form2.NAC2.Text)
            End If
            AlarmstromAux1 += Val(Form2.NAC1.Text) + Val(Form2.NAC2.Text)
            LoopView1.Item(Index)("AlarmstromAux") = AlarmstromAux1
            LoopView1.Item(Index)("RuhestromAux") = RuhestromAux1
            LoopView1.Item(Index)("AuxExtraCZM") = cnt
            Plan.Invalidate()
            LoopCurrencyManager.EndCurrentEdit()
            CalcBatteries(False)
        End If
    End Sub


    Public Sub FillNAC2()

        If Form2.NAC2.Text <> "" Then

            Dim Index As Integer = LoopCurrencyManager.Position

            ' Alarm aux is updated by difference, as in FillLSNAuxA, while quiescent aux is
            ' rebuilt at 3.8 per checked zone.
            Dim altWert As Integer = LoopView1.Item(Index)("AuxExtraAlarm")
            Dim dif As Integer = Val(Form2.NAC2.Text) - altWert
            LoopView1.Item(Index)("AuxExtraAlarm") = Val(Form2.NAC2.Text)
            LoopView1.Item(Index)("AlarmstromAux") += dif

            Dim RuhestromAux1 As Single
            Dim cnt As Integer
            If Form2.Zone1Check.Checked Then
                cnt += 1
                RuhestromAux1 = 3.8
            End If

            If Form2.Zone2Check.Checked Then
                cnt += 2
                RuhestromAux1 += 3.8
                ' With zone 2 checked, Alarmstrom (not the aux value) starts at 7.6 if zero and
                ' then gets the same difference. dif was taken before seeding, so the seed is not
                ' counted twice.
                If LoopView1.Item(Index)("Alarmstrom") = 0 Then
                    LoopView1.Item(Index)("Alarmstrom") = 3.8 * 2
                End If
                LoopView1.Item(Index)("AuxExtraRuhe") = Val(Form2.NAC2.Text)
                LoopView1.Item(Index)("Alarmstrom") += dif
            End If

            LoopView1.Item(Index)("RuhestromAux") = RuhestromAux1
            LoopView1.Item(Index)("AuxExtraCZM") = cnt
            Plan.Invalidate()
            LoopCurrencyManager.EndCurrentEdit()
            CalcBatteries(False)
        End If
    End Sub


    Public Sub FillCZMAux()

        Dim CZMRuhe1, CZMAlarm1 As Integer
        CZMRuhe1 = 0
        CZMAlarm1 = 0
        Dim Index As Integer = LoopCurrencyManager.Position
        Dim cnt As Integer
        If Form2.Line1.Checked Then
            cnt += 1
            CZMRuhe1 += 11
            CZMAlarm1 += 90
        End If
        If Form2.Line2.Checked Then
            cnt += 2
            CZMRuhe1 += 11
            CZMAlarm1 += 90
        End If
        If Form2.Line3.Checked Then
            cnt += 4
            CZMRuhe1 += 11
            CZMAlarm1 += 90
        End If
        If Form2.Line4.Checked Then
            cnt += 8
            CZMRuhe1 += 11
            CZMAlarm1 += 90
        End If


        LoopView1.Item(Index)("AuxExtraCZM") = cnt

        If Form2.CZMAux.Text <> "" Then
            ' Both totals are Integer, so fractional input is rounded on assignment.
            CZMAlarm1 += Val(Form2.CZMAux.Text)
        End If

        If Form2.CZMRuhe.Text <> "" Then
            CZMRuhe1 += Val(Form2.CZMRuhe.Text)
        End If

        LoopView1.Item(Index)("RuhestromAux") = Val(CZMRuhe1)
        LoopView1.Item(Index)("AlarmstromAux") = Val(CZMAlarm1)

        LoopView1.Item(Index)("AuxExtraRuhe") = Val(Form2.CZMRuhe.Text)
        LoopView1.Item(Index)("AuxExtraAlarm") = Val(Form2.CZMAux.Text)


        ' An EN54 label is shown only when CheckEN54 is on and its line is checked; with CheckEN54
        ' off, all four are hidden.
        If CheckEN54.Checked Then

            If Form2.Line1.Checked = True Then
                Form2.EN54_1.Visible = True
            Else
                Form2.EN54_1.Visible = False
            End If

            If Form2.Line2.Checked = True Then
                Form2.EN54_2.Visible = True
            Else
                Form2.EN54_2.Visible = False
            End If

            If Form2.Line3.Checked = True Then
                Form2.EN54_3.Visible = True
            Else
                Form2.EN54_3.Visible = False
            End If

            If Form2.Line4.Checked = True Then
                Form2.EN54_4.Visible = True
            Else
                Form2.EN54_4.Visible = False
            End If

        Else
            Form2.EN54_1.Visible = False
            Form2.EN54_2.Visible = False
            Form2.EN54_3.Visible = False
            Form2.EN54_4.Visible = False


        End If

        Plan.Invalidate()

        LoopCurrencyManager.EndCurrentEdit()
        CalcBatteries(False)

    End Sub


    ''' <summary>
    ''' Each checked fault signal sets a bit (1, 2, 4) and adds 20 to the quiescent value. The text
    ''' box shows 31 plus that sum with two decimals. Example: battery and sum checked gives cnt 5,
    ''' Ruhe 40 and 71.00 displayed.
    ''' </summary>
    Public Sub FillBCMStoerung()
        Dim Ruhe As Integer
        Ruhe = 0
        Dim Index As Integer = LoopCurrencyManager.Position
        Dim cnt As Integer
        If Form2.chkBattery.Checked Then
            cnt += 1
            Ruhe += 20
        End If
        If Form2.chkMain.Checked Then
            cnt += 2
            Ruhe += 20
        End If
        If Form2.chkSum.Checked Then
            cnt += 4
            Ruhe += 20
        End If
      
        LoopView1.Item(Index)("AuxExtraCZM") = cnt
        LoopView1.Item(Index)("AuxExtraRuhe") = Ruhe
        Form2.EigenRuhe.Text = Format(31 + Ruhe, "Fixed")
        Plan.Invalidate()
        
        LoopCurrencyManager.EndCurrentEdit()
        CalcBatteries(False)
    End Sub

End Class

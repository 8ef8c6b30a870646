' Sizes the battery supply of each panel and keeps the panel's product quantities in line with it.
' CalcBatteries walks the panel rows of ZView2, sums quiescent and alarm currents from loops and
' modules, and turns them into a required capacity and battery count. AddBatteries is called from
' inside that loop and turns the stored count into product quantities, choosing formulas by
' Wandmontage and panel options. The per-panel arrays are indexed by row position in ZView2, while
' AddBatteries reads Batteries at the position ZView.Find returns, so both views must list panels
' in the same ZentraleID order. After all panels, plausibility checks run for the panel on the
' selected tab.
Imports System.ComponentModel
Imports System.Math
Imports dbAutoTrack

Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Standby time in hours: it multiplies the quiescent sum (divided by 1000) in the capacity
    ''' formula, and values below 24 add a 1.25 factor there.
    ''' </summary>
    Private tStandby As Integer
    ''' <summary>
    ''' Alarm time in minutes; the capacity formula divides it by 60 before multiplying it with the
    ''' alarm sum.
    ''' </summary>
    Private tAlarm As Integer
    ''' <summary>
    ''' Panel rows read by AddBatteries; refiltered per product code before each quantity is read
    ''' from column 5.
    ''' </summary>
    Private BView As DataView
    ''' <summary>
    ''' Module rows of a panel; with the Loop = 0 filter, each module's currents are scaled by the
    ''' quantity in column 5.
    ''' </summary>
    Private StromView As DataView
    ''' <summary>
    ''' Product rows of the panel being sized in CalcBatteries, sorted by MelderID so Find can
    ''' locate a code, with column 5 read or overwritten as its quantity.
    ''' </summary>
    Private BCMViewMelder As DataView
    ''' <summary>
    ''' Plays the same role as BCMViewMelder for the quantity that AddBatteries sets on wall-mounted
    ''' panels.
    ''' </summary>
    Private AddBattViewMelder As DataView
    ''' <summary>
    ''' Loop rows of a panel: visible loops get scaled currents, invisible ones add stored totals
    ''' unscaled.
    ''' </summary>
    Private StromLoopView As DataView
    ''' <summary>
    ''' Panel list walked by CalcBatteries; column 0 is the panel ID, and the row position is the
    ''' index into every per-panel array below.
    ''' </summary>
    Private ZView2 As DataView
    Private ZViewPL As DataView
    ''' <summary>
    ''' Per-panel sums from CalcBatteries, indexed by ZView2 row position; quiescent and alarm
    ''' totals plus their auxiliary totals, all divided by 1000 in the capacity math.
    ''' </summary>
    Private SRuhestrom() As Single
    Private SAlarmstrom() As Single
    Private SRuhestromAux() As Single
    Private SAlarmstromAux() As Single
    ''' <summary>
    ''' Battery count per panel, set by CalcBatteries to at most 16 and read by AddBatteries.
    ''' </summary>
    Private Batteries() As Integer
    ''' <summary>
    ''' Set when a panel's demand cannot be met or its battery count was capped; it keeps its
    ''' previous value when BattExt is raised instead.
    ''' </summary>
    Private Overload() As Boolean
    ''' <summary>
    ''' Number of empty housings added for each panel; reset to 0 at the start of each panel and set
    ''' only when not wall-mounted.
    ''' </summary>
    Private EmptyPSF() As Integer

#Region "Calc Batteries"
    ''' <summary>
    ''' ReCalc forces dependent quantities to be rewritten even when the BattExt quantity already
    ''' matches; the caller's value is restored for every panel.
    ''' </summary>
    Private Sub CalcBatteries(Optional ByVal ReCalc As Boolean = False)

        Dim RStrom1, RStrom2, RStrom1Limit, I1 As Single
        Dim ASTrom1, ASTrom2, I2 As Single
        Dim DiffBC As Integer
        Dim TE, BS As Integer
        Dim Rest As Single
        Dim jj, TS, MEL As Integer
        Dim BattExt, MaxStr As Integer
        Dim Bat, BatBase, BI, BC, BaseCount As Integer
        Dim Vor As Single
        Dim Anlagenstrom As Single
        Dim UPSEase As Integer
        Dim Bad As Boolean = False
        Dim ZentID As Long
        Dim ReCalcArg As Boolean = ReCalc
        ZView2.Sort = "ZentraleID"

        For z As Long = 0 To ZView2.Count - 1
            DiffBC = 0
            ' Vor, Bad and ReCalc belong to one panel and start afresh for each.
            Vor = 0
            Bad = False
            ReCalc = ReCalcArg
            EmptyPSF(z) = 0
            ZentID = CLng((ZView2(z).Item(0)))
            StromView.RowFilter = "Zentrale = " & ZentID
            ASTrom1 = 0  'Ruhestrom
            ASTrom2 = 0 'Alarmstrom
            I1 = 0   'Ruhestrom Aux
            I2 = 0 'Alarmstrom Aux
            ' Visible loops: currents are scaled by a type factor, the compared loop type
            ' (non-breaking spaces read as spaces) getting 1.7 and 1.2, all others 1.6 and 1.35,
            ' and each loop adds 20 to the alarm sum. Example: Ruhestrom 10 and Alarmstrom 20 on a
            ' matching loop add 17 to ASTrom1 and 34 + 20 = 54 to ASTrom2.
            StromLoopView.RowFilter = "Zentrale = " & ZentID & " AND LoopVisible = True"   'Loops
            For x As Integer = 0 To StromLoopView.Count - 1
                If Replace(CStr(StromLoopView(x).Item("LoopType")), Chr(160), " ") = "LSN 0300 A" Then
                    ASTrom1 += 1.7 * StromLoopView(x).Item("Ruhestrom")
                    ASTrom2 += 1.7 * StromLoopView(x).Item("Alarmstrom")
                    I1 += 1.2 * StromLoopView(x).Item("RuhestromAux")
                    I2 += 1.2 * StromLoopView(x).Item("AlarmstromAux")
                Else
                    ASTrom1 += 1.6 * StromLoopView(x).Item("Ruhestrom")
                    ASTrom2 += 1.6 * StromLoopView(x).Item("Alarmstrom")
                    I1 += 1.35 * StromLoopView(x).Item("RuhestromAux")
                    I2 += 1.35 * StromLoopView(x).Item("AlarmstromAux")
                End If
                ASTrom2 += 20

            Next x

            ' Modules without a loop: column 5 is the quantity and columns 6, 7, 9 and 10 the
            ' per-unit currents, so three modules at 5 add 15.
            StromView.RowFilter = "Zentrale = " & ZentID & " AND Loop = 0"   'RX-Module
            For x As Integer = 0 To StromView.Count - 1
                ASTrom1 += StromView(x).Item(5) * StromView(x).Item(6)
                ASTrom2 += StromView(x).Item(5) * StromView(x).Item(7)
                I1 += StromView(x).Item(5) * StromView(x).Item(9)
                I2 += StromView(x).Item(5) * StromView(x).Item(10)
            Next x
            ' Invisible loops add their stored totals from columns 11, 12, 17 and 18 without
            ' factors or the extra 20; AuxExtraunbuffered goes to Vor, which skips the capacity
            ' formula and only raises Anlagenstrom.
            StromLoopView.RowFilter = "Zentrale = " & ZentID & " AND LoopVisible = False"   'Loops Average
            For x As Integer = 0 To StromLoopView.Count - 1
                ASTrom1 += StromLoopView(x).Item(11)
                ASTrom2 += StromLoopView(x).Item(12)
                I1 += StromLoopView(x).Item(17)
                I2 += StromLoopView(x).Item(18)
                I1 += StromLoopView(x).Item("AuxExtraRuhe")
                Vor += StromLoopView(x).Item("AuxExtraunbuffered")
            Next x

            ' I2 is reused below for total capacity, so the capacity math must read these array
            ' copies.
            SRuhestrom(z) = ASTrom1
            SAlarmstrom(z) = ASTrom2
            SRuhestromAux(z) = I1
            SAlarmstromAux(z) = I2

            ' Form2 ends up showing the sums of the last panel handled, as each pass overwrites
            ' these text boxes.
            Form2.RuhestromZ.Text = Format(ASTrom1, "Fixed")
            Form2.AlarmstromZ.Text = Format(ASTrom2, "Fixed")
            Form2.RuhestromzAux.Text = Format(I1, "Fixed")
            Form2.AlarmstromZAux.Text = Format(I2, "Fixed")

            'Berechnung der max-Batterien
            'tStandby  ' Stunden
            '.25 -> Sicherheit
            'Max-Q (getrennte Berechnung Alarm und Ruhe)
            If tStandby < 24 Then
                ' Example: quiescent 100 + aux 20, alarm 400 + aux 100, tStandby 12, tAlarm 30
                ' give 0.12 × 12 + 0.5 × 0.5 = 1.69, and times 1.25 that is 2.1125.
                RStrom1 = CSng(1.25 * ((SRuhestrom(z) + SRuhestromAux(z)) / 1000 * tStandby + ((SAlarmstrom(z) + SAlarmstromAux(z)) / 1000 * (tAlarm / 60))))
            Else
                RStrom1 = CSng(((SRuhestrom(z) + SRuhestromAux(z)) / 1000 * tStandby + ((SAlarmstrom(z) + SAlarmstromAux(z)) / 1000 * (tAlarm / 60))))
            End If
            Bat = Batteries(z)
            ' The capacity is divided by the per-battery value that Val reads from BatVarAh and
            ' rounded up: 2.1125 / 1.2 ≈ 1.76 gives 2.
            Batteries(z) = CInt(System.Math.Ceiling(RStrom1 / Val(BatVarAh.Text)))
            ' A count above 16 is clamped with a message, and Bad later forces Overload for the
            ' panel.
            If Batteries(z) > 16 Then
                MsgBox(TString("MBStrom"))
                Batteries(z) = 16
                Bad = True
            End If
            ' AddBatteries adjusts quantities from the new count before BattExt is derived below.
            AddBatteries(ZentID)
            Debug.WriteLine("Batterien: " & Batteries(z))

            ' One BattExt unit per two batteries, rounded up; VB's / returns a Double, so 5
            ' batteries give ceiling(2.5) = 3.
            BattExt = CInt(System.Math.Ceiling(Batteries(z) / 2))
            ' I2 now holds total capacity (count × per-battery value); CInt rounds I2 / 20 to
            ' nearest, ties to even, so 48 / 20 = 2.4 gives UPSEase 2.
            I2 = CSng(Batteries(z) * Val(BatVarAh.Text))
            UPSEase = CInt(I2 / 20)
            Vor = Vor / 1000
            'UPSEase ist Strom für UPS
            RStrom1Limit = (BattExt * 6) - ((I2 - (Rest * 0.5)) / Val(tStandby))
            ' RStrom2 is the quiescent total plus UPSEase and Rest the alarm total; Anlagenstrom
            ' takes the larger one plus Vor.
            RStrom2 = ((SRuhestrom(z)) + (SRuhestromAux(z))) / 1000 + (UPSEase)
            Debug.WriteLine("Rstrom1 (begrenzt) = " & RStrom1Limit & " <---> Rstrom2 = " & RStrom2)
            Rest = (SAlarmstrom(z) + SAlarmstromAux(z)) / 1000

            'Anlagenstrom berechnen
            Anlagenstrom = Max(RStrom2, Rest) + Vor
            ' Each BattExt unit allows 6 in the unit of Anlagenstrom. Example: Anlagenstrom 13
            ' needs ceiling(13/6) = 3 units; with BattExt 2 that sets DiffBC = 1 and BattExt = 3.
            MaxStr = BattExt * 6
            Debug.WriteLine("Anlagenstrom = " & Anlagenstrom & " -- Maxstr: " & MaxStr)
            Debug.WriteLine(Math.Ceiling(Anlagenstrom / 6))
            ' Below 8 units BattExt becomes ceiling(Anlagenstrom / 6) and DiffBC records the
            ' change; at 8 or more the panel is marked overloaded. When only the 640 test fires,
            ' the ceiling can be at or below BattExt, giving DiffBC zero or less.
            If RStrom1 > 640 Or MaxStr < Anlagenstrom Then
                If BattExt < 8 Then
                    DiffBC = CInt(Math.Ceiling(Anlagenstrom / 6) - BattExt)
                    BattExt = CInt(Math.Ceiling(Anlagenstrom / 6))
                    Debug.WriteLine("DiffBC(z) :" & DiffBC)
                Else
                    OverLoad(z) = True
                End If
            Else
                OverLoad(z) = False
            End If
            ' A battery count capped at 16 overrides the result above.
            If Bad = True Then
                OverLoad(z) = True
            End If
            BCMViewMelder.RowFilter = "Zentrale = " & ZentID

            ' Find needs the sort on MelderID; it returns the row index of the code or -1.
            BCMViewMelder.Sort = "MelderID"
            TE = BCMViewMelder.Find("F.01U.081.384")
            Debug.WriteLine("UPS : " & ts)
            ' With no row for the first code, that code and F.01U.500.367 are added (and a third
            ' code when column 3 is 3); the quantity sync, ReOrderBCM and SwitchNZZ are left for a
            ' later run.
            If TE = -1 Then
                MarkModule = 1
                AddProduct(ZentID, 0, "F.01U.081.384", "")
                AddProduct(ZentID, 0, "F.01U.500.367", "")
                If ZView2(z).Item(3) = 3 Then
                    AddProduct(ZentID, 0, "4.998.153.243", "")
                End If

            Else
                Try
                    ' MEL is how many units are missing compared with the quantity in column 5; it
                    ' is negative when the row already holds more.
                    MEL = CInt(BattExt - BCMViewMelder(TE).Item(5))

                    If MEL > 0 Then
                        ' FindNextFreeSlot is asked once per missing unit; a -1 marks the panel
                        ' overloaded and returns at once, so later panels and the final
                        ' plausibility check are skipped.
                        For I As Integer = 0 To MEL - 1
                            BS = FindNextFreeSlot(CInt(ZentID), "BCM 0000 B")
                            If BS = -1 Then
                                OverLoad(z) = True
                                Exit Sub
                            End If
                        Next I
                    End If 'MEL>0

                    StromLoopView.RowFilter = "Zentrale = " & ZentID
                    ' Loops plus new units may not exceed 46; above that only a message is shown
                    ' and no quantity here changes. For example, 44 loops and MEL 3 give 47.
                    jj = StromLoopView.Count + MEL
                    If jj > 46 Then
                        MsgBox(CStr(MEL) & " " & TString("MBModule"))
                    Else
                        ' Quantities are rewritten only when the unit count changed or ReCalc is
                        ' set. Setting ReCalc to True here holds only for this panel; the next
                        ' panel starts again from the caller's value.
                        If BCMViewMelder(TE).Item(5) <> BattExt Or ReCalc = True Then
                            ' Without ReCalc the first code takes BattExt, and an overloaded panel
                            ' returns here, again skipping the remaining panels. With ReCalc that
                            ' row keeps its quantity and only the dependent rows are rewritten.
                            If ReCalc = False Then
                                Debug.WriteLine("CalcBatteries 10900 - " & BCMViewMelder(TE).Item(5) & "-" & BattExt)
                                BCMViewMelder(TE).Item(5) = BattExt
                                If OverLoad(z) = True Then Exit Sub
                            End If
                            ReCalc = True

                            TS = BCMViewMelder.Find("F.01U.500.367")
                            ' The second code follows BattExt one to one.
                            If TS <> -1 Then BCMViewMelder(TS).Item(5) = BattExt

                            If Wandmontage = True Then
                                If BattExt >= 1 Then

                                    ' Column 5 of the panel row selects the wall layout; above 0
                                    ' the first two codes get BattExt - 2 and the third gets 2, or
                                    ' 0, 0 and 1 for a single unit, so BattExt 3 gives 1, 1 and 2.
                                    If ZView2(z).Item(5) > 0 Then
                                        If BattExt >= 1 Then
                                            BatBase = BCMViewMelder.Find("4.998.153.243")
                                            ' A missing row is added and Find is repeated to get
                                            ' the index the quantity is written to.
                                            If BatBase = -1 Then
                                                AddProduct(ZentID, 0, "4.998.153.243", "")
                                                BatBase = BCMViewMelder.Find("4.998.153.243")
                                            End If

                                            If BattExt > 1 Then
                                                BCMViewMelder(BatBase).Item(5) = BattExt - 2
                                            Else
                                                BCMViewMelder(BatBase).Item(5) = 0
                                            End If
                                            BI = BCMViewMelder.Find("F.01U.078.858")

                                            If BI = -1 Then
                                                AddProduct(ZentID, 0, "F.01U.078.858", "")
                                                BI = BCMViewMelder.Find("F.01U.078.858")
                                            End If

                                            If BattExt > 1 Then
                                                BCMViewMelder(BI).Item(5) = BattExt - 2
                                            Else
                                                BCMViewMelder(BI).Item(5) = 0
                                            End If
                                            BC = BCMViewMelder.Find("F.01U.078.860")

                                            If BC = -1 Then
                                                AddProduct(ZentID, 0, "F.01U.078.860", "")
                                                BC = BCMViewMelder.Find("F.01U.078.860")
                                            End If

                                            If BattExt > 1 Then
                                                BCMViewMelder(BC).Item(5) = 2
                                            Else
                                                BCMViewMelder(BC).Item(5) = 1
                                            End If

                                        End If

                                    Else                                           'Wenn nur ein Modul auf Wand

                                        ' Column 5 at 0 or less: the first two codes get BattExt -
                                        ' 1 and the third gets 1, so BattExt 3 gives 2, 2 and 1.
                                        BatBase = BCMViewMelder.Find("4.998.153.243")
                                        If BatBase = -1 Then
                                            AddProduct(ZentID, 0, "4.998.153.243", "")
                                            BatBase = BCMViewMelder.Find("4.998.153.243")
                                        End If

                                        BCMViewMelder(BatBase).Item(5) = BattExt - 1

                                        BI = BCMViewMelder.Find("F.01U.078.858")

                                        If BI = -1 Then
                                            AddProduct(ZentID, 0, "F.01U.078.858", "")
                                            BI = BCMViewMelder.Find("F.01U.078.858")
                                        End If
                                        BCMViewMelder(BI).Item(5) = BattExt - 1

                                        BC = BCMViewMelder.Find("F.01U.078.860")

                                        If BC = -1 Then
                                            AddProduct(ZentID, 0, "F.01U.078.860", "")
                                            BC = BCMViewMelder.Find("F.01U.078.860")
                                        End If
                                        BCMViewMelder(BC).Item(5) = 1

                                    End If 'If ZView2(z).Item(5) > 0

                                End If  'If BattExt >= 1

                            Else  'Wandmontage

                                ' Not wall-mounted: one base per unit, one less when column 3 is 2
                                ' and one less when column 6 is 1, never below 0; BattExt 2 with
                                ' both gives 0.
                                BatBase = BCMViewMelder.Find("4.998.153.243")
                                If BatBase = -1 Then
                                    AddProduct(ZentID, 0, "4.998.153.243", "")
                                    BatBase = BCMViewMelder.Find("4.998.153.243")
                                End If

                                Debug.WriteLine(ZView2(z).Item(3))
                                BaseCount = BattExt
                                If ZView2(z).Item(3) = 2 Then BaseCount = BaseCount - 1
                                Debug.WriteLine(ZView2(z).Item(6))
                                If ZView2(z).Item(6) = 1 Then BaseCount = BaseCount - 1
                                If BaseCount < 0 Then BaseCount = 0
                                BCMViewMelder(BatBase).Item(5) = BaseCount

                            End If  'Wandmontage
                        End If

                        ' Runs on each pass that gets past the 46 check, whether or not quantities
                        ' were rewritten above. DiffBC is set only by the resize, so housings are
                        ' added just after growth. Each housing brings child products or two extra
                        ' codes, by ZentraleNZZ of the ZView row at index z.
                        If Wandmontage = False Then
                            EmptyPSF(z) = DiffBC
                            Debug.WriteLine("ADD Leergehäuse :" & DiffBC)
                            If EmptyPSF(z) > 0 Then
                                'Leergehäuse
                                For y As Integer = 0 To EmptyPSF(z) - 1
                                    AddProduct(ZentID, 0, "4.998.137.293", "")
                                    If ZView(z).Item("ZentraleNZZ") = False Then
                                        AddChildProducts(ZentID, 0, "4.998.137.293")
                                    Else
                                        AddProduct(ZentID, 0, "4.998.139.500", "")
                                        AddProduct(ZentID, 0, "4.998.153.244", "")
                                    End If '"ZentraleNZZ"
                                Next y  'Leergehäuse
                            End If
                        End If 'Wandmontage      'Leergehäuse
                    End If
                Catch
                    ' An error inside the block is only written to debug output; the panel still
                    ' gets ReOrderBCM and SwitchNZZ, and the loop goes on.
                    Debug.WriteLine("CalcBatteries Error : " & Err.Description)
                End Try

                ReOrderBCM(CInt(ZentID))
                SwitchNZZ()
            End If
        Next z

        ' Checks the panel on the selected tab once all panels are done.
        If ZView.Count > 0 Then
            CheckPlausibilities(CLng(ZView(TabControl1.SelectedIndex)(0)))
        End If
    End Sub

    ''' <summary>
    ''' Turns Batteries for panel zID into product quantities. For each code it reads the present
    ''' quantity from column 5 (0 when absent), then adds or removes single products, with child
    ''' products where used, until the count matches.
    ''' </summary>
    Public Sub AddBatteries(ByVal zID As Long)
        Dim BS, beD, BE, TS As Integer
        Dim BattExt, BattInt As Integer
        Dim bIsNZZ As Boolean
        Dim bDisableDisable As Boolean
        Dim Diff As Integer
        Dim TargetCount As Integer
        Dim q As Long
        Dim BatBase As Integer
        ZView.Sort = "ZentraleID"
        ' q is the panel's row in ZView and also the index into Batteries.
        q = ZView.Find(zID)

        DVProducts1.Sort = "ID"

        ' BatBase from column 5 of the panel row is subtracted before batteries are split in the
        ' wall-mounted formulas.
        BatBase = CInt(ZView(q).Item(5))
        BView.RowFilter = "Loop = 0 AND Zentrale = " & zID
        BView.Sort = "MelderID"
        ' bIsNZZ covers column 6 values 1 and 2; the non-wall branch below tests only 1.
        If (ZView(CInt(q)).Item(6) = 1 Or ZView(CInt(q)).Item(6) = 2) Then
            bIsNZZ = True
        Else
            bIsNZZ = False
        End If
        Dim Batt As Integer

        If Wandmontage = True Then
            Batt = 0

            Debug.WriteLine(ZView(CInt(q)).Item(6))
            ' Two batteries (one otherwise) plus BatBase are taken off, and the rest is split into
            ' pairs (BattInt) and a remainder (BE), with negatives from \ and Mod clamped to 0.
            ' With 7 batteries and BatBase 0, 5 gives BattInt 2 and BE 1, while 6 gives 3 and 0.
            If (ZView(CInt(q)).Item(6) = 1 Or ZView(CInt(q)).Item(6) = 2) Then  'NZZ Montage
                BattInt = (Batteries(CInt(q)) - 2 - BatBase) \ 2
                BE = (Batteries(CInt(q)) - 2 - BatBase) Mod 2 'Ext Batt

                If BE < 0 Then BE = 0
                If BattInt < 0 Then BattInt = 0
                BattExt = 1
            Else
                BattInt = (Batteries(CInt(q)) - 1 - BatBase) \ 2
                BE = (Batteries(CInt(q)) - 1 - BatBase) Mod 2 'Ext Batt
                If BE < 0 Then BE = 0
                If BattInt < 0 Then BattInt = 0
                BattExt = 0
            End If
            'Batteriehalterungen hinzufügen oder entfernen
            BView.RowFilter = "Loop = 0 AND Zentrale = " & zID & " AND MelderID = '4.998.137.288'"
            If BView.Count = 0 Then
                beD = 0
            Else
                beD = CInt(BView(0).Item(5))

            End If

            If beD <> BE Then
                If BE > beD Then
                    Diff = BE - beD
                    For BS = 1 To Diff

                        AddProduct(zID, 0, "4.998.137.288", "")
                        AddChildProducts(zID, 0, "4.998.137.288")
                    Next BS

                Else

                    Diff = beD - BE
                    For BS = 1 To Diff
                        RemoveChildProducts(zID, 0, "4.998.137.288")

                        RemoveProduct(zID, 0, "4.998.137.288")

                    Next BS
                End If 'beD>be

            End If 'bed

            BView.RowFilter = "Loop = 0 AND Zentrale = " & zID & " AND MelderID = '4.998.137.289'"
            If BView.Count = 0 Then
                beD = 0
            Else
                beD = CInt(BView(0).Item(5))

            End If
            If beD <> BattInt Then
                If BattInt > beD Then
                    Diff = BattInt - beD
                    For BS = 1 To Diff

                        AddProduct(zID, 0, "4.998.137.289", "")

                        AddChildProducts(zID, 0, "4.998.137.289")
                    Next BS

                Else

                    Diff = beD - BattInt

                    For BS = 1 To Diff
                        RemoveChildProducts(zID, 0, "4.998.137.289")

                        RemoveProduct(zID, 0, "4.998.137.289")
                    Next BS

                End If
            End If

            Batt = BE + 2 * BattInt

            If bIsNZZ = True Then
                BatBase = BatBase + 1
            End If

            If BatBase = 1 And Batteries(CInt(q)) = 2 Then Batt = Batt + 1
            If BatBase > 1 And Batteries(CInt(q)) > 1 Then Batt = Batt + 1
            If BatBase > 2 And Batteries(CInt(q)) > 3 Then Batt = Batt + 1
            If BatBase > 3 And Batteries(CInt(q)) > 4 Then Batt = Batt + 1
            If BatBase > 0 And Batteries(CInt(q)) > 8 Then Batt = Batt - 1
            AddBattViewMelder.RowFilter = "Zentrale = " & zID
            AddBattViewMelder.Sort = "MelderID"
            TS = AddBattViewMelder.Find("4.998.153.244")
            ' A positive Batt sets the quantity, adding the row first if needed; zero or less
            ' removes one such product.
            If Batt > 0 Then
                If TS = -1 Then
                    AddProduct(zID, 0, "4.998.153.244", "")
                    TS = AddBattViewMelder.Find("4.998.153.244")
                    AddBattViewMelder(TS).Item(5) = Batt
                Else
                    AddBattViewMelder(TS).Item(5) = Batt
                End If
            Else
                If TS <> -1 Then
                    RemoveProduct(zID, 0, "4.998.153.244")
                End If
            End If

        Else 'Wandmontage

            ' Column 3 equal to 2 takes two batteries (one without NZZ) off before splitting;
            ' otherwise one (none without NZZ). Example: 5 batteries, column 3 not 2, no NZZ give
            ' BattInt 2 and BE 1.
            If ZView(CInt(q)).Item(3) = 2 Then    'Optionsauswahl Akkukästen 2 oder weniger

                bDisableDisable = True
                If ZView(CInt(q)).Item(6) = 1 Then  'NZZ Montage

                    BattInt = (Batteries(CInt(q)) - 2) \ 2
                    BE = (Batteries(CInt(q)) - 2) Mod 2 'Ext Batt

                    If BE < 0 Then BE = 0

                    BattExt = 1

                Else

                    BattInt = (Batteries(CInt(q)) - 1) \ 2
                    BE = (Batteries(CInt(q)) - 1) Mod 2 'Ext Batt
                    BattExt = 0

                End If

            Else

                bDisableDisable = False  'Optionsauswahl Akkukästen 4 oder mehr

                If ZView(CInt(q)).Item(6) = 1 Then  'NZZ Montage

                    BattInt = (Batteries(CInt(q)) - 1) \ 2
                    BE = (Batteries(CInt(q)) - 1) Mod 2 'Ext Batt

                    BattExt = 1

                Else

                    BattInt = Batteries(CInt(q)) \ 2
                    BE = Batteries(CInt(q)) Mod 2 'Ext Batt
                    BattExt = 0

                End If

            End If 'Optionsauswahl Akkukästen 4 oder mehr

            ' Only for Sprache DE, this code's quantity is kept at twice the battery count, added
            ' or removed without child products.
            If Sprache = "DE" Then
                BView.RowFilter = "Loop = 0 AND Zentrale = " & zID & " AND MelderID = '2.799.380.000'"
                If BView.Count = 0 Then
                    beD = 0
                Else
                    beD = CInt(BView(0).Item(5))

                End If
                TargetCount = Batteries(CInt(q)) * 2
                If beD <> TargetCount Then
                    If TargetCount > beD Then
                        Diff = TargetCount - beD
                        For BS = 1 To Diff
                            AddProduct(zID, 0, "2.799.380.000", "")
                        Next BS

                    Else
                        Diff = beD - TargetCount
                        For BS = 1 To Diff
                            RemoveProduct(zID, 0, "2.799.380.000")
                        Next BS

                    End If
                End If
            End If '"SpracheAenderung"
            BView.RowFilter = "Loop = 0 AND Zentrale = " & zID & " AND MelderID = '4.998.137.293'"

            If BView.Count = 0 Then
                beD = 0
            Else
                beD = CInt(BView(0).Item(5))

            End If
            If beD <> BE Then
                If BE > beD Then
                    Diff = BE - beD

                    For BS = 1 To Diff

                        AddProduct(zID, 0, "4.998.137.293", "")
                        If ZView(CInt(q)).Item("ZentraleNZZ") = True Then

                            AddProduct(zID, 0, "4.998.139.500", "")
                            AddProduct(zID, 0, "4.998.153.244", "")
                        Else
                            AddChildProducts(zID, 0, "4.998.137.293")

                        End If '"ZentraleNZZ"
                    Next BS
                Else
                    Diff = beD - BE
                    For BS = 1 To Diff
                        If ZView(CInt(q)).Item("ZentraleNZZ") = True Then

                            RemoveProduct(zID, 0, "4.998.139.500")
                            RemoveProduct(zID, 0, "4.998.153.244")
                        Else
                            RemoveChildProducts(zID, 0, "4.998.137.293")
                        End If

                        RemoveProduct(zID, 0, "4.998.137.293")
                    Next BS

                End If

            End If

            BView.RowFilter = "Loop = 0 AND Zentrale = " & zID & " AND MelderID = '4.998.137.294'"
            If BView.Count = 0 Then
                beD = 0
            Else
                beD = CInt(BView(0).Item(5))

            End If
            If beD <> BattInt Then
                If BattInt > beD Then
                    Diff = BattInt - beD

                    For BS = 1 To Diff

                        AddProduct(zID, 0, "4.998.137.294", "")
                        AddChildProducts(zID, 0, "4.998.137.294")

                    Next BS
                Else

                    Diff = beD - BattInt
                    For BS = 1 To Diff
                        If ZView(CInt(q)).Item("ZentraleNZZ") = True Then

                            RemoveProduct(zID, 0, "4.998.139.499")
                            RemoveProduct(zID, 0, "4.998.153.244")
                            RemoveProduct(zID, 0, "4.998.153.244")
                        Else
                            RemoveChildProducts(zID, 0, "4.998.137.294")

                        End If

                        RemoveProduct(zID, 0, "4.998.137.294")
                    Next BS

                End If
            End If
        End If 'Wandmontage

    End Sub

#End Region


    ''' <summary>
    ''' Checks each row of ZViewPL in turn, taking the ID from column 0 of the ZViewVolt row at the
    ''' same index, then repaints Plan.
    ''' </summary>
    Private Sub CheckPlausibilitiesAll()
        ZViewPL.Sort = "ZentraleID"
        For a As Integer = 0 To ZViewPL.Count - 1
            CheckPlausibilities(CLng(ZViewVolt(a)(0)))

        Next a

        Plan.Invalidate()

    End Sub

    ''' <summary>
    ''' Public entry that checks only the panel shown on the selected tab.
    ''' </summary>
    Public Sub CheckPlausibilities_extern()
        CheckPlausibilities(CInt(ZView(TabControl1.SelectedIndex).Item(0)))

    End Sub

End Class

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds one unit of ProductID to panel zID on loop LoopNr (0 = the panel itself). A product
    ''' already there only gets its count raised; otherwise a row is made from the catalogue as in
    ''' AddModule. Art is xType, or the product's Kategorie when xType is empty.
    ''' </summary>
    Private Sub AddProduct(ByVal zID As Long, ByVal LoopNr As Integer, ByVal ProductID As String, ByVal xType As String)
        Dim i As Integer
        Dim Produkt As DataRow = Products.Rows.Find(ProductID)
        If Produkt Is Nothing Then Exit Sub
        Dim dv As New DataView(tMelder, "Zentrale = " & zID & " AND Loop = " & LoopNr, "MelderID", DataViewRowState.CurrentRows)
        i = dv.Find(ProductID)
        If i > -1 Then
            dv(i)(5) = dv(i)(5) + 1
        Else
            Dim newRow As DataRow = tMelder.NewRow()
            If xType = "" Then
                ' Catalogue categories under the names the planning steps give Art.
                Select Case Produkt("Kategorie")
                    Case "Modul" : newRow("Art") = "Interface"
                    Case "FE" : newRow("Art") = "Feuerwehr"
                    Case "FE-LSN" : newRow("Art") = "FeuerwehrLSN"
                    Case "Manueller Melder" : newRow("Art") = "Manuelle Melder"
                    Case Else : newRow("Art") = Produkt("Kategorie")
                End Select
            Else
                newRow("Art") = xType
            End If
            newRow("MelderID") = Produkt(0)
            newRow("MelderName") = Produkt(2)
            newRow("Loop") = LoopNr
            newRow("Zentrale") = zID
            If IsDBNull(Produkt(13)) Then newRow("Ruhestrom") = 0 Else newRow("Ruhestrom") = Produkt(13)
            If IsDBNull(Produkt(14)) Then newRow("Alarmstrom") = 0 Else newRow("Alarmstrom") = Produkt(14)
            If IsDBNull(Produkt(15)) Then newRow("RuhestromAux") = 0 Else newRow("RuhestromAux") = Produkt(15)
            If IsDBNull(Produkt(16)) Then newRow("AlarmstromAux") = 0 Else newRow("AlarmstromAux") = Produkt(16)
            newRow("LSNi") = Produkt(18)
            newRow("MelderText") = Produkt(1)
            newRow("PLtype") = Produkt(11)
            newRow("XArt") = Produkt(6)
            newRow("Vepos") = Produkt(19)
            newRow("Hide") = False
            newRow("HideAnzahl") = 0
            If IsDBNull(Produkt("PDF")) Then
                newRow("Out") = False
            Else
                newRow("Out") = (Produkt("PDF") = "OUT" Or Produkt("PDF") = "OUTEXPO" Or Produkt("PDF") = "OUTEXPB")
            End If
            newRow("MelderAnzahl") = 1
            tMelder.Rows.Add(newRow)
        End If
        ' FillLoops reads Loopvalid right after this call.
        If LoopNr > 0 Then LoopZaehlen(zID, LoopNr)
    End Sub

    ''' <summary>
    ''' Takes one unit of ProductID off panel zID, loop LoopNr. The row goes when its count reaches
    ''' 0; a product that is not there is left alone.
    ''' </summary>
    Private Sub RemoveProduct(ByVal zID As Long, ByVal LoopNr As Integer, ByVal ProductID As String)
        Dim i As Integer
        Dim dv As New DataView(tMelder, "Zentrale = " & zID & " AND Loop = " & LoopNr, "MelderID", DataViewRowState.CurrentRows)
        i = dv.Find(ProductID)
        If i = -1 Then Exit Sub
        dv(i)(5) = dv(i)(5) - 1
        If dv(i)(5) < 1 Then dv(i).Delete()
        If LoopNr > 0 Then LoopZaehlen(zID, LoopNr)
    End Sub

    ''' <summary>
    ''' Adds the accessories the catalogue lists for ParentID (ACC rows through the relation
    ''' "Zubehoer"), each as many times as its ACC row says.
    ''' </summary>
    Private Sub AddChildProducts(ByVal zID As Long, ByVal LoopNr As Integer, ByVal ParentID As String)
        Dim i As Integer
        Dim Produkt As DataRow = Products.Rows.Find(ParentID)
        If Produkt Is Nothing Then Exit Sub
        For Each Zubehoer As DataRow In Produkt.GetChildRows("Zubehoer")
            For i = 1 To Zubehoer("Anzahl")
                AddProduct(zID, LoopNr, Zubehoer("ChildID"), "")
            Next
        Next
    End Sub

    Private Sub RemoveChildProducts(ByVal zID As Long, ByVal LoopNr As Integer, ByVal ParentID As String)
        Dim i As Integer
        Dim Produkt As DataRow = Products.Rows.Find(ParentID)
        If Produkt Is Nothing Then Exit Sub
        For Each Zubehoer As DataRow In Produkt.GetChildRows("Zubehoer")
            For i = 1 To Zubehoer("Anzahl")
                RemoveProduct(zID, LoopNr, Zubehoer("ChildID"))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Every unit of a module (loop 0, Art Loops or Interface) is one tLoops row, named after the
    ''' module. A rising count places new loops at MarkModule, or at the next free slot when that
    ''' one is taken; without a free slot the count falls back. A falling count drops the newest
    ''' loops of that type with their devices.
    ''' </summary>
    Private Sub tMelder_Module(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles tMelder.RowChanged
        If LoadFlag Then Exit Sub
        If e.Row.RowState = DataRowState.Deleted Or e.Row.RowState = DataRowState.Detached Then Exit Sub
        ' Each change may add its currents to the loop again (tMelder_RowChanged).
        mOldValue = 0
        If IsDBNull(e.Row(4)) Then Exit Sub
        If e.Row(4) <> 0 Or (e.Row(3) <> "Loops" And e.Row(3) <> "Interface") Then Exit Sub
        Dim zID As Integer = e.Row(2)
        Dim LoopTyp As String = e.Row(1)
        Dim Position, i As Integer
        Dim dv As New DataView(tLoops, "Zentrale = " & zID & " AND LoopType = '" & LoopTyp & "'", "LoopNR", DataViewRowState.CurrentRows)
        Dim Belegt As New DataView(tLoops, "Zentrale = " & zID, "LoopPosition", DataViewRowState.CurrentRows)
        Do While dv.Count < e.Row(5)
            Position = MarkModule
            If Position < 1 OrElse Belegt.Find(Position) > -1 Then Position = FindNextFreeSlot(zID, LoopTyp)
            If Position = -1 Then
                e.Row(5) = dv.Count
                Exit Do
            End If
            Dim newLoop As DataRow = tLoops.NewRow()
            newLoop("Zentrale") = zID
            newLoop("LoopType") = LoopTyp
            newLoop("LoopName") = LoopTyp
            newLoop("LoopPosition") = Position
            newLoop("LoopVisible") = (Mid(Replace(LoopTyp, Chr(160), " "), 1, 3) = "LSN")
            If Replace(LoopTyp, Chr(160), " ") = "LSN 1500 A" Then newLoop("ModuleSlots") = 2 Else newLoop("ModuleSlots") = 1
            If IsDBNull(e.Row(11)) Then newLoop("LSNi") = False Else newLoop("LSNi") = e.Row(11)
            For Each Spalte As String In New String() {"Devices", "Melder", "Koppler", "mMelder", "Signalgeber", "Zubehoer", "Ruhestrom", "Alarmstrom", "RuhestromAux", "AlarmstromAux", "AuxExtraRuhe", "AuxExtraunbuffered", "AuxExtraCZM", "AuxExtraAlarm", "LoopDevicesLSNi", "GLTLength", "Loesch", "LoopStiche"}
                newLoop(Spalte) = 0
            Next
            newLoop("Loopvalid") = True
            newLoop("LoopSymmetrisch") = False
            newLoop("LoopATEX") = False
            tLoops.Rows.Add(newLoop)
            LoopZaehlen(zID, newLoop("LoopNR"))
        Loop
        Do While dv.Count > e.Row(5)
            delViewMelder.RowFilter = "Zentrale = " & zID & " AND Loop = " & dv(dv.Count - 1)("LoopNR")
            For i = delViewMelder.Count - 1 To 0 Step -1
                delViewMelder.Item(i).Delete()
            Next
            dv(dv.Count - 1).Delete()
        Loop
    End Sub

    ''' <summary>
    ''' Recounts loop LoopNR from its device rows: Devices, the five icon categories, the LSNi
    ''' devices and, for LSN loops, the currents (plus the extra aux currents), the voltage and
    ''' Loopvalid (also False above maxDevices).
    ''' </summary>
    Private Sub LoopZaehlen(ByVal zID As Long, ByVal LoopNR As Integer)
        Dim i As Integer
        Dim Schleife As DataRow = tLoops.Rows.Find(LoopNR)
        If Schleife Is Nothing Then Exit Sub
        Dim Anzahl(6) As Integer
        Dim Strom(3) As Single
        Dim dv As New DataView(tMelder, "Zentrale = " & zID & " AND Loop = " & LoopNR, "", DataViewRowState.CurrentRows)
        For i = 0 To dv.Count - 1
            Anzahl(0) += dv(i)(5)
            Select Case dv(i)(3)
                Case "Melder" : Anzahl(1) += dv(i)(5)
                Case "Koppler" : Anzahl(2) += dv(i)(5)
                Case "Manuelle Melder" : Anzahl(3) += dv(i)(5)
                Case "Signalgeber" : Anzahl(4) += dv(i)(5)
                Case Else : Anzahl(5) += dv(i)(5)
            End Select
            If dv(i)(11) = True Then Anzahl(6) += dv(i)(5)
            Strom(0) += dv(i)(5) * dv(i)(6)
            Strom(1) += dv(i)(5) * dv(i)(7)
            Strom(2) += dv(i)(5) * dv(i)(9)
            Strom(3) += dv(i)(5) * dv(i)(10)
        Next
        For i = 0 To 5
            Schleife(5 + i) = Anzahl(i)
        Next
        Schleife(24) = Anzahl(6)
        If Anzahl(6) < Anzahl(0) Then Schleife(16) = False
        If Mid(Replace(Schleife(2), Chr(160), " "), 1, 3) = "LSN" Then
            Schleife(11) = Strom(0)
            Schleife(12) = Strom(1)
            Schleife(17) = Strom(2) + Schleife(20)
            Schleife(18) = Strom(3) + Schleife(23)
            CalcVoltage(zID, LoopNR)
            If Anzahl(0) > maxDevices Then Schleife(19) = False
        End If
    End Sub

    ''' <summary>
    ''' Panel properties in Form2: all rows of panel zID in the grid (panel style with the Hide
    ''' column), the panel settings, and with LoopPosition > 0 the module in that slot.
    ''' </summary>
    Private Sub ZentraleProperties(ByVal zID As Long, ByVal ShowForm As Boolean, ByVal LoopPosition As Integer)
        Dim i, j As Integer
        ZView.Sort = "ZentraleID"
        i = ZView.Find(zID)
        If i = -1 Then Exit Sub
        ZentraleCurrencyManager.Position = i
        Form2.F2Label = TString("F2Label1") & " " & (i + 1)
        Form2.Redundant.Checked = (ZView(i)("ZentraleRedundanz") > 0)
        Form2.Neunzehnzoll.Checked = (ZView(i)("ZentraleNZZ") = True)
        Form2.DIN.Checked = (ZView(i)("ZentraleFlush") = True)
        Form2.chkVAS.Checked = Not IsDBNull(ZView(i)("ZentraleVAS")) AndAlso ZView(i)("ZentraleVAS") = True
        Dim LWL As Integer = 0
        If Not IsDBNull(ZView(i)("ZentraleLWL")) Then LWL = ZView(i)("ZentraleLWL")
        Form2.chkLWLIN.Checked = ((LWL And 1) = 1)
        Form2.chkLWLOut.Checked = ((LWL And 2) = 2)

        DView.RowFilter = "Zentrale = " & zID
        DView.Sort = "Loop, MelderID"
        DStyle.MappingName = ""
        DStyleZ.MappingName = "Melder"
        Form2.DataGrid1.DataSource = Nothing
        Form2.DataGrid1.DataSource = DView

        LoopView1.RowFilter = "Zentrale = " & zID
        LoopView1.Sort = "LoopPosition"
        ModulAnzeigen(Nothing)
        If LoopPosition > 0 Then
            j = LoopView1.Find(LoopPosition)
            If j > -1 Then
                LoopCurrencyManager.Position = j
                Form2.F2Label = Form2.F2Label & " - " & LoopView1(j)("LoopType") & " Pos:" & LoopPosition
                ModulAnzeigen(LoopView1(j))
            End If
        End If
        Form2.Invalidate()
        If ShowForm Then Form2.Show()
    End Sub

    ''' <summary>
    ''' Loop properties in Form2: the devices of loop LoopNR of category Art ("Devices" = all,
    ''' "Sonstiges" = all but the four named ones), after a recount of the loop.
    ''' </summary>
    Private Sub LoopProperties(ByVal zID As Long, ByVal LoopNR As Integer, ByVal Art As String, ByVal ShowForm As Boolean)
        Dim i As Integer
        LoopZaehlen(zID, LoopNR)
        Select Case Art
            Case "Devices"
                DView.RowFilter = "Zentrale = " & zID & " AND Loop = " & LoopNR
            Case "Sonstiges"
                DView.RowFilter = "Zentrale = " & zID & " AND Loop = " & LoopNR & " AND Art <> 'Melder' AND Art <> 'Koppler' AND Art <> 'Manuelle Melder' AND Art <> 'Signalgeber'"
            Case Else
                DView.RowFilter = "Zentrale = " & zID & " AND Loop = " & LoopNR & " AND Art = '" & Art & "'"
        End Select
        DView.Sort = "MelderID"
        DStyleZ.MappingName = ""
        DStyle.MappingName = "Melder"
        Form2.DataGrid1.DataSource = Nothing
        Form2.DataGrid1.DataSource = DView

        ZView.Sort = "ZentraleID"
        ZentraleCurrencyManager.Position = ZView.Find(zID)
        LoopView1.RowFilter = "Zentrale = " & zID
        LoopView1.Sort = "LoopPosition"
        For i = 0 To LoopView1.Count - 1
            If LoopView1(i)("LoopNR") = LoopNR Then
                LoopCurrencyManager.Position = i
                Form2.F2Label = LoopView1(i)("LoopType") & " Pos:" & LoopView1(i)("LoopPosition") & " - " & LoopView1(i)("LoopName")
                ModulAnzeigen(LoopView1(i))
            End If
        Next
        Form2.Invalidate()
        If ShowForm Then Form2.Show()
    End Sub

    ''' <summary>
    ''' The panel-level parts of panel zID in Form2: fire brigade, accessories (with extended
    ''' detectors) or GLT, the same rows the plan strips stand for.
    ''' </summary>
    Private Sub ErweiterungsProperties(ByVal zID As Long, ByVal Art As String, ByVal ShowForm As Boolean)
        If Art = "Zubehör" Then
            DView.RowFilter = "Loop = 0 AND Zentrale = " & zID & " AND (Art = 'Zubehör' OR Art = 'MelderErw')"
        Else
            DView.RowFilter = "Loop = 0 AND Zentrale = " & zID & " AND Art = '" & Art & "'"
        End If
        DView.Sort = "MelderID"
        DStyle.MappingName = ""
        DStyleZ.MappingName = "Melder"
        Form2.DataGrid1.DataSource = Nothing
        Form2.DataGrid1.DataSource = DView
        ZView.Sort = "ZentraleID"
        ZentraleCurrencyManager.Position = ZView.Find(zID)
        Form2.F2Label = TString("F2Label1") & " " & (ZView.Find(zID) + 1) & " - " & Art
        ModulAnzeigen(Nothing)
        Form2.Invalidate()
        If ShowForm Then Form2.Show()
    End Sub

    ''' <summary>
    ''' Shows the Form2 box of the module type of LoopRow (none for Nothing) and fills it from the
    ''' loop row. Text boxes are filled before the tick boxes, whose handlers read them back.
    ''' </summary>
    Private Sub ModulAnzeigen(ByVal LoopRow As DataRowView)
        Dim Typ As String = ""
        If Not LoopRow Is Nothing Then Typ = Mid(Replace(LoopRow("LoopType"), Chr(160), " "), 1, 3)
        If Not LoopRow Is Nothing AndAlso InStr(LoopRow("LoopType"), "UGM") > 0 Then Typ = "UGM"
        Form2.LSNPanel.Visible = (Typ = "LSN")
        Form2.BCPanel.Visible = (Typ = "BCM")
        Form2.Panel2.Visible = (Typ = "CZM")
        Form2.NacPanel.Visible = (Typ = "NZM")
        Form2.RMHPanel.Visible = (Typ = "RMH")
        Form2.UGMPanel.Visible = (Typ = "UGM")
        If LoopRow Is Nothing Then Exit Sub
        Form2.lID.Text = LoopRow("LoopType")
        If LoopRow("LSNi") = True Then Form2.lLSNi.Text = "LSNi" Else Form2.lLSNi.Text = "LSN"
        Dim Bits As Integer = Val(LoopRow("AuxExtraCZM") & "")
        Select Case Typ
            Case "LSN"
                Form2.LSNAUXR.Text = LoopRow("AuxExtraRuhe") & ""
                Form2.LSNAUXA.Text = LoopRow("AuxExtraAlarm") & ""
                Form2.LSNGLT.Text = LoopRow("GLTLength") & ""
                Form2.GLTmax.Text = Val(LoopRow("maxLength") & "") + Val(LoopRow("GLTLength") & "")
                Form2.LSNStiche.Text = Val(LoopRow("LoopStiche") & "")
                Form2.CheckSymmetry.Checked = (LoopRow("LoopSymmetrisch") = True)
                Form2.CheckATEX.Checked = (LoopRow("LoopATEX") = True)
                Form2.chkLoesch.Checked = (Val(LoopRow("Loesch") & "") > 0)
            Case "BCM"
                Form2.BCAuxstromRuhe.Text = LoopRow("RuhestromAux") & ""
                Form2.BCAuxstromAlarm.Text = LoopRow("AlarmstromAux") & ""
                Form2.BCAuxunbuffered.Text = LoopRow("AuxExtraunbuffered") & ""
                Form2.EigenRuhe.Text = Format(CInt(31 + Val(LoopRow("AuxExtraRuhe") & "")), "Fixed")
                Form2.chkBattery.Checked = ((Bits And 1) = 1)
                Form2.chkMain.Checked = ((Bits And 2) = 2)
                Form2.chkSum.Checked = ((Bits And 4) = 4)
            Case "CZM"
                Form2.CZMRuhe.Text = LoopRow("AuxExtraRuhe") & ""
                Form2.CZMAux.Text = LoopRow("AuxExtraAlarm") & ""
                Form2.Line1.Checked = ((Bits And 1) = 1)
                Form2.Line2.Checked = ((Bits And 2) = 2)
                Form2.Line3.Checked = ((Bits And 4) = 4)
                Form2.Line4.Checked = ((Bits And 8) = 8)
                ' The EN54 marks as FillCZMAux sets them, also when no tick changed.
                Form2.EN54_1.Visible = CheckEN54.Checked And Form2.Line1.Checked
                Form2.EN54_2.Visible = CheckEN54.Checked And Form2.Line2.Checked
                Form2.EN54_3.Visible = CheckEN54.Checked And Form2.Line3.Checked
                Form2.EN54_4.Visible = CheckEN54.Checked And Form2.Line4.Checked
            Case "NZM"
                Form2.NAC1.Text = LoopRow("AuxExtraRuhe") & ""
                Form2.NAC2.Text = LoopRow("AuxExtraAlarm") & ""
                Form2.Zone1Check.Checked = ((Bits And 1) = 1)
                Form2.Zone2Check.Checked = ((Bits And 2) = 2)
                Form2.NAC1.Enabled = Form2.Zone1Check.Checked
                Form2.NAC2.Enabled = Form2.Zone2Check.Checked
            Case "RMH"
                Form2.Feedback.Checked = (Bits = 1)
            Case "UGM"
                Form2.UGM1.Checked = ((Bits And 1) = 1)
                Form2.UGM2.Checked = ((Bits And 2) = 2)
                Form2.UGM3.Checked = ((Bits And 4) = 4)
        End Select
    End Sub

    ''' <summary>
    ''' Files without ProjectVersion: every loop is recounted from its devices, the LSNi devices
    ''' (LoopDevicesLSNi) among them.
    ''' </summary>
    Private Sub AddLSNiCount()
        For Each Schleife As DataRow In tLoops.Rows
            LoopZaehlen(Schleife("Zentrale"), Schleife("LoopNR"))
        Next
    End Sub

    ''' <summary>
    ''' Context menu "delete loop": the loop's devices, its row and one unit of its module go.
    ''' </summary>
    Private Sub deleteLoop(ByVal zID As Integer, ByVal LoopNR As Integer)
        Dim i As Integer
        Dim Schleife As DataRow = tLoops.Rows.Find(LoopNR)
        If Schleife Is Nothing Then Exit Sub
        Dim LoopTyp As String = Schleife("LoopType")
        delViewMelder.RowFilter = "Zentrale = " & zID & " AND Loop = " & LoopNR
        For i = delViewMelder.Count - 1 To 0 Step -1
            delViewMelder.Item(i).Delete()
        Next
        Schleife.Delete()
        ' The loop row is gone first, so the module's lower count drops no further loop.
        DView1.RowFilter = "Loop = 0 AND Zentrale = " & zID
        DView1.Sort = "MelderName"
        i = DView1.Find(LoopTyp)
        If i > -1 Then RemoveProduct(zID, 0, DView1(i)("MelderID"))
        ZentraleProperties(zID, False, 0)
        CalcBatteries(False)
        CheckPlausibilities(zID)
        Plan.Invalidate()
    End Sub

    ''' <summary>
    ''' CopyLoop: the devices of loop oldLoopNR are copied onto loop newLoopNR.
    ''' </summary>
    Private Sub copyLoopMelder(ByVal zID As Integer, ByVal oldLoopNR As Integer, ByVal newLoopNR As Integer)
        Dim i As Integer
        Dim dv As New DataView(tMelder, "Zentrale = " & zID & " AND Loop = " & oldLoopNR, "", DataViewRowState.CurrentRows)
        For i = 0 To dv.Count - 1
            Dim Kopie As DataRow = tMelder.NewRow()
            Kopie.ItemArray = dv(i).Row.ItemArray
            Kopie("Loop") = newLoopNR
            tMelder.Rows.Add(Kopie)
        Next
        LoopZaehlen(zID, newLoopNR)
    End Sub

End Class

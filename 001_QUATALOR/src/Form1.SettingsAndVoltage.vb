' Loads and saves panel, mounting and regulation options through a one-row settings table and a
' product sort table, writing the DataSet to an XML file, and computes loop voltages and maximum
' cable lengths for every visible loop of every panel. LoadSettings copies row 0 into check boxes,
' texts and the language list, copies stored sort orders into Products, and then runs VOClicked
' and PCClicked. SaveSettings does the reverse, rebuilds the sort table from Products and writes
' the file to setfname. CalcVoltageAll walks the panels and calls CalcVoltage per loop, which
' writes voltage, lengths and a pass flag back into that loop's row. The settings tables, setfname
' and the three views must be assigned before any of these methods run.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filtered per panel by CalcVoltageAll; column 1 of each of its rows is passed to CalcVoltage
    ''' as the loop number.
    ''' </summary>
    Private LoopViewVolt As DataView
    ''' <summary>
    ''' Re-filtered to one panel and sorted by LoopNR inside CalcVoltage, so Find can locate a loop
    ''' by number; all results are written through this view.
    ''' </summary>
    Private LoopViewVolt2 As DataView
    ''' <summary>
    ''' Sorted by ZentraleID in CalcVoltageAll; column 0 of each row is read as the panel ID.
    ''' </summary>
    Private ZViewVolt As DataView

    ''' <summary>
    ''' The DataSet that SaveSettings writes to setfname in one call.
    ''' </summary>
    Private Settings As DataSet
    ''' <summary>
    ''' Only row 0 is read or written, so the table must hold at least one row.
    ''' </summary>
    Private tSettings As DataTable
    ''' <summary>
    ''' Holds ID/Sort pairs; LoadSettings applies them to Products and SaveSettings rebuilds them.
    ''' </summary>
    Private tSorting As DataTable

    ''' <summary>
    ''' Path handed to WriteXml; an existing file there is replaced.
    ''' </summary>
    Private setfname As String



    ''' <summary>
    ''' Any exception stops the remaining steps and is shown in a message box, so a bad value leaves
    ''' later controls at their previous state.
    ''' </summary>
    Private Sub LoadSettings()
        Dim row As DataRow
        Try
            ' With Sprache "DE" the frame mounting is forced and the stored Mounting value is
            ' ignored.
            If Sprache = "DE" Then
                MontageWand.CheckState = CheckState.Unchecked
                MontageRahmen.CheckState = CheckState.Checked
            Else
                ' Mounting 1 means wall; SaveSettings stores 2 for any other choice. Wall mounting
                ' also unchecks and disables MICC.
                If tSettings.Rows(0).Item("Mounting") = 1 Then
                    MontageWand.CheckState = CheckState.Checked
                    MontageRahmen.CheckState = CheckState.Unchecked
                    MontageMICC.CheckState = CheckState.Unchecked
                    MontageMICC.Enabled = False
                Else
                    MontageWand.CheckState = CheckState.Unchecked
                    MontageRahmen.CheckState = CheckState.Checked
                    MontageMICC.Enabled = True
                    ' SaveSettings writes Micc as 1 or 0. A null value keeps the current state.
                    If Not IsDBNull(tSettings.Rows(0).Item("Micc")) Then MontageMICC.Checked = (tSettings.Rows(0).Item("Micc") = 1)
                End If
            End If

            ' Runs after the mounting boxes are set so it works on the loaded values.
            MontageDO()

            ' NZZ, NET, BUS and MPCB are stored as 1 or 0; any value other than 1 loads as
            ' unchecked.
            If tSettings.Rows(0).Item("NZZ") = 1 Then
                MontageNZZ.CheckState = CheckState.Checked
            Else
                MontageNZZ.CheckState = CheckState.Unchecked
            End If
            ' Without NET the ring and bus choices are hidden, though their check states are still
            ' loaded below.
            If tSettings.Rows(0).Item("NET") = 1 Then
                MontageNet.CheckState = CheckState.Checked
                MontageRing.Visible = True
                MontageBus.Visible = True
            Else
                MontageNet.CheckState = CheckState.Unchecked
                MontageRing.Visible = False
                MontageBus.Visible = False
            End If
            ' Ring and bus are kept mutually exclusive, and checkBus mirrors the bus choice.
            If tSettings.Rows(0).Item("BUS") = 1 Then
                MontageBus.CheckState = CheckState.Checked
                MontageRing.CheckState = CheckState.Unchecked

                checkBus = True
            Else
                MontageBus.CheckState = CheckState.Unchecked
                MontageRing.CheckState = CheckState.Checked

                checkBus = False
            End If
            ' Only MPCB is stored; MPCA is always the opposite.
            If tSettings.Rows(0).Item("MPCB") = 1 Then
                CheckMPCB.CheckState = CheckState.Checked
                CheckMPCA.CheckState = CheckState.Unchecked
            Else
                CheckMPCB.CheckState = CheckState.Unchecked
                CheckMPCA.CheckState = CheckState.Checked
            End If
            ' A null EN54 defaults to checked.
            If IsDBNull(tSettings.Rows(0).Item("EN54")) Then
                CheckEN54.CheckState = CheckState.Checked
            Else
                If tSettings.Rows(0).Item("EN54") = 1 Then
                    CheckEN54.CheckState = CheckState.Checked
                Else
                    CheckEN54.CheckState = CheckState.Unchecked
                End If
            End If

            ' Values "1" to "3" select a regulation by calling VOClicked with the matching control
            ' as sender; any other value leaves the regulation controls unchanged.
            CountrySpec = tSettings.Rows(0).Item("Countryspec")
            Select Case CountrySpec
                Case "1"
                    VOClicked(VorschriftenEMEA, Nothing)
                Case "2"
                    VOClicked(VorschriftenGB, Nothing)
                Case "3"
                    VOClicked(VorschriftenBE, Nothing)
            End Select

            ' With "DE" the first language entry is forced; otherwise the stored index is used and
            ' must be in range of the list.
            If Sprache = "DE" Then
                LanguageSelect.SelectedIndex = 0
            Else
                LanguageSelect.SelectedIndex = tSettings.Rows(0).Item("Panelcontroller")
            End If

            ' Standby, Alarm and Battery are read without a null check, unlike LD and LQ below,
            ' where null keeps the current text.
            StandbyText.Text = tSettings.Rows(0).Item("Standby")
            AlarmText.Text = tSettings.Rows(0).Item("Alarm")
            BatVarAh.Text = tSettings.Rows(0).Item("Battery")

            If Not IsDBNull(tSettings.Rows(0).Item("LD")) Then LDText.Text = tSettings.Rows(0).Item("LD")
            If Not IsDBNull(tSettings.Rows(0).Item("LQ")) Then LQText.Text = tSettings.Rows(0).Item("LQ")

            ' Sort orders are matched to Products by primary key; IDs no longer in Products are
            ' skipped and products without an entry keep their current order.
            For Each sortrow As DataRow In tSorting.Rows
                row = Products.Rows.Find(sortrow("ID"))
                If Not row Is Nothing Then
                    row("SortProducts") = sortrow("Sort")
                End If
            Next

            ' Called with no sender after all values are loaded, so it sees the complete loaded
            ' state.
            PCClicked(Nothing, Nothing)
        Catch
            ' Shows both the description and the stack trace of the caught error.
            MsgBox("Error loading Parameters - " & Err.Description & vbCrLf & Err.GetException.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors LoadSettings: check boxes become 1 or 0, except Mounting, which becomes 1 or 2.
    ''' Errors here are not caught.
    ''' </summary>
    Private Sub SaveSettings()
        If MontageWand.Checked Then
            tSettings.Rows(0).Item("Mounting") = 1
        Else
            tSettings.Rows(0).Item("Mounting") = 2
        End If

        If MontageMICC.Checked Then
            tSettings.Rows(0).Item("Micc") = 1
        Else
            tSettings.Rows(0).Item("Micc") = 0
        End If

        If MontageNZZ.Checked Then
            tSettings.Rows(0).Item("NZZ") = 1
        Else
            tSettings.Rows(0).Item("NZZ") = 0
        End If
        If MontageNet.Checked Then
            tSettings.Rows(0).Item("NET") = 1
        Else
            tSettings.Rows(0).Item("NET") = 0
        End If
        If MontageBus.Checked Then
            tSettings.Rows(0).Item("BUS") = 1
        Else
            tSettings.Rows(0).Item("BUS") = 0
        End If
        If CheckMPCB.Checked Then
            tSettings.Rows(0).Item("MPCB") = 1
        Else
            tSettings.Rows(0).Item("MPCB") = 0
        End If
        If CheckEN54.Checked Then
            tSettings.Rows(0).Item("EN54") = 1
        Else
            tSettings.Rows(0).Item("EN54") = 0
        End If
        ' CountrySpec holds whatever LoadSettings or VOClicked last assigned.
        tSettings.Rows(0).Item("Countryspec") = CountrySpec
        ' Stored as the list index, which LoadSettings assigns back directly.
        tSettings.Rows(0).Item("Panelcontroller") = LanguageSelect.SelectedIndex

        tSettings.Rows(0).Item("Standby") = StandbyText.Text
        tSettings.Rows(0).Item("Alarm") = AlarmText.Text
        tSettings.Rows(0).Item("Battery") = BatVarAh.Text

        tSettings.Rows(0).Item("LD") = LDText.Text
        tSettings.Rows(0).Item("LQ") = LQText.Text

        ' The table is cleared and refilled from every product row, so entries for products that
        ' no longer exist are dropped.
        tSorting.Clear()
        Dim newRow As DataRow
        For Each row As DataRow In Products.Rows
            newRow = tSorting.NewRow
            newRow.Item("ID") = row("ID")
            newRow.Item("Sort") = row("SortProducts")
            tSorting.Rows.Add(newRow)
        Next

        ' Writes the whole DataSet, replacing the file at setfname.
        Settings.WriteXml(setfname)
    End Sub


    Private Sub EnableParameter()
        ' With "DE" the controls are left as they are, keeping them locked.
        If Sprache = "DE" Then Return
        MontageWand.Enabled = True
        MontageRahmen.Enabled = True

        VorschriftenEMEA.Enabled = True
        VorschriftenGB.Enabled = True
        VorschriftenBE.Enabled = True
    End Sub

    ''' <summary>
    ''' Unlike EnableParameter this ignores Sprache.
    ''' </summary>
    Private Sub DisableParameter()
        MontageWand.Enabled = False
        MontageRahmen.Enabled = False

        VorschriftenEMEA.Enabled = False
        VorschriftenGB.Enabled = False
        VorschriftenBE.Enabled = False
    End Sub

    Private Sub CalcVoltageAll()
        Dim Loop_Row, Zent_Row As Integer
        Dim ZentraleID As Long

        ' Sorting by ZentraleID makes panels, and so their loops, be processed in ascending ID
        ' order.
        ZViewVolt.Sort = "ZentraleID"

        For Zent_Row = 0 To ZViewVolt.Count - 1
            ZentraleID = ZViewVolt.Item(Zent_Row).Item(0)
            ' Only loops of this panel marked visible are recalculated; hidden loops keep their
            ' earlier results.
            LoopViewVolt.RowFilter = "Zentrale = " & ZentraleID & " AND LoopVisible = TRUE"
            For Loop_Row = 0 To LoopViewVolt.Count - 1
                ' CalcVoltage changes the filter of LoopViewVolt2, not of LoopViewVolt, so this
                ' loop's own row set stays as filtered above.
                CalcVoltage(ZentraleID, LoopViewVolt.Item(Loop_Row).Item(1))
            Next
        Next
        ' Repaints the plan once after every loop has been updated.
        Plan.Invalidate()
    End Sub

    ''' <summary>
    ''' Two branches share one pattern: base length 1600 for loop type "LSN 0300 A" and 3000 for all
    ''' others, voltage clamped to 15 with a recalculated length, GLT length subtracted, results
    ''' stored, and column 19 set to pass or fail.
    ''' </summary>
    Private Sub CalcVoltage(ByVal ZentraleID As Integer, ByVal LoopID As Integer)
        Const maxln As Single = 0.017857
        Const cliffvolt As Double = 0.024
        Dim tmpCoFLoop As Single ' CoF für abgeschaltete = 0.35
        Dim tmpCbLoop As Single
        Dim Ca As Single

        Dim Length, lengthAux As Integer
        Dim Ra, Ra1, Ra2, Rg, Rh As Single
        Dim Loop_Row, DeviceCount, availLSN, LSNCount As Integer
        Dim InLoop1, SigLoop, InLoop, SigLoopAux As Single

        Dim Ri_LD As Integer = 300
        Dim Ri_LQ As Integer = 1500
        Dim Ri_Aux As Integer = 500

        ' The loop number must exist for this panel; Find returns -1 otherwise and the row
        ' accesses that follow fail.
        LoopViewVolt2.RowFilter = "Zentrale = " & ZentraleID
        LoopViewVolt2.Sort = "LoopNR"
        Loop_Row = LoopViewVolt2.Find(LoopID)
        Debug.WriteLine("Gesamtzahl " & LoopViewVolt2.Item(Loop_Row).Item(5))
        Debug.WriteLine("LSNicount = " & LoopViewVolt2.Item(Loop_Row).Item(24))

        ' Column 24 and column 5 are the two device counts used in the weighting below.
        LSNCount = LoopViewVolt2.Item(Loop_Row).Item(24)
        DeviceCount = LoopViewVolt2.Item(Loop_Row).Item(5)
        availLSN = DeviceCount - LSNCount
        ' Querschnitt des Loopkabels
        Dim A1 As Single = CSng(Convert.ToString(Math.Pow(tProject.Rows(0).Item(7) / 2, 2) * 3.1415))
        ' Widerstand pro Meter Loopkabel
        Ra = (LoopViewVolt2.Item(Loop_Row).Item(12) + 24) / 1000
        ' Widerstand LD pro Meter Loopkabel
        Ra1 = LoopViewVolt2.Item(Loop_Row).Item(12) / 1000
        ' Widerstand LQ pro Meter Loopkabel
        Ra2 = LoopViewVolt2.Item(Loop_Row).Item(18) / 1000

        ' Non-breaking spaces (Chr 160) are turned into normal spaces so the type text still
        ' matches.
        If Replace(LoopViewVolt2.Item(Loop_Row).Item(2), Chr(160), " ") = "LSN 0300 A" Then
            ' Stromverbrauch pro Meter Loopkabel
            Ca = 1600 / A1 * maxln
            ' Starting lengths; they only shrink when a voltage limit is exceeded.
            Length = 1600
            lengthAux = 1600
            ' SIG Loop Ri
            If Ra1 > 0 Then
                SigLoop = 2 * Ca * Ra  ' Hin- und Rückleitung
            Else
                SigLoop = 0
            End If
            ' LQ Loop Ri
            SigLoopAux = 2 * Ca * (LoopViewVolt2.Item(Loop_Row).Item(18) / 1000)  ' Hin- und Rückleitung
            ' Strom pro Meter pro LSN
            If Ra1 > 0 Then
                ' When DeviceCount is 0 and Ra1 is positive, this Single division yields infinity
                ' rather than an exception.
                tmpCbLoop = Ra1 / DeviceCount
            Else
                tmpCbLoop = 0
            End If
            ' Devices outside the column 24 count weigh 0.7 and those in it weigh 0.35. Example:
            ' 10 devices with 4 in column 24 give 6 × 0.7 + 4 × 0.35 = 5.6.
            tmpCoFLoop = ((LoopViewVolt2.Item(Loop_Row).Item(5) - LoopViewVolt2.Item(Loop_Row).Item(24)) * 0.7) + (LoopViewVolt2.Item(Loop_Row).Item(24) * 0.35)
            ' Example: DeviceCount 10 and tmpCbLoop 0.02 give 4.5 × 0.02 + 0.024 = 0.114.
            InLoop1 = CSng(((DeviceCount - 1) / 2) * tmpCbLoop + cliffvolt)

            ' InLoop IG und LD
            InLoop = InLoop1 * tmpCoFLoop
            ' prüfen, ob Symmetrisch
            If Not IsDBNull(LoopViewVolt2.Item(Loop_Row).Item("LoopSymmetrisch")) Then
                ' Symmetric loops halve the main loop values only; SigLoopAux is not halved.
                If LoopViewVolt2.Item(Loop_Row).Item("LoopSymmetrisch") = True Then
                    InLoop = InLoop / 2
                    SigLoop = SigLoop / 2
                End If
            End If
            ' Prüfen, ob SIG+LD größer als 15V
            If InLoop + SigLoop > 15 Then
                ' Clamping makes the stored sum exactly 15; the length then comes from Rg / Rh,
                ' rounded on assignment to the Integer. Example: Rg 300 and Rh 0.5 give 600.
                SigLoop = 15 - InLoop ' Max. voltage for SIG Loop
                Rg = A1 * (15 - (tmpCoFLoop * InLoop1))
                Rh = 0.035714F * Ra
                Length = Rg / Rh
                ' Lengths never go below 100 here; the signal voltage is then recomputed for that
                ' floor.
                If Length < 100 Then
                    Length = 100
                    SigLoop = 3.5714002F * Ra / A1
                End If
            End If
            ' prüfen, ob LQ größer als 15V
            If SigLoopAux > 15 Then
                ' The auxiliary side uses the same 15 limit and floor, based on Ra2 alone.
                SigLoopAux = 15
                Rg = A1 * 15
                Rh = 0.035714F * Ra2
                lengthAux = Rg / Rh
                If lengthAux < 100 Then
                    lengthAux = 100
                    SigLoopAux = 3.5714002F / A1 * (LoopViewVolt2.Item(Loop_Row).Item(18) / 1000)
                End If
            End If
            ' auf Maximallänge begrenzen
            If Length > 1600 Then Length = 1600
            ' Caps apply only after the voltage checks, so a length above the base value cannot
            ' survive.
            If lengthAux > 1600 Then lengthAux = 1600
            ' GLT abziehen
            If Not IsDBNull(LoopViewVolt2.Item(Loop_Row).Item("GLTLength")) Then
                ' GLTLength is subtracted after the floor of 100, so the result can drop below 100
                ' and fail the check below.
                Length = Length - LoopViewVolt2.Item(Loop_Row).Item("GLTLength")
                lengthAux = lengthAux - LoopViewVolt2.Item(Loop_Row).Item("GLTLength")
            End If


            ' Stored results are read back in the pass check below, so this write must come first.
            LoopViewVolt2.Item(Loop_Row).Item("LoopSpannung") = SigLoop + InLoop
            LoopViewVolt2.Item(Loop_Row).Item("maxLength") = Length
            LoopViewVolt2.Item(Loop_Row).Item("LoopSpannungAux") = SigLoopAux
            LoopViewVolt2.Item(Loop_Row).Item("maxLengthAux") = lengthAux

            ' ATEX prüfen
            If Not IsDBNull(LoopViewVolt2.Item(Loop_Row).Item("LoopATEX")) Then
                If LoopViewVolt2.Item(Loop_Row).Item("LoopATEX") = True Then
                    ' ATEX lowers the current limits from 300 and 500 to 260.
                    Ri_LD = 260
                    Ri_Aux = 260
                End If
            End If

            ' The loop fails if a current exceeds its limit, either voltage exceeds 15 or either
            ' length is below 100. For either value of column 16, Alarmstrom is compared with
            ' Ri_LD.
            If (LoopViewVolt2.Item(Loop_Row).Item(16) = False And LoopViewVolt2.Item(Loop_Row).Item("Alarmstrom") > Ri_LD) Or _
                (LoopViewVolt2.Item(Loop_Row).Item(16) = True And LoopViewVolt2.Item(Loop_Row).Item("Alarmstrom") > Ri_LD) Or _
                (LoopViewVolt2.Item(Loop_Row).Item("RuhestromAux") > Ri_Aux) Or _
                (LoopViewVolt2.Item(Loop_Row).Item("AlarmstromAux") > Ri_Aux) Or _
                (LoopViewVolt2.Item(Loop_Row).Item("LoopSpannung") > 15) Or _
                (LoopViewVolt2.Item(Loop_Row).Item("LoopSpannungAux") > 15) Or _
                Length < 100 Or lengthAux < 100 Then
                LoopViewVolt2.Item(Loop_Row).Item(19) = False
            Else
                LoopViewVolt2.Item(Loop_Row).Item(19) = True
            End If
        Else ' Spannungsberechnung für alle anderen Loops
            ' Here InLoop is the weighted device count times Ra. Example: 6 and 4 devices with Ra
            ' 0.1 give 5.6 × 0.1 = 0.56.
            InLoop = ((LoopViewVolt2.Item(Loop_Row).Item(5) - LoopViewVolt2.Item(Loop_Row).Item(24)) * 0.7 + LoopViewVolt2.Item(Loop_Row).Item(24) * 0.35) * Ra
            ' Stromverbrauch pro Meter Loopkabel
            Ca = 3000 / A1 * maxln
            ' Starting lengths for all other loop types.
            Length = 3000
            lengthAux = 3000
            ' SIG Loop Ri
            If Ra1 > 0 Then
                SigLoop = 2 * Ca * Ra  ' Hin- und Rückleitung
            Else
                SigLoop = 0
            End If
            ' LQ Loop Ri
            SigLoopAux = 2 * Ca * (LoopViewVolt2.Item(Loop_Row).Item(18) / 1000)  ' Hin- und Rückleitung
            ' prüfen, ob Symmetrisch
            If Not IsDBNull(LoopViewVolt2.Item(Loop_Row).Item("LoopSymmetrisch")) Then
                ' Halving happens before the 15 volt check, so symmetric loops reach the limit
                ' later.
                If LoopViewVolt2.Item(Loop_Row).Item("LoopSymmetrisch") = True Then
                    InLoop = InLoop / 2
                    SigLoop = SigLoop / 2
                End If
            End If
            ' Strom pro Meter pro LSN
            If Ra1 > 0 Then
                tmpCbLoop = Ra1 / DeviceCount
            Else
                tmpCbLoop = 0
            End If
            tmpCoFLoop = ((LoopViewVolt2.Item(Loop_Row).Item(5) - LoopViewVolt2.Item(Loop_Row).Item(24)) * 0.7) + (LoopViewVolt2.Item(Loop_Row).Item(24) * 0.35)
            ' Example: 10 devices and tmpCbLoop 0.02 give 4.5 × 0.02 + 0.024 = 0.114.
            InLoop1 = CSng(((DeviceCount - 1) / 2) * tmpCbLoop + cliffvolt)

            Rg = A1 * (15 - (tmpCoFLoop * InLoop1))
            Rh = 0.035714F * Ra

            ' prüfen, ob SIG+LD_Ri größer als 15V
            If InLoop + SigLoop > 15 Then
                ' Same clamp, recalculated length and floor of 100 as in the first branch.
                SigLoop = 15 - InLoop ' Max. voltage for SIG Loop
                Rg = A1 * (15 - (tmpCoFLoop * InLoop1))
                Rh = 0.035714F * Ra
                Length = Rg / Rh
                If Length < 100 Then
                    Length = 100
                    SigLoop = 3.5714002F * Ra / A1
                End If
            End If
            ' prüfen, ob LQ größer als 15V
            If SigLoopAux > 15 Then
                ' Auxiliary voltage is clamped to 15 and its length recomputed from Ra2.
                SigLoopAux = 15
                Rg = A1 * 15
                Rh = 0.035714F * Ra2
                lengthAux = Rg / Rh
                If lengthAux < 100 Then
                    lengthAux = 100
                    SigLoopAux = 3.5714002F / A1 * (LoopViewVolt2.Item(Loop_Row).Item(18) / 1000)
                End If
            End If
            ' auf Maximallänge begrenzen
            If Length > 3000 Then Length = 3000
            ' Caps the auxiliary length at the base value of 3000.
            If lengthAux > 3000 Then lengthAux = 3000
            ' GLT abziehen
            If Not IsDBNull(LoopViewVolt2.Item(Loop_Row).Item("GLTLength")) Then
                ' Subtracted after capping, so lengths can end below 100.
                Length = Length - LoopViewVolt2.Item(Loop_Row).Item("GLTLength")
                lengthAux = lengthAux - LoopViewVolt2.Item(Loop_Row).Item("GLTLength")
            End If

            ' Results are written before the pass check reads them back.
            LoopViewVolt2.Item(Loop_Row).Item("LoopSpannung") = SigLoop + InLoop
            LoopViewVolt2.Item(Loop_Row).Item("maxLength") = Length
            LoopViewVolt2.Item(Loop_Row).Item("LoopSpannungAux") = SigLoopAux
            LoopViewVolt2.Item(Loop_Row).Item("maxLengthAux") = lengthAux
            ' ATEX prüfen
            If Not IsDBNull(LoopViewVolt2.Item(Loop_Row).Item("LoopATEX")) Then
                If LoopViewVolt2.Item(Loop_Row).Item("LoopATEX") = True Then
                    ' In this branch ATEX also lowers Ri_LQ, which the column 16 true path uses.
                    Ri_LD = 260
                    Ri_LQ = 260
                    Ri_Aux = 260
                End If
            End If

            ' Column 16 false checks Alarmstrom against Ri_LD and includes the length floor; true
            ' checks it against Ri_LQ and leaves the lengths out of the test.
            If LoopViewVolt2.Item(Loop_Row).Item(16) = False Then
                If (LoopViewVolt2.Item(Loop_Row).Item(16) = False And LoopViewVolt2.Item(Loop_Row).Item("Alarmstrom") > Ri_LD) Or _
                    (LoopViewVolt2.Item(Loop_Row).Item(16) = True And LoopViewVolt2.Item(Loop_Row).Item("Alarmstrom") > Ri_LD) Or _
                    (LoopViewVolt2.Item(Loop_Row).Item("RuhestromAux") > Ri_Aux) Or _
                    (LoopViewVolt2.Item(Loop_Row).Item("AlarmstromAux") > Ri_Aux) Or _
                    (LoopViewVolt2.Item(Loop_Row).Item("LoopSpannung") > 15) Or _
                    (LoopViewVolt2.Item(Loop_Row).Item("LoopSpannungAux") > 15) Or _
                    Length < 100 Or lengthAux < 100 Then
                    LoopViewVolt2.Item(Loop_Row).Item(19) = False
                Else
                    LoopViewVolt2.Item(Loop_Row).Item(19) = True
                End If
            Else

                ' Lengths below 100 do not fail the loop on this path; only currents and voltages
                ' count.
                If (LoopViewVolt2.Item(Loop_Row).Item(16) = False And LoopViewVolt2.Item(Loop_Row).Item("Alarmstrom") > Ri_LQ) Or _
                    (LoopViewVolt2.Item(Loop_Row).Item(16) = True And LoopViewVolt2.Item(Loop_Row).Item("Alarmstrom") > Ri_LQ) Or _
                    (LoopViewVolt2.Item(Loop_Row).Item("RuhestromAux") > Ri_Aux) Or _
                    (LoopViewVolt2.Item(Loop_Row).Item("AlarmstromAux") > Ri_Aux) Or _
                    (LoopViewVolt2.Item(Loop_Row).Item("LoopSpannung") > 15) Or _
                    (LoopViewVolt2.Item(Loop_Row).Item("LoopSpannungAux") > 15) Then
                    LoopViewVolt2.Item(Loop_Row).Item(19) = False
                Else
                    LoopViewVolt2.Item(Loop_Row).Item(19) = True
                End If

            End If
        End If
    End Sub

End Class

' Loads a saved project file into the form's DataSet, fills in defaults that older files lack, and
' copies project settings into the form's controls, including the tab pages, one per central. The
' LoadFlag field links the two halves of the file. LoadFile sets it for the whole load, so that
' tMelder_RowChanged ignores the flood of row changes from ReadXml and from the normalisation
' passes. Once loading ends, the handler adds a device's currents to its loop whenever a device
' row is assigned to a loop. OpenXML and ImportXML only pick a file and pass its path to LoadFile
' or ImportFile.
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Fire As Rectangle
    ''' <summary>
    ''' True while LoadFile is running; every exit path of LoadFile (success, wrong standard,
    ''' exception) resets it to False, otherwise device edits would stop updating loop totals.
    ''' </summary>
    Private LoadFlag As Boolean
    ''' <summary>
    ''' Filtered to the PDF output types and sorted by ID in LoadFile, so that Find can test whether
    ''' a device ID is among them.
    ''' </summary>
    Private DVImport As DataView
    ''' <summary>
    ''' Filtered per central and part number during the old-loop-type migration in LoadFile; the
    ''' filter is left in place afterwards.
    ''' </summary>
    Private LoadViewMelder As DataView
    ''' <summary>
    ''' Sorted by LoopNR in tMelder_RowChanged before each Find, because DataView.Find searches the
    ''' sort key.
    ''' </summary>
    Private LoopView3 As DataView

    ''' <summary>
    ''' Gate for the current accumulation in tMelder_RowChanged: totals are added only while it is
    ''' 0, and the handler sets it to 1 straight after.
    ''' </summary>
    Private mOldValue As Integer
    Private Submenu As Integer
    Private SubMenuChoice As Integer
    Private VorschriftenEMEA As System.Windows.Forms.CheckBox
    Private VorschriftenGB As System.Windows.Forms.CheckBox
    Private VorschriftenBE As System.Windows.Forms.CheckBox

    Private StandbyText As System.Windows.Forms.TextBox
    Private AlarmText As System.Windows.Forms.TextBox
    Private LDText As System.Windows.Forms.TextBox
    Private LQText As System.Windows.Forms.TextBox
    Private QUATALORFilename As String
    Private MainWindowText As String
    ''' <summary>
    ''' Integer read from ProjectSpec; the Select Case in LoadFile compares it against "1", "2" and
    ''' "3", and any other value selects no regulation checkbox.
    ''' </summary>
    Private CountrySpec As Integer

    ''' <summary>
    ''' When a device row changes outside a load, it recounts the device's loop, adds the device's
    ''' currents to the loop totals once, and runs plausibility checks.
    ''' </summary>
    Private Sub tMelder_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles tMelder.RowChanged
        Dim CurrentLoop As Long

        Dim Ruhestrom As Single
        Dim Alarmstrom As Single
        Dim RuhestromAux As Single
        Dim AlarmstromAux As Single
        Dim LoopBUS As Integer
        Dim LoopIndex As Integer

        ' Suppressed during LoadFile, where rows are set in bulk and loop totals already come from
        ' the file.
        If LoadFlag Then Exit Sub

        If (e.Row.RowState = DataRowState.Detached) Then
            Exit Sub
        End If

        ' Reading a deleted row's current values throws, so deleted rows are skipped along with
        ' detached ones.
        If (e.Row.RowState = DataRowState.Deleted) Then
            Exit Sub
        End If

        ' Column 4 holds the loop number; a null means the device is not on a loop yet.
        If IsDBNull(e.Row(4)) Then Exit Sub

        Try
            If e.Row.Item(4) > 0 Then
                LoopBUS = e.Row.Item(4)

                LoopView3.Sort = "LoopNR"
                ' Find gives the position of the loop row in the sorted view, and that position is
                ' then used to read and write the loop's columns.
                CurrentLoop = LoopView3.Find(LoopBUS)
                LoopIndex = CInt(CurrentLoop)
                LoopZaehlen(e.Row.Item(2), e.Row.Item(4))

                ' Only when column 5 is positive and the gate is still open, the device's
                ' standby/alarm currents (columns 6, 7) and aux currents (9, 10) are added to the
                ' loop's columns 11, 12, 17 and 18. The aux totals also get loop columns 20 and
                ' 23. Example: a loop standby of 2.0 plus a device value of 0.5 gives 2.5.
                If (mOldValue = 0) And (e.Row.Item(5) > 0) Then
                    Ruhestrom = LoopView3.Item(CInt(CurrentLoop)).Item(11)
                    Alarmstrom = LoopView3.Item(CInt(CurrentLoop)).Item(12)
                    RuhestromAux = LoopView3.Item(CInt(CurrentLoop)).Item(17)
                    AlarmstromAux = LoopView3.Item(CInt(CurrentLoop)).Item(18)

                    Ruhestrom = Ruhestrom + e.Row(6)
                    Alarmstrom = Alarmstrom + e.Row(7)
                    RuhestromAux = RuhestromAux + e.Row(9)
                    AlarmstromAux = AlarmstromAux + e.Row(10)

                    RuhestromAux = RuhestromAux + LoopView3.Item(LoopIndex).Item(20)
                    AlarmstromAux = AlarmstromAux + LoopView3.Item(LoopIndex).Item(23)

                    LoopView3.Item(CInt(CurrentLoop)).Item(11) = Ruhestrom
                    LoopView3.Item(CInt(CurrentLoop)).Item(12) = Alarmstrom
                    LoopView3.Item(CInt(CurrentLoop)).Item(17) = RuhestromAux
                    LoopView3.Item(CInt(CurrentLoop)).Item(18) = AlarmstromAux

                    ' The loop flag in column 16 is cleared as soon as a device with column 11
                    ' False joins; nothing here sets it back to True.
                    If (LoopView3.Item(CInt(CurrentLoop)).Item(16) = True) And (e.Row.Item(11) = False) Then LoopView3.Item(CInt(CurrentLoop)).Item(16) = False
                    CalcVoltage(e.Row(2), e.Row(4))
                    mOldValue = 1
                End If
                ' Counted again after the totals are updated, and then the plausibility check sees
                ' the new counts.
                LoopZaehlen(e.Row.Item(2), e.Row.Item(4))
                CheckPlausibilities(e.Row.Item(2))
            Else
                ' Devices without a loop trigger the plausibility check only for these six part
                ' numbers.
                If (e.Row.Item(0) = "4.998.137.281") Or (e.Row.Item(0) = "4.998.137.282") Or (e.Row.Item(0) = "4.998.137.283") Or (e.Row.Item(0) = "4.998.137.284") Or (e.Row.Item(0) = "F.01U.076.111") Or (e.Row.Item(0) = "F.01U.076.112") Then
                    CheckPlausibilities(e.Row.Item(2))
                End If
            End If
        Catch ex As Exception
            MsgBox("tMelder Row changed:" & ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Shows a file dialog limited to *.QUATALOR and loads the chosen file as the current project;
    ''' Cancel does nothing.
    ''' </summary>
    Private Sub OpenXML()
        Dim MyDialog As OpenFileDialog
        MyDialog = New OpenFileDialog()
        'FilterIndex property is 1-based
        MyDialog.Filter = "QUATALOR files (*.QUATALOR)|*.QUATALOR"
        MyDialog.FilterIndex = 1
        MyDialog.RestoreDirectory = True
        If MyDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then LoadFile(MyDialog.FileName)
    End Sub

    ''' <summary>
    ''' Same dialog as OpenXML, but the chosen file goes to ImportFile instead of replacing the
    ''' project through LoadFile.
    ''' </summary>
    Private Sub ImportXML()
        Dim MyDialog As OpenFileDialog
        MyDialog = New OpenFileDialog()
        'FilterIndex property is 1-based
        MyDialog.Filter = "QUATALOR files (*.QUATALOR)|*.QUATALOR"
        MyDialog.FilterIndex = 1
        MyDialog.RestoreDirectory = True
        If MyDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then ImportFile(MyDialog.FileName)
    End Sub

    ''' <summary>
    ''' Reads the file into DSet and validates the project standard against the running Standard. It
    ''' then fills missing project fields with defaults and mirrors them into the controls. After
    ''' that it migrates old loop types, rebuilds the central tabs and recomputes per-device flags
    ''' before recalculating batteries.
    ''' </summary>
    Private Sub LoadFile(ByVal FName As String)
        Dim MyRule As DataRow
        Dim counter As Integer
        Dim NewPage As TabPage

        Dim MelderAnzahl As Integer

        Dim resp As Object

        Dim zID As Long

        Dim Index As Integer

        Dim RemoveL As Boolean = False
        Dim restored As Boolean = False
        Dim CableDiameter As Single
        Dim CableArea As Single

        Try
            LoadFlag = True
            QUATALORFilename = FName
            ' Cleared first so that rows from the previous project are not merged with the file's
            ' rows.
            DSet.Clear()
            Dim ReaderSettings As New XmlReaderSettings()
            ' DTDs are ignored and no resolver is set, so the reader fetches no external entities
            ' or DTD files.
            ReaderSettings.DtdProcessing = DtdProcessing.Ignore
            ReaderSettings.XmlResolver = Nothing
            Using Reader As XmlReader = XmlReader.Create(FName, ReaderSettings)
                DSet.ReadXml(Reader)
            End Using

            ' With a version present, the cable diameter is parsed with a comma accepted as
            ' decimal separator and turned into a cross-section. Example: "0,8" becomes 0.8, and
            ' (0.4)^2 * 3.1415 = 0.50264 is shown as "0.50". Without a version, the cable defaults
            ' to 0.8 and counts and voltages are recalculated.
            If Not (IsDBNull((tProject).Rows(0).Item("ProjectVersion"))) Then
                If Mid((tProject).Rows(0).Item("ProjectVersion"), 1, 3) = "1.1" Or Mid((tProject).Rows(0).Item("ProjectVersion"), 1, 3) = "1.2" Then
                End If
                LDText.Text = tProject.Rows(0).Item("ProjectCable")
                CableDiameter = Val(Replace(LDText.Text, ",", "."))
                If CableDiameter > 0 Then
                    CableArea = CSng(Convert.ToString(((CableDiameter / 2) ^ 2) * 3.1415))
                    LQText.Text = Format(CableArea, "0.00")
                End If
            Else
                tProject.Rows(0).Item("ProjectCable") = 0.8
                AddLSNiCount()
                CalcVoltageAll()
            End If

            ' A VDS build accepts files marked VDS or NOVDS; any other build accepts only EN. A
            ' missing standard is filled with the build's own value, and a mismatch resets the
            ' form to defaults and aborts the load.
            If Standard = "VDS" Then
                If IsDBNull((tProject).Rows(0).Item("ProjectStandard")) Then
                    tProject.Rows(0).Item("ProjectStandard") = "VDS"
                Else
                    If ((tProject).Rows(0).Item("ProjectStandard") <> "VDS") And ((tProject).Rows(0).Item("ProjectStandard") <> "NOVDS") Then
                        MsgBox("Wrong Standard")
                        DSet.Clear()
                        Plan.Invalidate()
                        Plan.Update()
                        Loops = 0
                        LoadFlag = False
                        SetDefault()
                        Me.Text = MainWindowText
                        LoadSettings()
                        Exit Sub
                    End If
                End If
            Else
                If IsDBNull((tProject).Rows(0).Item("ProjectStandard")) Then
                    tProject.Rows(0).Item("ProjectStandard") = "EN"
                Else
                    If (tProject).Rows(0).Item("ProjectStandard") <> "EN" Then
                        MsgBox("Wrong Standard")
                        DSet.Clear()
                        Plan.Invalidate()
                        Plan.Update()
                        Loops = 0
                        LoadFlag = False
                        SetDefault()
                        Me.Text = MainWindowText
                        LoadSettings()
                        Exit Sub
                    End If
                End If
            End If

            If (tProject).Rows(0).Item("ProjectStandard") = "VDS" Then
                Norm3.CheckState = CheckState.Checked
            Else
                Norm3.CheckState = CheckState.Unchecked
            End If

            ' Fields missing from the file get defaults here, because the comparisons below would
            ' fail on DBNull.
            If IsDBNull((tProject).Rows(0).Item("ProjectMounting")) Then tProject.Rows(0).Item("ProjectMounting") = "Frame"
            If IsDBNull((tProject).Rows(0).Item("ProjectSpec")) Then tProject.Rows(0).Item("ProjectSpec") = "1"
            If IsDBNull((tProject).Rows(0).Item("ProjectMPC")) Then tProject.Rows(0).Item("ProjectMPC") = "1"
            If IsDBNull((tProject).Rows(0).Item("ProjectMountingExtra")) Then tProject.Rows(0).Item("ProjectMountingExtra") = "0"
            If IsDBNull((tProject).Rows(0).Item("ProjectMountingNZZ")) Then tProject.Rows(0).Item("ProjectMountingNZZ") = "0"
            If IsDBNull((tProject).Rows(0).Item("ProjectMountingNET")) Then tProject.Rows(0).Item("ProjectMountingNET") = "0"
            If IsDBNull((tProject).Rows(0).Item("ProjectMountingRing")) Then tProject.Rows(0).Item("ProjectMountingRing") = "0"
            If IsDBNull((tProject).Rows(0).Item("ProjectFPA1200")) Then tProject.Rows(0).Item("ProjectFPA1200") = "0"
            If IsDBNull((tProject).Rows(0).Item("ProjectEN54")) Then tProject.Rows(0).Item("ProjectEN54") = "0"

            ProjektBez.Text = (tProject).Rows(0).Item("ProjectName")
            ProjektBezText.Text = (tProject).Rows(0).Item("ProjectText")
            StandbyText.Text = (tProject).Rows(0).Item("ProjectStandby")
            AlarmText.Text = (tProject).Rows(0).Item("ProjectAlarm")
            LDText.Text = (tProject).Rows(0).Item("ProjectCable")
            If (tProject).Rows(0).Item("ProjectMounting") = "Wall" Then
                MontageWand.CheckState = CheckState.Checked
                MontageRahmen.CheckState = CheckState.Unchecked
            Else
                MontageWand.CheckState = CheckState.Unchecked
                MontageRahmen.CheckState = CheckState.Checked
            End If
            ' Called after both mounting checkboxes are set, so that it sees the final wall/frame
            ' choice.
            MontageDO()
            If (tProject).Rows(0).Item("ProjectMountingExtra") = 0 Then
                MontageMICC.Checked = False
            Else
                MontageMICC.Checked = True
            End If

            If (tProject).Rows(0).Item("ProjectMountingNZZ") = 1 Then
                MontageNZZ.CheckState = CheckState.Checked
            Else
                MontageNZZ.CheckState = CheckState.Unchecked
            End If
            If (tProject).Rows(0).Item("ProjectMountingNET") = 1 Then
                MontageNet.CheckState = CheckState.Checked
                MontageBus.Visible = True
                MontageRing.Visible = True
            Else
                MontageNet.CheckState = CheckState.Unchecked
                MontageBus.Visible = False
                MontageRing.Visible = False
            End If
            ' Ring and bus are mutually exclusive; checkBus mirrors the bus checkbox.
            If (tProject).Rows(0).Item("ProjectMountingRing") = 1 Then
                MontageRing.CheckState = CheckState.Checked
                MontageBus.CheckState = CheckState.Unchecked
                checkBus = False
            Else
                MontageRing.CheckState = CheckState.Unchecked
                MontageBus.CheckState = CheckState.Checked
                checkBus = True
            End If


            If (tProject).Rows(0).Item("ProjectFPA1200") = 1 Then
                FPA1200 = True
            Else
                FPA1200 = False
            End If

            If (tProject).Rows(0).Item("ProjectEN54") = 1 Then
                CheckEN54.Checked = True
            Else
                CheckEN54.Checked = False
            End If

            CountrySpec = tProject.Rows(0).Item("ProjectSpec")
            Select Case CountrySpec
                Case "1"
                    VOClicked(VorschriftenEMEA, Nothing)
                Case "2"
                    VOClicked(VorschriftenGB, Nothing)
                Case "3"
                    VOClicked(VorschriftenBE, Nothing)
            End Select
            ImportEXP()
            RemoveLegacy()
            SelectMPC()
            ' The old loop type name is renamed to the new one, and RemoveL records whether any
            ' loop needed this.
            For Each MyRule In tLoops.Rows
                If MyRule.Item("LoopType") = "BCM 0000 A" Then
                    MyRule.Item("LoopType") = "BCM-0000-B"
                    RemoveL = True
                End If
            Next
            If RemoveL Then
                resp = MessageBox.Show(TString("F1OLDBCM"), "Fire System Designer", MessageBoxButtons.YesNo)
                If resp = vbYes Then

                    restored = True
                    For counter = 0 To ZView.Count - 1
                        zID = ZView.Item(counter).Item("ZentraleID")
                        LoadViewMelder.RowFilter = "Zentrale = " & zID & " AND MelderID = '4.998.137.261'"
                        If LoadViewMelder.Count > 0 Then MelderAnzahl = LoadViewMelder.Item(0).Item("MelderAnzahl") Else MelderAnzahl = 0
                        For Each MyRule In tLoops.Rows
                            If (MyRule.Item("LoopType") = "BCM-0000-B") And (MyRule.Item("Zentrale") = zID) And (MyRule.Item("LoopPosition") = 1) Then
                                With MyRule
                                    .Item("RuhestromAux") += (MelderAnzahl * 6)
                                End With
                            End If
                        Next

                    Next
                Else
                End If
            End If

            For counter = 0 To ZView.Count - 1
                zID = ZView.Item(counter).Item("ZentraleID")
                ReplaceOutphased(zID)
            Next
            ' German selects the first language entry; otherwise the index comes from ProjectMPC.
            If Sprache = "DE" Then
                LanguageSelect.SelectedIndex = 0
            Else
                LanguageSelect.SelectedIndex = tProject.Rows(0).Item("ProjectMPC")
            End If

            DisableParameter()


            ' One tab per central. Since + binds tighter than &, counter + 1 is computed first, so
            ' the first tab reads "<label> 1".
            TabControl1.TabPages.Clear()
            If ZView.Count > 0 Then
                For counter = 0 To ZView.Count - 1
                    NewPage = New TabPage()
                    NewPage.Text = TString("F2Label1") & " " & counter + 1
                    TabControl1.TabPages.Add(NewPage)
                Next
            End If

            ' After the migration, every device gets column 15 True and column 16 copied from
            ' column 5. Otherwise only nulls are defaulted, to False and 0.
            For Each MyRule In tMelder.Rows
                If restored Then
                    MyRule.Item(15) = True
                    MyRule.Item(16) = MyRule.Item(5)
                Else
                    If IsDBNull(MyRule.Item(15)) Then
                        MyRule.Item(15) = False
                        MyRule.Item(16) = 0
                    End If
                    If IsDBNull(MyRule.Item(16)) Then
                        MyRule.Item(16) = 0
                    End If
                End If
            Next

            ' Column 17 is recomputed for every device from whether its MelderID is among the
            ' output types, whatever value the file stored.
            DVImport.RowFilter = "PDF = 'OUT' OR PDF = 'OUTEXPO' OR PDF='OUTEXPB'"

            DVImport.Sort = "ID ASC"
            For Each MyRule In tMelder.Rows
                Index = DVImport.Find(MyRule("MelderID"))
                If IsDBNull(MyRule.Item(17)) Then
                    If Index <> -1 Then
                        MyRule.Item(17) = True
                    Else
                        MyRule.Item(17) = False
                    End If
                Else
                    If Index <> -1 Then
                        MyRule.Item(17) = True
                    Else
                        MyRule.Item(17) = False
                    End If
                End If
            Next


            Plan.Invalidate()
            Plan.Update()
            ' Cleared before CalcBatteries and the submenu refresh, so row changes from here on
            ' update loop totals again.
            LoadFlag = False
            CalcBatteries(True)
            ' Selects the view that SubMenuClicked then displays.
            Submenu = 3
            SubMenuChoice = 2

            SubMenuClicked()
            Me.Invalidate()
            Me.Text = MainWindowText & " - " & FName
        Catch
            MsgBox(Err.Description)
            MsgBox(TString("ErrorFile"))
            DSet.Clear()
            Plan.Invalidate()
            Plan.Update()
            Loops = 0
            LoadFlag = False
        End Try

    End Sub
End Class

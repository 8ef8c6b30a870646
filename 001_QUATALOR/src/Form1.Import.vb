' Merges a saved panel design into the open one and updates outdated product numbers. ImportFile
' parses the file into ImportSet, checks its project settings and product IDs against the current
' form, then copies its one Zentrale row, its loops and its Melder rows into tZentrale, tLoops and
' tMelder under newly assigned IDs. Once the rows are in, it calls RemoveLegacy and
' ReplaceOutphased for the new Zentrale, recalculates batteries and redraws. ReplaceOutphased and
' ImportEXP each swap listed product IDs for successors by pairing RemoveProduct and AddProduct
' calls count for count, reading from a snapshot of tMelder. SelectMPC sets the MPC check boxes
' from the products found in tMelder.
Option Strict Off
Option Explicit On 
Imports dbAutoTrack.PDFWriter
Imports System.IO
Imports System.Drawing
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Datenbankverbindungen und -adaptionen"


    ''' <summary>
    ''' Holds the parsed file for one import. Each call replaces it with a fresh copy of DSet's
    ''' structure, so nothing from an earlier import carries over.
    ''' </summary>
    Dim ImportSet As DataSet
#End Region

	''' <summary>
	''' Adds one saved panel to the current design as a new tab and a new Zentrale row. Every
	''' rejection happens before the tab or any row is added, so a refused file leaves the design
	''' unchanged. Any exception instead takes the new tab and the imported panel's rows out
	''' again, so the design that was open before stays as it was.
	''' </summary>
	Private Sub ImportFile(ByVal FName As String)

        Dim tNewZ, tNeuM As DataRow

        Dim Zentrale, Melderfind As Integer
		Dim Zielduplikat, Eingabe As Integer
		Dim rMelder, rLoops As DataRow
        Dim NewPage As TabPage
		' LoadFlag stays True only while rows are being copied. Every Exit Sub below, the normal
		' end and the Catch all reset it to False.
		LoadFlag = True
        Try
            ' Copying DSet and then clearing it leaves the same tables and columns with no rows.
            ' ReadXml with IgnoreSchema then fills that existing structure and discards any data
            ' that does not fit it.
            ImportSet = DSet.Copy
            ImportSet.Clear()

            ' With DTDs prohibited and no resolver, a file that contains a DTD throws an
            ' XmlException and ends in the Catch below.
            Dim ReaderSettings As New System.Xml.XmlReaderSettings
            ReaderSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
            ReaderSettings.XmlResolver = Nothing
            Using Reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(FName, ReaderSettings)
                ImportSet.ReadXml(Reader, XmlReadMode.IgnoreSchema)
            End Using
			' Under the VDS standard, a file may say VDS or NOVDS. Under any other standard, it
			' may only say EN. A missing value is filled in with the accepted default, so older
			' files without the field still load.
			If Standard = "VDS" Then
				If IsDBNull(ImportSet.Tables("Project").Rows(0).Item("ProjectStandard")) Then
					ImportSet.Tables("Project").Rows(0).Item("ProjectStandard") = "VDS"
				Else
					If (ImportSet.Tables("Project").Rows(0).Item("ProjectStandard") <> "VDS" And ImportSet.Tables("Project").Rows(0).Item("ProjectStandard") <> "NOVDS") Then
						MsgBox("Wrong Standard")
                        LoadFlag = False
                        Exit Sub
					End If
                End If
			Else
				If IsDBNull(ImportSet.Tables("Project").Rows(0).Item("ProjectStandard")) Then
					ImportSet.Tables("Project").Rows(0).Item("ProjectStandard") = "EN"
				Else
					If ImportSet.Tables("Project").Rows(0).Item("ProjectStandard") <> "EN" Then
						MsgBox("Wrong Standard")
						LoadFlag = False
						Exit Sub
					End If
				End If
            End If
			'-- Ein Import mit mehreren Zentralen soll nicht zugelassen werden
			If ImportSet.Tables("Zentrale").Rows.Count > 1 Then
				MsgBox(TString("IMP2"))
				LoadFlag = False
				Exit Sub
            End If
            ' Any Melder carrying one of these nine IDs refuses the whole file with the IMP3
            ' message. SelectMPC tests the same nine IDs.
            For Each rMelder In ImportSet.Tables("Melder").Rows
                If _
                rMelder.Item("MelderID") = "4.998.153.216" Or rMelder.Item("MelderID") = "4.998.153.217" Or _
                rMelder.Item("MelderID") = "4.998.153.218" Or rMelder.Item("MelderID") = "4.998.153.222" Or _
                rMelder.Item("MelderID") = "4.998.153.223" Or rMelder.Item("MelderID") = "F.01U.500.375" Or _
                           rMelder.Item("MelderID") = "F.01U.500.376" Or _
                           rMelder.Item("MelderID") = "4.998.137.257" Or rMelder.Item("MelderID") = "4.998.153.215" Then
                    MsgBox(TString("IMP3"))
                    LoadFlag = False
                    Exit Sub
                End If
            Next
            For Each rMelder In ImportSet.Tables("Melder").Rows
				If rMelder.Item("MelderID") = "4.998.137.261" Then
					MsgBox(TString("IMP1"))
					LoadFlag = False
					Exit Sub
				End If
			Next
			' Each remaining check compares one project setting in the file with the matching
			' control on this form and refuses the file with IMP1 on any mismatch.
			If ImportSet.Tables("Project").Rows(0).Item("ProjectStandby") <> StandbyText.Text Then
				MsgBox(TString("IMP1"))
				LoadFlag = False
				Exit Sub
			End If
			If ImportSet.Tables("Project").Rows(0).Item("ProjectAlarm") <> AlarmText.Text Then
				MsgBox(TString("IMP1"))
				LoadFlag = False
				Exit Sub
			End If

			' Mounting must agree both ways: Frame needs MontageWand unchecked and Wall needs it
			' checked. Any other ProjectMounting value passes both tests.
			If ImportSet.Tables("Project").Rows(0).Item("ProjectMounting") = "Frame" And MontageWand.Checked = True Then
                MsgBox(TString("IMP1"))
                LoadFlag = False
                Exit Sub
            End If
            If ImportSet.Tables("Project").Rows(0).Item("ProjectMounting") = "Wall" And MontageWand.Checked = False Then
                MsgBox(TString("IMP1"))
                LoadFlag = False
                Exit Sub
            End If
            If ImportSet.Tables("Project").Rows(0).Item("ProjectFPA1200") = "1" Then
                MsgBox(TString("IMP1"))
                LoadFlag = False
                Exit Sub
			End If
			If ImportSet.Tables("Project").Rows(0).Item("ProjectEN54") = "1" And CheckEN54.Checked = False Then
				MsgBox(TString("IMP1"))
				LoadFlag = False
				Exit Sub
			End If
			If ImportSet.Tables("Project").Rows(0).Item("ProjectEN54") = "0" And CheckEN54.Checked = True Then
				MsgBox(TString("IMP1"))
				LoadFlag = False
				Exit Sub
			End If

			' Both values have commas changed to dots before Val, because Val stops at the first
			' character it cannot read as a number. For example, "2,5" becomes "2.5" and Val gives
			' 2.5, whereas Val("2,5") would give 2, so "2,5" and "2.5" count as equal.
			Dim tCable As String = ImportSet.Tables("Project").Rows(0).Item("ProjectCable")
			Dim tTCable As String = LDText.Text
			tCable = tCable.Replace(",", ".")
			tTCable = tTCable.Replace(",", ".")
			If Val(tCable) <> Val(tTCable) Then
				MsgBox(TString("IMP1"))
				LoadFlag = False
				Exit Sub
			End If

			If ImportSet.Tables("Project").Rows(0).Item("ProjectMountingExtra") = "1" And MontageMICC.Checked = False Then
                MsgBox(TString("IMP1"))
                LoadFlag = False
                Exit Sub
            End If

			NewPage = New TabPage
			' Addition binds tighter than & here. With ZView.Count = 2, the tab is labelled with
			' the F2Label1 text followed by " 3".
			NewPage.Text = TString("F2Label1") & " " & ZView.Count + 1

			TabControl1.TabPages.Add(NewPage)

			' The new row's default ZentraleID is saved before the ItemArray copy overwrites every
			' column, including the ID, with the file's values. Writing it back afterwards gives
			' the imported panel an ID that cannot clash with panels already open.
			tNewZ = tZentrale.NewRow
			Zentrale = tNewZ.Item("ZentraleID")
			tNewZ.ItemArray = ImportSet.Tables("Zentrale").Rows(0).ItemArray
			tNewZ.Item("ZentraleID") = Zentrale
			tZentrale.Rows.Add(tNewZ)

            'da Melder von Loop 0 nicht im Table Loop sind, sie aber auch eingelesen werden müssen
            'für Zentrale
            For Each rMelder In ImportSet.Tables("Melder").Rows
                ' Only Loop 0 rows are copied here. They are attached to the new Zentrale and keep
                ' their Loop value of 0.
                If rMelder.Item("Loop") = 0 Then
                    tNeuM = tMelder.NewRow
                    tNeuM.ItemArray = rMelder.ItemArray
                    tNeuM.Item("Zentrale") = Zentrale
                    tMelder.Rows.Add(tNeuM)
                End If
            Next

            'Loops & Melder für CLoop
            For Each rLoops In ImportSet.Tables("Loops").Rows
				tNeuM = tLoops.NewRow
				'Loop Nummer wird neu zugewiesen
				Zielduplikat = tNeuM.Item("LoopNR")
				Eingabe = rLoops.Item("LoopNR")

                tNeuM.ItemArray = rLoops.ItemArray
                tNeuM.Item("Zentrale") = Zentrale
                tNeuM.Item("LoopNR") = Zielduplikat
                tLoops.Rows.Add(tNeuM)

                ' Every Melder in the file is scanned for each loop, and only those whose Loop
                ' equals the old number Eingabe are copied under the new number.
                For Each rMelder In ImportSet.Tables("Melder").Rows
                    'Melder einlesen
                    If rMelder.Item("Loop") = Eingabe Then
                        tNeuM = tMelder.NewRow
                        tNeuM.ItemArray = rMelder.ItemArray
                        tNeuM.Item("Zentrale") = Zentrale
                        tNeuM.Item("Loop") = Zielduplikat
                        tMelder.Rows.Add(tNeuM)
                    End If
				Next

            Next

            'Null Werte für Textfelder raus
            For Each rMelder In tMelder.Rows
                If IsDBNull(rMelder.Item(15)) Then
                    rMelder.Item(15) = False
                    rMelder.Item(16) = 0
                End If
                If IsDBNull(rMelder.Item(16)) Then
                    rMelder.Item(16) = 0
                End If
            Next

            DVImport.RowFilter = "PDF = 'OUT' OR PDF = 'OUTEXPO' OR PDF='OUTEXPB'"
            ' DataView.Find searches on the sort key, so sorting on ID makes Find match MelderID
            ' against ID. The lookup only covers rows left by the PDF filter.
            DVImport.Sort = "ID ASC"
            For Each rMelder In tMelder.Rows
                Melderfind = DVImport.Find(rMelder.Item("MelderID"))
                ' Find returns -1 when there is no match. So column 17 ends up True exactly when
                ' the MelderID is in the filtered view, and this holds whether or not the cell was
                ' null before.
                If IsDBNull(rMelder.Item(17)) Then

                    If Melderfind <> -1 Then
                        rMelder.Item(17) = True
                    Else
                        rMelder.Item(17) = False
                    End If
                Else
                    If Melderfind <> -1 Then
                        rMelder.Item(17) = True
                    Else
                        rMelder.Item(17) = False
                    End If
                End If

            Next
			' LoadFlag is cleared before the clean-up and recalculation calls, so they run with it
			' False.
			LoadFlag = False
			RemoveLegacy()
			ReplaceOutphased(Zentrale)
			Plan.Invalidate()
			Plan.Update()
			CalcBatteries(True)

			Submenu = 3
			SubMenuChoice = 2
			SubMenuClicked()
			Invalidate()


        Catch
            MsgBox(Err.Description)
            MsgBox(TString("ErrorFile"))
            ' Clean-up only runs if the tab was added. It deletes every Melder, loop and Zentrale
            ' row that carries the new Zentrale ID, then removes the tab.
            If NewPage IsNot Nothing Then
                TabControl1.TabPages.Remove(NewPage)
                For Each rMelder In tMelder.Select("Zentrale = " & Zentrale) : rMelder.Delete() : Next
                For Each rLoops In tLoops.Select("Zentrale = " & Zentrale) : rLoops.Delete() : Next
                For Each tNewZ In tZentrale.Select("ZentraleID = " & Zentrale) : tNewZ.Delete() : Next
            End If
            Plan.Invalidate()
            Plan.Update()
			Loops = 0
			LoadFlag = False

        End Try
    End Sub

    ''' <summary>
    ''' Checks the whole of tMelder, not just one panel. If any Melder has one of the nine listed
    ''' IDs, CheckMPCA is chosen and the ring and bus options are hidden; otherwise CheckMPCB is
    ''' chosen. Any exception is swallowed, so the check boxes may be left half set.
    ''' </summary>
    Private Sub SelectMPC()
        Dim rMelder As DataRow
        Dim zRows As DataRow
        Dim ST As String
        Dim boolMPCA As Boolean = False

        Try

      
        For Each rMelder In tMelder.Rows
            If rMelder.Item("MelderID") = "4.998.137.257" Or rMelder.Item("MelderID") = "4.998.153.215" Or _
                       rMelder.Item("MelderID") = "4.998.153.216" Or rMelder.Item("MelderID") = "4.998.153.217" Or _
                       rMelder.Item("MelderID") = "4.998.153.218" Or rMelder.Item("MelderID") = "4.998.153.222" Or _
                       rMelder.Item("MelderID") = "F.01U.500.375" Or rMelder.Item("MelderID") = "F.01U.500.376" Or _
                       rMelder.Item("MelderID") = "4.998.153.223" Then
                boolMPCA = True
			End If
		Next

		If boolMPCA = True Then
			CheckMPCA.Checked = True
			CheckMPCB.Checked = False
			MontageNet.CheckState = CheckState.Unchecked
            MontageRing.Visible = False
            MontageBus.Visible = False
            LanguageSetup(False)
        Else
            'MPC22 & MPC23 werden synchronisiert
            If Mid(tProject.Rows(0).Item("ProjectVersion"), 1, 3) = "2.0" Or Mid(tProject.Rows(0).Item("ProjectVersion"), 1, 3) = "2.1" Then
                If tProject.Rows(0).Item("ProjectMPC") > 1 Then
                    zRows = tProject.Rows(0)
                    ST = "ProjectMPC"
                    zRows.Item(ST) = zRows.Item(ST) + 2
                End If
            End If
            CheckMPCA.Checked = False
            CheckMPCB.Checked = True
            LanguageSetup(True)

        End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Only rows of panel zID are checked. Each match is removed and re-added MelderAnzahl times,
    ''' always on loop 0.
    ''' </summary>
    Private Sub ReplaceOutphased(ByVal zID As Long)
        Dim Faktor As Integer
        Try

            Dim tCopy As New DataTable
			Dim ic3, ic4 As Integer


			' Walks a snapshot taken before any replacement, so the rows read here stay fixed
			' while RemoveProduct and AddProduct run.
			tCopy = tMelder.Copy
			tCopy.DefaultView.RowFilter = "Zentrale =" & zID
			For ic4 = 0 To tCopy.DefaultView.Count - 1
				' For example, a row with MelderAnzahl 3 leads to three RemoveProduct calls for
				' the old ID, then three AddProduct calls for the new one. A count of 0 or less
				' runs neither loop.
				If tCopy.DefaultView.Item(ic4).Item("MelderID") = "4.998.153.237" Then	'Optokoppler OUTPHASED
					'Faktor als Menge laden!!!
					Faktor = tCopy.DefaultView.Item(ic4).Item("MelderAnzahl")
					For ic3 = 0 To Faktor - 1
						RemoveProduct(zID, 0, "4.998.153.237")
					Next
					For ic3 = 0 To Faktor - 1
                        AddProduct(zID, 0, "F.01U.078.860", "")
                    Next
                End If
                If tCopy.DefaultView.Item(ic4).Item("MelderID") = "4.998.153.228" Then	'Verteiler OUTPHASED
                    'Faktor als Menge laden!!!
                    Faktor = tCopy.DefaultView.Item(ic4).Item("MelderAnzahl")
                    For ic3 = 0 To Faktor - 1
                        RemoveProduct(zID, 0, "4.998.153.228")
                    Next
                    For ic3 = 0 To Faktor - 1
                        AddProduct(zID, 0, "F.01U.078.858", "")
                    Next
                End If
                If tCopy.DefaultView.Item(ic4).Item("MelderID") = "4.998.137.261" Then	'FPA1200 OUTPHASED
					'Faktor als Menge laden!!!
					Faktor = tCopy.DefaultView.Item(ic4).Item("MelderAnzahl")
					For ic3 = 0 To Faktor - 1
						RemoveProduct(zID, 0, "4.998.137.261")
					Next
					For ic3 = 0 To Faktor - 1
                        AddProduct(zID, 0, "F.01U.081.384", "")
                    Next
				End If
				If tCopy.DefaultView.Item(ic4).Item("MelderID") = "4.998.063.531" Then	'Online-Prüfung alt
					' The old ID is replaced only when MelderName also equals this exact string;
					' other rows with the same ID are left as they are.
					If tCopy.DefaultView.Item(ic4).Item("MelderName") = "4998063531" Then
						'Faktor als Menge laden!!!
						Faktor = tCopy.DefaultView.Item(ic4).Item("MelderAnzahl")
						For ic3 = 0 To Faktor - 1
							RemoveProduct(zID, 0, "4.998.063.531")
						Next
						For ic3 = 0 To Faktor - 1
                            AddProduct(zID, 0, "4.998.063.531EXP", "")
                        Next
					End If
				End If
			Next

        Catch
            MsgBox(Err.Description)
        End Try

    End Sub

	''' <summary>
	''' Unlike ReplaceOutphased, this walks every Koppler row of every panel. Each replacement
	''' reuses the row's own Zentrale and Loop, so the new products land where the old ones were.
	''' </summary>
	Private Sub ImportEXP()
		Dim Faktor As Integer
		Try

			Dim tCopy As New DataTable
			Dim icx, LNr, ic4, zNr As Integer


			tCopy = tMelder.Copy
			tCopy.DefaultView.RowFilter = "Art = 'Koppler'"
			For ic4 = 0 To tCopy.DefaultView.Count - 1
				' Each of the five cases maps an ID ending in EXP to the same ID without that
				' suffix, re-adding it MelderAnzahl times with "Koppler" as the last argument.
				If tCopy.DefaultView.Item(ic4).Item("MelderID") = "F.01U.012.594EXP" Then	'Zündelement innen OUTPHASED
					'Faktor als Menge laden!!!
					Faktor = tCopy.DefaultView.Item(ic4).Item("MelderAnzahl")
					zNr = tCopy.DefaultView.Item(ic4).Item("Zentrale")
					LNr = tCopy.DefaultView.Item(ic4).Item("Loop")
					For icx = 0 To Faktor - 1
						RemoveProduct(zNr, LNr, "F.01U.012.594EXP")
					Next
					For icx = 0 To Faktor - 1
                        AddProduct(zNr, LNr, "F.01U.012.594", "Koppler")
                    Next
                End If
                If tCopy.DefaultView.Item(ic4).Item("MelderID") = "F.01U.012.591EXP" Then	'Zündelement aussen OUTPHASED
                    'Faktor als Menge laden!!!
                    Faktor = tCopy.DefaultView.Item(ic4).Item("MelderAnzahl")
                    zNr = tCopy.DefaultView.Item(ic4).Item("Zentrale")
                    LNr = tCopy.DefaultView.Item(ic4).Item("Loop")
                    For icx = 0 To Faktor - 1
                        RemoveProduct(zNr, LNr, "F.01U.012.591EXP")
                    Next
                    For icx = 0 To Faktor - 1
                        AddProduct(zNr, LNr, "F.01U.012.591", "Koppler")
                    Next
                End If
                If tCopy.DefaultView.Item(ic4).Item("MelderID") = "F.01U.012.587EXP" Then	'Pilot OUTPHASED
					Faktor = tCopy.DefaultView.Item(ic4).Item("MelderAnzahl")
					zNr = tCopy.DefaultView.Item(ic4).Item("Zentrale")
					LNr = tCopy.DefaultView.Item(ic4).Item("Loop")
					For icx = 0 To Faktor - 1
						RemoveProduct(zNr, LNr, "F.01U.012.587EXP")
					Next
					For icx = 0 To Faktor - 1
                        AddProduct(zNr, LNr, "F.01U.012.587", "Koppler")
                    Next
                End If

                If tCopy.DefaultView.Item(ic4).Item("MelderID") = "F.01U.012.586EXP" Then	'Voralarm OUTPHASED
					Faktor = tCopy.DefaultView.Item(ic4).Item("MelderAnzahl")
					zNr = tCopy.DefaultView.Item(ic4).Item("Zentrale")
					LNr = tCopy.DefaultView.Item(ic4).Item("Loop")
					For icx = 0 To Faktor - 1
						RemoveProduct(zNr, LNr, "F.01U.012.586EXP")
					Next
					For icx = 0 To Faktor - 1
                        AddProduct(zNr, LNr, "F.01U.012.586", "Koppler")
                    Next
                End If
                If tCopy.DefaultView.Item(ic4).Item("MelderID") = "F.01U.012.585EXP" Then	'Meldung OUTPHASED
                    Faktor = tCopy.DefaultView.Item(ic4).Item("MelderAnzahl")
                    zNr = tCopy.DefaultView.Item(ic4).Item("Zentrale")
                    LNr = tCopy.DefaultView.Item(ic4).Item("Loop")
                    For icx = 0 To Faktor - 1
                        RemoveProduct(zNr, LNr, "F.01U.012.585EXP")
                    Next
                    For icx = 0 To Faktor - 1
                        AddProduct(zNr, LNr, "F.01U.012.585", "Koppler")
                    Next
				End If
            Next
        Catch
            ' An exception in any replacement is shown and stops the scan, so later rows keep
            ' their old IDs.
            MsgBox(Err.Description)
        End Try

    End Sub

End Class

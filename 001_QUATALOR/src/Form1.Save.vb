' Saves a project and keeps its detector data consistent with the product list. RemoveLegacy
' copies detector rows whose MelderID has no match in Products into tLegacy, sets their count to
' zero, and can export them to an Excel sheet through the Jet OLE DB provider. CrossCheckDB copies
' current values from DVProducts into the detector view, then adjusts loop rows of one loop type.
' Speichern writes the form's project settings into row 0 of tProject, then writes the whole DSet
' as XML, asking for a file name when needed. The three methods share the form's tables and views,
' and Speichern records in SpeichernAbbruch whether the user cancelled the save dialog.
Option Explicit On 
Imports System.Data.OleDb

Partial Public Class Form1
    Inherits System.Windows.Forms.Form
#Region "Lokale Variablen"
    ''' <summary>
    ''' Scratch table of discontinued detector rows; RemoveLegacy refills it on each call and feeds
    ''' it to the Excel export.
    ''' </summary>
    Dim tLegacy As System.Data.DataTable
    Dim CrossCheckViewMelder As System.Data.DataView
    Dim CrossCheckViewLoops As System.Data.DataView
    ''' <summary>
    ''' True only after the user cancels the file dialog in Speichern; the branch that saves to a
    ''' known file name does not reset it.
    ''' </summary>
    Dim SpeichernAbbruch As Boolean
    ''' <summary>
    ''' Written into ProjectVersion on every save.
    ''' </summary>
    Public Shared QUATALORVersion As String = Application.ProductVersion
#End Region

    ''' <summary>
    ''' Any exception, including one from the Excel export, ends in the single Catch, which reports
    ''' Err.Description.
    ''' </summary>
    Private Sub RemoveLegacy()
        Try
            Dim Melder As System.Data.DataRow
            Dim Pro As System.Data.DataRow
            Dim zeile As Integer
            Dim newMelder1 As System.Data.DataRow
            ' Cleared first so that rows from an earlier call are not exported a second time.
            tLegacy.Clear()
            For Each Melder In tMelder.Rows
                Pro = Products.Rows.Find(Melder.Item("MelderID"))
                If Pro Is Nothing Then
                    Debug.WriteLine(Melder.Item("MelderID") & " nicht mehr in whitelist")
                    newMelder1 = tLegacy.NewRow()
                    ' ItemArray copies values by position, so tLegacy must have the same column
                    ' order as tMelder.
                    newMelder1.ItemArray = Melder.ItemArray
                    tLegacy.Rows.Add(newMelder1)
                End If
            Next
            ' Matching rows stay in tMelder with MelderAnzahl set to 0 and are not removed, so
            ' counting backwards has no effect here.
            For zeile = tMelder.Rows.Count - 1 To 0 Step -1
                Pro = Products.Rows.Find(tMelder.Rows(zeile).Item("MelderID"))
                If Pro Is Nothing Then
                    tMelder.Rows(zeile).Item("MelderAnzahl") = 0
                End If
            Next
            If tLegacy.Rows.Count > 0 Then
                Dim result As Microsoft.VisualBasic.MsgBoxResult
                result = MsgBox(TString("F1Discont"), MsgBoxStyle.OKCancel, Nothing)

                'Daten in Exceltabelle schreiben
                If result = MsgBoxResult.Ok Then
                    Dim SaveDialog1 As New System.Windows.Forms.SaveFileDialog
                    Dim ExFilename As String
                    SaveDialog1.Filter = "Excel files (*.XLS)|*.XLS"
                    SaveDialog1.FilterIndex = 1
                    SaveDialog1.RestoreDirectory = True
                    ' Replaces the extension of the project name, for example
                    ' "Plan.QUATALOR" becomes "Plan.XLS".
                    If QUATALORFilename <> "" Then SaveDialog1.FileName = QUATALORFilename.Remove(QUATALORFilename.Length - 9, 9) & ".XLS"
                    SaveDialog1.Title = "Save discontinued Products as Excel File"
                    If SaveDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ExFilename = SaveDialog1.FileName
                        ' A name such as "parts" becomes "parts.XLS"; the check ignores case, so
                        ' "parts.xls" is left as it is.
                        If ExFilename.Substring(ExFilename.Length - 4).ToUpper <> ".XLS" Then ExFilename = ExFilename & ".XLS"
                        Dim ConStr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ExFilename & ";Extended Properties=""Excel 8.0;HDR=YES"""
                        ' Deleting an existing file means each export starts from a new workbook.
                        If System.IO.File.Exists(ExFilename) Then System.IO.File.Delete(ExFilename)
                        Dim ExcelCon As New System.Data.OleDb.OleDbConnection
                        ExcelCon.ConnectionString = ConStr
                        Dim ExcelCmd As New System.Data.OleDb.OleDbCommand
                        ExcelCmd.Connection = ExcelCon
                        ' A command that fails still leaves the workbook closed.
                        Try
                            ExcelCon.Open()
                            ' With HDR=YES these four names become the header row of a new sheet.
                            ' The connection is closed here and opened again for the adapter.
                            ExcelCmd.CommandText = "CREATE TABLE Discontinued_Products (Pieces integer, TypeNumber char(255), CTN char(255), Description char(255)" & ")"
                            ExcelCmd.ExecuteNonQuery()
                            ExcelCon.Close()
                            Dim ExcelDA As New System.Data.OleDb.OleDbDataAdapter
                            ' The "$" suffix refers to the worksheet. The parameters are
                            ' positional "?" markers, so the Parameters.Add calls below must keep
                            ' this column order.
                            ExcelDA.InsertCommand = New System.Data.OleDb.OleDbCommand("INSERT INTO [Discontinued_Products$] (Pieces, TypeNumber, CTN, Description) VALUES (?,?,?,?)", ExcelCon)
                            ExcelDA.InsertCommand.Parameters.Add("@Pieces", OleDb.OleDbType.Integer, 255, "MelderAnzahl")
                            ExcelDA.InsertCommand.Parameters.Add("@TypeNumber", OleDb.OleDbType.VarChar, 255, "MelderID")
                            ExcelDA.InsertCommand.Parameters.Add("@CTN", OleDb.OleDbType.VarChar, 255, "MelderName")
                            ExcelDA.InsertCommand.Parameters.Add("@Description", OleDb.OleDbType.VarChar, 255, "MelderText")
                            ExcelCon.Open()
                            ' Update inserts only rows in the Added state. The tLegacy rows
                            ' qualify because they were added with Rows.Add and AcceptChanges was
                            ' never called on them.
                            ExcelDA.Update(tLegacy)
                        Finally
                            ExcelCon.Close()
                        End Try
                    Else

                    End If
                End If
            End If
        Catch
            MsgBox(TString("F1ErrorExcel") & Chr(13) & Chr(10) & Err.Description, MsgBoxStyle.OKOnly, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Fills the detector view from the product view and moves loop currents into the auxiliary
    ''' columns for one loop type.
    ''' </summary>
    Private Sub CrossCheckDB()
        Dim i As Integer
        Dim f As Integer

        'Sortieren nach Referenznummer
        CrossCheckViewMelder.Sort = "MelderID"
        DVProducts.RowFilter = ""
        ' DataView.Find searches on the Sort key, so the filter is cleared and the sort is set to
        ' ID before any lookup.
        DVProducts.Sort = "ID"

        For i = 0 To CrossCheckViewMelder.Count - 1
            'Crossref
            f = DVProducts.Find(CrossCheckViewMelder(i)(0))
            If f > -1 Then 'prüfen ob gefunden
                'RuheStrom
                If IsDBNull(DVProducts(f)(13)) Then CrossCheckViewMelder(i)("Ruhestrom") = 0 Else If CrossCheckViewMelder(i)("Ruhestrom") <> DVProducts(f)(13) Then CrossCheckViewMelder(i)("Ruhestrom") = DVProducts(f)(13)
                If IsDBNull(DVProducts(f)(14)) Then CrossCheckViewMelder(i)("Alarmstrom") = 0 Else If CrossCheckViewMelder(i)("Alarmstrom") <> DVProducts(f)(14) Then CrossCheckViewMelder(i)("Alarmstrom") = DVProducts(f)(14)
                'on DB
                If IsDBNull(DVProducts(f)(15)) Then CrossCheckViewMelder(i)("RuhestromAux") = 0 Else If CrossCheckViewMelder(i)("RuhestromAux") <> DVProducts(f)(15) Then CrossCheckViewMelder(i)("RuhestromAux") = DVProducts(f)(15)
                If IsDBNull(DVProducts(f)(16)) Then CrossCheckViewMelder(i)("AlarmstromAux") = 0 Else If CrossCheckViewMelder(i)("AlarmstromAux") <> DVProducts(f)(16) Then CrossCheckViewMelder(i)("AlarmstromAux") = DVProducts(f)(16)
                'VePos
                If IsDBNull(CrossCheckViewMelder(i)("Vepos")) Then CrossCheckViewMelder(i)("Vepos") = DVProducts(f)(19)
            Else
                ' Products that are not found are reported one message box at a time, showing
                ' columns 0 and 1.
                MsgBox(TString("MBImpErr") & " " & CrossCheckViewMelder(i)(0) & "-" & CrossCheckViewMelder(i)(1))
            End If
        Next

        CrossCheckViewLoops.Sort = "LoopNR"

        For i = 0 To CrossCheckViewLoops.Count - 1
            ' For this loop type, positive values move to the Aux columns. For example, Ruhestrom
            ' 5 becomes RuhestromAux 5 and Ruhestrom 0; a value of 0 leaves RuhestromAux
            ' unchanged.
            If CrossCheckViewLoops(i)("LoopType") = "CZM 0004 A" Then
                'On DB
                If CrossCheckViewLoops(i)("Ruhestrom") > 0 Then
                    CrossCheckViewLoops(i)("RuhestromAux") = CrossCheckViewLoops(i)("Ruhestrom")
                    CrossCheckViewLoops(i)("Ruhestrom") = 0
                End If
                If CrossCheckViewLoops(i)("Alarmstrom") > 0 Then
                    CrossCheckViewLoops(i)("AlarmstromAux") = CrossCheckViewLoops(i)("Alarmstrom")
                    CrossCheckViewLoops(i)("Alarmstrom") = 0
                End If
            End If
        Next
    End Sub

#Region "MainWindowCode"

    ''' <summary>
    ''' sas forces the file dialog ("save as"). Without it the dialog appears only while no file
    ''' name is known.
    ''' </summary>
    Private Sub Speichern(ByVal sas As Boolean)
        'Dateinamen anzeigen 

        If Form2.Visible Then Form2.Hide()
        If PL.Visible Then PL.Hide()
        If Prop.Visible Then Prop.Hide()
        If Form_calc.Visible Then Form_calc.Hide()


        'Daten aus Projektinfo in Datenbank
        If tProject.Rows.Count = 0 Then
            newRow1 = tProject.NewRow
            newRow1("ProjectID") = 0
            newRow1("ProjectName") = ProjektBez.Text
            newRow1("ProjectText") = ProjektBezText.Text
            newRow1("ProjectStandby") = StandbyText.Text
            newRow1("ProjectAlarm") = AlarmText.Text
            newRow1("ProjectVersion") = QUATALORVersion
            ' Val stops at a comma, so "1,5" would give 1. After the replacement it reads "1.5"
            ' and gives 1.5.
            newRow1("ProjectCable") = Val(Replace(LDText.Text, ",", "."))
            tProject.Rows.Add(newRow1)
            tProject.AcceptChanges()
        End If
        ' Every save overwrites row 0 from the current form controls. Check boxes are stored as 1
        ' or 0.
        tProject.Rows(0)("ProjectID") = 0
        tProject.Rows(0)("ProjectName") = ProjektBez.Text
        tProject.Rows(0)("ProjectText") = ProjektBezText.Text
        tProject.Rows(0)("ProjectStandby") = StandbyText.Text
        tProject.Rows(0)("ProjectAlarm") = AlarmText.Text
        tProject.Rows(0)("ProjectVersion") = QUATALORVersion
        If MontageWand.Checked Then
            tProject.Rows(0)("ProjectMounting") = "Wall"
        Else
            tProject.Rows(0)("ProjectMounting") = "Frame"
        End If
        If MontageMICC.Checked Then
            tProject.Rows(0)("ProjectMountingExtra") = 1
        Else
            tProject.Rows(0)("ProjectMountingExtra") = 0
        End If
        If MontageNZZ.Checked Then
            tProject.Rows(0)("ProjectMountingNZZ") = 1
        Else
            tProject.Rows(0)("ProjectMountingNZZ") = 0
        End If
        If MontageNet.Checked Then
            tProject.Rows(0)("ProjectMountingNET") = 1
        Else
            tProject.Rows(0)("ProjectMountingNET") = 0
        End If
        If MontageRing.Checked Then
            tProject.Rows(0)("ProjectMountingRing") = 1
        Else
            tProject.Rows(0)("ProjectMountingRing") = 0
        End If
        If FPA1200 Then
            tProject.Rows(0)("ProjectFPA1200") = 1
        Else
            tProject.Rows(0)("ProjectFPA1200") = 0
        End If
        If CheckEN54.Checked Then
            tProject.Rows(0)("ProjectEN54") = 1
        Else
            tProject.Rows(0)("ProjectEN54") = 0
        End If
        tProject.Rows(0)("ProjectSpec") = CountrySpec
        tProject.Rows(0)("ProjectMPC") = LanguageSelect.SelectedIndex

        Dim Dateiname As String
        Dim SaveDialog1 As New System.Windows.Forms.SaveFileDialog
        SaveDialog1.Filter = "QUATALOR files (*.QUATALOR)|*.QUATALOR"
        SaveDialog1.FilterIndex = 1
        SaveDialog1.RestoreDirectory = True
        SaveDialog1.FileName = QUATALORFilename

        If sas Or QUATALORFilename = "" Then
            If SaveDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dateiname = SaveDialog1.FileName
                ' "plan" becomes "plan.QUATALOR". "Plan.quatalor" passes unchanged because the
                ' check uses ToUpper.
                If Dateiname.Substring(Dateiname.Length - 9).ToUpper <> ".QUATALOR" Then Dateiname = Dateiname & ".QUATALOR"
                DSet.WriteXml(Dateiname)
                ' After the write, all rows are marked unchanged, so the in-memory data matches
                ' the file.
                DSet.AcceptChanges()
                QUATALORFilename = Dateiname
                Me.Text = MainWindowText & " - " & Dateiname
                SpeichernAbbruch = False
            Else
                SpeichernAbbruch = True
            End If
        Else
            ' Saves straight to the remembered file, with no dialog and no change to the title or
            ' SpeichernAbbruch.
            Dateiname = QUATALORFilename

            If Dateiname.Substring(Dateiname.Length - 9).ToUpper <> ".QUATALOR" Then Dateiname = Dateiname & ".QUATALOR"
            DSet.WriteXml(Dateiname)
            DSet.AcceptChanges()

        End If

    End Sub

#End Region

End Class

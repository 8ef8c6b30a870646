' Carries check-box choices from Form2 into the current ZView or LoopView1 row, and builds the
' parts lists shown in the Stückliste grid. Each Fill method writes a field of the row at the
' matching currency manager's position. FillLWL also adds or removes product lines to match. Each
' Fill method ends by invalidating Plan and calling CalcBatteries and ZentraleProperties, so
' dependent figures follow the change. GenerateSList and GenerateOutList copy Melder rows that
' pass a DVProducts filter, strip markers from the text columns, group the rows through
' DataSetHelper and bind the result to Stückliste through the shared dtStView. Both swap the
' MappingName of the two table styles, so whichever ran last decides which style draws the grid.
Imports Microsoft.Win32
Imports dbAutoTrack.PDFWriter
Imports System.Drawing.Drawing2D
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the grouped list built by the last GenerateSList or GenerateOutList call;
    ''' GenerateOutList rebuilds it once per ZView row and keeps only copies of its rows.
    ''' </summary>
    Dim dtStList As DataTable
    ''' <summary>
    ''' Both list builders point this view's Table at their result and set its Sort without creating
    ''' the view, so it must exist before either runs.
    ''' </summary>
    Dim dtStView As DataView
    ''' <summary>
    ''' GenerateOutList gives DstyleList the "SListe" mapping and GenerateSList gives it to
    ''' DstyleList1, clearing the other each time, so the grid style follows the list last built.
    ''' </summary>
    Dim DstyleList As DataGridTableStyle
    Dim DstyleList1 As DataGridTableStyle

    Public Sub FillLWL(ByVal sendername As String)
        Dim LWLWert As Integer = 0
        Dim AnzahlAlt As Integer = 0
        Dim AnzahlNeu As Integer = 0
        Dim j As Integer
        Dim i As Integer
        Dim zID As Long
        Dim mypos As Integer = ZentraleCurrencyManager.Position()
        ' Column 0 of the current ZView row is the ID passed to AddProduct, RemoveProduct and
        ' ZentraleProperties.
        zID = ZView(mypos).Item(0)

        If Form2.chkLWLIN.Checked = True Then
            LWLWert = LWLWert + 1
            AnzahlNeu = AnzahlNeu + 1
        End If

        If Form2.chkLWLOut.Checked = True Then
            LWLWert = LWLWert + 2
            AnzahlNeu = AnzahlNeu + 1
        End If

        ' A DBNull field counts as no boxes set before, so AnzahlAlt stays 0 and only additions
        ' can follow.
        If IsDBNull(ZView(mypos).Item("ZentraleLWL")) = False Then
            If (ZView(mypos).Item("ZentraleLWL") And 1) = 1 Then
                AnzahlAlt = AnzahlAlt + 1
            End If
            If (ZView(mypos).Item("ZentraleLWL") And 2) = 2 Then
                AnzahlAlt = AnzahlAlt + 1
            End If
        End If
        ' Only the difference in counts is applied; which box changed does not matter, since both
        ' bits map to the same product number.
        j = AnzahlNeu - AnzahlAlt

        If j < 0 Then
            For i = 0 To Math.Abs(j) - 1
                RemoveProduct(zID, 0, "0.000.000.003")
            Next
        End If

        If j > 0 Then
            For i = 0 To j - 1
                AddProduct(zID, 0, "0.000.000.003", "")
            Next
        End If


        ' The new bit value is stored only after the product lines are adjusted, because the old
        ' value was needed to compute j.
        ZView(mypos).Item("ZentraleLWL") = LWLWert

        Plan.Invalidate()

        ' Recalculation runs after the row is updated, so CalcBatteries and ZentraleProperties
        ' read the new value.
        CalcBatteries(False)
        ZentraleProperties(CInt(zID), False, 0)


    End Sub

    ''' <summary>
    ''' Stores the VAS box as -1 when checked and 0 otherwise, matching VB's integer values for True
    ''' and False; no product lines are added or removed.
    ''' </summary>
    Public Sub FillVAS()
        Dim VAS As Integer = 0
        Dim mypos As Integer = ZentraleCurrencyManager.Position()
        Dim zID As Long
        zID = ZView(mypos).Item(0)

        If Form2.chkVAS.Checked = True Then
            VAS = -1
        Else
            VAS = 0
        End If

        ZView(mypos).Item("ZentraleVAS") = VAS

        Plan.Invalidate()
        CalcBatteries(False)
        ZentraleProperties(CInt(zID), False, 0)

    End Sub

    ''' <summary>
    ''' Writes the Feedback box to the current LoopView1 row: checked sets AuxExtraCZM to 1 and both
    ''' Aux currents to 6, and unchecked sets all three to 0. ZentraleProperties receives the loop's
    ''' Zentrale and LoopPosition fields.
    ''' </summary>
    Public Sub FillRMH()
        Dim mypos As Integer = LoopCurrencyManager.Position()
        Dim RMH As Integer
        If Form2.Feedback.Checked = True Then
            RMH = 1
            LoopView1(mypos).Item("RuhestromAux") = 6
            LoopView1(mypos).Item("AlarmstromAux") = 6
        Else
            RMH = 0
            LoopView1(mypos).Item("RuhestromAux") = 0
            LoopView1(mypos).Item("AlarmstromAux") = 0
        End If

        LoopView1(mypos).Item("AuxExtraCZM") = RMH

        Plan.Invalidate()
        CalcBatteries(False)
        ZentraleProperties(CInt(LoopView1(mypos).Item("Zentrale")), False, CInt(LoopView1(mypos).Item("LoopPosition")))

    End Sub

    ''' <summary>
    ''' Packs the three UGM boxes into AuxExtraCZM as bits 1, 2 and 4, so UGM1 and UGM3 checked give
    ''' 5. FillRMH writes the same field, so whichever runs last decides the stored value.
    ''' </summary>
    Public Sub FillUGM()
        Dim mypos As Integer = LoopCurrencyManager.Position()
        Dim UGM As Integer
        If Form2.UGM1.Checked = True Then
            UGM = UGM + 1
        End If
        If Form2.UGM2.Checked = True Then
            UGM = UGM + 2
        End If
        If Form2.UGM3.Checked = True Then
            UGM = UGM + 4
        End If

        LoopView1(mypos).Item("AuxExtraCZM") = UGM
        ' UGM And 2 yields 0 or 2, and VB treats any non-zero Integer as True here, so only UGM2
        ' sets both currents to 3.
        If UGM And 2 Then
            LoopView1(mypos).Item("Ruhestrom") = 3
            LoopView1(mypos).Item("Alarmstrom") = 3
        Else
            LoopView1(mypos).Item("Ruhestrom") = 0
            LoopView1(mypos).Item("Alarmstrom") = 0
        End If

        Plan.Invalidate()

        CalcBatteries(False)
        ZentraleProperties(CInt(LoopView1(mypos).Item("Zentrale")), False, CInt(LoopView1(mypos).Item("LoopPosition")))
    End Sub

    ''' <summary>
    ''' Builds the parts list for rows whose column 2 equals Zentrale, or for every row when
    ''' Zentrale is -1, and shows it in Stückliste. Any error in the outer Try is only written to
    ''' Debug output.
    ''' </summary>
    Private Sub GenerateSList(ByVal Zentrale As Integer)
        Dim i As Integer
        Dim iRow As Integer
        Dim tmptablerow As DataRow
        Dim zelltext As String
        Dim tmpTable As New DataTable
        Dim tmpColumn As DataColumn
        Dim tmpRow As DataRow
        Try
            tmpTable.Clear()
            tmpTable = DSet.Tables("Melder").Clone()
            ' DVProducts is narrowed to products whose PDF is empty or one of the listed codes,
            ' and it is sorted by ID because Find searches the view's sort key.
            DVProducts.RowFilter = "PDF IS NULL OR PDF = 'EXPO' OR PDF='EXPB' OR PDF='EA' OR PDF='FPA1200'"
            DVProducts.Sort = "ID ASC"
            If Zentrale = -1 Then
                For Each tmpRow In DSet.Tables("Melder").Rows
                    ' Find returns the view index of the matching ID or -1, so Melder rows whose
                    ' product falls outside the filter are skipped.
                    iRow = DVProducts.Find(tmpRow.Item("MelderID"))
                    If iRow <> -1 Then
                        tmptablerow = tmpTable.NewRow()
                        For Each tmpColumn In (DSet.Tables("Melder").Columns)
                            tmptablerow.Item(tmpColumn.ToString) = tmpRow.Item(tmpColumn.ToString)
                        Next
                        ' Rows with Hide false are copied as they stand. A hidden row keeps only
                        ' MelderAnzahl minus HideAnzahl and is dropped when the two are equal; for
                        ' example, 5 and 2 list 3.
                        If tmpRow.Item("Hide") = False Then
                            tmpTable.Rows.Add(tmptablerow)
                        Else
                            If tmpRow.Item("MelderAnzahl") <> tmpRow.Item("HideAnzahl") Then
                                tmptablerow.Item("MelderAnzahl") = Val(tmpRow.Item("MelderAnzahl")) - Val(tmpRow.Item("HideAnzahl"))
                                tmpTable.Rows.Add(tmptablerow)
                            End If
                        End If
                        Debug.WriteLine(tmpRow.Item(1) & "-" & tmpRow.Item(5))
                    End If
                Next
            Else
                ' Same copy as above, limited to rows whose column 2 equals Zentrale; the inner
                ' Try skips any row that throws, such as one holding DBNull in a compared field.
                For Each tmpRow In DSet.Tables("Melder").Rows
                    Try
                        iRow = DVProducts.Find(tmpRow.Item("MelderID"))
                        If iRow <> -1 Then
                            If tmpRow.Item(2) = Zentrale Then
                                tmptablerow = tmpTable.NewRow()

                                For Each tmpColumn In (DSet.Tables("Melder").Columns)
                                    tmptablerow.Item(tmpColumn.ToString) = tmpRow.Item(tmpColumn.ToString)

                                Next
                                If tmpRow.Item("Hide") = False Then
                                    tmpTable.Rows.Add(tmptablerow)
                                Else
                                    If tmpRow.Item("MelderAnzahl") <> tmpRow.Item("HideAnzahl") Then
                                        tmptablerow.Item("MelderAnzahl") = Val(tmpRow.Item("MelderAnzahl")) - Val(tmpRow.Item("HideAnzahl"))
                                        tmpTable.Rows.Add(tmptablerow)
                                    End If
                                End If
                                Debug.WriteLine(tmpRow.Item(1) & "-" & tmpRow.Item(5))
                            End If
                        End If
                    Catch
                    End Try
                Next

            End If
            ' Removes the EXP marker from columns 0, 1 and 8 and the EA marker from columns 0 and
            ' 1, so the list shows plain names and text; rows with DBNull in column 0 are left
            ' alone.
            For i = 0 To tmpTable.Rows.Count - 1
                If Not IsDBNull(tmpTable.Rows(i).Item(0)) Then
                    zelltext = CStr(tmpTable.Rows(i).Item(0))
                    If InStr(zelltext, "EXP") > 0 Then
                        tmpTable.Rows(i).Item(0) = Replace(zelltext, "EXP", "")
                        zelltext = CStr(tmpTable.Rows(i).Item(1))
                        tmpTable.Rows(i).Item(1) = Replace(zelltext, "EXP", "")
                        zelltext = CStr(tmpTable.Rows(i).Item(8))
                        tmpTable.Rows(i).Item(8) = Replace(zelltext, "EXP", "")
                    End If
                    ' The EA marker is looked for in column 0 again, not in the column 8 text read above.
                    zelltext = CStr(tmpTable.Rows(i).Item(0))
                    If InStr(zelltext, "EA") > 0 Then
                        tmpTable.Rows(i).Item(0) = Replace(zelltext, "EA", "")
                        zelltext = CStr(tmpTable.Rows(i).Item(1))
                        tmpTable.Rows(i).Item(1) = Replace(zelltext, "EA", "")
                    End If
                End If
            Next

            ' CreateGroupByTable builds the empty "SListe" table from the field list, and
            ' InsertGroupByInto fills it from tmpTable with MelderID given as the group-by field
            ' and sum(MelderAnzahl) appearing as Total.
            Dim Helper As New DataSetHelper.DataSetHelper(DSet)
            ' Under the VDS standard the grouping also carries XArt and Vepos, and the view later
            ' sorts by XArt instead of MelderID.
            If Standard = "VDS" Then
                dtStList = Helper.CreateGroupByTable( _
                "SListe", _
                tmpTable, "sum(MelderAnzahl) Total, MelderName, MelderID, MelderText, XArt, Vepos")

                Helper.InsertGroupByInto(dtStList, tmpTable, _
                "sum(MelderAnzahl) Total, MelderName, MelderID, MelderText, XArt, Vepos", _
                "", "MelderID", False)


            Else
                dtStList = Helper.CreateGroupByTable( _
            "SListe", _
            tmpTable, "sum(MelderAnzahl) Total, MelderName, MelderID, MelderText")

                Helper.InsertGroupByInto(dtStList, tmpTable, _
                "sum(MelderAnzahl) Total, MelderName, MelderID, MelderText", _
                "", "MelderID", False)
            End If

            ' The grid picks its table style by MappingName, so only one style may carry "SListe".
            ' Unbound first: Mono's grid adds the columns of the table it shows to the renamed style.
            Stückliste.DataSource = Nothing
            DstyleList.MappingName = ""
            DstyleList1.MappingName = "SListe"

            ' The view's Table is swapped before Sort is set, since sorting by XArt or MelderID
            ' needs those columns in the new table.
            dtStView.Table = dtStList

            If Standard = "VDS" Then
                dtStView.Sort = "XArt"
            Else
                dtStView.Sort = "MelderID"
            End If
            ' The grid is bound again only after the table and sort are in place, matching the
            ' unbinding above.
            Stückliste.DataSource = dtStView

        Catch
            Debug.WriteLine(Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one list of OUT-type products for every ZView row, numbers the rows by their position
    ''' and shows them all in Stückliste. Unlike GenerateSList it has no outer Try, so an error
    ''' while grouping reaches the caller.
    ''' </summary>
    Private Sub GenerateOutList()
        Dim i As Integer
        Dim iRow As Integer
        Dim tmptablerow As DataRow
        Dim zelltext As String
        Dim tmpTable As New DataTable
        Dim tmpTable1 As New DataTable("SListe")
        Dim tmpColumn As DataColumn
        Dim tmpRow As DataRow
        Dim mypos As Integer
        Dim Zentrale As Integer
        tmpTable = DSet.Tables("Melder").Clone()
        tmpTable1.Clear()

        ' Filter and sort prepare DVProducts.Find as in GenerateSList, but for the OUT codes.
        DVProducts.RowFilter = "PDF = 'OUT' OR PDF = 'OUTEXPO' OR PDF='OUTEXPB'"
        DVProducts.Sort = "ID ASC"

        For mypos = 0 To ZView.Count - 1 'Tabelle mit Linien durchlaufen
            Zentrale = ZView(mypos).Item(0)
            tmpTable.Clear()
            For Each tmpRow In DSet.Tables("Melder").Rows
                Try
                    iRow = DVProducts.Find(tmpRow.Item("MelderID"))
                    ' A row is taken if its product passes the filter or it is hidden, so hidden
                    ' rows of any product appear here.
                    If Not (iRow = -1) Or (tmpRow.Item("Hide") = True) Then
                        If tmpRow.Item(2) = Zentrale Then
                            tmptablerow = tmpTable.NewRow()
                            For Each tmpColumn In (DSet.Tables("Melder").Columns)
                                tmptablerow.Item(tmpColumn.ToString) = tmpRow.Item(tmpColumn.ToString)
                            Next
                            ' Column 2 is overwritten with the 1-based position in ZView, so the
                            ' third ZView row is listed as 3.
                            tmptablerow(2) = mypos + 1
                            ' Hidden rows list their HideAnzahl count, the part GenerateSList
                            ' subtracts; when it equals MelderAnzahl the copied count is already
                            ' the same.
                            If tmpRow.Item("Hide") = True Then
                                If tmpRow.Item("MelderAnzahl") <> tmpRow.Item("HideAnzahl") Then
                                    tmptablerow.Item("MelderAnzahl") = Val(tmpRow.Item("HideAnzahl"))
                                End If
                            End If
                            tmpTable.Rows.Add(tmptablerow)
                            Debug.WriteLine(tmpRow.Item(1) & "-" & tmpRow.Item(5))
                        End If
                    End If
                Catch
                End Try
            Next
            ' Only the EXP marker is stripped in this list; EA is left in place.
            For i = 0 To tmpTable.Rows.Count - 1
                If Not IsDBNull(tmpTable.Rows(i).Item(0)) Then
                    zelltext = CStr(tmpTable.Rows(i).Item(0))
                    If InStr(zelltext, "EXP") > 0 Then
                        tmpTable.Rows(i).Item(0) = Replace(zelltext, "EXP", "")
                        zelltext = CStr(tmpTable.Rows(i).Item(1))
                        tmpTable.Rows(i).Item(1) = Replace(zelltext, "EXP", "")
                        zelltext = CStr(tmpTable.Rows(i).Item(8))
                        tmpTable.Rows(i).Item(8) = Replace(zelltext, "EXP", "")
                    End If
                End If
            Next
            ' Grouping also keeps Zentrale and Hide, so the same product under different positions
            ' or hidden states gives separate rows.
            Dim Helper As New DataSetHelper.DataSetHelper(DSet)
            If Standard = "VDS" Then
                dtStList = Helper.CreateGroupByTable( _
                "SListe", _
                tmpTable, "Zentrale, Hide, sum(MelderAnzahl) Total, MelderName, MelderID, MelderText, XArt, Vepos")

                Helper.InsertGroupByInto(dtStList, tmpTable, _
                "Zentrale, Hide, sum(MelderAnzahl) Total, MelderName, MelderID, MelderText, XArt, Vepos", _
                "", "MelderID", False)

            Else
                dtStList = Helper.CreateGroupByTable( _
            "SListe", _
            tmpTable, "Zentrale, Hide, sum(MelderAnzahl) Total, MelderName, MelderID, MelderText")

                Helper.InsertGroupByInto(dtStList, tmpTable, _
                "Zentrale, Hide, sum(MelderAnzahl) Total, MelderName, MelderID, MelderText", _
                "", "MelderID", False)
            End If

            ' The style swap is the reverse of GenerateSList and repeats on every pass; only its
            ' final state matters to the grid.
            DstyleList1.MappingName = ""
            DstyleList.MappingName = "SListe"
            ' The combined table takes its columns from the first panel's result. If ZView is
            ' empty, it stays an empty "SListe" table without columns and is left unsorted.
            If mypos = 0 Then
                tmpTable1 = dtStList.Clone
            End If
            ' Each pass appends its grouped rows to tmpTable1 by column name, because dtStList is
            ' replaced on the next pass.
            For Each tmpRow In dtStList.Rows
                tmptablerow = tmpTable1.NewRow()
                For Each tmpColumn In (dtStList.Columns)
                    tmptablerow.Item(tmpColumn.ToString) = tmpRow.Item(tmpColumn.ToString)
                Next
                tmpTable1.Rows.Add(tmptablerow)
            Next
        Next
        dtStView.Table = tmpTable1
        If tmpTable1.Columns.Count > 0 Then dtStView.Sort = "Zentrale"

        Stückliste.DataSource = dtStView
    End Sub

    ''' <summary>
    ''' Handles Delete in a grid cell editor. The sender's Text is set late-bound, so the sender
    ''' must expose a Text property, and Form2.CommitCell stores the zero at once. Setting e.Handled
    ''' keeps the key from reaching the control.
    ''' </summary>
    Private Sub Grid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        'Getestet und verworfen. Habe keine flüssigen Eingaben hinbekommen.
        ' Delete sets the count to 0 and commits it at once (SendKeys reaches no cell under Mono).
        If e.KeyCode = Keys.Delete Then
            sender.Text = "0"
            Form2.CommitCell()
            e.Handled = True
        End If
    End Sub

End Class

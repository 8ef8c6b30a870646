' Rebuilds the form's working area each time a sub-menu entry is picked, using the shared fields
' Submenu, SubMenuChoice, XStep, the DVProducts view, ListBox1 and the ZView rows behind
' TabControl1. SubMenuClicked first hides every panel, clears the title, explanation, XStep and
' the calc buttons, then only Submenu 3 does further work: it branches on SubMenuChoice to set
' XStep, filter and order DVProducts, and fill ListBox1 or show another panel. Most product
' branches rank rows through the SortProducts column so that rows whose PDF is empty or one of a
' few listed codes come first. After the branch, the tabs are rebuilt from ZView, and the selected
' tab index is shifted by two when entering or leaving "Stückliste", since that step puts two
' extra tabs in front. The previous XStep is kept so this shift is based on the step the user came
' from.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Methodes"

    ''' <summary>
    ''' Hauptmenü
    ''' </summary>
    Private Sub SubMenuClicked()
        ' i serves both as a loop index and as the result of DVProducts.Find, where -1 means no
        ' row was found; zID receives the first column of a ZView row in the "Stückliste" branch.
        Dim i, zID As Integer
        ' Saved before XStep is cleared below, because both the "Stückliste" branch and the tab
        ' rebuild compare the old step with the new one to choose a tab index.
        Dim oldXstep As String = XStep
        ' Every call starts from a blank layout: all panels, the list, the tabs and the calc
        ' buttons are hidden and the texts are cleared. A branch only switches on what it needs,
        ' so Submenu 1 and 2, or a choice with no matching case, end up with nothing shown.
        PlanPanel.Visible = False
        ListBox1.Visible = False
        NormPanel.Visible = False
        ListPanel.Visible = False
        StromPanel.Visible = False
        DataPanel.Visible = False
        TabControl1.Visible = False
        ' Resets the view order before any branch runs; most branches then set their own sort and
        ' row filter on the same shared view.
        DVProducts.Sort = "Kurzname"
        sTitle = ""
        sErklärung = ""
        XStep = ""
        GLTCalcButton.Visible = False
        GLTCalcButtonBack.Visible = False
        PLCalcButton.Visible = False
        PLCalcButtonBack.Visible = False

        ' Only Submenu 3 changes the layout; 1 and 2 fall out right after the reset above.
        Select Case Submenu
            Case 1, 2
                Exit Select
            Case 3
                ' Mid is 1-based, so a start of 2 drops the first character of the entry: a stored
                ' "xAbc" gives the title "Abc". The entry is read from row 2 of SubmenuString at
                ' the zero-based position SubMenuChoice - 1.
                sTitle = Mid(SubmenuString(2, SubMenuChoice - 1), 2)
                Select Case SubMenuChoice
                    Case 1 'Parameter
                        ' Each case sets XStep to a fixed step name and sErklärung from a TString
                        ' key; only this case and case 15 show a panel other than PlanPanel.
                        XStep = "Parameter"
                        sErklärung = TString("D1A")
                        Norm3.Text = TString("D1E")
                        NormPanel.Visible = True
                    Case 2 'Zentrale
                        ' The filter string is built in stages: a fixed set of IDs, then IDs that
                        ' depend on Standard and Wandmontage, then optional entries for
                        ' MontageNet. Each stage is joined with OR, so the view keeps any row that
                        ' matches one of the listed IDs.
                        Dim filter As String = ""
                        XStep = "Zentrale"
                        sErklärung = TString("D2A")

                        PlanPanel.Visible = True

                        ' Find searches on the sort key, so sorting by ID here is what lets the
                        ' later Find calls take a product ID such as FPA1200Kit or RemoteKeyPad.
                        DVProducts.Sort = "ID"
                        ListBox1.SuspendLayout()
                        ListBox1.Items.Clear()
                        ' With CheckMPCB checked, two more IDs are added to the base set before
                        ' the branch-specific ones.
                        If CheckMPCB.Checked Then
                            filter = "ID = '4.998.137.281' OR ID = '4.998.137.282' OR ID = '4.998.137.283' OR ID = '4.998.137.284' OR ID = 'F.01U.076.111' OR ID = 'F.01U.076.112'"
                        Else
                            filter = "ID = '4.998.137.281' OR ID = '4.998.137.282' OR ID = '4.998.137.283' OR ID = '4.998.137.284'"
                        End If

                        ' Each of the two branches adds its own pair of IDs and puts two fixed
                        ' text entries at the top of ListBox1. When FPA1200Visible is set, it also
                        ' adds the FPA1200Kit ID and places that product's Kurzname third.
                        If Standard = "EN" And Wandmontage = True Then
                            If FPA1200Visible Then
                                filter = filter & " OR ID = '4.998.137.285' OR ID = '4.998.137.286' OR ID = '" & FPA1200Kit & "'"
                            Else
                                filter = filter & " OR ID = '4.998.137.285' OR ID = '4.998.137.286'"
                            End If
                            ListBox1.Items.Add("HCP 0006 A")  '4.998.137.285
                            ListBox1.Items.Add("HBC 0010 A")  '4.998.137.286
                            ' The filter has to be applied before Find runs, because Find searches
                            ' only the rows that pass the current RowFilter and uses the ID sort
                            ' set above.
                            DVProducts.RowFilter = filter
                            If FPA1200Visible Then ListBox1.Items.Add(DVProducts(DVProducts.Find(FPA1200Kit)).Item("Kurzname"))
                        Else
                            If FPA1200Visible Then
                                filter = filter & " OR ID = '4.998.137.290' OR ID = '4.998.137.291' OR ID = '" & FPA1200Kit & "'"
                            Else
                                filter = filter & " OR ID = '4.998.137.290' OR ID = '4.998.137.291' "
                            End If

                            ListBox1.Items.Add("CPH 0006 A")  '4.998.137.290
                            ListBox1.Items.Add("MPH 0010 A")  '4.998.137.291
                            DVProducts.RowFilter = filter
                            If FPA1200Visible Then ListBox1.Items.Add(DVProducts(DVProducts.Find(FPA1200Kit)).Item("Kurzname"))
                        End If

                        ' Applies the final base filter in both branches, before the MontageNet
                        ' step may extend it.
                        DVProducts.RowFilter = filter

                        ' When MontageNet is checked, the RemoteKeyPad ID and the same ID with
                        ' "EXP" appended are added. Their Langtext is set to "04" and "05" so the
                        ' Langtext sort below places the plain one before the EXP one.
                        If MontageNet.CheckState = CheckState.Checked Then
                            filter = filter & " OR ID = '" & RemoteKeyPad & "' OR ID = '" & RemoteKeyPad & "EXP'"
                            DVProducts.RowFilter = filter

                            ' Find still uses the ID sort here; a result of -1 means that product
                            ' is not in the filtered view, and then its Langtext is left alone.
                            i = DVProducts.Find(RemoteKeyPad)
                            If i <> -1 Then
                                DVProducts(i).Item("Langtext") = "04"
                            End If

                            i = DVProducts.Find(RemoteKeyPad & "EXP")
                            If i <> -1 Then
                                DVProducts(i).Item("Langtext") = "05"
                            End If
                        End If

                        ' Orders the remaining rows by Langtext and then Kurzname; this order
                        ' decides the sequence in which the loop below adds them to the list.
                        DVProducts.Sort = "Langtext ASC, Kurzname ASC"
                        ' The first rows of the sorted view are skipped: two rows, or three when
                        ' the kit is visible. This matches the number of entries already placed at
                        ' the top of ListBox1 above. The rest are added from the third column of
                        ' each row.
                        If FPA1200Visible Then
                            For i = 3 To DVProducts.Count - 1
                                ListBox1.Items.Add(DVProducts(i).Item(2))
                            Next
                        Else
                            For i = 2 To DVProducts.Count - 1
                                ListBox1.Items.Add(DVProducts(i).Item(2))
                            Next
                        End If

                        ' Called after the list and view are filled, so it runs against the final
                        ' filter and order.
                        ReadPictures()

                        ' Pairs with SuspendLayout at the start of this case, so the list redraws
                        ' once after all items are in.
                        ListBox1.ResumeLayout()
                        ListBox1.Visible = True
                    Case 3 'Interface
                        XStep = "Interface"
                        sErklärung = TString("D3A")
                        PlanPanel.Visible = True
                        ListBox1.Items.Clear()
                        ' With CheckOld checked, every Modul row is listed. Otherwise only rows
                        ' whose PDF is empty or "EXPO", "EXPB" or "EA" pass the filter.
                        If CheckOld.CheckState = CheckState.Checked Then
                            DVProducts.RowFilter = "Kategorie = 'Modul'"
                        Else
                            DVProducts.RowFilter = "Kategorie = 'Modul' AND " & _
                            "(PDF IS NULL OR PDF = 'EXPO' OR PDF='EXPB' OR PDF='EA')"
                        End If

                        ' Starts from the current SortProducts order, with ID descending as the
                        ' tie-break, and the loops below rewrite SortProducts from each row's
                        ' position in it.
                        DVProducts.Sort = "SortProducts ASC, ID DESC"
                        ' Gives each row a key of its position plus 1000 when its PDF is empty or
                        ' a listed code, and position plus 2000 otherwise. Keys of 1000 or more
                        ' are assigned from the last position downward, so positions not yet
                        ' visited stay in place as long as those rows still hold smaller keys.
                        ' Example: three rows where only the middle one has another code get 1000,
                        ' 2001 and 1002.
                        For i = DVProducts.Count - 1 To 0 Step -1
                            If IsDBNull(DVProducts(i).Item("PDF")) Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            ElseIf DVProducts(i).Item("PDF") = "EXPO" Or _
                                        DVProducts(i).Item("PDF") = "EXPB" Or DVProducts(i).Item("PDF") = "EA" Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            Else
                                ' This branch is only reached when CheckOld is checked, because
                                ' without it the filter already removes rows with any other PDF
                                ' code.
                                DVProducts(i).Item("SortProducts") = i + 2000
                            End If
                        Next
                        ' Removes 1000 from every key. Continuing the example, 1000, 2001, 1002
                        ' become 0, 1001, 2, so the listed-code rows rank first in their old
                        ' order. All keys drop by the same amount and rows are visited in
                        ' ascending order, so each changed row keeps its position in the
                        ' live-sorted view.
                        For i = 0 To DVProducts.Count - 1
                            DVProducts(i).Item("SortProducts") = DVProducts(i).Item("SortProducts") - 1000
                        Next
                        ' Lists the third column of each row in the current view order, not yet in
                        ' the rewritten SortProducts order.
                        For i = 0 To DVProducts.Count - 1
                            ListBox1.Items.Add(DVProducts(i).Item(2))
                        Next
                        ReadPictures()
                        ListBox1.Visible = True
                        ' Only after the list is filled is the view re-sorted by the new keys
                        ' alone, so the ListBox1 order and the view order can differ when the
                        ' tie-break by ID mattered.
                        DVProducts.Sort = "SortProducts ASC"
                    Case 4 'Loops
                        XStep = "Loops"
                        PlanPanel.Visible = True
                        sErklärung = TString("D4A")
                        ListBox1.Items.Clear()

                        ' With FPA1200 set, the view is reduced to a single fixed product ID
                        ' instead of the whole Loops category; this branch does not touch
                        ' SortProducts.
                        If FPA1200 Then
                            DVProducts.RowFilter = "ID = '4.998.137.277'"
                        Else
                            DVProducts.RowFilter = "Kategorie = 'Loops'"
                        End If

                        For i = 0 To DVProducts.Count - 1
                            ListBox1.Items.Add(DVProducts(i).Item(2))
                        Next
                        ReadPictures()
                        ListBox1.Visible = True
                    Case 5 'Melder
                        XStep = "Melder"
                        PlanPanel.Visible = True
                        sErklärung = TString("D5A")
                        ListBox1.Items.Clear()

                        ' Same scheme as the Interface case, but without "EA" among the accepted
                        ' PDF codes. Unlike Interface, this case leaves the view sorted by
                        ' "SortProducts ASC, ID DESC" after listing.
                        If CheckOld.CheckState = CheckState.Checked Then
                            DVProducts.RowFilter = "Kategorie = 'Melder'"
                        Else
                            DVProducts.RowFilter = "Kategorie = 'Melder' AND " & _
                             "(PDF IS NULL OR PDF = 'EXPO' OR PDF='EXPB')"
                        End If

                        ' Same ranking as in the Interface case: position plus 1000 for an empty,
                        ' "EXPO" or "EXPB" PDF, position plus 2000 otherwise, then minus 1000 for
                        ' every row.
                        DVProducts.Sort = "SortProducts ASC, ID DESC"
                        For i = DVProducts.Count - 1 To 0 Step -1
                            If IsDBNull(DVProducts(i).Item("PDF")) Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            ElseIf DVProducts(i).Item("PDF") = "EXPO" Or DVProducts(i).Item("PDF") = "EXPB" Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            Else
                                DVProducts(i).Item("SortProducts") = i + 2000
                            End If
                        Next
                        For i = 0 To DVProducts.Count - 1
                            DVProducts(i).Item("SortProducts") = DVProducts(i).Item("SortProducts") - 1000
                        Next
                        For i = 0 To DVProducts.Count - 1
                            ListBox1.Items.Add(DVProducts(i).Item(2))
                        Next
                        ReadPictures()
                        ListBox1.Visible = True
                        DVProducts.Sort = "SortProducts ASC"
                    Case 6 'RAS
                        XStep = "RAS"
                        PlanPanel.Visible = True
                        sErklärung = TString("D6A")
                        ListBox1.Items.Clear()

                        If CheckOld.CheckState = CheckState.Checked Then
                            DVProducts.RowFilter = "Kategorie = 'RAS'"
                        Else
                            DVProducts.RowFilter = "Kategorie = 'RAS' AND " & _
                             "(PDF IS NULL OR PDF = 'EXPO' OR PDF='EXPB')"
                        End If

                        ' The RAS rows are ranked the same way, and like the Melder case the view
                        ' keeps the two-key sort after listing.
                        DVProducts.Sort = "SortProducts ASC, ID DESC"
                        For i = DVProducts.Count - 1 To 0 Step -1
                            If IsDBNull(DVProducts(i).Item("PDF")) Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            ElseIf DVProducts(i).Item("PDF") = "EXPO" Or DVProducts(i).Item("PDF") = "EXPB" Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            Else
                                DVProducts(i).Item("SortProducts") = i + 2000
                            End If
                        Next
                        For i = 0 To DVProducts.Count - 1
                            DVProducts(i).Item("SortProducts") = DVProducts(i).Item("SortProducts") - 1000
                        Next
                        For i = 0 To DVProducts.Count - 1
                            ListBox1.Items.Add(DVProducts(i).Item(2))
                        Next
                        ReadPictures()
                        ListBox1.Visible = True
                    Case 7 'Erweiterte Melder
                        XStep = "MelderErw"
                        PlanPanel.Visible = True
                        sErklärung = TString("D7A")
                        ListBox1.Items.Clear()

                        If CheckOld.CheckState = CheckState.Checked Then
                            DVProducts.RowFilter = "Kategorie = 'MelderErw'"
                        Else
                            DVProducts.RowFilter = "Kategorie = 'MelderErw' AND " & _
                             "(PDF IS NULL OR PDF = 'EXPO' OR PDF='EXPB')"
                        End If

                        DVProducts.Sort = "SortProducts ASC, ID DESC"
                        For i = DVProducts.Count - 1 To 0 Step -1
                            If IsDBNull(DVProducts(i).Item("PDF")) Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            ElseIf DVProducts(i).Item("PDF") = "EXPO" Or DVProducts(i).Item("PDF") = "EXPB" Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            Else
                                DVProducts(i).Item("SortProducts") = i + 2000
                            End If
                        Next
                        For i = 0 To DVProducts.Count - 1
                            DVProducts(i).Item("SortProducts") = DVProducts(i).Item("SortProducts") - 1000
                        Next
                        For i = 0 To DVProducts.Count - 1
                            ListBox1.Items.Add(DVProducts(i).Item(2))
                        Next
                        ReadPictures()
                        ListBox1.Visible = True
                    Case 8 'Koppler
                        XStep = "Koppler"
                        PlanPanel.Visible = True
                        sErklärung = TString("D8A")
                        ListBox1.Items.Clear()

                        If CheckOld.CheckState = CheckState.Checked Then
                            DVProducts.RowFilter = "Kategorie = 'Koppler'"
                        Else
                            ' Koppler accepts "EA" as well, the same as Interface; the ranking
                            ' loop below checks for the same three codes, so EA rows also get the
                            ' lower key range.
                            DVProducts.RowFilter = "Kategorie = 'Koppler' AND " & _
                             "(PDF IS NULL OR PDF = 'EXPO' OR PDF='EXPB' OR PDF='EA' )"
                        End If

                        DVProducts.Sort = "SortProducts ASC, ID DESC"
                        For i = DVProducts.Count - 1 To 0 Step -1
                            If IsDBNull(DVProducts(i).Item("PDF")) Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            ElseIf DVProducts(i).Item("PDF") = "EXPO" Or DVProducts(i).Item("PDF") = "EXPB" Or DVProducts(i).Item("PDF") = "EA" Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            Else
                                DVProducts(i).Item("SortProducts") = i + 2000
                            End If
                        Next
                        For i = 0 To DVProducts.Count - 1
                            DVProducts(i).Item("SortProducts") = DVProducts(i).Item("SortProducts") - 1000
                        Next
                        For i = 0 To DVProducts.Count - 1
                            ListBox1.Items.Add(DVProducts(i).Item(2))
                        Next
                        ReadPictures()
                        ListBox1.Visible = True
                        DVProducts.Sort = "SortProducts ASC"
                    Case 9 'Manuelle Melder
                        XStep = "Manuelle Melder"
                        PlanPanel.Visible = True
                        sErklärung = TString("D9A")
                        ListBox1.Items.Clear()

                        If CheckOld.CheckState = CheckState.Checked Then
                            DVProducts.RowFilter = "Kategorie = 'Manueller Melder'"
                        Else
                            DVProducts.RowFilter = "Kategorie = 'Manueller Melder' AND " & _
                             "(PDF IS NULL OR PDF = 'EXPO' OR PDF='EXPB')"
                        End If

                        DVProducts.Sort = "SortProducts ASC, ID DESC"
                        For i = DVProducts.Count - 1 To 0 Step -1
                            If IsDBNull(DVProducts(i).Item("PDF")) Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            ElseIf DVProducts(i).Item("PDF") = "EXPO" Or DVProducts(i).Item("PDF") = "EXPB" Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            Else
                                DVProducts(i).Item("SortProducts") = i + 2000
                            End If
                        Next
                        For i = 0 To DVProducts.Count - 1
                            DVProducts(i).Item("SortProducts") = DVProducts(i).Item("SortProducts") - 1000
                        Next
                        For i = 0 To DVProducts.Count - 1
                            ListBox1.Items.Add(DVProducts(i).Item(2))
                        Next
                        ReadPictures()
                        ListBox1.Visible = True
                        DVProducts.Sort = "SortProducts ASC"
                    Case 10 'Signalgeber
                        XStep = "Signalgeber"
                        PlanPanel.Visible = True
                        sErklärung = TString("D10A")
                        ListBox1.Items.Clear()

                        If CheckOld.CheckState = CheckState.Checked Then
                            DVProducts.RowFilter = "Kategorie = 'Signalgeber'"
                        Else
                            DVProducts.RowFilter = "Kategorie = 'Signalgeber' AND " & _
                             "(PDF IS NULL OR PDF = 'EXPO' OR PDF='EXPB')"
                        End If

                        DVProducts.Sort = "SortProducts ASC, ID DESC"
                        For i = DVProducts.Count - 1 To 0 Step -1
                            If IsDBNull(DVProducts(i).Item("PDF")) Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            ElseIf DVProducts(i).Item("PDF") = "EXPO" Or DVProducts(i).Item("PDF") = "EXPB" Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            Else
                                DVProducts(i).Item("SortProducts") = i + 2000
                            End If
                        Next
                        For i = 0 To DVProducts.Count - 1
                            DVProducts(i).Item("SortProducts") = DVProducts(i).Item("SortProducts") - 1000
                        Next
                        For i = 0 To DVProducts.Count - 1
                            ListBox1.Items.Add(DVProducts(i).Item(2))
                        Next
                        ReadPictures()
                        ListBox1.Visible = True
                        DVProducts.Sort = "SortProducts ASC"
                    Case 11 'Feuerwehr
                        XStep = "Feuerwehr"
                        PlanPanel.Visible = True
                        sErklärung = TString("D11A")
                        ListBox1.Items.Clear()
                        If CheckOld.CheckState = CheckState.Checked Then
                            DVProducts.RowFilter = "Kategorie = 'FE'"
                        Else
                            DVProducts.RowFilter = "Kategorie = 'FE' AND " & _
                             "(PDF IS NULL OR PDF = 'EXPO' OR PDF='EXPB')"
                        End If

                        DVProducts.Sort = "SortProducts ASC, ID DESC"
                        For i = DVProducts.Count - 1 To 0 Step -1
                            If IsDBNull(DVProducts(i).Item("PDF")) Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            ElseIf DVProducts(i).Item("PDF") = "EXPO" Or DVProducts(i).Item("PDF") = "EXPB" Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            Else
                                DVProducts(i).Item("SortProducts") = i + 2000
                            End If
                        Next
                        For i = 0 To DVProducts.Count - 1
                            DVProducts(i).Item("SortProducts") = DVProducts(i).Item("SortProducts") - 1000
                        Next
                        For i = 0 To DVProducts.Count - 1
                            ListBox1.Items.Add(DVProducts(i).Item(2))
                        Next
                        ReadPictures()
                        ListBox1.Visible = True
                        DVProducts.Sort = "SortProducts ASC"
                    Case 12 'Feuerwehr LSN
                        XStep = "FeuerwehrLSN"
                        PlanPanel.Visible = True
                        sErklärung = TString("D12A")
                        ListBox1.Items.Clear()
                        If CheckOld.CheckState = CheckState.Checked Then
                            DVProducts.RowFilter = "Kategorie = 'FE-LSN'"
                        Else
                            DVProducts.RowFilter = "Kategorie = 'FE-LSN' AND " & _
                             "(PDF IS NULL OR PDF = 'EXPO' OR PDF='EXPB')"
                        End If

                        DVProducts.Sort = "SortProducts ASC, ID DESC"
                        For i = DVProducts.Count - 1 To 0 Step -1
                            If IsDBNull(DVProducts(i).Item("PDF")) Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            ElseIf DVProducts(i).Item("PDF") = "EXPO" Or DVProducts(i).Item("PDF") = "EXPB" Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            Else
                                DVProducts(i).Item("SortProducts") = i + 2000
                            End If
                        Next
                        For i = 0 To DVProducts.Count - 1
                            DVProducts(i).Item("SortProducts") = DVProducts(i).Item("SortProducts") - 1000
                        Next
                        For i = 0 To DVProducts.Count - 1
                            ListBox1.Items.Add(DVProducts(i).Item(2))
                        Next
                        ReadPictures()
                        ListBox1.Visible = True
                        DVProducts.Sort = "SortProducts ASC"
                    Case 13 'Zubehör
                        XStep = "Zubehör"
                        PlanPanel.Visible = True
                        sErklärung = TString("D13A")
                        ListBox1.Items.Clear()

                        ' Wandmontage chooses which Langtext value, "Wall" or "Frame", may appear
                        ' besides empty or null Langtext. CheckOld still decides whether the
                        ' PDF-code restriction is added.
                        If Wandmontage Then
                            If CheckOld.CheckState = CheckState.Checked Then
                                DVProducts.RowFilter = "Kategorie = 'Zubehör' AND (Langtext = '' OR Langtext = 'Wall' OR Langtext IS NULL) "
                            Else
                                DVProducts.RowFilter = "Kategorie = 'Zubehör' AND (Langtext = '' OR Langtext = 'Wall' OR Langtext IS NULL) AND " & _
                                 "(PDF IS NULL OR PDF = 'EXPO' OR PDF='EXPB')"
                            End If

                        Else
                            If CheckOld.CheckState = CheckState.Checked Then
                                DVProducts.RowFilter = "Kategorie = 'Zubehör' AND (Langtext = '' OR Langtext = 'Frame' OR Langtext IS NULL) "
                            Else
                                DVProducts.RowFilter = "Kategorie = 'Zubehör' AND (Langtext = '' OR Langtext = 'Frame' OR Langtext IS NULL) AND " & _
                                 "(PDF IS NULL OR PDF = 'EXPO' OR PDF='EXPB')"
                            End If
                        End If

                        DVProducts.Sort = "SortProducts ASC, ID DESC"
                        For i = DVProducts.Count - 1 To 0 Step -1
                            If IsDBNull(DVProducts(i).Item("PDF")) Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            ElseIf DVProducts(i).Item("PDF") = "EXPO" Or DVProducts(i).Item("PDF") = "EXPB" Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            Else
                                DVProducts(i).Item("SortProducts") = i + 2000
                            End If
                        Next
                        For i = 0 To DVProducts.Count - 1
                            DVProducts(i).Item("SortProducts") = DVProducts(i).Item("SortProducts") - 1000
                        Next
                        For i = 0 To DVProducts.Count - 1
                            ListBox1.Items.Add(DVProducts(i).Item(2))
                        Next
                        ReadPictures()
                        ListBox1.Visible = True
                        DVProducts.Sort = "SortProducts ASC"
                    ' Ranked and listed like the other categories. In addition this case shows the
                    ' two GLT calc buttons, which the reset at the top hides again on the next
                    ' call.
                    Case 14 'GLT
                        XStep = "GLT"
                        PlanPanel.Visible = True
                        sErklärung = TString("D14A")
                        ListBox1.Items.Clear()

                        If CheckOld.CheckState = CheckState.Checked Then
                            DVProducts.RowFilter = "Kategorie = 'GLT'"
                        Else
                            DVProducts.RowFilter = "Kategorie = 'GLT' AND " & _
                             "(PDF IS NULL OR PDF = 'EXPO' OR PDF='EXPB')"
                        End If

                        DVProducts.Sort = "SortProducts ASC, ID DESC"
                        For i = DVProducts.Count - 1 To 0 Step -1
                            If IsDBNull(DVProducts(i).Item("PDF")) Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            ElseIf DVProducts(i).Item("PDF") = "EXPO" Or DVProducts(i).Item("PDF") = "EXPB" Then
                                DVProducts(i).Item("SortProducts") = i + 1000
                            Else
                                DVProducts(i).Item("SortProducts") = i + 2000
                            End If
                        Next
                        For i = 0 To DVProducts.Count - 1
                            DVProducts(i).Item("SortProducts") = DVProducts(i).Item("SortProducts") - 1000
                        Next
                        For i = 0 To DVProducts.Count - 1
                            ListBox1.Items.Add(DVProducts(i).Item(2))
                        Next

                        ReadPictures()
                        ListBox1.Visible = True
                        DVProducts.Sort = "SortProducts ASC"
                        GLTCalcButton.Visible = True
                        GLTCalcButtonBack.Visible = True

                    ' No list here: pdfbox is hidden and StromPanel with DataPanel is shown. XStep
                    ' is set to the English "Batteries", unlike the German step names used
                    ' elsewhere.
                    Case 15 'Batterien
                        XStep = "Batteries"
                        sErklärung = TString("D15A")
                        pdfbox.Visible = False
                        StromPanel.Visible = True
                        DataPanel.Visible = True
                    Case 16 'Stückliste

                        ' The project name is taken from the text box before CheckPlausibilities
                        ' and GenerateSList run.
                        sProjektName = ProjektBez.Text

                        XStep = "Stückliste"
                        sErklärung = TString("D16A")
                        ListPanel.Visible = True
                        ' The ZView row to use depends on the tab layout. Coming from another
                        ' step, the tabs have no summary pages yet, so the selected index maps
                        ' directly to a ZView row. Already in "Stückliste", the first two tabs are
                        ' summary pages, so the index is shifted down by two.
                        If ZView.Count > 0 Then
                            If oldXstep <> "Stückliste" Then
                                zID = CInt(ZView(TabControl1.SelectedIndex)(0))
                            Else
                                ' If a summary tab (index 0 or 1) is selected, selection is forced
                                ' to the first ZView tab at index 2, so the ZView index is never
                                ' negative.
                                If TabControl1.SelectedIndex < 2 Then
                                    TabControl1.SelectedIndex = 2
                                End If
                                ' Example: with tab 4 selected in "Stückliste", ZView row 2 is
                                ' used; its first column, converted with CInt, is the ID passed
                                ' on.
                                zID = CInt(ZView(TabControl1.SelectedIndex - 2)(0))
                            End If
                            ' CheckPlausibilities runs before GenerateSList for the same ID, and
                            ' both receive -1 when ZView has no rows.
                            CheckPlausibilities(zID)
                            GenerateSList(zID)
                        Else
                            CheckPlausibilities(-1)
                            GenerateSList(-1)
                        End If

                        ' Math.Abs keeps the vertical position non-negative when the form sits
                        ' less than 100 pixels from the top: a Top of 40 gives 60, not -60.
                        PL.Location = New Point(Me.Left + 50, Math.Abs(Me.Top - 100))
                        PL.Show()
                        Form2.Hide()

                        ' The list calc buttons appear only when Sprache is something other than
                        ' "DE"; the reset at the top hides them again on the next call.
                        If Sprache <> "DE" Then
                            PLCalcButton.Visible = True
                            PLCalcButtonBack.Visible = True
                        End If
                End Select
                ' Tabs are rebuilt from scratch whenever ZView has rows, so their number always
                ' matches ZView plus the two summary tabs in "Stückliste". The old selected index
                ' is read before Clear, because clearing the pages resets the selection.
                If ZView.Count > 0 Then
                    Dim ftabindex As Integer = TabControl1.SelectedIndex
                    TabControl1.TabPages.Clear()
                    TabControl1.ShowToolTips = True

                    ' In "Stückliste" the two summary tabs are added first, which is the source of
                    ' the offset of two used in this method.
                    If XStep = "Stückliste" Then
                        Dim stabpage1 As TabPage = New TabPage()
                        stabpage1.Text = TString("SL1")
                        TabControl1.TabPages.Add(stabpage1)

                        Dim stabpage2 As TabPage = New TabPage()
                        stabpage2.Text = TString("SL2")
                        TabControl1.TabPages.Add(stabpage2)
                    End If

                    For i = 0 To ZView.Count - 1
                        Dim tabpage As TabPage = New TabPage()
                        ' One tab per ZView row, labelled with the TString text and a 1-based
                        ' number, so ZView row 0 is shown as number 1.
                        tabpage.Text = TString("F2Label1") & " " & CStr(i + 1)
                        TabControl1.TabPages.Add(tabpage)
                    Next
                    ' The old selection is carried over with the offset. Entering "Stückliste"
                    ' from tab 1 selects tab 3, the same ZView row. Leaving it from tab 3 selects
                    ' tab 1. Leaving from a summary tab (0 or 1) goes to tab 0.
                    If XStep = "Stückliste" And oldXstep <> "Stückliste" Then
                        TabControl1.SelectedIndex = ftabindex + 2
                    ElseIf XStep <> "Stückliste" And oldXstep = "Stückliste" Then
                        If ftabindex > 1 Then
                            TabControl1.SelectedIndex = ftabindex - 2
                        Else
                            TabControl1.SelectedIndex = 0
                        End If
                    Else
                        ' Between two steps on the same side of "Stückliste", the index is kept as
                        ' it was.
                        TabControl1.SelectedIndex = ftabindex
                    End If

                End If

                ' And binds tighter than Or in Visual Basic, so this reads as (PlanPanel or
                ' StromPanel visible, and more than one ZView row) or (ListPanel visible and at
                ' least one row). A plan view with a single row therefore shows no tabs, but the
                ' parts list does.
                If ((PlanPanel.Visible = True) Or (StromPanel.Visible = True)) And (ZView.Count > 1) Or (ListPanel.Visible) And ZView.Count > 0 Then
                    TabControl1.Visible = True
                End If
                ' The width comes from the form width minus the frame border on both sides. The
                ' tab strip is 290 pixels narrower than that with ListPanel and 436 pixels
                ' narrower otherwise, always 22 high. Example: a 1200-wide form with 4-pixel
                ' borders gives 1192, so 902 with ListPanel or 756 without.
                Dim CurrWidth As Integer = Me.Width - SystemInformation.FrameBorderSize.Width * 2
                If ListPanel.Visible Then
                    TabControl1.Size = New Size(CurrWidth - 290, 22)
                Else
                    TabControl1.Size = New Size(CurrWidth - 436, 22)
                End If
        End Select
    End Sub
#End Region

End Class

' Handles drops onto the plan view and builds up the panel project as rows in tZentrale and
' tMelder. A drop carries an Integer, and PlanDragSource decides what it means. For "Plan" it is a
' loop position, which is used to set a loop's module or to copy the loop. For "Listbox" it is an
' index into ListBox1 and DVProducts, which is used to add a panel or a product to the marked loop
' or panel. AddZentrale and AddModule repeat the panel and module row building outside a drag. All
' of them share the DView, LoopViewDD and newRow1 fields and the Mark* selection state set before
' the drop.
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports dbautotrack.PDFWriter



Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' View over the product rows of the project; callers set its RowFilter and Sort before each
    ''' Find, because Find only searches on the current sort key.
    ''' </summary>
    Private DView As System.Data.DataView

    ''' <summary>
    ''' View over the loop rows; its sort is switched between LoopPosition and LoopNR depending on
    ''' which key is looked up.
    ''' </summary>
    Private LoopViewDD As System.Data.DataView

    ''' <summary>
    ''' Shared scratch row reused by every add routine; it is only valid between NewRow and Rows.Add
    ''' within one call.
    ''' </summary>
    Private newRow1 As System.Data.DataRow

    ''' <summary>
    ''' Cleared on every accepted drop, so after a drag-and-drop the project counts as not manually
    ''' entered.
    ''' </summary>
    Public Shared ManualInput As Boolean

    ''' <summary>
    ''' Reads the Integer payload, then dispatches on PlanDragSource; the Mark* values set while
    ''' hovering tell which panel and loop receive the item.
    ''' </summary>
    Private Sub Plan_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Plan.DragDrop
        Dim i As Integer
        Dim Code As String
        Dim obj As Object
        ' The payload is read before checking GetDataPresent; if no Integer is present obj is just
        ' Nothing and the If below skips all work.
        obj = e.Data.GetData(GetType(Integer))
        If e.Data.GetDataPresent(GetType(Integer)) Then
            ' Der Eintrag der Listbox kann hinzugefügt werden.
            ManualInput = False
            Dim xLimit As Integer
            Dim ID As Int64

            If PlanDragSource = "Plan" Then    ' copy Module dragged by loop bar
                ' A Move drop on the loop bar assigns the currently marked module type
                ' (MarkModule) to the loop, while any other effect copies the loop.
                If e.Effect = DragDropEffects.Move Then
                    LoopViewDD.RowFilter = "Zentrale = " & MarkzentraleID
                    LoopViewDD.Sort = "LoopPosition"
                    i = LoopViewDD.Find(obj)
                    If i <> -1 Then
                        ' Column 13 is the loop's module type; leaving type 2 removes its extra
                        ' product and entering type 2 adds it, so a 2 to 2 change removes one and
                        ' adds one, for a net count of zero.
                        If LoopViewDD(i)(13) = 2 Then
                            Call RemoveProduct(MarkzentraleID, 0, "F.01U.500.374")
                        End If
                        If MarkModule = 2 Then
                            Call AddProduct(MarkzentraleID, 0, "F.01U.500.374", "")
                        End If
                        LoopViewDD(i)(13) = MarkModule
                        ' MarkModule is reset so the next drop starts without a pending module
                        ' choice.
                        MarkModule = 0
                        Plan.Invalidate()
                    End If
                Else
                    LoopViewDD.RowFilter = "Zentrale = " & MarkzentraleID
                    LoopViewDD.Sort = "LoopPosition"
                    i = LoopViewDD.Find(obj)
                    If i <> -1 Then
                        ' Column 1 of the dragged loop's row is its LoopNR. It is passed to
                        ' CopyLoop together with the marked panel.
                        Dim SourceLoopNR As Integer = LoopViewDD(i)(1)
                        Call CopyLoop(MarkzentraleID, SourceLoopNR)
                    End If
                End If
            End If
            If PlanDragSource = "Listbox" Then    ' add Module
                Try
                    ' Only the first xLimit listbox entries are panels: three when the FPA1200
                    ' choice is visible, else two. Higher indexes fall through to the product
                    ' branch below.
                    If FPA1200Visible Then
                        xLimit = 3
                    Else
                        xLimit = 2
                    End If
                    If XStep = "Zentrale" And obj < xLimit Then
                        ' Abfrage ist nötig, um Membership execption zu vermeiden in Auswertung
                        If ZView.Count > 0 Then
                            Dim myTabPage As New TabPage
                            myTabPage.Text = TString("F2Label1") & " " & ZView.Count + 1
                            TabControl1.TabPages.Add(myTabPage)
                            TabControl1.Visible = True
                            TabControl1.SelectedIndex = ZView.Count
                        End If
                        If FPA1200Visible Then
                            ' Index 2 is the FPA1200 entry; it is folded onto case 0 for housing
                            ' and ZentraleArt, and it sets the loop device limit to 127 instead of
                            ' 254. When the FPA1200 choice is hidden, FPA1200 and maxDevices keep
                            ' their previous values.
                            If obj = 2 Then
                                obj = 0
                                FPA1200 = True
                                maxDevices = 127
                            Else
                                maxDevices = 254 ' 2200 Panel
                                FPA1200 = False
                            End If
                        End If
                        newRow1 = tZentrale.NewRow()
                        ' ID is read from the fresh row before Rows.Add, so it is the value NewRow
                        ' gives the ZentraleID column, and it keys every product added below.
                        ID = newRow1("ZentraleID")
                        newRow1("ZentraleName") = "Name"
                        ' Without wall mounting the type is shifted by two, e.g. obj = 1 stores
                        ' ZentraleArt 3, while with wall mounting it stores 1.
                        If Wandmontage = False Then
                            newRow1("ZentraleArt") = obj + 2
                        Else
                            newRow1("ZentraleArt") = obj
                        End If
                        'Diese neue Zeile zu der Tabelle hinzufügen
                        newRow1("ZentraleLoops") = 0
                        newRow1("ZentraleErweiterungen") = 0
                        newRow1("ZentraleRedundanz") = 0
                        newRow1("ZentraleNZZ") = False
                        newRow1("Zentralevalid") = False
                        newRow1("ZentraleFlush") = False
                        tZentrale.Rows.Add(newRow1)

                        DVProducts1.Sort = "ID"

                        If Wandmontage = True Then
                            ' Picks the housing article code from obj; an obj outside the listed
                            ' cases leaves Code as Nothing.
                            Select Case obj
                                Case 0
                                    Code = "4.998.137.285" ' FX-4009
                                Case 1
                                    Code = "4.998.137.286" ' FX-4019
                                Case 2
                                    Code = "4.998.137.285"
                            End Select
                        Else
                            Select Case obj
                                Case 0
                                    Code = "4.998.137.290" ' Standard Case
                                Case 1
                                    Code = "4.998.137.291" ' L-Type Case
                                Case 2
                                    Code = "4.998.137.290" ' Standard Case
                            End Select
                        End If

                        Call AddProduct(ID, 0, Code, "")
                        ' MarkModule is set after the housing is added and before the child
                        ' products, so those are added while module 1 is marked.
                        MarkModule = 1
                        Call AddChildProducts(ID, 0, Code)
                        ' A normal panel gets the single PanelController article. An FPA1200 panel
                        ' gets its fixed articles, the chosen FPA1200Manual article with its
                        ' children, and loop 0.
                        If FPA1200 = False Then
                            Call AddProduct(ID, 0, PanelController, "")
                        Else
                            Call AddProduct(ID, 0, "F.01U.090.045", "")
                            Call AddProduct(ID, 0, "F.01U.100.526", "")
                            Call AddProduct(ID, 0, FPA1200Manual, "")
                            Call AddChildProducts(ID, 0, FPA1200Manual) ' add child products (e.g. display IS800=>2xIS800B)
                            If FPA1200Manual = "F.01U.029.112" Then Call AddModule("4.998.137.265", ID) ' IS800 Hauptrechnerkabel wenn 2 Displays
                            DView.RowFilter = "Loop = 0 AND Zentrale = " & ID
                            Call AddLoop(0, ID)
                        End If

                        Call DisableParameter()
                        Call ZentraleProperties(ID, False, 0)
                        Call CalcBatteries(False)
                        Call CalcBatteries(False)
                        If FPA1200 = True Then
                            DView.RowFilter = ""
                            ' With the filter cleared, this walks the products of all panels,
                            ' hides every one except the single listed code, and moves each count
                            ' into HideAnzahl so it is kept while hidden.
                            For i = 0 To DView.Count - 1
                                If DView(i)("MelderID") <> "2.799.380.000" Then
                                    DView(i)("Hide") = True  ' TR200/2202 ID in Auswertung ausblenden bis alles auf IS500 umgestellt
                                    DView(i)("HideAnzahl") = DView(i)("MelderAnzahl")
                                    System.Diagnostics.Debug.WriteLine(DView(i)(1))
                                End If
                            Next
                            ' The FPA1200Kit article is added after the hiding loop, so it stays
                            ' visible.
                            AddProduct(ID, 0, FPA1200Kit, "")
                        End If

                        SwitchNZZ()
                        Invalidate()
                    End If

                    ' Product categories, plus a "Zentrale" entry with index above 1, are added as
                    ' items. With the FPA1200 choice hidden, index 2 is not below xLimit, so it
                    ' lands here and not in the panel branch; the FPA1200 case was already reset
                    ' to 0 above and does not.
                    If XStep = "Melder" Or XStep = "Koppler" Or XStep = "Manuelle Melder" Or XStep = "Signalgeber" Or XStep = "Zubehör" Or XStep = "Interface" Or XStep = "Loops" Or XStep = "Feuerwehr" Or XStep = "FeuerwehrLSN" Or (XStep = "Zentrale" And obj > 1) Or XStep = "MelderErw" Or XStep = "RAS" Or XStep = "GLT" Then
                        ' CODE ALS MELDER HINZUFUEGEN
                        If MarkLine > 0 Or MarkZentrale > 0 Then  ' CODE ALS MELDER HINZUFUEGEN
                            ' These categories belong to the panel itself, so the view is filtered
                            ' on loop 0; all others are filtered on the marked loop.
                            If XStep = "Interface" Or XStep = "Loops" Or XStep = "Feuerwehr" Or XStep = "Zubehör" Or (XStep = "Zentrale" And obj > 1) Or XStep = "MelderErw" Or XStep = "GLT" Then

                                DView.RowFilter = "Loop = 0 AND Zentrale = " & MarkzentraleID & " AND Art = '" & XStep & "'"
                                If XStep = "Zentrale" Then
                                    DVProducts.Sort = "Langtext ASC, Kurzname ASC"
                                    DView.Sort = "MelderID"
                                Else
                                    DView.Sort = "MelderID"
                                End If

                            Else
                                DView.RowFilter = "Loop = " & MarkLine & " AND Zentrale = " & MarkzentraleID & " AND Art = '" & XStep & "'"
                                DView.Sort = "MelderID"
                            End If

                            ' obj indexes DVProducts and ListBox1 alike, so both must list the
                            ' products in the same order.
                            Dim ProdID As Object

                            If DView.Count > 0 Then
                                ProdID = DVProducts(obj)(0) ' e.Data hält den Index in der Listbox im Integer-Format
                                Try
                                    i = DView.Find(ProdID)
                                Catch

                                End Try

                            Else
                                i = -1
                            End If
                            If i > -1 Then
                                ' Column 5 is the quantity; dropping a product already on this
                                ' loop or panel raises it by one instead of adding a second row.
                                DView(i)(5) = DView(i)(5) + 1
                            Else
                                Dim j As Integer
                                Try
                                    ' Before adding a new row, the marked loop's device count
                                    ' (column 5) is checked against maxDevices, e.g. 254 on a loop
                                    ' already holding 254 devices is refused.
                                    LoopViewDD.Sort = "LoopNR"
                                    j = LoopViewDD.Find(MarkLine)
                                    If j <> -1 Then
                                        If LoopViewDD(j)(5) >= maxDevices Then
                                            MsgBox(TString("ToomanyDevices"))
                                            ' Exit Sub leaves at once, so the Mark* reset and
                                            ' repaint at the end of the handler are not reached on
                                            ' this path.
                                            Exit Sub
                                        End If
                                    End If
                                    newRow1 = tMelder.NewRow()
                                    newRow1("Art") = XStep
                                    newRow1("MelderID") = DVProducts(obj)(0) ' e.Data hält den Index in der Listbox 
                                    newRow1("MelderName") = ListBox1.Items(obj)
                                    ' These categories are stored on loop 0 of the marked panel,
                                    ' while all others go on the marked loop.
                                    If XStep = "Interface" Or XStep = "Loops" Or XStep = "Feuerwehr" Or XStep = "Zubehör" Or XStep = "MelderErw" Then
                                        newRow1("Loop") = 0
                                        newRow1("Zentrale") = MarkzentraleID
                                    Else
                                        newRow1("Loop") = MarkLine
                                        newRow1("Zentrale") = MarkzentraleID
                                    End If


                                    ' Current values from product columns 13 to 16 default to 0
                                    ' when empty, so the battery calculation always gets numbers.
                                    If IsDBNull(DVProducts(obj)(13)) Then
                                        newRow1("Ruhestrom") = 0
                                    Else
                                        newRow1("Ruhestrom") = DVProducts(obj)(13)
                                    End If

                                    If IsDBNull(DVProducts(obj)(14)) Then
                                        newRow1("Alarmstrom") = 0
                                    Else
                                        newRow1("Alarmstrom") = DVProducts(obj)(14)
                                    End If
                                    If IsDBNull(DVProducts(obj)(15)) Then
                                        newRow1("RuhestromAux") = 0
                                    Else
                                        newRow1("RuhestromAux") = DVProducts(obj)(15)
                                    End If

                                    If IsDBNull(DVProducts(obj)(16)) Then
                                        newRow1("AlarmstromAux") = 0
                                    Else
                                        newRow1("AlarmstromAux") = DVProducts(obj)(16)
                                    End If

                                    newRow1("LSNi") = DVProducts(obj)(18)
                                    newRow1("MelderText") = DVProducts(obj)(1)
                                    newRow1("PLtype") = DVProducts(obj)(11)
                                    newRow1("XArt") = DVProducts(obj)(6)
                                    newRow1("Vepos") = DVProducts(obj)(19)
                                    newRow1("Hide") = False
                                    newRow1("HideAnzahl") = 0
                                    If IsDBNull(DVProducts(obj)("PDF")) = True Then
                                        newRow1("Out") = False
                                    Else
                                        ' Only the PDF tags OUT, OUTEXPO and OUTEXPB mark the
                                        ' product as an output.
                                        If DVProducts(obj)("PDF") = "OUT" Or DVProducts(obj)("PDF") = "OUTEXPO" Or DVProducts(obj)("PDF") = "OUTEXPB" Then
                                            newRow1("Out") = True
                                        Else
                                            newRow1("Out") = False
                                        End If
                                    End If
                                    newRow1("MelderAnzahl") = 1
                                    ' The row is only added when column 5 is non-zero, which the
                                    ' count of 1 just set satisfies.
                                    If newRow1(5) <> 0 Then tMelder.Rows.Add(newRow1) ' Programmcode Zeile zu der Tabelle hinzufügen


                                Catch
                                    MsgBox(Err.Description)

                                End Try

                            End If
                            ' Plausibility is checked for the panel of the selected tab, taken
                            ' from column 0 of its ZView row.
                            ID = ZView(TabControl1.SelectedIndex)(0)

                            CheckPlausibilities(ID)
                            DView.Sort = "MelderID"
                            ' Panel-level items refresh the panel properties, while loop items
                            ' refresh only the marked loop's properties.
                            If XStep = "Interface" Or XStep = "Loops" Or XStep = "Feuerwehr" Or XStep = "Zubehör" Or (XStep = "Zentrale" And obj > 1) Or XStep = "MelderErw" Or XStep = "GLT" Then
                                ZentraleProperties(MarkzentraleID, False, 0)
                            Else

                                LoopProperties(MarkzentraleID, MarkLine, XStep, False)
                            End If
                            Call CalcBatteries(False)
                            Form2.DataGrid1.Update()
                        End If

                    End If
                Catch
                    ' Any failure in the listbox branch is shown with its stack trace and also
                    ' written to the debug output, then the handler continues to the reset below.
                    MsgBox("Error Plan.DragDrop   " & Err.Description & vbCrLf & Err.GetException.StackTrace)
                    System.Diagnostics.Debug.WriteLine("Plan.Drag-Drop   " & Err.Description & vbCrLf & Err.GetException.StackTrace)
                End Try
            End If
            ' The hover marks are cleared after every accepted drop, so a later drop must mark its
            ' target again.
            MarkLine = 0
            MarkZentrale = 0
            MarkLineZ = 0
            Plan.Invalidate()
        End If

    End Sub


    ''' <summary>
    ''' Article code passed to AddProduct as the controller of each non-FPA1200 panel.
    ''' </summary>
    Dim PanelController As String

    ''' <summary>
    ''' Article code added to an FPA1200 panel after its other products are hidden.
    ''' </summary>
    Dim FPA1200Kit As String

    ''' <summary>
    ''' Article code of the FPA1200 variant chosen elsewhere; its children are added with it.
    ''' </summary>
    Dim FPA1200Manual As String

    ''' <summary>
    ''' Adds a panel without a drag, mirroring the listbox panel path for the non-FPA1200 case. size
    ''' 0 or 1 picks the housing, any other value leaves Code as Nothing, and the new ZentraleID is
    ''' returned.
    ''' </summary>
    Public Function AddZentrale(ByVal size As Integer) As Int64
        If ZView.Count > 0 Then
            Dim myTabPage As New TabPage
            myTabPage.Text = TString("F2Label1") & " " & ZView.Count + 1
            TabControl1.TabPages.Add(myTabPage)
            TabControl1.Visible = True
            TabControl1.SelectedIndex = ZView.Count
        End If
        Dim Code As String
        Dim ID As Int64
        newRow1 = tZentrale.NewRow()
        ' The ID comes from the new row's ZentraleID default, as in the drop handler, and is the
        ' return value.
        ID = newRow1("ZentraleID")
        newRow1("ZentraleName") = "Name"
        If Wandmontage = False Then
            newRow1("ZentraleArt") = size + 2
        Else
            newRow1("ZentraleArt") = size
        End If
        'Diese neue Zeile zu der Tabelle hinzufügen
        newRow1("ZentraleLoops") = 0
        newRow1("ZentraleErweiterungen") = 0
        newRow1("ZentraleRedundanz") = 0
        newRow1("ZentraleNZZ") = False
        newRow1("Zentralevalid") = False
        newRow1("ZentraleFlush") = False
        tZentrale.Rows.Add(newRow1)

        DVProducts1.Sort = "ID"

        If Wandmontage = True Then
            Select Case size
                Case 0
                    Code = "4.998.137.285" ' FX-4009
                Case 1
                    Code = "4.998.137.286" ' FX-4019
            End Select
        Else
            Select Case size
                Case 0
                    Code = "4.998.137.290" ' Standard Case
                Case 1
                    Code = "4.998.137.291" ' L-Type Case

            End Select
        End If
        Call AddProduct(ID, 0, Code, "")
        MarkModule = 1
        Call AddChildProducts(ID, 0, Code)
        ' Unlike the drop path, no FPA1200 check is made here: the PanelController article is
        ' always added.
        Call AddProduct(ID, 0, PanelController, "")
        Call DisableParameter()
        Call ZentraleProperties(ID, False, 0)
        Call CalcBatteries(False)
        Call CalcBatteries(False)
        SwitchNZZ()
        Return ID
    End Function
    ''' <summary>
    ''' Raises the count of module ModuleID if DView already has it, otherwise adds it as a "Loops"
    ''' row on loop 0 of panel zID. DView's current RowFilter decides which rows count as already
    ''' present.
    ''' </summary>
    Public Sub AddModule(ByVal ModuleID As String, ByVal zID As Long)
        DView.Sort = "MelderID"
        Dim i As Integer
        Dim iAdd As Integer
        ' The module is looked up also when DView holds no rows, since a new row needs it too.
        ADDProducts.RowFilter = "Kategorie = 'Modul'"
        ADDProducts.Sort = "ID"
        ' ADDProducts is restricted to modules and sorted by ID, so Find returns the module's row
        ' index, or -1 if the code is missing.
        Dim iFind As Integer = ADDProducts.Find(ModuleID)
        iAdd = iFind
        If DView.Count > 0 Then
            Dim ProdID As String

            ProdID = ADDProducts(iFind)(0)
            Try
                i = DView.Find(ProdID)
            Catch

            End Try

        Else
            i = -1
        End If
        If i > -1 Then
            DView(i)(5) = DView(i)(5) + 1    ' falls Modul bereits als Modul im Projekt vorhanden ist --> Anzahl +1
        Else
            Try


                newRow1 = tMelder.NewRow()
                newRow1("Art") = "Loops"
                newRow1("MelderID") = ADDProducts(iAdd)(0)
                newRow1("MelderName") = ADDProducts(iAdd)(2) ' Produkt Beschreibung
                newRow1("Loop") = 0 ' loop Zuordnung
                newRow1("Zentrale") = zID ' Zentrale Zuordnung
                If IsDBNull(ADDProducts(iAdd)(13)) Then
                    newRow1("Ruhestrom") = 0
                Else
                    newRow1("Ruhestrom") = ADDProducts(iAdd)(13)
                End If

                If IsDBNull(ADDProducts(iAdd)(14)) Then
                    newRow1("Alarmstrom") = 0
                Else
                    newRow1("Alarmstrom") = ADDProducts(iAdd)(14)
                End If
                If IsDBNull(ADDProducts(iAdd)(15)) Then
                    newRow1("RuhestromAux") = 0
                Else
                    newRow1("RuhestromAux") = ADDProducts(iAdd)(15)
                End If

                If IsDBNull(ADDProducts(iAdd)(16)) Then
                    newRow1("AlarmstromAux") = 0
                Else
                    newRow1("AlarmstromAux") = ADDProducts(iAdd)(16)
                End If

                newRow1("LSNi") = ADDProducts(iAdd)(18)
                newRow1("MelderText") = ADDProducts(iAdd)(1)
                newRow1("PLtype") = ADDProducts(iAdd)(11)
                newRow1("XArt") = ADDProducts(iAdd)(6)
                newRow1("Vepos") = ADDProducts(iAdd)(19)
                newRow1("Hide") = False
                newRow1("HideAnzahl") = 0
                If IsDBNull(ADDProducts(iAdd)("PDF")) = True Then
                    newRow1("Out") = False
                Else
                    If ADDProducts(iAdd)("PDF") = "OUT" Or ADDProducts(iAdd)("PDF") = "OUTEXPO" Or ADDProducts(iAdd)("PDF") = "OUTEXPB" Then
                        newRow1("Out") = True
                    Else
                        newRow1("Out") = False
                    End If
                End If
                ' FindNextFreeSlot gets the panel and the module's description, and its result
                ' becomes the marked module for the following steps.
                MarkModule = FindNextFreeSlot(zID, ADDProducts(iAdd)(2))
                newRow1("MelderAnzahl") = 1
                If newRow1(5) <> 0 Then tMelder.Rows.Add(newRow1) ' Programmcode Zeile zu der Tabelle hinzufügen
                ' zID is replaced by the panel of the selected tab, so plausibility is checked for
                ' that panel, not necessarily the one passed in.
                zID = ZView(TabControl1.SelectedIndex)(0)
                CheckPlausibilities(zID)
            Catch
                MsgBox(Err.Description)
            End Try
        End If
        ' DView is left sorted by MelderID for the callers' next Find.
        DView.Sort = "MelderID"
        Call CalcBatteries(False)
        Form2.DataGrid1.Update()

    End Sub
End Class

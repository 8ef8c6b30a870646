''' <summary>
''' Catalogue list, search, parts list, output list and PL window (shared/JOBS.md 17, 32, 33, 35,
''' 41-43, 77, 78).
''' </summary>
Public Class ListTests

    ' IDs of n catalogue products in Kategorie cat whose PDF matches pdf (a filter clause).
    Private Function Pick(ByVal f As Object, ByVal n As Integer, ByVal cat As String, ByVal pdf As String) As String()
        Dim v As New DataView(GetPrivate(f, "Products"), "Kategorie = '" & cat & "' AND " & pdf, "ID", DataViewRowState.CurrentRows)
        Dim ids(n - 1) As String
        For i As Integer = 0 To n - 1
            ids(i) = v(i)("ID")
        Next
        Return ids
    End Function

    Private Sub AddUnits(ByVal f As Object, ByVal zID As Integer, ByVal LoopNr As Integer, ByVal ID As String, ByVal Anzahl As Integer, ByVal HideAnzahl As Integer, Optional ByVal Art As String = "Melder", Optional ByVal PLtype As String = Nothing)
        Dim t As DataTable = GetPrivate(f, "tMelder")
        Dim r As DataRow = t.NewRow
        r("MelderID") = ID : r("MelderName") = ID : r("MelderText") = ID : r("Art") = Art : r("PLtype") = PLtype : r("Out") = False
        r("Zentrale") = zID : r("Loop") = LoopNr : r("MelderAnzahl") = Anzahl
        r("Hide") = HideAnzahl > 0 : r("HideAnzahl") = HideAnzahl
        ' Rows as a loaded project holds them: the loop totals are not the job here.
        SetPrivate(f, "LoadFlag", True)
        t.Rows.Add(r)
        SetPrivate(f, "LoadFlag", False)
    End Sub

    Private Function SelectedID(ByVal f As Object) As String
        Return CType(GetPrivate(f, "DVProducts"), DataView)(CType(GetPrivate(f, "ListBox1"), ListBox).SelectedIndex)("ID")
    End Function

    <Fact>
    Public Sub PartsListSumsUnitsOverLoopsAndPanelsLeavingHiddenOnesOut()
        Dim f = StartForm1()
        Dim ids = Pick(f, 2, "Melder", "PDF IS NULL")
        CType(GetPrivate(f, "tMelder"), DataTable).Clear()
        AddUnits(f, 1, 1, ids(0), 3, 0)
        AddUnits(f, 1, 2, ids(0), 2, 0)
        AddUnits(f, 2, 1, ids(0), 4, 1)
        AddUnits(f, 2, 1, ids(1), 2, 2)
        AddUnits(f, 2, 2, ids(1), 0, 0)
        Dim list As DataView = GetPrivate(f, "dtStView")

        CallPrivate(f, "GenerateSList", -1)
        Assert.Equal(2, list.Count)
        Assert.Equal(ids(0), list(0)("MelderID"))
        Assert.Equal(8, CInt(list(0)("Total")))
        Assert.Equal(0, CInt(list(1)("Total")))

        ' Again, and for one panel: the list is built afresh and stays out of the project's DataSet.
        CallPrivate(f, "GenerateSList", 1)
        Assert.Equal(1, list.Count)
        Assert.Equal(5, CInt(list(0)("Total")))
        Assert.False(CType(GetPrivate(f, "DSet"), DataSet).Tables.Contains("SListe"))
        f.Hide()
    End Sub

    <Fact>
    Public Sub OutputListKeepsPanelsAndHiddenUnitsApart()
        Dim f = StartForm1()
        Dim zt As DataTable = GetPrivate(f, "tZentrale")
        zt.Clear()
        Dim z(1) As Integer
        For i As Integer = 0 To 1
            Dim r As DataRow = zt.NewRow
            z(i) = r("ZentraleID")
            zt.Rows.Add(r)
        Next
        Dim plain = Pick(f, 1, "Melder", "PDF IS NULL")(0)
        Dim outs As New DataView(GetPrivate(f, "Products"), "PDF = 'OUT'", "ID", DataViewRowState.CurrentRows)
        Dim outp As String = outs(0)("ID")
        CType(GetPrivate(f, "tMelder"), DataTable).Clear()
        AddUnits(f, z(0), 1, plain, 5, 2)
        AddUnits(f, z(0), 2, plain, 3, 0)
        AddUnits(f, z(0), 1, outp, 2, 0)
        AddUnits(f, z(0), 2, outp, 4, 1)
        AddUnits(f, z(1), 1, outp, 1, 0)

        CallPrivate(f, "GenerateOutList")
        Dim list As DataView = GetPrivate(f, "dtStView")
        list.Sort = "Zentrale, MelderID, Hide"
        Dim got As New List(Of String)
        For Each r As DataRowView In list
            got.Add(r("Zentrale") & " " & r("MelderID") & " " & r("Hide") & " " & r("Total"))
        Next
        Dim want As New List(Of String) From {"1 " & outp & " False 2", "1 " & outp & " True 1", "1 " & plain & " True 2", "2 " & outp & " False 1"}
        Assert.Equal(4, got.Count)
        For Each w In want
            Assert.Contains(w, got)
        Next

        ' A project without panels gives an empty list.
        zt.Clear()
        CallPrivate(f, "GenerateOutList")
        Assert.Equal(0, CType(GetPrivate(f, "dtStView"), DataView).Count)
        f.Hide()
    End Sub

    <Fact>
    Public Sub PLWindowListsTheChecksMessagesInColourAndAClickLeadsToWhatClearsThem()
        Dim f = StartForm1()
        ' A panel, a loop with two detectors that lack bases, then a building management coupler.
        ProductTests.Drop(f, 2, "")
        ProductTests.Drop(f, 4, "4.998.137.277", 3)
        ProductTests.Drop(f, 5, "9.000.000.201", 0, 2)
        ProductTests.Drop(f, 5, "9.000.000.201", 0, 2)
        CallPrivate(f, "CheckPlausibilities", -1L)
        CallPrivate(f, "CheckPlausibilities", 1L)
        Dim keys As ArrayList = GetPrivate(f, "PLList")
        Assert.Equal("RED", QUATALOR.Form1.PLColor(keys.IndexOf("FAP-Sockel")))
        ' The bases it asks for, dropped on the panel in the step its click leads to, clear it.
        f.JumpPL(keys.IndexOf("FAP-Sockel"))
        Dim Sockel As String = SelectedID(f)
        ProductTests.Drop(f, GetPrivate(f, "SubMenuChoice"), Sockel, 1)
        ProductTests.Drop(f, GetPrivate(f, "SubMenuChoice"), Sockel, 1)
        Assert.Equal("GREEN", QUATALOR.Form1.PLColor(keys.IndexOf("FAP-Sockel")))

        AddUnits(f, 1, 0, "F.01U.012.534", 1, 0, "GLT")
        CallPrivate(f, "CheckPlausibilities", 1L)
        Dim msgs As ListBox = GetPrivate(GetPrivate(f, "PL"), "ListBox1")
        Assert.Equal(msgs.Items.Count, QUATALOR.Form1.PLColor.Count)
        Assert.Equal("BLUE", QUATALOR.Form1.PLColor(keys.IndexOf("GLT")))

        f.JumpPL(keys.IndexOf("GLT"))
        Assert.Equal("GLT", GetPrivate(f, "XStep"))
        Assert.Equal("F.01U.012.534", SelectedID(f))
        f.JumpPL(keys.Count)
        Assert.Equal("F.01U.012.534", SelectedID(f))
        f.Hide()
    End Sub

    ''' <summary>The hints for SND-F, SND-W and BOX-FAP C lead to the accessory each asks for; dropping it clears a red one.</summary>
    <Fact>
    Public Sub SounderAndConcreteBoxHintsLeadToTheirAccessories()
        Dim f = StartForm1()
        ProductTests.Drop(f, 2, "")
        ProductTests.Drop(f, 4, "4.998.137.277", 3)
        ProductTests.Drop(f, 10, "2.799.330.865", 0, 2)
        ProductTests.Drop(f, 10, "F.01U.032.390", 0, 2)
        ProductTests.Drop(f, 7, "9.000.000.213", 1)
        CallPrivate(f, "CheckPlausibilities", -1L)
        CallPrivate(f, "CheckPlausibilities", 1L)
        Dim keys As ArrayList = GetPrivate(f, "PLList")
        ' Key, the product its click selects, and how many of it clear the hint (0: a blue hint).
        For Each hint In {({"NMSKV", "2.799.330.859", 1}), ({"SMFS", "F.01U.032.389", 1}), ({"SMFB", "F.01U.064.699", 2}), ({"FK 100", "4.998.111.422", 1}), ({"FAA-500", "9.000.000.219", 0})}
            f.JumpPL(keys.IndexOf(hint(0)))
            Assert.Equal(hint(1), SelectedID(f))
            If hint(2) = 0 Then Assert.Equal("BLUE", QUATALOR.Form1.PLColor(keys.IndexOf(hint(0)))) : Continue For
            Assert.Equal("RED", QUATALOR.Form1.PLColor(keys.IndexOf(hint(0))))
            For i As Integer = 1 To hint(2)
                ProductTests.Drop(f, GetPrivate(f, "SubMenuChoice"), hint(1), 1)
            Next
            Assert.Equal("GREEN", QUATALOR.Form1.PLColor(keys.IndexOf(hint(0))))
        Next
        f.Hide()
    End Sub

    ''' <summary>A panel's check counts that panel alone and takes back every hint line that no longer holds.</summary>
    <Fact>
    Public Sub PanelCheckCountsItsOwnPartsAndTakesBackAllItsHintLines()
        Dim f = StartForm1()
        ProductTests.Drop(f, 2, "")
        ProductTests.Drop(f, 2, "")
        Dim keys As ArrayList = GetPrivate(f, "PLList")
        Dim msgs As ListBox = GetPrivate(GetPrivate(f, "PL"), "ListBox1")
        ' An EA loop interface brings a heading and two lines; once it is gone, one check takes all three back.
        AddUnits(f, 1, 0, "F.01U.080.970EA", 1, 0, "Koppler")
        CallPrivate(f, "CheckPlausibilities", 1L)
        Assert.True(keys.Contains("PLLOESCH3"))
        CallPrivate(f, "RemoveProduct", 1L, 0, "F.01U.080.970EA")
        CallPrivate(f, "CheckPlausibilities", 1L)
        For Each k In {"PLLOESCH1", "PLLOESCH2", "PLLOESCH3"}
            Assert.False(keys.Contains(k), k)
        Next

        ' GLT-CON 4 and 8 on both panels, a manual call point MCP-RW 2 on panel 2: each panel's hint counts its own.
        AddUnits(f, 1, 0, "F.01U.012.534", 2, 0, "GLT")
        AddUnits(f, 1, 0, "F.01U.012.535", 1, 0, "GLT")
        AddUnits(f, 2, 0, "F.01U.012.535", 1, 0, "GLT")
        AddUnits(f, 2, 1, "F.01U.012.709", 1, 0, "Manuelle Melder")
        CallPrivate(f, "CheckPlausibilities", 2L)
        Assert.EndsWith("FLM 420/4-CON: 1", msgs.Items(keys.IndexOf("EN54GLT")))
        CallPrivate(f, "CheckPlausibilities", 1L)
        Assert.EndsWith("FLM 420/4-CON: 3", msgs.Items(keys.IndexOf("EN54GLT")))
        Assert.False(keys.Contains("FMC420RW"))
        f.Hide()
    End Sub

    ''' <summary>With net mounting a panel over 2032 addresses stays marked; the head module hint names the panel the module moved to.</summary>
    <Fact>
    Public Sub NetPanelOverItsAddressLimitStaysMarkedAndTheHeadHintFollowsItsModule()
        Dim f = StartForm1()
        ProductTests.Drop(f, 2, "")
        ' Net mounting, ticked by its box while there is one panel.
        Dim net As CheckBox = GetPrivate(f, "MontageNet")
        CallPrivate(f, "MontageExtraClicked", net, EventArgs.Empty)
        Assert.True(net.Checked)
        ProductTests.Drop(f, 2, "")
        ' 1020 couplers IFC 2279 B (the count typed in the parts grid) take 2040 addresses on panel 1,
        ' where an FPE-5000-UGM module sits too.
        CallPrivate(f, "AddProduct", 1L, 0, "4.998.117.579", "")
        CType(GetPrivate(f, "tMelder"), DataTable).Select("MelderID = '4.998.117.579'")(0)("MelderAnzahl") = 1020
        ProductTests.Drop(f, 3, "9.000.000.105", 6)
        CallPrivate(f, "CheckPlausibilities", -1L)
        CallPrivate(f, "CheckPlausibilities", 1L)
        Dim keys As ArrayList = GetPrivate(f, "PLList")
        Dim msgs As ListBox = GetPrivate(GetPrivate(f, "PL"), "ListBox1")
        Assert.Equal("RED", QUATALOR.Form1.PLColor(keys.IndexOf("PLM")))
        Assert.True(CType(GetPrivate(f, "Overload1"), Boolean())(0))
        Assert.EndsWith(" 1", msgs.Items(keys.IndexOf("HEADMODULE")))

        ' The module moves: added on panel 2, then its loop deleted on panel 1.
        Dim ugm As Integer = CType(GetPrivate(f, "tLoops"), DataTable).Select("LoopType = 'FPE-5000-UGM'")(0)("LoopNR")
        CallPrivate(f, "AddProduct", 2L, 0, "9.000.000.105", "")
        CallPrivate(f, "deleteLoop", 1, ugm)
        Assert.EndsWith(" 2", msgs.Items(keys.IndexOf("HEADMODULE")))
        f.Hide()
    End Sub

    <Fact>
    Public Sub SearchSelectsTheProductAndEnterAgainStepsToTheNextHit()
        Dim f = StartForm1()
        Dim id = Pick(f, 3, "Melder", "PDF IS NULL")(2)
        ' The header is painted with the title of the step the search opened.
        Dim painted As String = Nothing
        AddHandler f.Paint, Sub(s, e) If e.ClipRectangle.IntersectsWith(GetPrivate(f, "Balken6")) Then painted = GetPrivate(f, "sTitle")
        CallPrivate(f, "SearchProduct", id)
        Application.DoEvents()
        Assert.Equal(GetPrivate(f, "sTitle"), painted)
        Assert.Equal("Melder", GetPrivate(f, "XStep"))
        Assert.Equal(id, SelectedID(f))
        Assert.Equal(-1, CallPrivate(f, "FindID", "no such part"))

        ' A name shared by several products: each Enter shows the next one.
        Dim name As String = Left(CType(GetPrivate(f, "DVProducts"), DataView)(0)("Kurzname"), 3)
        CallPrivate(f, "SearchProduct", name)
        Dim first = SelectedID(f)
        CallPrivate(f, "SearchProduct", name)
        Assert.NotEqual(first, SelectedID(f))
        f.Hide()
    End Sub

    <Fact>
    Public Sub ListStaysUnderItsHeaderAtTheRightEdgeWhenTheWindowGrows()
        Dim f = StartForm1()
        f.Size = New Size(1390, 1040)
        GoToStep(f, 5)
        Application.DoEvents()
        Dim lb As ListBox = GetPrivate(f, "ListBox1")
        Assert.Equal(CType(GetPrivate(f, "Balken16"), Rectangle).X, lb.Left)
        f.Hide()
    End Sub

    <Fact>
    Public Sub DoubleClickShowsTheProductsDetails()
        Dim f = StartForm1()
        GoToStep(f, 5)
        CType(GetPrivate(f, "ListBox1"), ListBox).SelectedIndex = 1
        CallPrivate(f, "ListBox1_DoubleClick", Nothing, EventArgs.Empty)
        Dim p As Object = GetPrivate(f, "Prop")
        Assert.True(p.Visible)
        Assert.Equal(SelectedID(f), CType(GetPrivate(p, "Pnummer"), Control).Text)
        ' The bands painted from 300 to 357 end at the bottom of the window's inside.
        Assert.Equal(357, CType(p, Form).ClientSize.Height)
        f.Hide()
    End Sub

    <Fact>
    Public Sub ADraggedProductKeepsItsPlaceAfterSavingDefaultsAndRestarting()
        Dim setf As String = IO.Path.Combine(Application.StartupPath, "settings.xml")
        Dim old As Byte() = If(IO.File.Exists(setf), IO.File.ReadAllBytes(setf), Nothing)
        Try
            Dim f = StartForm1()
            GoToStep(f, 5)
            Dim lb As ListBox = GetPrivate(f, "ListBox1")
            Dim moved As String = CType(GetPrivate(f, "DVProducts"), DataView)(3)("ID")
            Dim r As Rectangle = lb.GetItemRectangle(1)
            Dim pt As Point = lb.PointToScreen(New Point(r.X + 5, r.Y + r.Height \ 2))
            CallPrivate(f, "ListBox1_DragDrop", lb, New DragEventArgs(New DataObject(3), 0, pt.X, pt.Y, DragDropEffects.All, DragDropEffects.Move))
            lb.SelectedIndex = 1
            Assert.Equal(moved, SelectedID(f))
            CallPrivate(f, "SaveSettings")
            f.Hide()

            f = StartForm1()
            GoToStep(f, 5)
            CType(GetPrivate(f, "ListBox1"), ListBox).SelectedIndex = 1
            Assert.Equal(moved, SelectedID(f))
            f.Hide()
        Finally
            If old Is Nothing Then IO.File.Delete(setf) Else IO.File.WriteAllBytes(setf, old)
        End Try
    End Sub

    <Fact>
    Public Sub TheSpaceBelowTheLastEntryStartsNoDragAndTakesADropAtTheEnd()
        Dim f = StartForm1()
        GoToStep(f, 9)
        Dim lb As ListBox = GetPrivate(f, "ListBox1")
        Dim last As Rectangle = lb.GetItemRectangle(lb.Items.Count - 1)
        ' Pressed just below the last entry, then moved onto it with the button held (within the drag size).
        CallPrivate(f, "ListBox1_MouseDown", lb, New MouseEventArgs(MouseButtons.Left, 1, 5, last.Bottom + 1, 0))
        CallPrivate(f, "ListBox1_MouseMove", lb, New MouseEventArgs(MouseButtons.Left, 0, 5, last.Bottom - 1, 0))
        CallPrivate(f, "ListBox1_MouseUp", lb, New MouseEventArgs(MouseButtons.Left, 1, 5, last.Bottom - 1, 0))

        ' The first entry dropped there goes to the end.
        Dim moved As String = CType(GetPrivate(f, "DVProducts"), DataView)(0)("ID")
        Dim pt As Point = lb.PointToScreen(New Point(5, last.Bottom + 10))
        CallPrivate(f, "ListBox1_DragDrop", lb, New DragEventArgs(New DataObject(0), 0, pt.X, pt.Y, DragDropEffects.All, DragDropEffects.Move))
        Assert.Equal(lb.Items.Count - 1, lb.SelectedIndex)
        Assert.Equal(moved, SelectedID(f))
        f.Hide()
    End Sub
End Class

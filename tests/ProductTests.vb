Imports Xunit

''' <summary>
''' Products, loops and Form2 (issue 7), through Form1's own code. Each test starts a panel with
''' an LSN 0300 A loop (slot 3, LoopNR 2; the BCM of the panel is loop 1) holding two detectors.
''' </summary>
Public Class ProductTests
    Const Det As String = "9.000.000.201"

    ''' <summary>A drop from the catalogue list of step Schritt onto the plan, as Plan_DragDrop gets it.</summary>
    Friend Shared Sub Drop(f As Object, Schritt As Integer, ID As String, Optional Slot As Integer = 0, Optional LoopNR As Integer = 0)
        ' The drag data below carries only a row index, so DVProducts must first hold the list of
        ' the step the drop is meant for.
        GoToStep(f, Schritt)
        Dim dv As DataView = GetPrivate(f, "DVProducts")
        Dim i As Integer = 0
        ' A linear search over the first column. An ID that is not in the list runs the index past
        ' the end, and the DataView indexer then throws instead of dropping anything.
        While ID <> "" AndAlso dv(i)(0) <> ID
            i += 1
        End While
        ' This marks the drop as coming from the catalogue list; DragModule sets "Plan" for a drag
        ' on the plan itself.
        SetPrivate(f, "PlanDragSource", "Listbox")
        ' Every drop made here goes to panel 1.
        SetPrivate(f, "MarkzentraleID", 1L)
        ' In a single-line If, all the statements after Then are conditional, so both module marks
        ' are set only for a slot above 0. With 0, the marks are left as they were.
        If Slot > 0 Then SetPrivate(f, "MarkZentrale", 1) : SetPrivate(f, "MarkModule", Slot)
        ' Marks loop LoopNR as the target. As above, both fields are set only when LoopNR is above
        ' 0.
        If LoopNR > 0 Then SetPrivate(f, "MarkLine", LoopNR) : SetPrivate(f, "MarkLineZ", 1)
        ' The data is the row index i under the Integer format name. The drop point is left at
        ' 0,0, and the target is given only through the Mark fields.
        CallPrivate(f, "Plan_DragDrop", f, New DragEventArgs(New DataObject(GetType(Integer).FullName, i), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub

    ''' <summary>
    ''' Both Det drops land in a single tMelder row whose count becomes 2. Most count checks in this
    ''' class start from that figure.
    ''' </summary>
    Private Shared Function Start() As QUATALOR.Form1
        Dim f = StartForm1()
        ' The empty ID takes the first entry of step 2's list, which gives the panel.
        Drop(f, 2, "")
        ' Slot 3 only, so the module marks point at slot 3 and no loop is marked.
        Drop(f, 4, "4.998.137.277", 3)
        ' Slot 0 leaves the slot 3 module mark untouched, and loop 2 is the target.
        Drop(f, 5, Det, 0, 2)
        Drop(f, 5, Det, 0, 2)
        Return f
    End Function

    ''' <summary>Count of ID on panel 1, loop LoopNR (0 if absent).</summary>
    Private Shared Function Anzahl(f As Object, ID As String, Optional LoopNR As Integer = 0) As Integer
        ' Loop defaults to 0, which holds the panel-level rows, so a call without LoopNR counts
        ' parts of the panel itself. The ID is placed inside quotes in the filter.
        Dim dv As New DataView(GetPrivate(f, "tMelder"), "Zentrale = 1 AND Loop = " & LoopNR & " AND MelderID = '" & ID & "'", "", DataViewRowState.CurrentRows)
        ' An absent row counts as 0 rather than failing, which the deletion and removal tests
        ' depend on.
        If dv.Count = 0 Then Return 0
        ' Only the first matching row is read, so this relies on one row per ID and loop; two
        ' drops of Det give one row with 2.
        Return dv(0)("MelderAnzahl")
    End Function

    Private Shared Function Schleife(f As Object, LoopNR As Integer) As DataRow
        ' Rows.Find looks up tLoops by its primary key, here the loop number. It returns Nothing
        ' once a loop is deleted.
        Return CType(GetPrivate(f, "tLoops"), DataTable).Rows.Find(LoopNR)
    End Function

    Private Shared Function Panel(f As Object) As DataRow
        ' Always the first panel row; the tests that use this work on a single panel.
        Return CType(GetPrivate(f, "tZentrale"), DataTable).Rows(0)
    End Function

    Private Shared Function C(f As Object, Name As String) As Object
        ' Reads a private control of the Form2 instance held by Form1. The Object result is
        ' late-bound, so tests use .Visible, .Checked and .Text on it without casts.
        Return GetPrivate(GetPrivate(f, "Form2"), Name)
    End Function

    <Fact>
    Public Sub DroppedPanelLoopAndDetectorsAreAddedAndDrawn()
        Dim f = Start()
        ' The controller ID is read from Form1 rather than written here, so this holds for
        ' whatever panel step 2 lists first.
        Assert.Equal(1, Anzahl(f, GetPrivate(f, "PanelController")))
        Assert.Equal(1, Anzahl(f, "4.998.153.242"))
        Assert.Equal("LSN 0300 A", Schleife(f, 2)("LoopType"))
        Assert.Equal(3, Schleife(f, 2)("LoopPosition"))
        Assert.Equal(2, Anzahl(f, Det, 2))
        Assert.Equal(2, Schleife(f, 2)("Devices"))
        Assert.Equal(2, Schleife(f, 2)("Melder"))
        ' A refresh paints the plan, so the loop bar rectangles in LLoop are laid out before they
        ' are read.
        CType(GetPrivate(f, "Plan"), Control).Refresh()
        Assert.Equal(100, CType(GetPrivate(f, "LLoop"), Rectangle(,))(0, 0).Width)
    End Sub

    <Fact>
    Public Sub PanelAndModuleClickShowForm2WithThePanelRows()
        Dim f = Start()
        ' Slot 3 holds the loop module, so the LSN settings show. The same call with slot 0 hides
        ' them again.
        CallPrivate(f, "ZentraleProperties", 1L, True, 3)
        Assert.True(CType(GetPrivate(f, "Form2"), Form).Visible)
        Assert.Equal("Zentrale = 1", CType(C(f, "DataGrid1").DataSource, DataView).RowFilter)
        Assert.Equal("Melder", C(f, "DataGrid1").TableStyles(1).MappingName)
        Assert.True(C(f, "LSNPanel").Visible)
        CallPrivate(f, "ZentraleProperties", 1L, True, 0)
        Assert.False(C(f, "LSNPanel").Visible)
    End Sub

    <Fact>
    Public Sub LoopIconShowsItsCategory()
        Dim f = Start()
        Drop(f, 8, "F.01U.096.884", 0, 2)
        ' The same DataView is read again after the second call below and its Count has changed,
        ' which shows that LoopProperties refilters the grid's existing view rather than giving it
        ' a new one.
        CallPrivate(f, "LoopProperties", 1L, 2, "Koppler", True)
        Dim dv As DataView = C(f, "DataGrid1").DataSource
        Assert.Equal(1, dv.Count)
        Assert.Equal("Melder", C(f, "DataGrid1").TableStyles(0).MappingName)
        CallPrivate(f, "LoopProperties", 1L, 2, "Devices", True)
        ' Under "Devices", the coupler and the detector row are both shown.
        Assert.Equal(2, dv.Count)
        Assert.Equal(1, Schleife(f, 2)("Koppler"))
    End Sub

    <Fact>
    Public Sub StripsShowThePanelLevelParts()
        Dim f = Start()
        ' The step 11 item goes into slot 1. The strips below then list rows held at panel level
        ' (Loop 0).
        Drop(f, 11, "0.000.000.003", 1)
        CallPrivate(f, "ErweiterungsProperties", 1L, "Feuerwehr", True)
        Dim dv As DataView = C(f, "DataGrid1").DataSource
        Assert.Equal(1, dv.Count)
        CallPrivate(f, "ErweiterungsProperties", 1L, "Zubehör", True)
        ' The expected count is taken straight from tMelder, so the Zubehör strip must show
        ' exactly the panel's accessory rows.
        Assert.Equal(New DataView(GetPrivate(f, "tMelder"), "Loop = 0 AND Art = 'Zubehör'", "", DataViewRowState.CurrentRows).Count, dv.Count)
    End Sub

    <Fact>
    Public Sub GridCountChangesLoopCurrentsAndBatteries()
        Dim f = Start()
        CallPrivate(f, "LoopProperties", 1L, 2, "Melder", True)
        ' The first panel's quiescent total before the edit, used as the baseline for
        ' CalcBatteries below.
        Dim Vorher As Single = CType(GetPrivate(f, "SRuhestrom"), Single())(0)
        Dim r As DataRowView = CType(C(f, "DataGrid1").DataSource, DataView)(0)
        ' BeginEdit and EndEdit commit the row through the DataRowView, and the loop figures
        ' follow at once: 10 of Det give Ruhestrom 5.5 and Devices 10.
        r.BeginEdit() : r("MelderAnzahl") = 10 : r.EndEdit()
        Assert.Equal(5.5F, CSng(Schleife(f, 2)("Ruhestrom")), 3)
        Assert.Equal(10, Schleife(f, 2)("Devices"))
        ' CalcBatteries recomputes the panel totals from the loops, so the edited count raises
        ' them above the baseline.
        CallPrivate(f, "CalcBatteries", False)
        Assert.True(CType(GetPrivate(f, "SRuhestrom"), Single())(0) > Vorher)
    End Sub

    <Fact>
    Public Sub DeleteLoopTakesDevicesLoopAndModule()
        Dim f = Start()
        ' Removing the loop also takes its device row and the loop module row from tMelder.
        CallPrivate(f, "deleteLoop", 1, 2)
        Assert.Null(Schleife(f, 2))
        Assert.Equal(0, Anzahl(f, Det, 2))
        Assert.Equal(0, Anzahl(f, "4.998.137.277"))
    End Sub

    <Fact>
    Public Sub CopyLoopThreeTimes()
        Dim f = Start()
        For i As Integer = 1 To 3
            ' Each copy adds a loop module, a new loop and the loop's device row, so after three
            ' copies there are four of each.
            CallPrivate(f, "CopyLoop", 1, 2)
        Next
        Assert.Equal(4, Anzahl(f, "4.998.137.277"))
        Dim dv As New DataView(GetPrivate(f, "tLoops"), "LoopType = 'LSN 0300 A'", "LoopPosition", DataViewRowState.CurrentRows)
        Assert.Equal(4, dv.Count)
        For i As Integer = 0 To 3
            Assert.Equal(2, dv(i)("Devices"))
            Assert.Equal(2, Anzahl(f, Det, dv(i)("LoopNR")))
        Next
        ' ToTable(True, ...) keeps distinct positions only. Four distinct positions mean every
        ' copy got a slot of its own.
        Assert.Equal(4, dv.ToTable(True, "LoopPosition").Rows.Count)
    End Sub

    ''' <summary>Drags loop 2's module (slot 3) on the plan to Slot, Ctrl held in Mono's keyboard state (KeyState is 0).</summary>
    Private Shared Sub DragModule(f As Object, Slot As Integer, Ctrl As Boolean)
        ' The static keyboard object of Mono's X11 driver. Its key state table is written
        ' directly, since the drag arguments carry no key state.
        Dim Keyboard As Object = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        ' The high bit (&H80) in the ControlKey entry marks the key as held.
        CType(GetPrivate(Keyboard, "key_state_table"), Byte())(Keys.ControlKey) = If(Ctrl, &H80, 0)
        ' The paint lays out the Modules rectangles that the drop point is taken from.
        CType(GetPrivate(f, "Plan"), Control).Refresh()
        Dim r As Rectangle = CType(GetPrivate(f, "Modules"), Rectangle(,))(0, Slot), pp As Control = GetPrivate(f, "PlanPanel")
        ' A point 10,8 inside the target slot, moved by PlanPanel's place and turned into screen
        ' coordinates, since drag events carry screen points.
        Dim pt As Point = f.PointToScreen(New Point(pp.Left + r.Left + 10, pp.Top + r.Top + 8))
        ' The data is 3, the slot the module is dragged from. Effect starts as None, so only
        ' DragOver can set it.
        Dim e As New DragEventArgs(New DataObject(GetType(Integer).FullName, 3), 0, pt.X, pt.Y, DragDropEffects.All, DragDropEffects.None)
        SetPrivate(f, "PlanDragSource", "Plan")
        ' DragOver runs before DragDrop, as on screen, so whatever it sets in e is seen by the
        ' drop.
        CallPrivate(f, "Plan_DragOver", f, e)
        CallPrivate(f, "Plan_DragDrop", f, e)
        ' The table is static and outlives this form, so Ctrl is cleared for the tests that
        ' follow.
        CType(GetPrivate(Keyboard, "key_state_table"), Byte())(Keys.ControlKey) = 0
    End Sub

    <Fact>
    Public Sub ModuleDraggedOnThePlanIsCopiedWithCtrlAndMovedWithout()
        Dim f = Start()
        ' With Ctrl held, slot 4 gets a copy. The original loop stays at slot 3 and the copy
        ' brings its own two detectors.
        DragModule(f, 4, True)
        Dim dv As New DataView(GetPrivate(f, "tLoops"), "LoopType = 'LSN 0300 A'", "LoopPosition", DataViewRowState.CurrentRows)
        Assert.Equal(2, dv.Count)
        Assert.Equal(3, dv(0)("LoopPosition"))
        Assert.Equal(2, Anzahl(f, Det, dv(1)("LoopNR")))
        ' The view is live, so Count is read again. Without Ctrl, loop 2 itself moves to slot 5
        ' and no loop is added.
        DragModule(f, 5, False)
        Assert.Equal(2, dv.Count)
        Assert.Equal(5, Schleife(f, 2)("LoopPosition"))
    End Sub

    <Fact>
    Public Sub ExtensionHousingAddedAndRemoved()
        Dim f = Start()
        f.ZentraleErweitern(1)
        Assert.Equal(1, Panel(f)("ZentraleErweiterungen"))
        Assert.Equal(1, Anzahl(f, "4.998.137.292"))
        ' Set as a right click on the panel would set it. The shrink and swap calls here run with
        ' it set.
        SetPrivate(f, "MarkContextZentrale", True)
        f.ZentraleVerkleinern(1)
        Assert.Equal(0, Panel(f)("ZentraleErweiterungen"))
        Assert.Equal(0, Anzahl(f, "4.998.137.292"))
    End Sub

    <Fact>
    Public Sub HousingTypeChanged()
        Dim f = Start()
        SetPrivate(f, "MarkContextZentrale", True)
        ' Each call swaps the housing type. The second call below swaps it back, and the two parts
        ' trade counts again.
        f.ZentraleTauschen(1)
        Assert.Equal(3, Panel(f)("ZentraleArt"))
        Assert.Equal(0, Anzahl(f, "4.998.137.290"))
        Assert.Equal(1, Anzahl(f, "4.998.137.291"))
        f.ZentraleTauschen(1)
        Assert.Equal(1, Anzahl(f, "4.998.137.290"))
        Assert.Equal(0, Anzahl(f, "4.998.137.291"))
    End Sub

    <Fact>
    Public Sub RedundancyAddsAndRemovesTheSecondSupply()
        Dim f = Start()
        ' Form2 is opened on panel 1 first; the Switch calls below are made while it shows.
        CallPrivate(f, "ZentraleProperties", 1L, False, 0)
        ' The starting count is read rather than fixed, so only the rise by one and the return
        ' count.
        Dim PSU As Integer = Anzahl(f, "4.998.153.242")
        f.SwitchRedundanz(1)
        Assert.Equal(1, Panel(f)("ZentraleRedundanz"))
        Assert.Equal(PSU + 1, Anzahl(f, "4.998.153.242"))
        f.SwitchRedundanz(0)
        Assert.Equal(0, Panel(f)("ZentraleRedundanz"))
        Assert.Equal(PSU, Anzahl(f, "4.998.153.242"))
    End Sub

    <Fact>
    Public Sub NineteenInchAndDIN()
        Dim f = Start()
        CallPrivate(f, "ZentraleProperties", 1L, False, 0)
        f.SwitchNZZcheck()
        Assert.True(Panel(f)("ZentraleNZZ"))
        Assert.True(C(f, "Neunzehnzoll").Checked)
        ' Choosing DIN clears the 19-inch flag, so the two settings exclude each other.
        f.SwitchDINcheck()
        Assert.True(Panel(f)("ZentraleFlush"))
        Assert.False(Panel(f)("ZentraleNZZ"))
    End Sub

    <Fact>
    Public Sub FibreOpticAndVAS()
        Dim f = Start()
        CallPrivate(f, "ZentraleProperties", 1L, False, 0)
        ' Setting Checked raises the boxes' change handlers, so the data changes without any Fill
        ' call.
        C(f, "chkLWLIN").Checked = True
        C(f, "chkLWLOut").Checked = True
        Assert.Equal(2, Anzahl(f, "0.000.000.003"))
        Assert.Equal(3, Panel(f)("ZentraleLWL"))
        C(f, "chkLWLIN").Checked = False
        Assert.Equal(1, Anzahl(f, "0.000.000.003"))
        C(f, "chkVAS").Checked = True
        Assert.True(Panel(f)("ZentraleVAS"))
    End Sub

    <Fact>
    Public Sub BCMAuxCurrentAndFaultOutputs()
        Dim f = Start()
        ' Slot 1 is the BCM, so its aux panel shows. Its figures are kept on loop 1.
        CallPrivate(f, "ZentraleProperties", 1L, True, 1)
        Assert.True(C(f, "BCPanel").Visible)
        C(f, "BCAuxstromRuhe").Text = "100"
        f.FillBCRuhe()
        Assert.Equal(100.0F, CSng(Schleife(f, 1)("RuhestromAux")))
        ' Ticking the sum output alone sets AuxExtraCZM of the BCM's loop to 4.
        C(f, "chkSum").Checked = True
        Assert.Equal(4, Schleife(f, 1)("AuxExtraCZM"))
    End Sub

    <Fact>
    Public Sub CZMLinesAndAuxCurrent()
        Dim f = Start()
        ' The module dropped into slot 4 becomes loop 3, the next free loop number.
        Drop(f, 3, "9.000.000.101", 4)
        CallPrivate(f, "ZentraleProperties", 1L, True, 4)
        Assert.True(C(f, "Panel2").Visible)
        ' With two lines ticked, the loop shows AuxExtraCZM 3, quiescent aux 22 and alarm aux 180.
        C(f, "Line1").Checked = True
        C(f, "Line2").Checked = True
        Dim r As DataRow = Schleife(f, 3)
        Assert.Equal(3, r("AuxExtraCZM"))
        Assert.Equal(22.0F, CSng(r("RuhestromAux")))
        Assert.Equal(180.0F, CSng(r("AlarmstromAux")))
        ' The quiescent extra counts also while the alarm extra box is empty.
        C(f, "CZMAux").Text = ""
        C(f, "CZMRuhe").Text = "50"
        C(f, "Line3").Checked = True
        ' The figures fit 11 per ticked line plus the CZMRuhe extra: 2 × 11 = 22, then 3 × 11 + 50
        ' = 83.
        Assert.Equal(83.0F, CSng(r("RuhestromAux")))
    End Sub

    <Fact>
    Public Sub LSNAuxGLTSymmetryATEX()
        Dim f = Start()
        CallPrivate(f, "LoopProperties", 1L, 2, "Devices", True)
        Assert.True(C(f, "LSNPanel").Visible)
        C(f, "LSNAUXR").Text = "50"
        ' FillLSNAuxR copies the typed text into loop 2's RuhestromAux.
        f.FillLSNAuxR()
        Assert.Equal(50.0F, CSng(Schleife(f, 2)("RuhestromAux")))
        C(f, "LSNGLT").Text = "100"
        f.FillGLT()
        ' A GLT value of 100 gives the loop a maximum length of 1500.
        Assert.Equal(1500, Schleife(f, 2)("maxLength"))
        ' Symmetric wiring halves the whole loop voltage (LD and SIG).
        Dim U As Single = Schleife(f, 2)("LoopSpannung")
        C(f, "CheckSymmetry").Checked = True
        Assert.Equal(U / 2, CSng(Schleife(f, 2)("LoopSpannung")), 4)
        C(f, "CheckATEX").Checked = True
        Assert.True(Schleife(f, 2)("LoopSymmetrisch"))
        Assert.True(Schleife(f, 2)("LoopATEX"))
    End Sub

    <Fact>
    Public Sub ExtinguishingLoopAndEN54Stubs()
        Dim f = Start()
        ' A second loop module in slot 4 becomes loop 3, the loop then made an extinguishing loop.
        Drop(f, 4, "4.998.137.277", 4)
        CallPrivate(f, "LoopProperties", 1L, 3, "Devices", False)
        ' Marking loop 3 as extinguishing also hides it on the plan.
        f.FillLoesch()
        Assert.Equal(1, Schleife(f, 3)("Loesch"))
        Assert.False(Schleife(f, 3)("LoopVisible"))
        CallPrivate(f, "LoopProperties", 1L, 2, "Devices", True)
        C(f, "LSNStiche").Text = "2"
        ' Two stubs add two of the same item that LoopIconShowsItsCategory drops as a coupler.
        f.FillStiche(0)
        Assert.Equal(2, Anzahl(f, "F.01U.096.884", 2))
        Assert.Equal(2, Schleife(f, 2)("LoopStiche"))
        ' Text that is no number counts as 0 stubs when the box is entered, left or confirmed.
        Dim F2 As Object = GetPrivate(f, "Form2")
        ' Enter, then Leave, as focus moving into and out of the box would raise them.
        CallPrivate(F2, "LSNStiche_Enter", F2, EventArgs.Empty)
        C(f, "LSNStiche").Text = "abc"
        CallPrivate(F2, "LSNStiche_Leave", F2, EventArgs.Empty)
        Assert.Equal(0, Anzahl(f, "F.01U.096.884", 2))
        CallPrivate(F2, "LSNStiche_Enter", F2, EventArgs.Empty)
        C(f, "LSNStiche").Text = "1"
        ' Confirming with Enter applies the typed count without leaving the box.
        CallPrivate(F2, "LSNStiche_KeyDown", F2, New KeyEventArgs(Keys.Enter))
        Assert.Equal(1, Anzahl(f, "F.01U.096.884", 2))
        C(f, "LSNStiche").Text = "abc"
        CallPrivate(F2, "LSNStiche_KeyDown", F2, New KeyEventArgs(Keys.Enter))
        Assert.Equal(0, Schleife(f, 2)("LoopStiche"))
    End Sub

    <Fact>
    Public Sub NACRMHAndUGM()
        Dim f = Start()
        ' The three modules in slots 4, 5 and 6 become loops 3, 4 and 5, the loops checked below.
        Drop(f, 3, "9.000.000.102", 4)
        Drop(f, 3, "9.000.000.103", 5)
        Drop(f, 3, "9.000.000.105", 6)
        CallPrivate(f, "ZentraleProperties", 1L, True, 4)
        Assert.True(C(f, "NacPanel").Visible)
        ' A NAC current of 100 with zone 1 ticked gives loop 3 AuxExtraCZM 1 and alarm aux 107.6.
        C(f, "NAC1").Text = "100"
        C(f, "Zone1Check").Checked = True
        Assert.Equal(1, Schleife(f, 3)("AuxExtraCZM"))
        Assert.Equal(107.6F, CSng(Schleife(f, 3)("AlarmstromAux")), 3)
        CallPrivate(f, "ZentraleProperties", 1L, True, 5)
        C(f, "Feedback").Checked = True
        Assert.Equal(6.0F, CSng(Schleife(f, 4)("RuhestromAux")))
        CallPrivate(f, "ZentraleProperties", 1L, True, 6)
        Assert.True(C(f, "UGMPanel").Visible)
        C(f, "UGM2").Checked = True
        Assert.Equal(3.0F, CSng(Schleife(f, 5)("Ruhestrom")))
    End Sub

    <Fact>
    Public Sub CountGoesUpAndDownAndTheLastUnitGoes()
        Dim f = Start()
        ' Adding to a loop that already holds the ID raises the count in its existing row: 2
        ' becomes 3.
        CallPrivate(f, "AddProduct", 1L, 2, Det, "Melder")
        Assert.Equal(3, Anzahl(f, Det, 2))
        Assert.Equal(3, Schleife(f, 2)("Devices"))
        For i As Integer = 1 To 3
            CallPrivate(f, "RemoveProduct", 1L, 2, Det)
        Next
        ' When the count reaches 0, the row is taken out of tMelder rather than kept at 0.
        Assert.Equal(0, New DataView(GetPrivate(f, "tMelder"), "Loop = 2", "", DataViewRowState.CurrentRows).Count)
        Assert.Equal(0, Schleife(f, 2)("Devices"))
        ' Removing an ID that is no longer on the loop changes nothing, and Devices does not drop
        ' below 0.
        CallPrivate(f, "RemoveProduct", 1L, 2, Det)
        Assert.Equal(0, Schleife(f, 2)("Devices"))
    End Sub

    <Fact>
    Public Sub ChildPartsComeAndGoWithTheirParent()
        Dim f = Start()
        ' Loop 0 is panel level. The parent ID brings two of the child part, and removing its
        ' children takes both.
        CallPrivate(f, "AddChildProducts", 1L, 0, "4.998.137.289")
        Assert.Equal(2, Anzahl(f, "4.998.153.244"))
        CallPrivate(f, "RemoveChildProducts", 1L, 0, "4.998.137.289")
        Assert.Equal(0, Anzahl(f, "4.998.153.244"))
    End Sub

    <Fact>
    Public Sub LoopAboveMaxDevicesIsInvalid()
        Dim f = Start()
        ' With a limit of 3, the fourth device makes the loop invalid. Three devices are still
        ' valid, so the limit itself is allowed.
        SetPrivate(f, "maxDevices", 3)
        CallPrivate(f, "AddProduct", 1L, 2, Det, "Melder")
        Assert.True(Schleife(f, 2)("Loopvalid"))
        CallPrivate(f, "AddProduct", 1L, 2, Det, "Melder")
        Assert.False(Schleife(f, 2)("Loopvalid"))
        CallPrivate(f, "RemoveProduct", 1L, 2, Det)
        Assert.True(Schleife(f, 2)("Loopvalid"))
    End Sub

    <Fact>
    Public Sub ModuleWithoutFreeSlotIsRefused()
        Dim f = Start()
        Dim n As Integer
        ' Copying goes on until a copy adds no module, when no slot is free. Past 50 modules the
        ' loop stops.
        Do
            n = Anzahl(f, "4.998.137.277")
            CallPrivate(f, "CopyLoop", 1, 2)
        Loop Until Anzahl(f, "4.998.137.277") = n Or n > 50
        Assert.True(n < 50)
        ' The refused copy adds no loop either, so loops and modules stay equal in number.
        Assert.Equal(n, New DataView(GetPrivate(f, "tLoops"), "LoopType = 'LSN 0300 A'", "", DataViewRowState.CurrentRows).Count)
    End Sub

    ''' <summary>Form2 under Mono: Enter keeps a typed name, Delete zeroes a count, the bound figures follow at once.</summary>
    <Fact>
    Public Sub Form2EditsReachTheDataAndTheFigures()
        Dim f = Start()
        Dim F2 As Object = GetPrivate(f, "Form2")
        CallPrivate(f, "LoopProperties", 1L, 2, "Devices", True)
        C(f, "LName").Text = "Hall A"
        ' A carriage return as the key press confirms the typed name.
        CallPrivate(F2, "LName_KeyPress", F2, New KeyPressEventArgs(vbCr))
        Assert.Equal("Hall A", Schleife(f, 2)("LoopName"))
        C(f, "LSNAUXR").Text = "100"
        CallPrivate(F2, "LSNAUXR_KeyPress", F2, New KeyPressEventArgs(vbCr))
        ' The bound label shows the new aux current at once, with two decimals.
        Assert.Equal("100.00", C(f, "RuhestromAux").Text)
        Dim grid As DataGrid = C(f, "DataGrid1")
        grid.CurrentCell = New DataGridCell(0, 0)
        ' The handler gets the Melder column's edit box as sender, as it does from the grid.
        ' Delete sets the current row's count to 0.
        CallPrivate(f, "Grid_KeyDown", CType(grid.TableStyles("Melder").GridColumnStyles(0), DataGridTextBoxColumn).TextBox, New KeyEventArgs(Keys.Delete))
        Assert.Equal(0, Anzahl(f, Det, 2))
        Assert.Equal(0, Schleife(f, 2)("Devices"))
        Assert.Equal("0.00", C(f, "Ruhestrom").Text)

        ' A count typed into the cell and left by closing the window, without Enter.
        grid.CurrentCell = New DataGridCell(0, 0)
        Dim cell As TextBox = CType(grid.TableStyles("Melder").GridColumnStyles(0), DataGridTextBoxColumn).TextBox
        ' The edit box is showing, so the cell is in edit mode when text is typed.
        Assert.True(cell.Visible)
        cell.Text = "4"
        ' Closing the window commits the typed 4, so the count, Devices and the current label all
        ' follow without Enter.
        F2.Close()
        Assert.False(F2.Visible)
        Assert.Equal(4, Anzahl(f, Det, 2))
        Assert.Equal(4, Schleife(f, 2)("Devices"))
        Assert.NotEqual("0.00", C(f, "Ruhestrom").Text)
    End Sub

    ''' <summary>Clicks on the Hide column: each ticked row keeps Hide and HideAnzahl together and leaves the parts list.</summary>
    <Fact>
    Public Sub HideTicksStayAndLeaveThePartsList()
        Dim f = Start()
        CallPrivate(f, "ZentraleProperties", 1L, True, 0)
        Dim grid As DataGrid = C(f, "DataGrid1")
        Dim dv As DataView = grid.DataSource
        ' Each Point holds the column in X and the row in Y; rows 0 and 1 are the ones checked
        ' below.
        For Each Zelle As Point In {New Point(1, 0), New Point(1, 1), New Point(3, 2)}
            ' GetCellBounds takes the row first, so Y comes before X.
            Dim r As Rectangle = grid.GetCellBounds(Zelle.Y, Zelle.X)
            Dim m As New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
            ' Both down and up are sent at the cell's centre, which makes one whole click.
            CallPrivate(grid, "OnMouseDown", m)
            CallPrivate(grid, "OnMouseUp", m)
        Next
        ' GenerateSList builds dtStList, the parts list of panel 1. Hidden rows must be missing
        ' from it.
        CallPrivate(f, "GenerateSList", 1)
        For i As Integer = 0 To 1
            Assert.True(dv(i)("Hide"))
            Assert.Equal(dv(i)("MelderAnzahl"), dv(i)("HideAnzahl"))
            Assert.Empty(CType(GetPrivate(f, "dtStList"), DataTable).Select("MelderID = '" & dv(i)("MelderID") & "'"))
        Next
    End Sub

    ''' <summary>Form2's labels sit beside their own boxes; EN 54 marks only for ticked CZM lines; the extinguishing refusal says why.</summary>
    <Fact>
    Public Sub Form2LabelsAndEN54Marks()
        Dim f = Start()
        Drop(f, 3, "9.000.000.101", 4)
        ' CheckEN54 is Form1's own box, so it is read with GetPrivate rather than through C.
        GetPrivate(f, "CheckEN54").Checked = True
        CallPrivate(f, "ZentraleProperties", 1L, True, 4)
        For i As Integer = 1 To 4
            Assert.False(C(f, "EN54_" & i).Visible)
        Next
        C(f, "Line2").Checked = True
        Assert.True(C(f, "EN54_2").Visible)
        ' Each string holds a label, the box beside it and a word the label's text must contain,
        ' split on spaces.
        For Each p As String In {"Label4 BCAuxstromRuhe standby", "Label5 BCAuxstromAlarm alarm", "Label6 BCAuxunbuffered nbuffered", "Label12 LSNAUXR standby", "Label13 LSNAUXA alarm", "Label16 LSNGLT GLT"}
            Dim s() As String = p.Split(" "c)
            ' An equal Top puts the label on the same row as its box.
            Assert.Equal(C(f, s(1)).Top, C(f, s(0)).Top)
            Assert.Contains(s(2), C(f, s(0)).Text)
        Next
        Assert.Contains("without devices", CallPrivate(f, "TString", "F1LOESCH2"))
    End Sub

    ''' <summary>
    ''' Modules added while Form2's list is empty (a loop's couplers, none there): AddLoop adds the
    ''' loop module asked for, and an FPA 1200 panel (wall mounting) gets the cable of its two displays
    ''' and its own loop module, while the first panel's count stays.
    ''' </summary>
    <Fact>
    Public Sub ModulesAddedWhileTheListIsEmpty()
        ' A bare Form1 rather than Start, since the mounting must be chosen before the first panel
        ' is dropped.
        Dim f = StartForm1()
        CallPrivate(f, "MontageClicked", GetPrivate(f, "MontageWand"), EventArgs.Empty)
        Drop(f, 2, "")
        Drop(f, 4, "4.998.137.277", 3)
        ' Loop 2 has no couplers, so Form2's list is empty when AddLoop runs.
        CallPrivate(f, "LoopProperties", 1L, 2, "Koppler", True)
        ' AddLoop on panel 1 adds one of the loop module it is asked for, and an LSN 1500 A loop.
        CallPrivate(f, "AddLoop", 1, 1L)
        Assert.Equal(1, Anzahl(f, "4.998.137.278"))
        Assert.Single(CType(GetPrivate(f, "tLoops"), DataTable).Select("Zentrale = 1 AND LoopType = 'LSN 1500 A'"))
        Drop(f, 2, "F.01U.090.045FPA1200")
        ' Sorted by MelderID, so the two rows of panel 2 come in a fixed order.
        Dim dv As New DataView(GetPrivate(f, "tMelder"), "Zentrale = 2 AND Loop = 0 AND Art = 'Loops'", "MelderID", DataViewRowState.CurrentRows)
        Assert.Equal(2, dv.Count)
        Assert.Equal("4.998.137.265", dv(0)("MelderID"))
        Assert.Equal("4.998.137.277", dv(1)("MelderID"))
        ' Anzahl filters on panel 1, so this is the first panel's own count, still 1.
        Assert.Equal(1, Anzahl(f, "4.998.137.277"))
    End Sub

    ''' <summary>The bulk fill goes on with the loop it fills: a full loop hands the next device to a new loop.</summary>
    <Fact>
    Public Sub BulkFillOpensANewLoopWhenItsLoopIsFull()
        Dim f = Start()
        CallPrivate(f, "CopyLoop", 1, 2)
        CallPrivate(f, "CopyLoop", 1, 2)
        Dim dv As New DataView(GetPrivate(f, "tLoops"), "LoopType = 'LSN 0300 A'", "LoopNR", DataViewRowState.CurrentRows)
        ' The middle loop is over the limit, so the fill uses the first loop (2).
        SetPrivate(f, "maxDevices", 3)
        CallPrivate(f, "AddProduct", 1L, dv(1)("LoopNR"), Det, "Melder")
        CallPrivate(f, "AddProduct", 1L, dv(1)("LoopNR"), Det, "Melder")
        ' The panel's rows in Form2's list, where the fill's AddLoop finds the loop module.
        CallPrivate(f, "ZentraleProperties", 1L, False, 0)
        ' Two units are placed. The first takes loop 2 from 2 to 3, its limit, and the next opens
        ' a new loop. That loop sorts last by LoopNR and holds 1.
        f.FillLoops(1, Det, 2, "Melder")
        Assert.Equal(3, Anzahl(f, Det, 2))
        Assert.True(Schleife(f, 2)("Loopvalid"))
        Assert.Equal(4, dv.Count)
        Assert.Equal(1, Anzahl(f, Det, dv(3)("LoopNR")))
    End Sub

    ''' <summary>Tab in Form2's grid moves to the next cell.</summary>
    <Fact>
    Public Sub TabMovesToTheNextCell()
        Dim f = Start()
        CallPrivate(f, "LoopProperties", 1L, 2, "Devices", True)
        Dim grid As DataGrid = C(f, "DataGrid1")
        grid.CurrentCell = New DataGridCell(0, 0)
        ' ProcessDialogKey returns True when the grid handles the key itself.
        Assert.True(CallPrivate(grid, "ProcessDialogKey", Keys.Tab))
        Assert.NotEqual(New DataGridCell(0, 0), grid.CurrentCell)
    End Sub
End Class

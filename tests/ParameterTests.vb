''' <summary>
''' The parameter page (shared/JOBS.md 22-27) and the cable-length calculator (74-76), with the
''' battery and housing parts the panels get from them.
''' </summary>
Public Class ParameterTests

    ''' <summary>
    ''' Returns the member as Object, so callers can use .Text, .Checked or .GetError on it
    ''' late-bound, without casting to the control type.
    ''' </summary>
    Private Function Ctl(ByVal f As Object, ByVal name As String) As Object
        Return GetPrivate(f, name)
    End Function

    ''' <summary>
    ''' The project's settings live in the first row of tProject; indexing row 0 throws if that
    ''' table is empty.
    ''' </summary>
    Private Function Project(ByVal f As Object) As DataRow
        Return CType(GetPrivate(f, "tProject"), DataTable).Rows(0)
    End Function

    ' One panel with a quiescent load of mA (500 unless told), placed through the program's own AddZentrale.
    Private Function PanelWithLoad(ByVal f As Object, Optional ByVal mA As Integer = 500) As Long
        ' The panel comes from AddZentrale, so it carries whatever parts the program places on a
        ' new panel; the load row below is added beside them at Loop 0.
        Dim zID As Long = f.AddZentrale(0)
        Dim t As DataTable = GetPrivate(f, "tMelder")
        Dim r As DataRow = t.NewRow
        r("MelderID") = "LOAD" : r("MelderName") = "LOAD" : r("MelderText") = "LOAD" : r("Art") = "Zubehör"
        r("Zentrale") = zID : r("Loop") = 0 : r("MelderAnzahl") = 1
        ' Aux currents are zero, so the panel's load is just the mA passed in, quiescent and alarm
        ' alike.
        r("Ruhestrom") = mA : r("Alarmstrom") = mA : r("RuhestromAux") = 0 : r("AlarmstromAux") = 0
        r("Hide") = False : r("HideAnzahl") = 0
        t.Rows.Add(r)
        Return zID
    End Function

    ' The load row PanelWithLoad placed on panel zID.
    Private Function LoadRow(ByVal f As Object, ByVal zID As Long) As DataRow
        ' zID is numeric, so it goes into the filter unquoted; indexing (0) throws if no LOAD row
        ' was placed on that panel.
        Return CType(GetPrivate(f, "tMelder"), DataTable).Select("Zentrale = " & zID & " AND MelderID = 'LOAD'")(0)
    End Function

    ' Count of ID on panel zID outside the loops (0 if absent).
    Private Function Anzahl(ByVal f As Object, ByVal zID As Long, ByVal ID As String) As Integer
        ' Loop = 0 selects the panel's own parts outside any loop; if several rows match, only the
        ' first row's count is read.
        Dim rows() As DataRow = CType(GetPrivate(f, "tMelder"), DataTable).Select("Zentrale = " & zID & " AND Loop = 0 AND MelderID = '" & ID & "'")
        If rows.Length = 0 Then Return 0
        Return rows(0)("MelderAnzahl")
    End Function

    <Fact>
    Public Sub StandbyAndAlarmTimesSetTheBatteryFigures()
        Dim f = StartForm1()
        PanelWithLoad(f)
        Ctl(f, "BatVarAh").Text = "24"
        Ctl(f, "StandbyText").Text = "30"
        Ctl(f, "AlarmText").Text = "30"
        Assert.Equal(30, GetPrivate(f, "tStandby"))
        Assert.Equal(30, GetPrivate(f, "tAlarm"))
        ' Index 0 is the first, and here the only, panel.
        Dim shortTime As Integer = GetPrivate(f, "Batteries")(0)
        ' The 500 mA alone need 15 Ah for 30 h and 36 Ah for 72 h.
        Assert.True(shortTime >= 1)

        Ctl(f, "StandbyText").Text = "72"
        ' The typed text is stored as it stands, as the string "72", in the project row.
        Assert.Equal("72", Project(f)("ProjectStandby"))
        ' 36 Ah is more than the 24 Ah set above, while 15 Ah is less, so the battery figure must
        ' rise above the 30 h value.
        Assert.True(GetPrivate(f, "Batteries")(0) > shortTime)
    End Sub

    <Fact>
    Public Sub EachPanelGetsItsOwnBatteryParts()
        Dim f = StartForm1()
        Dim z1 As Long = PanelWithLoad(f, 1000)
        Dim z2 As Long = PanelWithLoad(f, 1000)
        ' 1000 mA for 30 h need four 12 Ah batteries, two battery modules, on both panels.
        Ctl(f, "BatVarAh").Text = "12"
        Assert.Equal(2, Anzahl(f, z1, "F.01U.081.384"))
        ' Panel 2 has the same 1000 mA load, so its own count comes out the same, independently of
        ' panel 1.
        Assert.Equal(2, Anzahl(f, z2, "F.01U.081.384"))

        ' 10 A on panel 1 need more than 16 batteries; panel 2 is not overloaded by that.
        LoadRow(f, z1)("Ruhestrom") = 10000
        ' The row is edited behind the form's back, so CalcBatteries is run afterwards to take in
        ' the new 10000 mA.
        Answer(Sub() CallPrivate(f, "CalcBatteries", True))
        ' Overload is indexed by panel position: 0 is z1, 1 is z2.
        Assert.True(GetPrivate(f, "Overload")(0))
        Assert.False(GetPrivate(f, "Overload")(1))

        ' A wall panel with three extensions whose load grows to 2500 mA: four 24 Ah batteries,
        ' two brackets.
        Dim g = StartForm1()
        CallPrivate(g, "MontageClicked", Ctl(g, "MontageWand"), EventArgs.Empty)
        ' A zero load first, so the extensions are added before any battery is needed and no
        ' bracket is placed yet.
        Dim zw As Long = PanelWithLoad(g, 0)
        ' Set before ZentraleErweitern, as every call to it in these tests does.
        SetPrivate(g, "MarkContextZentrale", True)
        For i As Integer = 1 To 3
            g.ZentraleErweitern(zw)
        Next
        Assert.Equal(0, Anzahl(g, zw, "4.998.153.244"))
        LoadRow(g, zw)("Ruhestrom") = 2500
        CallPrivate(g, "CalcBatteries", False)
        Assert.Equal(4, GetPrivate(g, "Batteries")(0))
        Assert.Equal(2, Anzahl(g, zw, "4.998.153.244"))
    End Sub

    <Fact>
    Public Sub DINFrontPlatesFollowRedundancyExtensionsAndTheDINBox()
        Dim f = StartForm1()
        Dim z1 As Long = f.AddZentrale(0)
        Dim z2 As Long = f.AddZentrale(0)
        Dim DIN As CheckBox = GetPrivate(GetPrivate(f, "Form2"), "DIN")
        ' DIN on panel 2 swaps its 4.998.137.296 for 4.998.139.490; the redundant supply and an
        ' extension add one more each and take it away again.
        CallPrivate(f, "ZentraleProperties", z2, False, 0)
        f.SwitchDINcheck()
        Assert.Equal(1, Anzahl(f, z2, "4.998.139.490"))
        f.SwitchRedundanz(1)
        Assert.Equal(2, Anzahl(f, z2, "4.998.139.490"))
        f.SwitchRedundanz(0)
        Assert.Equal(1, Anzahl(f, z2, "4.998.139.490"))
        SetPrivate(f, "MarkContextZentrale", True)
        f.ZentraleErweitern(z2)
        Assert.Equal(2, Anzahl(f, z2, "4.998.139.490"))
        f.ZentraleVerkleinern(z2)
        Assert.Equal(1, Anzahl(f, z2, "4.998.139.490"))

        ' SwitchFlush on panel 1, now shown: the DIN box swaps its 4.998.137.296 for
        ' F.01U.512.514 and back.
        CallPrivate(f, "ZentraleProperties", z1, False, 0)
        ' SwitchFlush reads the box as it is, so the box is ticked directly before the call.
        DIN.Checked = True
        f.SwitchFlush()
        Assert.Equal(1, Anzahl(f, z1, "F.01U.512.514"))
        Assert.Equal(0, Anzahl(f, z1, "4.998.137.296"))
        DIN.Checked = False
        f.SwitchFlush()
        Assert.Equal(0, Anzahl(f, z1, "F.01U.512.514"))
        Assert.Equal(1, Anzahl(f, z1, "4.998.137.296"))
        ' Panel 2 still holds the one plate it kept after ZentraleVerkleinern, so switching panel
        ' 1 left panel 2 alone.
        Assert.Equal(1, Anzahl(f, z2, "4.998.139.490"))
    End Sub

    <Fact>
    Public Sub ALetterInStandbyShowsTheErrorMarkAndBlocksTheStepMenuUntilCorrected()
        Dim f = StartForm1()
        Dim box As TextBox = Ctl(f, "StandbyText")
        Dim errors As Object = Ctl(f, "ErrorProvider1")
        ' "3x" cannot be read as a number, so tStandby keeps its earlier 30.
        box.Text = "3x"
        Assert.NotEqual("", errors.GetError(box))
        Assert.True(GetPrivate(f, "ParameterError"))
        Assert.Equal(30, GetPrivate(f, "tStandby"))

        ' A valid number clears the mark and the flag and is taken into tStandby.
        box.Text = "36"
        Assert.Equal("", errors.GetError(box))
        Assert.False(GetPrivate(f, "ParameterError"))
        Assert.Equal(36, GetPrivate(f, "tStandby"))
    End Sub

    <Fact>
    Public Sub BatteryBoxesTickOneAtATimeAndFreeAhMustBeANumber()
        Dim f = StartForm1()
        ' The clicked box is passed as sender; its Ah figure, 12, is written into the free field.
        CallPrivate(f, "AHClicked", Ctl(f, "Bat12Ah"), EventArgs.Empty)
        Assert.Equal("12", Ctl(f, "BatVarAh").Text)
        Assert.True(Ctl(f, "Bat12Ah").Checked)
        Assert.False(Ctl(f, "Bat24Ah").Checked)
        Assert.False(Ctl(f, "Bat40Ah").Checked)

        ' 17 Ah matches none of the boxes, so all of them are unticked.
        Ctl(f, "BatVarAh").Text = "17"
        Assert.False(Ctl(f, "Bat12Ah").Checked)
        Ctl(f, "BatVarAh").Text = ""
        Assert.NotEqual("", Ctl(f, "ErrorProvider1").GetError(Ctl(f, "BatVarAh")))
        Assert.True(GetPrivate(f, "ParameterError"))
        ' Typing a value that one box stands for ticks that box again.
        Ctl(f, "BatVarAh").Text = "24"
        Assert.False(GetPrivate(f, "ParameterError"))
        Assert.True(Ctl(f, "Bat24Ah").Checked)
    End Sub

    <Fact>
    Public Sub DiameterAndCrossSectionArePairedAndTheDiameterIsTheProjectCable()
        Dim f = StartForm1()
        Dim ld As TextBox = Ctl(f, "LDText")
        Dim lq As TextBox = Ctl(f, "LQText")
        ' The field with focus is the one being typed; the other is derived from it. For d = 1.0,
        ' π/4 × 1.0² = 0.785, shown as "0.79".
        f.ActiveControl = ld
        ld.Text = "1.0"
        Assert.Equal("0.79", lq.Text)
        Assert.Equal(1.0, CDbl(Project(f)("ProjectCable")), 3)

        f.ActiveControl = lq
        ' From 0.5 mm², d = √(4 × 0.5 / π) = 0.798, shown as "0.80"; the derived diameter is still
        ' what goes into ProjectCable.
        lq.Text = "0.5"
        Assert.Equal("0.80", ld.Text)
        Assert.Equal(0.8, CDbl(Project(f)("ProjectCable")), 3)
    End Sub

    <Fact>
    Public Sub CountryRulesTickOneBoxAndShowTheirText()
        Dim f = StartForm1()
        CallPrivate(f, "VOClicked", Ctl(f, "VorschriftenGB"), EventArgs.Empty)
        Assert.Equal(2, GetPrivate(f, "CountrySpec"))
        Assert.True(Ctl(f, "VorschriftenGB").Checked)
        Assert.False(Ctl(f, "VorschriftenEMEA").Checked)
        Assert.Equal(f.TString("InfoGB"), Ctl(f, "VorschriftenInfo").Text)
        Assert.NotEqual(f.TString("InfoEMEA"), f.TString("InfoGB"))

        ' The handler is given Nothing for its EventArgs, so it works from the sender alone; BE
        ' gives CountrySpec 3 and unticks GB.
        CallPrivate(f, "VOClicked", Ctl(f, "VorschriftenBE"), Nothing)
        Assert.Equal(3, GetPrivate(f, "CountrySpec"))
        Assert.False(Ctl(f, "VorschriftenGB").Checked)
    End Sub

    <Fact>
    Public Sub PanelLanguageAndMPCChooseTheControllerOfPlacedPanels()
        Dim f = StartForm1()
        Dim zID As Long = f.AddZentrale(0)
        Dim melder As DataTable = GetPrivate(f, "tMelder")
        ' PanelController is read afresh on each call, so after a switch the lambda counts the new
        ' controller.
        Dim Controllers = Function() melder.Select("Zentrale = " & zID & " AND Loop = 0 AND MelderID = '" & GetPrivate(f, "PanelController") & "' AND MelderAnzahl > 0").Length

        CallPrivate(f, "PCClicked", Ctl(f, "CheckMPCB"), EventArgs.Empty)
        Dim first As String = GetPrivate(f, "PanelController")
        Assert.Equal(1, Controllers())

        ' Changing the language changes the controller and swaps it on the placed panel, keeping
        ' one.
        Ctl(f, "LanguageSelect").SelectedIndex = 4
        Dim second As String = GetPrivate(f, "PanelController")
        Assert.NotEqual(first, second)
        Assert.Equal(1, Controllers())
        Assert.Equal(0, melder.Select("Zentrale = " & zID & " AND MelderID = '" & first & "' AND MelderAnzahl > 0").Length)
        Assert.Equal(4, Project(f)("ProjectMPC"))

        ' Without a sender (LoadSettings) nothing changes.
        CallPrivate(f, "PCClicked", Nothing, Nothing)
        Assert.Equal(second, GetPrivate(f, "PanelController"))
    End Sub

    <Fact>
    Public Sub CalculatorGivesNetworkAndKeypadCableLengthsAndConvertsDiameters()
        Dim f = StartForm1()
        CallPrivate(f, "LineCalcButtonClicked", Ctl(f, "LineCalcButton"), EventArgs.Empty)
        Dim calc As Form = Ctl(f, "Form_calc")
        ' Lets the calculator window finish showing before its fields are set.
        Application.DoEvents()

        ' Diameter has focus, so the cross-section follows it: π/4 × 0.8² = 0.50265, shown as
        ' "0.503".
        calc.ActiveControl = Ctl(calc, "cDiameter")
        Ctl(calc, "cDiameter").Text = "0.8"
        Assert.Equal("0.503", Ctl(calc, "cCross").Text)

        ' Ring of 2 panels, copper, 0.5 mm²: 1478000000 / (25118 × 37 / 0.5) = 795.2 m.
        Ctl(calc, "cCross").Text = "0.5"
        CallPrivate(calc, "btnCalcCANBUS_Click", Nothing, EventArgs.Empty)
        Assert.Equal("795.2 m", Ctl(calc, "cLength").Text)

        ' Keypad line: 434 m per mm².
        calc.ActiveControl = Ctl(calc, "pCross")
        Ctl(calc, "pCross").Text = "1.5"
        ' √(4 × 1.5 / π) = 1.382 mm.
        Assert.Equal("1.382", Ctl(calc, "pDiameter").Text)
        ' 434 × 1.5 = 651.0 m.
        CallPrivate(calc, "btnCalcFMR_Click", Nothing, EventArgs.Empty)
        Assert.Equal("651.0 m", Ctl(calc, "pLength").Text)
        calc.Hide()
    End Sub

End Class

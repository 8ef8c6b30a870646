''' <summary>
''' The parameter page (shared/JOBS.md 22-27) and the cable-length calculator (74-76).
''' </summary>
Public Class ParameterTests

    Private Function Ctl(ByVal f As Object, ByVal name As String) As Object
        Return GetPrivate(f, name)
    End Function

    Private Function Project(ByVal f As Object) As DataRow
        Return CType(GetPrivate(f, "tProject"), DataTable).Rows(0)
    End Function

    ' One panel with a 500 mA quiescent load, placed through the program's own AddZentrale.
    Private Function PanelWithLoad(ByVal f As Object) As Long
        Dim zID As Long = f.AddZentrale(0)
        Dim t As DataTable = GetPrivate(f, "tMelder")
        Dim r As DataRow = t.NewRow
        r("MelderID") = "LOAD" : r("MelderName") = "LOAD" : r("MelderText") = "LOAD" : r("Art") = "Zubehör"
        r("Zentrale") = zID : r("Loop") = 0 : r("MelderAnzahl") = 1
        r("Ruhestrom") = 500 : r("Alarmstrom") = 500 : r("RuhestromAux") = 0 : r("AlarmstromAux") = 0
        r("Hide") = False : r("HideAnzahl") = 0
        t.Rows.Add(r)
        Return zID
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
        Dim shortTime As Integer = GetPrivate(f, "Batteries")(0)
        ' The 500 mA alone need 15 Ah for 30 h and 36 Ah for 72 h.
        Assert.True(shortTime >= 1)

        Ctl(f, "StandbyText").Text = "72"
        Assert.Equal("72", Project(f)("ProjectStandby"))
        Assert.True(GetPrivate(f, "Batteries")(0) > shortTime)
    End Sub

    <Fact>
    Public Sub ALetterInStandbyShowsTheErrorMarkAndBlocksTheStepMenuUntilCorrected()
        Dim f = StartForm1()
        Dim box As TextBox = Ctl(f, "StandbyText")
        Dim errors As Object = Ctl(f, "ErrorProvider1")
        box.Text = "3x"
        Assert.NotEqual("", errors.GetError(box))
        Assert.True(GetPrivate(f, "ParameterError"))
        Assert.Equal(30, GetPrivate(f, "tStandby"))

        box.Text = "36"
        Assert.Equal("", errors.GetError(box))
        Assert.False(GetPrivate(f, "ParameterError"))
        Assert.Equal(36, GetPrivate(f, "tStandby"))
    End Sub

    <Fact>
    Public Sub BatteryBoxesTickOneAtATimeAndFreeAhMustBeANumber()
        Dim f = StartForm1()
        CallPrivate(f, "AHClicked", Ctl(f, "Bat12Ah"), EventArgs.Empty)
        Assert.Equal("12", Ctl(f, "BatVarAh").Text)
        Assert.True(Ctl(f, "Bat12Ah").Checked)
        Assert.False(Ctl(f, "Bat24Ah").Checked)
        Assert.False(Ctl(f, "Bat40Ah").Checked)

        Ctl(f, "BatVarAh").Text = "17"
        Assert.False(Ctl(f, "Bat12Ah").Checked)
        Ctl(f, "BatVarAh").Text = ""
        Assert.NotEqual("", Ctl(f, "ErrorProvider1").GetError(Ctl(f, "BatVarAh")))
        Assert.True(GetPrivate(f, "ParameterError"))
        Ctl(f, "BatVarAh").Text = "24"
        Assert.False(GetPrivate(f, "ParameterError"))
        Assert.True(Ctl(f, "Bat24Ah").Checked)
    End Sub

    <Fact>
    Public Sub DiameterAndCrossSectionArePairedAndTheDiameterIsTheProjectCable()
        Dim f = StartForm1()
        Dim ld As TextBox = Ctl(f, "LDText")
        Dim lq As TextBox = Ctl(f, "LQText")
        f.ActiveControl = ld
        ld.Text = "1.0"
        Assert.Equal("0.79", lq.Text)
        Assert.Equal(1.0, CDbl(Project(f)("ProjectCable")), 3)

        f.ActiveControl = lq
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

        CallPrivate(f, "VOClicked", Ctl(f, "VorschriftenBE"), Nothing)
        Assert.Equal(3, GetPrivate(f, "CountrySpec"))
        Assert.False(Ctl(f, "VorschriftenGB").Checked)
    End Sub

    <Fact>
    Public Sub PanelLanguageAndMPCChooseTheControllerOfPlacedPanels()
        Dim f = StartForm1()
        Dim zID As Long = f.AddZentrale(0)
        Dim melder As DataTable = GetPrivate(f, "tMelder")
        Dim Controllers = Function() melder.Select("Zentrale = " & zID & " AND Loop = 0 AND MelderID = '" & GetPrivate(f, "PanelController") & "' AND MelderAnzahl > 0").Length

        CallPrivate(f, "PCClicked", Ctl(f, "CheckMPCB"), EventArgs.Empty)
        Dim first As String = GetPrivate(f, "PanelController")
        Assert.Equal(1, Controllers())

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
        Application.DoEvents()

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
        Assert.Equal("1.382", Ctl(calc, "pDiameter").Text)
        CallPrivate(calc, "btnCalcFMR_Click", Nothing, EventArgs.Empty)
        Assert.Equal("651.0 m", Ctl(calc, "pLength").Text)
        calc.Hide()
    End Sub

End Class

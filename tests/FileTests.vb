Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' Project files, default settings and exit, through Form1's own code: Open (LoadFile), Import
''' (ImportFile), Save (Speichern), New (top menu 3) and the Save-as-default button (the exit prompt: StartTests).
''' File names are handed over directly; a box the code shows on a refusal is answered by Answer.
''' </summary>
Public Class FileTests
    ''' <summary>
    ''' Every project and sheet file these tests write goes into this one folder under the temp
    ''' path, and ProjectFile overwrites a file of the same name, so tests reuse names such as first
    ''' or noproject without clearing the folder.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath, "quatalor-filetests")

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test, and
    ''' CreateDirectory does nothing when the folder already exists.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Dir)
    End Sub

    ''' <summary>A one-panel project file: panel, battery module, an LSN loop with 5 detectors.</summary>
    Private Function ProjectFile(ByVal name As String, Optional ByVal Standby As String = "30", Optional ByVal Standard As String = "EN", Optional ByVal Detector As String = "9.000.000.201") As String
        ' Device and loop rows share these current fields, all zero.
        Dim Zero As String = "<Ruhestrom>0</Ruhestrom><Alarmstrom>0</Alarmstrom><RuhestromAux>0</RuhestromAux><AlarmstromAux>0</AlarmstromAux>"
        ' One device row on panel 4, where lp is its loop number (0 for the panel's own parts, 7
        ' for the detectors) and n its count, so M(Detector, "DET-O W", "Melder", 7, 5) puts 5
        ' detectors on loop 7.
        Dim M As Func(Of String, String, String, Integer, Integer, String) = Function(id, kurz, art, lp, n) _
            "<Melder><MelderID>" & id & "</MelderID><MelderName>" & kurz & "</MelderName><Zentrale>4</Zentrale><Art>" & art & "</Art><Loop>" & lp & "</Loop><MelderAnzahl>" & n & "</MelderAnzahl>" & Zero & "<LSNi>false</LSNi><Hide>false</Hide><HideAnzahl>0</HideAnzahl><Out>false</Out></Melder>"
        ' One loop row on panel 4, where LoopVisible is true only when pos is above 1, so L(6,
        ' ..., 1, 0) gives false and L(7, ..., 3, 5) gives true with 5 devices.
        Dim L As Func(Of Integer, String, Integer, Integer, String) = Function(nr, typ, pos, n) _
            "<Loops><Zentrale>4</Zentrale><LoopNR>" & nr & "</LoopNR><LoopType>" & typ & "</LoopType><LoopName>" & typ & "</LoopName><Devices>" & n & "</Devices>" & Zero & "<LoopPosition>" & pos & "</LoopPosition><LoopVisible>" & (pos > 1).ToString.ToLower & "</LoopVisible><ModuleSlots>1</ModuleSlots><LSNi>false</LSNi><Loopvalid>true</Loopvalid>" &
            "<Melder>0</Melder><Koppler>0</Koppler><mMelder>0</mMelder><Signalgeber>0</Signalgeber><Zubehoer>0</Zubehoer><AuxExtraRuhe>0</AuxExtraRuhe><AuxExtraunbuffered>0</AuxExtraunbuffered><AuxExtraCZM>0</AuxExtraCZM><AuxExtraAlarm>0</AuxExtraAlarm><LoopDevicesLSNi>0</LoopDevicesLSNi><maxLength>0</maxLength><LoopSpannung>0</LoopSpannung><LoopSymmetrisch>false</LoopSymmetrisch><LoopSpannungAux>0</LoopSpannungAux><maxLengthAux>0</maxLengthAux><GLTLength>0</GLTLength><Loesch>0</Loesch><LoopATEX>false</LoopATEX><LoopStiche>0</LoopStiche></Loops>"
        ' Standby, Standard and Detector are the only parts a test can vary here, and the whole
        ' file is built as one line with no line breaks, which Edited relies on.
        Dim xml As String = "<?xml version=""1.0"" standalone=""yes""?><DSet>" &
            M("4.998.137.290", "CPH 0006 A", "Zentrale", 0, 1) & M("F.01U.081.384", "BCM-0000-B", "Interface", 0, 1) & M("F.01U.500.367", "BAT 0012 A", "Zubehör", 0, 1) &
            M("4.998.137.277", "LSN 0300 A", "Loops", 0, 1) & M(Detector, "DET-O W", "Melder", 7, 5) &
            L(6, "BCM-0000-B", 1, 0) & L(7, "LSN 0300 A", 3, 5) &
            "<Zentrale><ZentraleID>4</ZentraleID><ZentraleName>Haus A</ZentraleName><ZentraleArt>2</ZentraleArt><ZentraleLoops>1</ZentraleLoops><ZentraleErweiterungen>0</ZentraleErweiterungen><ZentraleRedundanz>0</ZentraleRedundanz><ZentraleNZZ>false</ZentraleNZZ><Zentralevalid>true</Zentralevalid><ZentraleFlush>false</ZentraleFlush><ZentraleLWL>0</ZentraleLWL><ZentraleVAS>false</ZentraleVAS></Zentrale>" &
            "<Project><ProjectID>0</ProjectID><ProjectName>Schule</ProjectName><ProjectText>Bau 2</ProjectText><ProjectStandby>" & Standby & "</ProjectStandby><ProjectAlarm>30</ProjectAlarm>" &
            "<ProjectVersion>2.22.0</ProjectVersion><ProjectCable>0.8</ProjectCable><ProjectStandard>" & Standard & "</ProjectStandard><ProjectMounting>Frame</ProjectMounting><ProjectSpec>1</ProjectSpec><ProjectMPC>0</ProjectMPC>" &
            "<ProjectMountingExtra>0</ProjectMountingExtra><ProjectMountingNZZ>0</ProjectMountingNZZ><ProjectMountingNET>1</ProjectMountingNET><ProjectMountingRing>1</ProjectMountingRing><ProjectFPA1200>0</ProjectFPA1200><ProjectEN54>1</ProjectEN54></Project></DSet>"
        ' The name comes without extension; .QUATALOR is appended here, and the full path is
        ' returned for LoadFile or ImportFile.
        Dim fn As String = Path.Combine(Dir, name & ".QUATALOR")
        File.WriteAllText(fn, xml)
        Return fn
    End Function

    ''' <summary>ProjectFile with every match of pattern replaced.</summary>
    Private Function Edited(ByVal name As String, ByVal pattern As String, ByVal replacement As String) As String
        Dim fn As String = ProjectFile(name)
        ' The file holds a single line, so in a pattern such as <Project>.*</Project> the dot,
        ' which matches no line break, still spans the whole element and the Project row is
        ' removed.
        File.WriteAllText(fn, Regex.Replace(File.ReadAllText(fn), pattern, replacement))
        Return fn
    End Function

    ''' <summary>
    ''' A table field of the form, looked up by its name and returned as a DataTable, so tests read
    ''' tZentrale, tLoops, tMelder and tProject directly.
    ''' </summary>
    Private Function T(ByVal f As QUATALOR.Form1, ByVal name As String) As DataTable
        Return GetPrivate(f, name)
    End Function

    ''' <summary>
    ''' The text and loop name are changed before saving, so the second form can only show them if
    ''' the saved file reflects the form and not merely the source file.
    ''' </summary>
    <Fact>
    Public Sub SavedProjectOpensAgainTheSame()
        Dim f = StartForm1()
        Assert.Empty(Answer(Sub() CallPrivate(f, "LoadFile", ProjectFile("source"))))
        GetPrivate(f, "ProjektBez").Text = "Schule Nord"
        T(f, "tLoops").Rows(0)("LoopName") = "Dach"
        Dim fn As String = Path.Combine(Dir, "saved.QUATALOR")
        File.Delete(fn)
        ' The file name is set directly, so Speichern writes to it without a dialog.
        SetPrivate(f, "QUATALORFilename", fn)
        CallPrivate(f, "Speichern", False)
        Assert.True(File.Exists(fn))
        ' fn already ends in .QUATALOR, so this fails if the save appends the extension a second
        ' time.
        Assert.False(File.Exists(fn & ".QUATALOR"))

        ' A separate Form1, so nothing read back can come from the first form's state.
        Dim g = StartForm1()
        Assert.Empty(Answer(Sub() CallPrivate(g, "LoadFile", fn)))
        For Each name As String In {"tZentrale", "tLoops", "tMelder"}
            Assert.Equal(T(f, name).Rows.Count, T(g, name).Rows.Count)
        Next
        Assert.Equal("Schule Nord", GetPrivate(g, "ProjektBez").Text)
        Assert.Equal("Bau 2", GetPrivate(g, "ProjektBezText").Text)
        Assert.Equal("Dach", T(g, "tLoops").Rows(0)("LoopName"))
        Assert.Equal("Haus A", T(g, "tZentrale").Rows(0)("ZentraleName"))
        ' 5 is the count M wrote for the detector on loop 7.
        Assert.Equal(5, T(g, "tMelder").Select("MelderID = '9.000.000.201'")(0)("MelderAnzahl"))
        Assert.Equal(CheckState.Checked, GetPrivate(g, "MontageNet").CheckState)
        ' The file has one panel, which gives one tab.
        Assert.Equal(1, GetPrivate(g, "TabControl1").TabPages.Count)
        Assert.EndsWith(fn, g.Text)
    End Sub

    <Fact>
    Public Sub FileOfTheOtherStandardIsRefused()
        Dim f = StartForm1()
        ' The form's standard is EN and this file's is VDS, so exactly one box, worded Wrong
        ' Standard, must appear and no panel or device rows may be read.
        Dim seen = Answer(Sub() CallPrivate(f, "LoadFile", ProjectFile("vds", Standard:="VDS")))
        Assert.Equal({"Wrong Standard"}, seen)
        Assert.Equal(0, T(f, "tZentrale").Rows.Count)
        Assert.Equal(0, T(f, "tMelder").Rows.Count)
    End Sub

    <Fact>
    Public Sub ImportAddsTheProjectAsANewTab()
        Dim f = StartForm1()
        ' Open and Import, started from another step, show the Panel step with its own title.
        Dim painted As String = Nothing
        ' Records the title each time a repaint touches the Balken6 area, so the assertion below
        ' can tell whether that bar was drawn with the current title.
        AddHandler f.Paint, Sub(s, e) If e.ClipRectangle.IntersectsWith(GetPrivate(f, "Balken6")) Then painted = GetPrivate(f, "sTitle")
        ' Moves to step 4 first, then loads; the DoEvents calls let pending paints run so painted
        ' holds the last drawn title, and afterwards XStep must be Zentrale.
        Dim fromOtherStep = Sub(load As Action)
                                GoToStep(f, 4)
                                Application.DoEvents()
                                load()
                                Application.DoEvents()
                                Assert.Equal("Zentrale", GetPrivate(f, "XStep"))
                                Assert.Equal(GetPrivate(f, "sTitle"), painted)
                            End Sub
        ' The boxes of the first load are not checked, only that the import shows none.
        fromOtherStep(Sub() Answer(Sub() CallPrivate(f, "LoadFile", ProjectFile("first"))))
        fromOtherStep(Sub() Assert.Empty(Answer(Sub() CallPrivate(f, "ImportFile", ProjectFile("second")))))
        Assert.Equal(2, T(f, "tZentrale").Rows.Count)
        Assert.Equal(2, GetPrivate(f, "TabControl1").TabPages.Count)
        ' The imported panel's own ID, 4, is already taken by the first panel, so it must get
        ' another.
        Dim z2 = T(f, "tZentrale").Rows(1)("ZentraleID")
        Assert.NotEqual(4, z2)
        ' Its LSN loop is likewise renumbered away from 7.
        Dim lsn = T(f, "tLoops").Select("Zentrale = " & z2 & " AND LoopType = 'LSN 0300 A'")(0)
        Assert.NotEqual(7, lsn("LoopNR"))
        Assert.Equal(2, T(f, "tLoops").Select("Zentrale = " & z2).Length)
        ' The 5 detectors are found under the new panel and the new loop number, so device rows
        ' are moved along with their loop.
        Assert.Equal(5, T(f, "tMelder").Select("Zentrale = " & z2 & " AND Loop = " & lsn("LoopNR"))(0)("MelderAnzahl"))
    End Sub

    <Fact>
    Public Sub ImportOfAMismatchingFileIsRefused()
        Dim f = StartForm1()
        Answer(Sub() CallPrivate(f, "LoadFile", ProjectFile("first")))
        ' The open design has standby 30 and this file 72, so the import must show exactly one box
        ' with the IMP1 text and add neither a panel row nor a tab.
        Dim seen = Answer(Sub() CallPrivate(f, "ImportFile", ProjectFile("standby72", Standby:="72")))
        Assert.Equal({CallPrivate(f, "TString", "IMP1")}, seen)
        Assert.Equal(1, T(f, "tZentrale").Rows.Count)
        Assert.Equal(1, GetPrivate(f, "TabControl1").TabPages.Count)
    End Sub

    <Fact>
    Public Sub ImportThatFailsKeepsTheDesignOpenBefore()
        Dim f = StartForm1()
        Answer(Sub() CallPrivate(f, "LoadFile", ProjectFile("first")))
        ' Detector rows before the imports; each failed import must leave this count, the single
        ' panel row and the single tab as they are.
        Dim melder As Integer = T(f, "tMelder").Rows.Count
        ' An empty Project table fails before the new tab is made; a detector row without its
        ' loop fails after the tab and the panel rows were added.
        For Each broken As String In {Edited("noproject", "<Project>.*</Project>", ""), Edited("noloop", "<Loop>7</Loop>", "")}
            Dim seen = Answer(Sub() CallPrivate(f, "ImportFile", broken))
            ' Other boxes may come first; only the last one has to be the ErrorFile text.
            Assert.Equal(CallPrivate(f, "TString", "ErrorFile"), seen.Last)
            Assert.Equal(1, T(f, "tZentrale").Rows.Count)
            Assert.Equal(1, GetPrivate(f, "TabControl1").TabPages.Count)
            Assert.Equal(melder, T(f, "tMelder").Rows.Count)
        Next
    End Sub

    <Fact>
    Public Sub OldBatteryModuleIsAdjustedOnYes()
        Dim f = StartForm1()
        ' The panel's module as older files name it; the file has no 4.998.137.261 row.
        Dim fn As String = Edited("oldbcm", "BCM-0000-B</LoopType>", "BCM 0000 A</LoopType>")
        ' accept:=True answers the question with Yes; the one box must be F1OLDBCM, and loop 6
        ' must then carry the current module name again.
        Dim seen = Answer(Sub() CallPrivate(f, "LoadFile", fn), accept:=True)
        Assert.Equal({CallPrivate(f, "TString", "F1OLDBCM")}, seen)
        Assert.Equal(1, T(f, "tZentrale").Rows.Count)
        Assert.Equal("BCM-0000-B", T(f, "tLoops").Select("LoopNR = 6")(0)("LoopType"))
    End Sub

    <Fact>
    Public Sub FirstSaveIntoAnEmptyProjectTableKeepsTheSettings()
        Dim f = StartForm1()
        ' A file without a Project row fails to load and leaves tProject empty.
        Answer(Sub() CallPrivate(f, "LoadFile", Edited("noproject", "<Project>.*</Project>", "")))
        Assert.Equal(0, T(f, "tProject").Rows.Count)
        ' Calls the mounting handler with MontageWand as sender, as a click on it would, and EN54
        ' must stay ticked; both settings are then saved while tProject has no rows.
        CallPrivate(f, "MontageClicked", GetPrivate(f, "MontageWand"), EventArgs.Empty)
        Assert.True(GetPrivate(f, "CheckEN54").Checked)
        Dim fn As String = Path.Combine(Dir, "firstsave.QUATALOR")
        File.Delete(fn)
        SetPrivate(f, "QUATALORFilename", fn)
        CallPrivate(f, "Speichern", False)

        Dim g = StartForm1()
        Assert.Empty(Answer(Sub() CallPrivate(g, "LoadFile", fn)))
        Assert.True(GetPrivate(g, "MontageWand").Checked)
        Assert.True(GetPrivate(g, "CheckEN54").Checked)
    End Sub

    <Fact>
    Public Sub NewClearsTheProjectBackToTheDefaults()
        Dim f = StartForm1()
        ' The default standby before anything is loaded; after New it must come back instead of
        ' the file's 72.
        Dim standby As String = GetPrivate(f, "StandbyText").Text
        Answer(Sub() CallPrivate(f, "LoadFile", ProjectFile("fornew", Standby:="72")))
        ' Clears the DataSet's change tracking; after that the New command is expected to show no
        ' box at all.
        GetPrivate(f, "DSet").AcceptChanges()
        ' 3 picks New among the top menu entries.
        SetPrivate(f, "TopMenuChoice", 3)
        Assert.Empty(Answer(Sub() CallPrivate(f, "TopMenuClicked")))
        Assert.Equal(0, T(f, "tZentrale").Rows.Count)
        Assert.Equal(0, T(f, "tMelder").Rows.Count)
        Assert.Equal("", GetPrivate(f, "ProjektBez").Text)
        Assert.Equal(standby, GetPrivate(f, "StandbyText").Text)
        Assert.Equal("", GetPrivate(f, "QUATALORFilename"))
    End Sub

    <Fact>
    Public Sub DefaultsSavedWithTheButtonComeBackAtTheNextStart()
        Dim f = StartForm1()
        ' The settings file the button writes and the next Form1 reads; its text is kept so
        ' Finally can restore it and later tests start from the same defaults.
        Dim setfname As String = GetPrivate(f, "setfname")
        ' Backslashes become slashes so the Windows-style path also opens where / is the
        ' separator.
        Dim before As String = File.ReadAllText(setfname.Replace("\", "/"))
        Try
            GetPrivate(f, "StandbyText").Text = "48"
            ' MICC, ticked on a frame-mounted panel.
            CallPrivate(f, "MontageExtraClicked", GetPrivate(f, "MontageMICC"), EventArgs.Empty)
            Assert.True(GetPrivate(f, "MontageRahmen").Checked)
            CallPrivate(f, "SaveButtonClicked", GetPrivate(f, "SaveButton"), EventArgs.Empty)
            ' A new Form1 reads the saved defaults when it starts.
            Dim g = StartForm1()
            Assert.Equal("48", GetPrivate(g, "StandbyText").Text)
            Assert.True(GetPrivate(g, "MontageMICC").Checked)
        Finally
            File.WriteAllText(setfname.Replace("\", "/"), before)
        End Try
    End Sub

    <Fact>
    Public Sub DeviceNoLongerInTheCatalogueIsZeroedAndExported()
        Dim f = StartForm1()
        ' Deleted first, so the sheet read below can only come from this load.
        Dim xls As String = Path.Combine(Dir, "legacy.XLS")
        File.Delete(xls)
        Dim seen = Answer(Sub() CallPrivate(f, "LoadFile", ProjectFile("legacy", Detector:="9.999.999.999")), accept:=True)
        ' Two boxes in this order: the discontinued notice, then the save dialog titled Save
        ' discontinued Products as Excel File.
        Assert.Equal({CallPrivate(f, "TString", "F1Discont"), "Save discontinued Products as Excel File"}, seen)
        ' The row stays in tMelder with its count set to 0.
        Assert.Equal(0, T(f, "tMelder").Select("MelderID = '9.999.999.999'")(0)("MelderAnzahl"))
        AssertSheetHoldsTheDevice(xls)
    End Sub

    <Fact>
    Public Sub DeviceNoLongerInTheCatalogueIsExportedOnImportIntoAProjectNeverSaved()
        Dim f = StartForm1()
        ProductTests.Drop(f, 2, "")
        ' Ticked to match ProjectMountingNET 1 in the imported file's Project row.
        GetPrivate(f, "MontageNet").Checked = True
        Dim xls As String = Path.Combine(Dir, "imported.XLS")
        File.Delete(xls)
        ' No project file has been opened or saved in this form, so the sheet's path is handed
        ' over through fileName.
        Dim seen = Answer(Sub() CallPrivate(f, "ImportFile", ProjectFile("legacyimport", Detector:="9.999.999.999")), accept:=True, fileName:=xls)
        Assert.Equal({CallPrivate(f, "TString", "F1Discont"), "Save discontinued Products as Excel File"}, seen)
        AssertSheetHoldsTheDevice(xls)
    End Sub

    ''' <summary>The sheet Discontinued_Products in xls, read back through the program's own OLE DB classes, holds the 5 detectors 9.999.999.999.</summary>
    Private Sub AssertSheetHoldsTheDevice(ByVal xls As String)
        ' The OLE DB types are looked up by name in Form1's assembly and used late-bound, so the
        ' sheet is read through the same classes the program wrote it with.
        Dim asm As Reflection.Assembly = GetType(QUATALOR.Form1).Assembly
        ' Those classes read only Data Source; Extended Properties is passed as a program would
        ' pass it.
        Dim conn As Object = Activator.CreateInstance(asm.GetType("System.Data.OleDb.OleDbConnection"), "Data Source=" & xls & ";Extended Properties=""Excel 8.0;HDR=YES""")
        Dim da As Object = Activator.CreateInstance(asm.GetType("System.Data.OleDb.OleDbDataAdapter"))
        ' Setting the command text turns [Discontinued_Products$] into the table
        ' Discontinued_Products.
        da.SelectCommand = Activator.CreateInstance(asm.GetType("System.Data.OleDb.OleDbCommand"), "SELECT * FROM [Discontinued_Products$]", conn)
        Dim ds As New DataSet
        da.Fill(ds, "Sheet")
        Assert.Equal(1, ds.Tables("Sheet").Rows.Count)
        ' SQLite returns integers as Int64, so the expected count is written 5L; a plain 5 would
        ' not equal the boxed Long.
        Assert.Equal(5L, ds.Tables("Sheet").Rows(0)("Pieces"))
        Assert.Equal("9.999.999.999", ds.Tables("Sheet").Rows(0)("TypeNumber"))
    End Sub
End Class

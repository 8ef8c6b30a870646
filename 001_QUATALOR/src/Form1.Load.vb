' Sets up the main window. Fonts are scaled by DPI, and the registry language code picks the
' thread culture, the product query, the standard and the control defaults. Bitmaps are loaded
' from embedded resources. The device, loop, panel and project tables are then built, Form2 fields
' are bound to their views, and grid styles are created whose columns depend on the language.
' NormPanel's controls are placed and their handlers attached only after SetDefault has run. Last,
' settings are read from a file or rewritten from defaults, and a file named on the command line
' is opened.
Imports System.Threading
Imports System.Globalization
Imports System.Drawing.Drawing2D

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on the form's Load event, before the window first appears, and works strictly top to
    ''' bottom. Sprache must be settled before the language-dependent grid columns are built, and
    ''' SetDefault must run before the project row and the settings default row are read.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        MainWindowText = "Fire System Designer " & QUATALORVersion
        Me.Text = MainWindowText


        ' Each size is divided by DPI and multiplied by 96. At DPI 96 the nominal size stays, so 6
        ' stays 6, while at DPI 144 it becomes 6 / 144 * 96 = 4. The larger the DPI value, the
        ' smaller the point size. DPI must already hold a non-zero value, since an infinite size
        ' makes the Font constructor throw.
        drawFontKlein = New Font("Arial", CSng(6 / DPI * 96.0), FontStyle.Regular)    'Fonts kreieren
        drawFontmini = New Font("Arial", CSng(7 / DPI * 96.0), FontStyle.Regular)    'Fonts kreieren
        drawFontminibold = New Font("Arial", CSng(7 / DPI * 96.0), FontStyle.Bold)    'Fonts kreieren
        drawFontTopMenu = New Font("Arial", CSng(8 / DPI * 96.0), FontStyle.Regular)    'Fonts kreieren
        drawFont = New Font("Arial", CSng(8 / DPI * 96.0), FontStyle.Regular)    'Fonts kreieren
        drawFontBold = New Font("Arial", CSng(8 / DPI * 96.0), FontStyle.Bold)
        ' The parts-list grid gets its 9-point font directly, instead of through a stored font
        ' field like the others.
        Stückliste.Font = New Font("Arial", CSng(9 / DPI * 96.0), FontStyle.Regular)
        drawFontMenuTitle = New Font("Arial", CSng(10 / DPI * 96.0), FontStyle.Bold)    'Fonts kreieren
        drawFontSubmenu = New Font("Arial", CSng(10 / DPI * 96.0), FontStyle.Regular)
        drawFontMittel = New Font("Arial", CSng(10 / DPI * 96.0), FontStyle.Regular)
        drawFontMittelBold = New Font("Arial", CSng(10 / DPI * 96.0), FontStyle.Bold)

        drawFontGrossBold = New Font("Arial", CSng(12 / DPI * 96.0), FontStyle.Bold)
        drawFontGross = New Font("Arial", CSng(12 / DPI * 96.0), FontStyle.Regular)
        drawFontHeadline = New Font("Arial", CSng(12 / DPI * 96.0), FontStyle.Bold)

        ' Only width 3 and the dashed style are set here; the pen's colour comes from wherever
        ' LoeschPen was created.
        LoeschPen.Width = 3
        LoeschPen.DashStyle = Drawing2D.DashStyle.Dash

        Dim errInfo As String
        errInfo = ""

        Dim rVal As String
        ' When no language value comes back, whatever RegValue left in errInfo is shown to the
        ' user before falling back to English.
        rVal = RegValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Ixdalin\QUATALOR", "Language", errInfo)
        ' A non-empty result is used unchanged as the language code, and LocalLanguage appends WL.
        ' So DE becomes DEWL, the same form as the word-list table names joined in the product
        ' queries below.
        If rVal <> "" Then
            Sprache = rVal
            LocalLanguage = rVal & "WL"
        Else
            MsgBox(errInfo)
            Sprache = "EN"
            LocalLanguage = "ENWL"
        End If
        ' CountrySpec starts at 1 for every language; the settings default row below also stores 1
        ' for Countryspec.
        CountrySpec = 1
        ' Only the exact code DE takes the German path. Every other code, IT or FR for example,
        ' falls into the English branch, gets the en-US culture and reads product names from ENWL.
        If Sprache = "DE" Then
            ' Passing False for useUserOverride makes both cultures ignore the user's own regional
            ' overrides, so formatting follows plain de-DE here and plain en-US below. For
            ' example, de-DE writes 1.5 as 1,5, which matters wherever values are formatted or
            ' parsed with the current culture.
            Thread.CurrentThread.CurrentUICulture = New CultureInfo("de", False)
            Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE", False)


            ' Product_Select joins each Products row by ID to its translated name and short text
            ' in DEWL. Because the join is inner, products without a DEWL row are left out of the
            ' result.
            Product_Select = "SELECT Products.ID, DEWL.Name, Products.Kurzname, Products.Bild, DEWL.Kurztext, Products.Langtext, Products.Kategorie_org, " _
            & "Products.Kategorie, Products.Ausschreibung, Products.Zulassungen, Products.Zubehör, Products.Loopart, Products.PDF, Products.Ruhestrom, " _
            & "Products.Alarmstrom, Products.Auxruhe, Products.Auxalarm, Products.Standard, Products.LSNi, Products.Vepos, Products.SortProducts FROM DEWL INNER JOIN Products ON DEWL.ID=Products.ID"
            ' Standard is copied into the project table's ProjectStandard column right after
            ' SetDefault, further down.
            Standard = "VDS"
            ' Norm3 is shown already checked and disabled, so on the German path the standard
            ' cannot be changed here. It shares its position with VorschriftenEMEA, which is
            ' hidden together with the other regulation choices.
            Norm3.Visible = True
            Norm3.Checked = True
            Norm3.Enabled = False
            VorschriftenEMEA.Visible = False
            VorschriftenGB.Visible = False
            VorschriftenBE.Visible = False
            VorschriftenInfo.Visible = False

            ' Mounting and battery choices are disabled and Wandmontage is False, so the German
            ' path starts with 40 Ah checked and no other battery selectable from these controls.
            MontageWand.Enabled = False
            MontageRahmen.Enabled = False
            MontageMICC.Visible = False
            Bat40Ah.Enabled = False
            Bat24Ah.Enabled = False
            Bat12Ah.Enabled = False
            BatVarAh.Enabled = False
            LanguageSelect.Enabled = False
            LanguageTextBox.Text = "Deutsch - Italienisch - Englisch"
            Wandmontage = False
            Bat40Ah.CheckState = CheckState.Checked
            ' maxDevices and PanelController receive the same values in both branches.
            maxDevices = 254
            PanelController = "4.998.137.257"
        Else
            Thread.CurrentThread.CurrentUICulture = New CultureInfo("en", False)
            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US", False)


            ' Same column list as the German query, joined against ENWL instead; it is used for
            ' every language other than DE.
            Product_Select = "SELECT Products.ID, ENWL.Name, Products.Kurzname, Products.Bild, ENWL.Kurztext, Products.Langtext, Products.Kategorie_org, " _
            & "Products.Kategorie, Products.Ausschreibung, Products.Zulassungen, Products.Zubehör, Products.Loopart, Products.PDF, Products.Ruhestrom, " _
            & "Products.Alarmstrom, Products.Auxruhe, Products.Auxalarm, Products.Standard, Products.LSNi, Products.Vepos, Products.SortProducts FROM ENWL INNER JOIN Products ON ENWL.ID=Products.ID"
            ' The English path uses standard EN and hides Norm3, so VorschriftenEMEA shows in its
            ' place. It also selects wall mounting and 24 Ah, disables 40 Ah and checks the EMEA
            ' regulation.
            Standard = "EN"
            Norm3.Visible = False
            MontageWand.Checked = True
            Wandmontage = True
            Bat24Ah.CheckState = CheckState.Checked
            Bat40Ah.Enabled = False
            VorschriftenEMEA.CheckState = CheckState.Checked
            maxDevices = 254
            LanguageTextBox.Text = "German - Italian - English"
            PanelController = "4.998.137.257"
        End If

        ' InitFirebase runs after the language is fixed and before the first TString lookup.
        InitFirebase()
        ' From here on captions come from TString keys, so every label set below follows the
        ' language chosen above.
        VorschriftenInfo.Text = TString("InfoEMEA")

        sProjektName = ""
        ' ImageList5 must hold at least seven images, because indexes 0 to 6 are cast to Bitmap; a
        ' shorter list throws ArgumentOutOfRangeException here.
        PanelDisplay = CType(ImageList5.Images(0), Bitmap)
        PanelSlots = CType(ImageList5.Images(1), Bitmap)
        PanelAkku = CType(ImageList5.Images(2), Bitmap)
        PanelAkkuBig = CType(ImageList5.Images(3), Bitmap)
        PanelADC = CType(ImageList5.Images(4), Bitmap)
        PanelADCLeer = CType(ImageList5.Images(5), Bitmap)
        PanelFMR = CType(ImageList5.Images(6), Bitmap)

        ' Each embedded image is looked up by the root namespace, a dot and its file name.
        ' GetManifestResourceStream returns Nothing for an unknown name, and building the Bitmap
        ' from Nothing then throws, which ends the rest of Load.
        Boschlogo_stream = executing_assembly.GetManifestResourceStream(my_namespace & ".Boschlogo.png")
        LogoIxdalin = New Bitmap(Boschlogo_stream)
        Boschlogo_stream.Close()

        Banner_stream = executing_assembly.GetManifestResourceStream(my_namespace & ".TopBar_colorclean.jpg")
        Banner = New Bitmap(Banner_stream)
        Banner_stream.Close()

        ' Banner_stream is reused for the second banner; the first stream was closed just above,
        ' so only the reference is replaced.
        Banner_stream = executing_assembly.GetManifestResourceStream(my_namespace & ".TopBar_blueclean.jpg")
        BannerBlue = New Bitmap(Banner_stream)
        Banner_stream.Close()

        Drucklogo_stream = executing_assembly.GetManifestResourceStream(my_namespace & ".Ixdalin_Logo_Big.jpg")
        DruckLogo = New Bitmap(Drucklogo_stream)
        Drucklogo_stream.Close()

        EXPIcon_stream = executing_assembly.GetManifestResourceStream(my_namespace & ".stecker_25px.png")
        EXPicon = New Bitmap(EXPIcon_stream)
        EXPIcon_stream.Close()

        WarnIcon_stream = executing_assembly.GetManifestResourceStream(my_namespace & ".warndreieck_25px.png")
        Warnicon = New Bitmap(WarnIcon_stream)
        WarnIcon_stream.Close()

        LSNIIcon_stream = executing_assembly.GetManifestResourceStream(my_namespace & ".lsni_25px.png")
        LSNIicon = New Bitmap(LSNIIcon_stream)
        LSNIIcon_stream.Close()

        OUTIcon_stream = executing_assembly.GetManifestResourceStream(my_namespace & ".outphased_30px.png")
        OUTIcon = New Bitmap(OUTIcon_stream)
        OUTIcon_stream.Close()

        ' The remaining icons and the magnifier use the same open, construct and close pattern,
        ' each stream closed right after its Bitmap is made.
        logo20_stream = executing_assembly.GetManifestResourceStream(my_namespace & ".21.jpg")
        Logo20 = New Bitmap(logo20_stream)
        logo20_stream.Close()

        lupe_stream = executing_assembly.GetManifestResourceStream(my_namespace & ".lupe_klein.png")
        Lupe = New Bitmap(lupe_stream)
        lupe_stream.Close()

        LoeschIcon_stream = executing_assembly.GetManifestResourceStream(my_namespace & ".warndreieck_25px_gelb.png")
        LoeschIcon = New Bitmap(LoeschIcon_stream)
        LoeschIcon_stream.Close()

        ' The window cannot be resized below 1024 by 768 pixels.
        Me.MinimumSize = New Size(1024, 768)

        ' Times are in milliseconds. A tip appears after 1 s and stays 5 s, and moving to another
        ' control shows its tip after 0.5 s. ShowAlways lets tips appear while the form is
        ' inactive. toolTip2, which carries the NormPanel tips, gets identical settings.
        toolTip1.AutoPopDelay = 5000
        toolTip1.InitialDelay = 1000
        toolTip1.ReshowDelay = 500
        toolTip1.ShowAlways = True

        toolTip2.AutoPopDelay = 5000
        toolTip2.InitialDelay = 1000
        toolTip2.ReshowDelay = 500
        toolTip2.ShowAlways = True

        'Beginn-Einstellungen DoubleBuffer und Styles

        Me.SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        ' With UserPaint and AllPaintingInWmPaint the form paints itself in one pass during
        ' WM_PAINT, and DoubleBuffer draws into an off-screen buffer first, which avoids flicker
        ' on redraw. Selectable False keeps the form itself from taking focus, and UpdateStyles
        ' applies the changed styles at once.
        Me.SetStyle(ControlStyles.Selectable, False)
        Me.UpdateStyles()


        'End-Einstellungen DoubleBuffer und Styles
        SchattenLinie.Width = 4
        ' Round start, end and dash caps give the 4-wide shadow line rounded ends.
        SchattenLinie.SetLineCap(LineCap.Round, LineCap.Round, DashCap.Round)

        ActiveMarker.Width = 5
        RedMarker.Width = 8

        ' Plan starts at 1000 by 1000 pixels; AllowDrop is switched on for it further down.
        Plan.Width = 1000
        Plan.Height = 1000
        ' PlanPanel and ListPanel share 256, 310, while NormPanel and DataPanel share 256, 290.
        ' StromPanel is moved again a few lines down to 0, 0, and that later position is the one
        ' it keeps.
        PlanPanel.Location = New Point(256, 310)
        TabControl1.Location = New Point(260, 285)
        TabControl1.TabPages(0).Text = TString("F2Label1") & " 1"
        NormPanel.Location = New Point(256, 290)
        NormPanel.Size = New Size(800, 600)
        ListPanel.BackColor = GrauHell.Color
        ListPanel.Location = New Point(256, 310)
        StromPanel.BackColor = GrauHell.Color
        StromPanel.Location = New Point(256, 310)
        ListBox1.BackColor = GrauHell.Color
        DataPanel.Location = New Point(256, 290)

        Plan.AllowDrop = True
        StromPanel.Location = New Point(0, 0)
        ZoomLabel.BackColor = GrauHell.Color
        ZoomFaktor = 1.0
        StandardLabel.BackColor = GrauHell.Color
        Loops = 0 'Anzahl Loops = 0
        XStep = "Zentrale"
        ' FillSubmenus runs before SubMenuClicked at the end of Load, which acts on the submenu
        ' state.
        FillSubmenus()
        ListBox1.Items.Clear()
        ListBox1.ItemHeight = 87
        ' Create a DataSet.


        DSet = New DataSet("DSet")
        ' DSet holds the working design tables built below. ImportSet is created empty alongside,
        ' and nothing is added to it here.
        ImportSet = New DataSet("ImportSet")

        ' Create DataTables.

        tMelder.Columns.Add(cMelderID)
        ' Columns appear in the order they are added. A DataColumn object can belong to only one
        ' table, so tLegacy, with the same 18-column layout, is given its own cL-prefixed column
        ' objects.
        tMelder.Columns.Add(cMelderName)
        tMelder.Columns.Add(cZentrale)
        tMelder.Columns.Add(cArt)
        tMelder.Columns.Add(cLoop)
        tMelder.Columns.Add(cMelderAnzahl)
        tMelder.Columns.Add(CRuheM)
        tMelder.Columns.Add(CAlarmM)
        tMelder.Columns.Add(cMelderText)
        tMelder.Columns.Add(CRuheMAux)
        tMelder.Columns.Add(CAlarmMAux)
        tMelder.Columns.Add(CMLSNi)
        tMelder.Columns.Add(CPLType)
        tMelder.Columns.Add(cXArt)
        tMelder.Columns.Add(cVepos)
        tMelder.Columns.Add(cHide)
        tMelder.Columns.Add(cHideAnzahl)
        tMelder.Columns.Add(cOut)

        ' DataTableCollection.Add throws if the DataSet already holds a table of the same name, so
        ' tMelder, tLegacy, tLoops, tZentrale and tProject must each carry a distinct TableName.
        DSet.Tables.Add(tMelder)

        ' Neue Tabelle für Legacy Unterstützung
        tLegacy.Columns.Add(cLMelderID)
        ' tLegacy mirrors tMelder column for column: ID, name, panel, type, loop, count, currents,
        ' text, LSNi, type code, XArt, VEPOS, hide fields and Out.
        tLegacy.Columns.Add(cLMelderName)
        tLegacy.Columns.Add(cLZentrale)
        tLegacy.Columns.Add(cLArt)
        tLegacy.Columns.Add(cLLoop)
        tLegacy.Columns.Add(cLMelderAnzahl)
        tLegacy.Columns.Add(CLRuheM)
        tLegacy.Columns.Add(CLAlarmM)
        tLegacy.Columns.Add(cLMelderText)
        tLegacy.Columns.Add(CLRuheMAux)
        tLegacy.Columns.Add(CLAlarmMAux)
        tLegacy.Columns.Add(CLMLSNi)
        tLegacy.Columns.Add(CLPLType)
        tLegacy.Columns.Add(cLXArt)
        tLegacy.Columns.Add(cLVepos)
        tLegacy.Columns.Add(cLHide)
        tLegacy.Columns.Add(cLHideAnzahl)
        tLegacy.Columns.Add(cLOut)

        DSet.Tables.Add(tLegacy)

        ' cLoopNR is configured before tLoops receives it. New loop rows then get 1, 2, 3 and so
        ' on without the caller supplying a value, and ReadOnly blocks later edits of the number.
        cLoopNR.AutoIncrement = True
        cLoopNR.AutoIncrementSeed = 1
        cLoopNR.AutoIncrementStep = 1
        cLoopNR.ReadOnly = True

        tLoops.Columns.Add(cZentrale1)
        tLoops.Columns.Add(cLoopNR)
        tLoops.Columns.Add(cLoopType)
        tLoops.Columns.Add(cLoopName)
        tLoops.Columns.Add(cLoopBez)
        tLoops.Columns.Add(cLoopDevices)
        tLoops.Columns.Add(CMelder)
        tLoops.Columns.Add(CKoppler)
        tLoops.Columns.Add(CmMelder)
        tLoops.Columns.Add(CSignalgeber)
        tLoops.Columns.Add(CZubehoer)
        tLoops.Columns.Add(CRuhe)
        tLoops.Columns.Add(CAlarm)
        tLoops.Columns.Add(cLoopPosition)
        tLoops.Columns.Add(cLoopVisible)
        tLoops.Columns.Add(cModuleSlots)
        tLoops.Columns.Add(cLSNi)
        tLoops.Columns.Add(cRuheAux)
        tLoops.Columns.Add(cAlarmAux)
        tLoops.Columns.Add(cLoopValid)
        tLoops.Columns.Add(CAuxExtraRuhe)
        tLoops.Columns.Add(CAuxExtraUnbuffered)
        tLoops.Columns.Add(CAuxExtraCZM)
        tLoops.Columns.Add(CAuxExtraAlarm)
        tLoops.Columns.Add(CLoopDevicesLSNi)
        tLoops.Columns.Add(CmaxLength)
        tLoops.Columns.Add(CLoopSpannung)
        tLoops.Columns.Add(CLoopSymmetrisch)
        tLoops.Columns.Add(CLoopSpannungAux)
        tLoops.Columns.Add(CmaxLengthAux)
        tLoops.Columns.Add(CGLTLength)
        tLoops.Columns.Add(CLoesch)
        tLoops.Columns.Add(CLoopATEX)
        tLoops.Columns.Add(CLoopStiche)
        ' tLoops carries per-loop settings, currents, voltages, lengths and flags. Its key column
        ' LoopNR is made the primary key further down, once the column is in the table.
        DSet.Tables.Add(tLoops)

        ' Panels are numbered the same way: the first panel row gets ZentraleID 1, the next 2.
        cZentraleID.AutoIncrement = True
        cZentraleID.AutoIncrementSeed = 1
        cZentraleID.AutoIncrementStep = 1
        cZentraleID.ReadOnly = True

        tZentrale.Columns.Add(cZentraleID)
        tZentrale.Columns.Add(cZentraleName)
        tZentrale.Columns.Add(cZentralePartID)
        tZentrale.Columns.Add(cZentraleArt)
        tZentrale.Columns.Add(cZentraleLoops)
        tZentrale.Columns.Add(cZentraleErweiterungen)
        tZentrale.Columns.Add(cZentraleRedundanz)
        tZentrale.Columns.Add(cZentraleNZZ)
        tZentrale.Columns.Add(cZentraleValid)
        tZentrale.Columns.Add(cZentraleFlush)
        tZentrale.Columns.Add(cZentraleLWL)
        tZentrale.Columns.Add(cZentraleVAS)

        DSet.Tables.Add(tZentrale)

        ' Create Project Data
        tProject.Columns.Add(cProjectID)
        ' tProject holds the project-wide parameters. Its first row is read right after SetDefault
        ' below, so SetDefault must leave at least one row in it.
        tProject.Columns.Add(cProjectName)
        tProject.Columns.Add(cProjectText)
        tProject.Columns.Add(cProjectStandby)
        tProject.Columns.Add(cProjectAlarm)
        tProject.Columns.Add(cProjectType)
        tProject.Columns.Add(cProjectVersion)
        tProject.Columns.Add(cProjectCable)
        tProject.Columns.Add(cProjectStandard)
        tProject.Columns.Add(cProjectMounting)
        tProject.Columns.Add(cProjectSpec)
        tProject.Columns.Add(cProjectMPC)
        tProject.Columns.Add(cProjectMountingExtra)
        tProject.Columns.Add(cProjectMountingNZZ)
        tProject.Columns.Add(cProjectMountingNET)
        tProject.Columns.Add(cProjectMountingRing)
        tProject.Columns.Add(cProjectFPA1200)
        tProject.Columns.Add(cProjectEN54)

        DSet.Tables.Add(tProject)

        ' Create Loop Info Data in Propertybox

        Form2.LName.DataBindings.Add(New Binding("Text", LoopView1, "LoopName"))
        ' Each Binding shows one column of the current LoopView1 row in a Form2 text control, so
        ' when the current row changes, all these fields follow.
        Form2.Ruhestrom.DataBindings.Add(New Binding("Text", LoopView1, "Ruhestrom"))
        Form2.RuhestromAux.DataBindings.Add(New Binding("Text", LoopView1, "RuhestromAux"))
        ' The alarm-current and voltage bindings are kept in fields, unlike the other bindings, so
        ' they stay reachable after Load returns.
        LSNAlarmBinding = New Binding("Text", LoopView1, "Alarmstrom")
        Form2.Alarmstrom.DataBindings.Add(LSNAlarmBinding)
        AUXAlarmBinding = New Binding("Text", LoopView1, "AlarmstromAux")
        Form2.AlarmstromAux.DataBindings.Add(AUXAlarmBinding)
        LSNVoltBinding = New Binding("Text", LoopView1, "LoopSpannung")
        Form2.LSNVolt.DataBindings.Add(LSNVoltBinding)
        Form2.LSNMeter.DataBindings.Add(New Binding("Text", LoopView1, "maxLength"))
        AUXVoltBinding = New Binding("Text", LoopView1, "LoopSpannungAux")
        Form2.AuxVolt.DataBindings.Add(AUXVoltBinding)
        Form2.AuxMeter.DataBindings.Add(New Binding("Text", LoopView1, "maxLengthAux"))

        ' The manager comes from Form2's BindingContext for the same LoopView1 object the bindings
        ' use, so it is the one driving them: setting its Position changes the row every bound
        ' Form2 field shows. A manager from Form1's own context would be a different one and would
        ' move nothing on Form2.
        LoopCurrencyManager = CType(Form2.BindingContext(LoopView1), CurrencyManager)


        Form2.ZName.DataBindings.Add(New Binding("Text", ZView, "ZentraleName"))
        ' ZentraleCurrencyManager plays the same role for ZName and ZView.
        ZentraleCurrencyManager = CType(Form2.BindingContext(ZView), CurrencyManager)

        ' With AllowNew False, grids bound to DView offer no empty new-row line, so rows can be
        ' added only by code.
        DView.AllowNew = False

        ' DataGrid Formation

        DStyle.MappingName = "Melder"
        ' A DataGrid applies a table style whose MappingName equals the name of the list it shows,
        ' so DStyle takes effect only for a list named Melder.
        DStyle.HeaderBackColor = Blau.Color
        DStyle.HeaderForeColor = BlauMarine.Color
        DStyle.GridLineColor = BlauMarine.Color
        DStyle.ForeColor = BlauMarine.Color

        DStyleZ.MappingName = ""

        ' DStyle, DStyleZ, DstyleList and DstyleList1 end up with the same look: light grey rows
        ' alternating with dark grey, blue headers, no row headers and no grid lines.
        DStyle.RowHeadersVisible = False
        DStyle.GridLineStyle = DataGridLineStyle.None
        DStyle.BackColor = GrauHell.Color
        DStyle.AlternatingBackColor = GrauDunkel.Color


        DStyleZ.BackColor = GrauHell.Color
        DStyleZ.AlternatingBackColor = GrauDunkel.Color
        DStyleZ.HeaderBackColor = Blau.Color
        DStyleZ.HeaderForeColor = BlauMarine.Color
        DStyleZ.GridLineColor = BlauMarine.Color
        DStyleZ.ForeColor = BlauMarine.Color
        DStyleZ.RowHeadersVisible = False
        DStyleZ.GridLineStyle = DataGridLineStyle.None

        DstyleList.BackColor = GrauHell.Color
        DstyleList.AlternatingBackColor = GrauDunkel.Color
        DstyleList.HeaderBackColor = Blau.Color
        DstyleList.HeaderForeColor = BlauMarine.Color
        DstyleList.GridLineColor = BlauMarine.Color
        DstyleList.ForeColor = BlauMarine.Color
        DstyleList.RowHeadersVisible = False
        DstyleList.GridLineStyle = DataGridLineStyle.None

        DstyleList1.BackColor = GrauHell.Color
        DstyleList1.AlternatingBackColor = GrauDunkel.Color
        DstyleList1.HeaderBackColor = Blau.Color
        DstyleList1.HeaderForeColor = BlauMarine.Color
        DstyleList1.GridLineColor = BlauMarine.Color
        DstyleList1.ForeColor = BlauMarine.Color
        DstyleList1.RowHeadersVisible = False
        DstyleList1.GridLineStyle = DataGridLineStyle.None


        ' On the German path DStyle is cleared and XArt becomes its first column, read-only and 60
        ' wide. On other paths DStyle is not cleared here and starts with the count column.
        Dim XArtStyle As DataGridNoActiveCellColumn
        If Sprache = "DE" Then
            XArtStyle = New DataGridNoActiveCellColumn
            XArtStyle.MappingName = "XArt"
            XArtStyle.HeaderText = TString("DCol1")
            XArtStyle.Width = 60
            XArtStyle.ReadOnly = True
            DStyle.GridColumnStyles.Clear()
            DStyle.GridColumnStyles.Add(XArtStyle)
        End If

        ' DCol1 edits MelderAnzahl in DStyle at width 40; DCol13 further down edits the same
        ' column in DStyleZ at width 50.
        Dim DCol1 As DataGridColoredTextBoxColumn
        DCol1 = New DataGridColoredTextBoxColumn
        DCol1.MappingName = "MelderAnzahl"
        DCol1.HeaderText = TString("DCol2")
        DCol1.Width = 40
        ' AcceptsReturn and Multiline let the Enter key reach the cell TextBox, and so Grid_KeyDown,
        ' instead of being taken by the grid for navigation. DCol13 below has the handler but not
        ' these two settings.
        AddHandler DCol1.TextBox.KeyDown, AddressOf Me.Grid_KeyDown
        DCol1.TextBox.AcceptsReturn = True
        DCol1.TextBox.Multiline = True

        ' The resulting DStyle order on the German path is XArt, MelderAnzahl, MelderID,
        ' MelderName, MelderText. Other languages get the same order without XArt.
        DStyle.GridColumnStyles.Add(DCol1)

        Dim DCol5 As New DataGridNoActiveCellColumn
        DCol5.MappingName = "MelderID"
        DCol5.HeaderText = TString("DCol5")
        DCol5.Width = 80
        DCol5.ReadOnly = True
        DStyle.GridColumnStyles.Add(DCol5)

        Dim DCol2 As New DataGridNoActiveCellColumn
        DCol2.MappingName = "MelderName"
        DCol2.HeaderText = TString("DCol3")
        DCol2.Width = 150
        DCol2.ReadOnly = True
        DStyle.GridColumnStyles.Add(DCol2)

        Dim DCol10 As New DataGridNoActiveCellColumn
        DCol10.MappingName = "MelderText"
        DCol10.HeaderText = ""
        DCol10.Width = 200
        DCol10.ReadOnly = True
        DStyle.GridColumnStyles.Add(DCol10)

        Dim DCol3 As New DataGridNoActiveCellColumn
        DCol3.MappingName = "Loop"
        DCol3.HeaderText = TString("F2SL1")
        DCol3.Width = 45
        DCol3.ReadOnly = True
        ' DStyleZ is cleared and rebuilt in this order: Loop, Hide, MelderAnzahl, MelderID,
        ' MelderName, MelderText, HideAnzahl. The count is its only column not marked read-only.
        DStyleZ.GridColumnStyles.Clear()
        DStyleZ.GridColumnStyles.Add(DCol3)

        ' AllowNull False gives the checkbox two states only, with no grey null state.
        Dim DCol14 As New DataGridBoolColumn
        DCol14.MappingName = "Hide"
        DCol14.HeaderText = TString("SL4")
        DCol14.Width = 50
        DCol14.AllowNull = False
        ' The tick is set by Form2's DataGrid1_MouseUp alone; Mono's editable column would write
        ' back the value it read when the cell became current.
        DCol14.ReadOnly = True
        DStyleZ.GridColumnStyles.Add(DCol14)

        Dim DCol13 As New DataGridColoredTextBoxColumn
        DCol13.MappingName = "MelderAnzahl"
        DCol13.HeaderText = TString("DCol2")
        DCol13.Width = 50
        DCol13.ReadOnly = False
        DStyleZ.GridColumnStyles.Add(DCol13)
        AddHandler DCol13.TextBox.KeyDown, AddressOf Me.Grid_KeyDown

        Dim DCol11 As New DataGridNoActiveCellColumn
        DCol11.MappingName = "MelderID"
        DCol11.HeaderText = TString("DCol5")
        DCol11.Width = 80
        DCol11.ReadOnly = True

        DStyleZ.GridColumnStyles.Add(DCol11)

        Dim DCol12 As New DataGridNoActiveCellColumn
        DCol12.MappingName = "MelderName"
        DCol12.HeaderText = TString("DCol3")
        DCol12.Width = 110
        DCol12.ReadOnly = True
        DStyleZ.GridColumnStyles.Add(DCol12)

        Dim DCol16 As New DataGridNoActiveCellColumn
        DCol16.MappingName = "MelderText"
        DCol16.HeaderText = ""
        DCol16.Width = 200
        DCol16.ReadOnly = True
        DStyleZ.GridColumnStyles.Add(DCol16)

        ' HideAnzahl is mapped at width 0, so its value belongs to the style but takes no visible
        ' space.
        Dim DCol20 As New DataGridNoActiveCellColumn
        DCol20.MappingName = "HideAnzahl"
        DCol20.HeaderText = ""
        DCol20.Width = 0
        DCol20.ReadOnly = True
        DStyleZ.GridColumnStyles.Add(DCol20)

        Dim DCol8 As New DataGridTextBoxColumn
        DCol8.MappingName = "Zentrale"
        DCol8.HeaderText = TString("F2Label1")
        DCol8.Width = 80
        ' DstyleList, the parts-list style, starts with Zentrale, then Hide shown through
        ' DataGridOutTextBoxColumn, then Total and MelderID.
        DstyleList.GridColumnStyles.Clear()
        DstyleList.GridColumnStyles.Add(DCol8)

        Dim DCol17 As New DataGridOutTextBoxColumn
        DCol17.MappingName = "Hide"
        DCol17.HeaderText = TString("SL4")
        DCol17.Width = 50
        DstyleList.GridColumnStyles.Add(DCol17)

        Dim DCol9 As New DataGridTextBoxColumn
        DCol9.MappingName = "Total"
        DCol9.HeaderText = TString("DCol4")
        DCol9.Width = 50
        DstyleList.GridColumnStyles.Add(DCol9)

        Dim DCol18 As New DataGridTextBoxColumn
        DCol18.MappingName = "MelderID"
        DCol18.HeaderText = TString("DCol5")
        DCol18.Width = 100
        DCol18.ReadOnly = True
        DstyleList.GridColumnStyles.Add(DCol18)

        ' On the German path a VEPOS column follows MelderID and a 20-wide XArt column follows
        ' MelderName; other languages leave out both.
        If Sprache = "DE" Then

            Dim DCol27 As New DataGridTextBoxColumn
            DCol27.MappingName = "Vepos"
            DCol27.HeaderText = "VEPOS"
            DCol27.Width = 100
            DCol27.ReadOnly = True
            DstyleList.GridColumnStyles.Add(DCol27)
        End If

        Dim DCol19 As New DataGridTextBoxColumn
        DCol19.MappingName = "MelderName"
        DCol19.HeaderText = TString("DCol6")
        DCol19.Width = 100
        DCol19.ReadOnly = True
        DstyleList.GridColumnStyles.Add(DCol19)

        If Sprache = "DE" Then

            Dim DCol13b As New DataGridTextBoxColumn
            DCol13b.MappingName = "XArt"
            DCol13b.HeaderText = ""
            DCol13b.Width = 20
            DCol13b.ReadOnly = True
            DstyleList.GridColumnStyles.Add(DCol13b)
        End If
        Dim DCol21 As New DataGridTextBoxColumn
        DCol21.MappingName = "MelderText"
        DCol21.HeaderText = TString("DCol7")
        DCol21.Width = 470
        DCol21.ReadOnly = True
        DstyleList.GridColumnStyles.Add(DCol21)

        DstyleList.GridLineStyle = DataGridLineStyle.None
        DstyleList.RowHeadersVisible = False
        DstyleList1.GridLineStyle = DataGridLineStyle.None
        DstyleList1.RowHeadersVisible = False

        ' Every DstyleList column except Zentrale and Hide is added to DstyleList1 as the same
        ' object, in the same order. Without the German extras DstyleList1 holds Total, MelderID,
        ' MelderName and MelderText, four columns; on the German path VEPOS and XArt join for six.
        For Each col As Object In DstyleList.GridColumnStyles
            Dim colStyle As DataGridColumnStyle
            colStyle = CType(col, DataGridColumnStyle)
            If colStyle.MappingName <> "Zentrale" And colStyle.MappingName <> "Hide" Then

                DstyleList1.GridColumnStyles.Add(colStyle)
            End If
        Next

        ' LoopNR as primary key adds a uniqueness rule and lets tLoops.Rows.Find locate a loop by
        ' its number. Adding a second row with an existing LoopNR throws ConstraintException.
        tLoops.PrimaryKey = New DataColumn() {tLoops.Columns("LoopNR")}

        Form2.BackColor = Color.White
        Form2.DataGrid1.CaptionBackColor = BlauMarine.Color
        Form2.DataGrid1.CaptionForeColor = Color.White
        Form2.DataGrid1.CaptionFont = drawFontMittel
        ' Form2.DataGrid1 receives both DStyle and DStyleZ and uses whichever one matches the name
        ' of the list it is bound to.
        Form2.DataGrid1.TableStyles.Clear()
        Form2.DataGrid1.TableStyles.Add(DStyle)
        Form2.DataGrid1.TableStyles.Add(DStyleZ)
        Prop.BackColor = Color.White

        ' Stückliste likewise gets both list styles. ReadOnly makes the whole parts list
        ' non-editable, whatever each column says.
        Stückliste.TableStyles.Clear()
        Stückliste.TableStyles.Add(DstyleList)
        Stückliste.TableStyles.Add(DstyleList1)
        Stückliste.CaptionBackColor = BlauMarine.Color
        Stückliste.CaptionForeColor = Color.White
        Stückliste.CaptionFont = drawFontMittel
        Stückliste.ReadOnly = True

        ' Norm3 and VorschriftenEMEA sit at the same point, 20, 145, and only one of them is
        ' visible, depending on the language branch above.
        Norm3.Location = New Point(20, 145)
        Norm3.Width = 130
        Norm3.Name = "Norm3"
        ' With AutoCheck False, a click does not toggle Checked by itself; the Click handler
        ' attached near the end of Load decides the state. The same holds for the mounting,
        ' regulation, MPC and battery choices below.
        Norm3.AutoCheck = False
        Norm3.BackColor = GrauHell.Color
        NormPanel.Controls.Add(Norm3)


        ProjektBez.Location = New Point(20, 5)
        ProjektBez.Width = 200
        ' MaxLength limits typing to 30 characters in the name and 150 in the multiline
        ' description; text assigned by code is not cut.
        ProjektBez.MaxLength = 30
        ProjektBez.Name = "Projektbezeichnung"
        ProjektBez.Enabled = True
        NormPanel.Controls.Add(ProjektBez)

        ' SetBounds sets position and size in one call: x 240, y 5, 450 wide and 45 high.
        ProjektBezText.SetBounds(240, 5, 450, 45)
        ProjektBezText.Multiline = True
        ProjektBezText.MaxLength = 150
        ProjektBezText.Name = "Projektbezeichnungtext"
        ProjektBezText.Enabled = True
        NormPanel.Controls.Add(ProjektBezText)


        MontageWand.Location = New Point(20, 95)
        MontageWand.Size = New Size(170, 20)
        MontageWand.Name = "Wandmontage"
        MontageWand.Text = TString("DXA")
        MontageWand.BackColor = GrauHell.Color
        MontageWand.AutoCheck = False
        NormPanel.Controls.Add(MontageWand)

        MontageRahmen.Location = New Point(190, 95)
        MontageRahmen.Size = New Size(170, 20)
        MontageRahmen.Name = "Rahmenmontage"
        MontageRahmen.Text = TString("DXB")
        MontageRahmen.BackColor = GrauHell.Color
        MontageRahmen.AutoCheck = False
        NormPanel.Controls.Add(MontageRahmen)

        MontageMICC.Location = New Point(280, 95)
        MontageMICC.Size = New Size(52, 20)
        MontageMICC.Name = "MICC"
        MontageMICC.Text = "MICC"
        MontageMICC.BackColor = GrauHell.Color
        MontageMICC.AutoCheck = False

        MontageNZZ.Location = New Point(332, 95)
        MontageNZZ.Size = New Size(43, 20)
        MontageNZZ.Name = "NZZ"
        MontageNZZ.Text = "19 """
        MontageNZZ.BackColor = GrauHell.Color
        MontageNZZ.AutoCheck = False

        MontageNet.Location = New Point(380, 95)
        MontageNet.Size = New Size(140, 20)
        MontageNet.Name = "NET"
        MontageNet.Text = TString("F2Net")
        MontageNet.BackColor = GrauHell.Color
        MontageNet.AutoCheck = False
        toolTip2.SetToolTip(MontageNet, TString("ROLNET"))
        NormPanel.Controls.Add(MontageNet)

        MontageRing.Location = New Point(520, 95)
        MontageRing.Size = New Size(48, 20)
        MontageRing.Name = "RING"
        MontageRing.Text = "Ring"
        MontageRing.BackColor = GrauHell.Color
        MontageRing.AutoCheck = False
        MontageRing.Visible = False
        toolTip2.SetToolTip(MontageRing, TString("ROLRING"))
        NormPanel.Controls.Add(MontageRing)

        MontageBus.Location = New Point(568, 95)
        MontageBus.Size = New Size(44, 20)
        MontageBus.Name = "BUS"
        MontageBus.Text = "Bus"
        MontageBus.BackColor = GrauHell.Color
        MontageBus.AutoCheck = False
        MontageBus.Visible = False
        toolTip2.SetToolTip(MontageBus, TString("ROLBUS"))
        NormPanel.Controls.Add(MontageBus)

        ' The white SaveButtonBack is one pixel larger on every side than SaveButton: 617, 94 at
        ' 122 by 18, against 618, 95 at 120 by 16. It therefore frames the button with a 1-pixel
        ' white border, and SendToBack keeps it behind. The LineCalc, GLT and PL buttons use the
        ' same pairing.
        SaveButtonBack.Location = New Point(617, 94)
        SaveButtonBack.Size = New Size(122, 18)
        SaveButtonBack.BackColor = Color.White
        NormPanel.Controls.Add(SaveButtonBack)

        SaveButton.Location = New Point(618, 95)
        SaveButton.Size = New Size(120, 16)
        SaveButton.Name = "SaveButton"
        SaveButton.BackColor = BlauHell.Color
        SaveButton.ForeColor = Color.White
        SaveButton.TextAlign = ContentAlignment.MiddleCenter
        SaveButton.Text = TString("F1SavePar")
        NormPanel.Controls.Add(SaveButton)

        SaveButtonBack.SendToBack()


        VorschriftenEMEA.Location = New Point(20, 145)
        VorschriftenEMEA.Name = "EMEA"
        VorschriftenEMEA.Text = "EMEA / APR"
        VorschriftenEMEA.BackColor = GrauHell.Color
        VorschriftenEMEA.AutoCheck = False
        NormPanel.Controls.Add(VorschriftenEMEA)

        VorschriftenGB.Location = New Point(20, 168)
        VorschriftenGB.Name = "GB"
        VorschriftenGB.Text = "Great Britain"
        VorschriftenGB.BackColor = GrauHell.Color
        VorschriftenGB.AutoCheck = False
        NormPanel.Controls.Add(VorschriftenGB)

        VorschriftenBE.Location = New Point(20, 191)
        VorschriftenBE.Name = "BE"
        VorschriftenBE.Text = "Belgium"
        VorschriftenBE.BackColor = GrauHell.Color
        VorschriftenBE.AutoCheck = False
        NormPanel.Controls.Add(VorschriftenBE)


        ' VorschriftenInfo fills the area right of the regulation choices, 560 by 70 from 150,
        ' 145, and shows the InfoEMEA text set earlier.
        VorschriftenInfo.SetBounds(150, 145, 560, 70)
        VorschriftenInfo.Name = "VorschriftenInfo"
        VorschriftenInfo.BackColor = GrauHell.Color
        VorschriftenInfo.BorderStyle = BorderStyle.None
        NormPanel.Controls.Add(VorschriftenInfo)


        LanguageSelect.Location = New Point(10, 247)
        LanguageSelect.Width = 140
        ' DropDownList allows only entries from the list. SelectedIndex values assigned below go
        ' up to 12, so the list must hold at least 13 items by then, or the assignment throws
        ' ArgumentOutOfRangeException.
        LanguageSelect.DropDownStyle = ComboBoxStyle.DropDownList
        NormPanel.Controls.Add(LanguageSelect)

        CheckMPCA.Location = New Point(165, 250)
        CheckMPCA.Size = New Size(60, 20)
        CheckMPCA.Name = "MPCA"
        CheckMPCA.Text = "MPC-A"
        CheckMPCA.BackColor = GrauHell.Color
        CheckMPCA.Visible = True
        ' MPC-A starts disabled while MPC-B stays enabled; PCClicked handles both of them and the
        ' language list.
        CheckMPCA.Enabled = False
        CheckMPCA.AutoCheck = False
        toolTip2.SetToolTip(CheckMPCA, TString("ROLMPCA"))
        NormPanel.Controls.Add(CheckMPCA)

        CheckMPCB.Location = New Point(225, 250)
        CheckMPCB.Size = New Size(60, 20)
        CheckMPCB.Name = "MPCB"
        CheckMPCB.Text = "MPC-B"
        CheckMPCB.BackColor = GrauHell.Color
        CheckMPCB.Visible = True
        CheckMPCB.AutoCheck = False
        toolTip2.SetToolTip(CheckMPCB, TString("ROLMPCB"))
        NormPanel.Controls.Add(CheckMPCB)

        CheckOld.Location = New Point(300, 250)
        CheckOld.Size = New Size(160, 20)
        CheckOld.Name = "Outphased"
        CheckOld.Text = TString("D1S1")
        CheckOld.BackColor = GrauHell.Color
        CheckOld.Visible = True
        toolTip2.SetToolTip(CheckOld, TString("ROLOUT"))
        NormPanel.Controls.Add(CheckOld)

        LineCalcButtonBack.Location = New Point(467, 249)
        LineCalcButtonBack.Size = New Size(122, 18)
        LineCalcButtonBack.BackColor = Color.White
        NormPanel.Controls.Add(LineCalcButtonBack)

        LineCalcButton.Location = New Point(468, 250)
        LineCalcButton.Size = New Size(120, 16)
        LineCalcButton.Name = "LineCalcButton"
        LineCalcButton.BackColor = BlauHell.Color
        LineCalcButton.ForeColor = Color.White
        LineCalcButton.TextAlign = ContentAlignment.MiddleCenter
        LineCalcButton.Text = TString("F1LineCalcPar")
        NormPanel.Controls.Add(LineCalcButton)
        LineCalcButtonBack.SendToBack()

        CheckVAS.Location = New Point(600, 249)
        CheckVAS.Size = New Size(135, 20)
        CheckVAS.Name = "VAS"
        CheckVAS.Text = TString("D1S3")
        CheckVAS.BackColor = GrauHell.Color
        CheckVAS.Visible = False
        NormPanel.Controls.Add(CheckVAS)

        StandbyLabelFront.Location = New Point(10, 310)
        StandbyLabelFront.Size = New Size(80, 15)
        StandbyLabelFront.TextAlign = ContentAlignment.MiddleLeft
        StandbyLabelFront.Text = TString("StandbyLabelFront")
        StandbyLabelFront.BackColor = GrauHell.Color
        NormPanel.Controls.Add(StandbyLabelFront)


        ErrorProvider1.SetIconAlignment(StandbyText, ErrorIconAlignment.MiddleLeft)
        StandbyText.Location = New Point(100, 307)
        StandbyText.Width = 30
        StandbyText.Name = "Standbytext"
        StandbyText.Enabled = True
        NormPanel.Controls.Add(StandbyText)

        StandbyLabel.Location = New Point(140, 310)
        StandbyLabel.Size = New Size(80, 15)
        StandbyLabel.TextAlign = ContentAlignment.MiddleLeft
        StandbyLabel.Text = TString("StandbyLabel")
        StandbyLabel.ForeColor = BlauMarine.Color
        StandbyLabel.BackColor = GrauHell.Color
        NormPanel.Controls.Add(StandbyLabel)

        AlarmLabelFront.Location = New Point(10, 340)
        AlarmLabelFront.Size = New Size(80, 15)
        AlarmLabelFront.TextAlign = ContentAlignment.MiddleLeft
        AlarmLabelFront.Text = TString("AlarmLabelFront")
        AlarmLabelFront.BackColor = GrauHell.Color
        NormPanel.Controls.Add(AlarmLabelFront)

        ErrorProvider1.SetIconAlignment(AlarmText, ErrorIconAlignment.MiddleLeft)
        AlarmText.Location = New Point(100, 339)
        AlarmText.Width = 30
        AlarmText.Name = "Alarmtext"
        AlarmText.Enabled = True
        NormPanel.Controls.Add(AlarmText)

        AlarmLabel.Location = New Point(140, 340)
        AlarmLabel.Size = New Size(80, 15)
        AlarmLabel.TextAlign = ContentAlignment.MiddleLeft
        AlarmLabel.Text = TString("AlarmLabel")
        AlarmLabel.BackColor = GrauHell.Color
        NormPanel.Controls.Add(AlarmLabel)

        ' The three fixed capacities stack at x 240 about 20 pixels apart, with BatVarAh and its
        ' Ah label below them for a free value.
        Bat40Ah.Location = New Point(240, 293)
        Bat40Ah.Size = New Size(60, 20)
        Bat40Ah.Text = "40 Ah"
        Bat40Ah.AutoCheck = False
        Bat40Ah.Name = "40AH"
        NormPanel.Controls.Add(Bat40Ah)


        Bat24Ah.Location = New Point(240, 312)
        Bat24Ah.Text = "24 Ah"
        Bat24Ah.Size = New Size(60, 20)
        Bat24Ah.AutoCheck = False
        Bat24Ah.Name = "24AH"
        NormPanel.Controls.Add(Bat24Ah)

        Bat12Ah.Location = New Point(240, 332)
        Bat12Ah.Text = "12 Ah"
        Bat12Ah.Size = New Size(60, 20)
        Bat12Ah.AutoCheck = False
        Bat12Ah.Name = "12AH"
        NormPanel.Controls.Add(Bat12Ah)

        ErrorProvider1.SetIconAlignment(BatVarAh, ErrorIconAlignment.MiddleLeft)

        BatVarAh.Location = New Point(240, 353)
        BatVarAh.Size = New Size(30, 20)
        NormPanel.Controls.Add(BatVarAh)

        BatVarAhLabel.Location = New Point(272, 355)
        BatVarAhLabel.Size = New Size(30, 20)
        BatVarAhLabel.Text = "Ah"
        NormPanel.Controls.Add(BatVarAhLabel)

        BatLabel.SetBounds(302, 300, 400, 70)
        BatLabel.Text = TString("BatLabel")
        NormPanel.Controls.Add(BatLabel)


        LDLabelFront.Location = New Point(20, 405)
        LDLabelFront.Size = New Size(140, 15)
        LDLabelFront.TextAlign = ContentAlignment.MiddleLeft
        LDLabelFront.Text = TString("D1W")
        LDLabelFront.BackColor = GrauHell.Color
        NormPanel.Controls.Add(LDLabelFront)

        LDText.Location = New Point(170, 403)
        LDText.Width = 30
        LDText.Name = "LDtext"
        LDText.Enabled = True
        ' LDText and LQText accept at most four typed characters, for example 0.8 or 1.5.
        LDText.MaxLength = 4
        NormPanel.Controls.Add(LDText)

        LDLabel.Location = New Point(210, 405)
        LDLabel.Size = New Size(40, 15)
        LDLabel.TextAlign = ContentAlignment.MiddleLeft
        LDLabel.Text = "mm"
        LDLabel.ForeColor = BlauMarine.Color
        LDLabel.BackColor = GrauHell.Color
        NormPanel.Controls.Add(LDLabel)

        LQLabelFront.Location = New Point(270, 405)
        LQLabelFront.Size = New Size(140, 15)
        LQLabelFront.TextAlign = ContentAlignment.MiddleLeft
        LQLabelFront.Text = TString("D1X")
        LQLabelFront.BackColor = GrauHell.Color
        NormPanel.Controls.Add(LQLabelFront)

        LQText.Location = New Point(420, 403)
        LQText.Width = 30
        LQText.MaxLength = 4
        LQText.Name = "LQtext"
        LQText.Enabled = True
        NormPanel.Controls.Add(LQText)

        LQLabel.Location = New Point(460, 405)
        LQLabel.Size = New Size(40, 15)
        LQLabel.TextAlign = ContentAlignment.MiddleLeft
        LQLabel.Text = "mm²"
        LQLabel.BackColor = GrauHell.Color
        NormPanel.Controls.Add(LQLabel)


        ' CheckEN54 starts checked and, unlike most choices here, keeps AutoCheck, so a click
        ' toggles it before EN54Clicked runs. CheckOld and CheckVAS behave the same way.
        CheckEN54.Location = New Point(600, 404)
        CheckEN54.Size = New Size(135, 20)
        CheckEN54.Name = "EN54"
        CheckEN54.Text = TString("D1S4")
        CheckEN54.BackColor = GrauHell.Color
        CheckEN54.Visible = True
        CheckEN54.Checked = True
        NormPanel.Controls.Add(CheckEN54)


        ' The GLT and PL calculation buttons go onto the form itself, not NormPanel, both at 620,
        ' 184, and both start hidden.
        GLTCalcButtonBack.Location = New Point(619, 183)
        GLTCalcButtonBack.Size = New Size(197, 18)
        GLTCalcButtonBack.BackColor = Color.White
        Me.Controls.Add(GLTCalcButtonBack)

        GLTCalcButton.Location = New Point(620, 184)
        GLTCalcButton.Size = New Size(195, 16)
        GLTCalcButton.Name = "GLTCalcButton"
        GLTCalcButton.BackColor = BlauHell.Color
        GLTCalcButton.ForeColor = BlauMarine.Color
        GLTCalcButton.TextAlign = ContentAlignment.MiddleCenter
        GLTCalcButton.Text = TString("F1GLTCalc")
        Me.Controls.Add(GLTCalcButton)
        GLTCalcButtonBack.SendToBack()
        GLTCalcButton.Visible = False
        GLTCalcButtonBack.Visible = False

        PLCalcButtonBack.Location = New Point(619, 183)
        PLCalcButtonBack.Size = New Size(197, 18)
        PLCalcButtonBack.BackColor = Color.White
        Me.Controls.Add(PLCalcButtonBack)

        PLCalcButton.Location = New Point(620, 184)
        PLCalcButton.Size = New Size(195, 16)
        PLCalcButton.Name = "PLCalcButton"
        PLCalcButton.BackColor = BlauHell.Color
        PLCalcButton.ForeColor = BlauMarine.Color
        PLCalcButton.TextAlign = ContentAlignment.MiddleCenter
        PLCalcButton.Text = TString("SL3")
        Me.Controls.Add(PLCalcButton)
        PLCalcButtonBack.SendToBack()
        PLCalcButton.Visible = False
        PLCalcButtonBack.Visible = False

        Dim c As Control

        ' This loop runs after every NormPanel control has been added, so all of them end with
        ' BlauMarine text. It overrides the white ForeColor given to SaveButton and LineCalcButton
        ' above, while controls placed directly on the form keep their own colours.
        For Each c In NormPanel.Controls
            c.ForeColor = BlauMarine.Color
        Next


        StandbyText.BackColor = Color.White
        AlarmText.BackColor = Color.White
        ' tProject.Rows(0) is read right after SetDefault, so SetDefault must leave a project row
        ' in place.
        SetDefault()
        ' Both language branches set Standard to VDS or EN, so ProjectStandard always ends as one
        ' of those two here.
        If Standard = "VDS" Then
            tProject.Rows(0).Item("ProjectStandard") = "VDS"
        End If
        If Standard = "EN" Then
            tProject.Rows(0).Item("ProjectStandard") = "EN"
        End If

        ' Handlers are attached only now, after the controls got their start values, so those
        ' earlier assignments raise none of them. Later calls, such as SetDefault and the
        ' SelectedIndex assignments in the settings code below, do reach them.
        AddHandler Norm3.Click, AddressOf NormClicked
        AddHandler ProjektBez.TextChanged, AddressOf ProjektBezChanged
        AddHandler ProjektBezText.TextChanged, AddressOf ProjektBezTextChanged
        AddHandler Standby1.Click, AddressOf StandbyClicked
        AddHandler Standby2.Click, AddressOf StandbyClicked
        AddHandler Standby3.Click, AddressOf StandbyClicked
        AddHandler StandbyText.TextChanged, AddressOf StandbyClicked
        AddHandler AlarmText.TextChanged, AddressOf StandbyClicked
        AddHandler StandbyText.TextChanged, AddressOf StandbyClicked
        AddHandler AlarmText.TextChanged, AddressOf StandbyClicked
        AddHandler LDText.TextChanged, AddressOf LChanged
        AddHandler LQText.TextChanged, AddressOf LChanged
        AddHandler MontageWand.Click, AddressOf MontageClicked
        AddHandler MontageRahmen.Click, AddressOf MontageClicked
        AddHandler MontageMICC.Click, AddressOf MontageExtraClicked
        AddHandler MontageNZZ.Click, AddressOf MontageExtraClicked
        AddHandler MontageNet.Click, AddressOf MontageExtraClicked
        AddHandler MontageBus.Click, AddressOf MontageExtraClicked
        AddHandler MontageRing.Click, AddressOf MontageExtraClicked
        AddHandler SaveButton.Click, AddressOf SaveButtonClicked
        AddHandler LineCalcButton.Click, AddressOf LineCalcButtonClicked
        AddHandler GLTCalcButton.Click, AddressOf GLTCalcButtonClicked
        AddHandler PLCalcButton.Click, AddressOf PLCalcButtonClicked

        AddHandler Bat12Ah.Click, AddressOf AHClicked
        AddHandler Bat24Ah.Click, AddressOf AHClicked
        AddHandler Bat40Ah.Click, AddressOf AHClicked
        ' BatVarAh also gets AHKeyPress, which sees each typed character before it enters the box.
        AddHandler BatVarAh.TextChanged, AddressOf AHchanged
        AddHandler BatVarAh.KeyPress, AddressOf AHKeyPress

        AddHandler VorschriftenEMEA.Click, AddressOf VOClicked
        AddHandler VorschriftenGB.Click, AddressOf VOClicked
        AddHandler VorschriftenBE.Click, AddressOf VOClicked


        ' Because SelectedIndexChanged is attached here, setting LanguageSelect.SelectedIndex in
        ' the settings code below calls PCClicked whenever the index actually changes.
        AddHandler LanguageSelect.SelectedIndexChanged, AddressOf PCClicked
        AddHandler CheckMPCA.Click, AddressOf PCClicked
        AddHandler CheckMPCB.Click, AddressOf PCClicked
        AddHandler CheckOld.Click, AddressOf OldClicked
        AddHandler CheckVAS.Click, AddressOf VASClicked
        AddHandler CheckEN54.Click, AddressOf EN54Clicked

        ' SubMenuClicked runs with Submenu 3 and SubMenuChoice 1, both set just before it.
        ' Invalidate only queues a repaint and does not paint at once.
        Submenu = 3
        SubMenuChoice = 1
        Me.Invalidate()
        SubMenuClicked()

        ' With Form1 as owner, Prop, PL and Form2 stay in front of it and are minimized and closed
        ' together with it.
        Prop.Owner = Me
        PL.Owner = Me
        Form2.Owner = Me

        ' LoopView lists loops in ascending LoopPosition order.
        LoopView.Sort = "LoopPosition"


        sTitle = TString("Welcome")


        ' YNB and Redundanzabfrage get their captions in the chosen language once, here.
        YNB.lText.Text = TString("Savefirst")
        YNB.bYes.Text = TString("YNBYes")
        YNB.bNo.Text = TString("YNBNo")
        YNB.bCancel.Text = TString("YNBCancel")

        Redundanzabfrage.Label1.Text = TString("Redundanz1")
        Redundanzabfrage.Text = TString("Redundanz2")
        Redundanzabfrage.Button3.Text = TString("YNBCancel")
        ParameterError = False


        ' Create a DataSet.

        Settings = New DataSet("Settings")


        ' Create DataTables.

        tSettings.Columns.Add(cMounting)
        ' The default row below writes to the names Mounting, Micc, NZZ, Countryspec,
        ' Panelcontroller, Standby, Alarm, Battery, LD, LQ, NET, BUS, MPCB and EN54. These column
        ' objects must carry exactly those names, or the row assignments throw ArgumentException.
        tSettings.Columns.Add(cMicc)
        tSettings.Columns.Add(cNZZ)
        tSettings.Columns.Add(cCountryspec)
        tSettings.Columns.Add(cPanelcontroller)
        tSettings.Columns.Add(cAlarmpar)
        tSettings.Columns.Add(cStandbypar)
        tSettings.Columns.Add(cBatterypar)
        tSettings.Columns.Add(cLDpar)
        tSettings.Columns.Add(cLQpar)
        tSettings.Columns.Add(cLNet)
        tSettings.Columns.Add(cBus)
        tSettings.Columns.Add(cMPCB)
        tSettings.Columns.Add(cEN54)

        Settings.Tables.Add(tSettings)

        ' The default row copies the current text of StandbyText, AlarmText, BatVarAh, LDText and
        ' LQText, as SetDefault left them. It stores flags as numbers: 1 for MPCB and EN54, 0 for
        ' NET and BUS.
        SettingsDefaultRow = tSettings.NewRow()
        SettingsDefaultRow("Mounting") = 2
        SettingsDefaultRow("Micc") = 0
        SettingsDefaultRow("NZZ") = 0
        SettingsDefaultRow("Countryspec") = 1
        SettingsDefaultRow("Panelcontroller") = 0
        SettingsDefaultRow("Standby") = StandbyText.Text
        SettingsDefaultRow("Alarm") = AlarmText.Text
        SettingsDefaultRow("Battery") = BatVarAh.Text
        SettingsDefaultRow("LD") = LDText.Text
        SettingsDefaultRow("LQ") = LQText.Text
        SettingsDefaultRow("NET") = 0
        SettingsDefaultRow("BUS") = 0
        SettingsDefaultRow("MPCB") = 1
        SettingsDefaultRow("EN54") = 1
        tSettings.Rows.Add(SettingsDefaultRow)

        ' tSorting has just an ID and a sort column; nothing is put into it here.
        tSorting.Columns.Add(csID)
        tSorting.Columns.Add(csSort)
        Settings.Tables.Add(tSorting)


        ' When the file exists, Clear drops the default row and ReadXml refills the tables from
        ' the file into the columns defined above. tSettings.Rows(0) is read next, so a file with
        ' no settings row throws at that point.
        If System.IO.File.Exists(setfname) Then
            Settings.Clear()
            Settings.ReadXml(setfname)
            ' A missing Standby, NET, MPCB or EN54 value in the file leaves that item DBNull. Any
            ' one of them sends Load through the same rebuild-from-defaults path used when no file
            ' exists.
            If IsDBNull(tSettings.Rows(0).Item("Standby")) Or IsDBNull(tSettings.Rows(0).Item("NET")) Or _
            IsDBNull(tSettings.Rows(0).Item("MPCB")) Or IsDBNull(tSettings.Rows(0).Item("EN54")) Then
                ' Settings file incomplete
                LanguageSetup(True)

                SetDefault()


                ' Maps the registry language to a list entry. IT gives 1, ES and PT give 2, PL 4,
                ' CZ 5, HU 6, DK 7, FR and NL 8, RU 10, TR 11, RO 12, and DE, EN or any other code
                ' give 0. Indexes 3 and 9 are never chosen here.
                Select Case Sprache
                    Case "DE"
                        LanguageSelect.SelectedIndex = 0
                    Case "EN"
                        LanguageSelect.SelectedIndex = 0
                    Case "DK"
                        LanguageSelect.SelectedIndex = 7
                    Case "FR"
                        LanguageSelect.SelectedIndex = 8
                    Case "NL"
                        LanguageSelect.SelectedIndex = 8
                    Case "HU"
                        LanguageSelect.SelectedIndex = 6
                    Case "IT"
                        LanguageSelect.SelectedIndex = 1
                    Case "ES"
                        LanguageSelect.SelectedIndex = 2
                    Case "CZ"
                        LanguageSelect.SelectedIndex = 5
                    Case "PL"
                        LanguageSelect.SelectedIndex = 4
                    Case "PT"
                        LanguageSelect.SelectedIndex = 2
                    Case "RO"
                        LanguageSelect.SelectedIndex = 12
                    Case "RU"
                        LanguageSelect.SelectedIndex = 10
                    Case "TR"
                        LanguageSelect.SelectedIndex = 11
                    Case Else
                        LanguageSelect.SelectedIndex = 0

                End Select


                ' After SaveSettings the tables are cleared and read back from setfname, so the
                ' MPCB value used next comes from the file rather than from the in-memory default
                ' row.
                SaveSettings()
                Settings.Clear()
                Settings.ReadXml(setfname)
            End If

            ' The file's MPCB value chooses the argument for LanguageSetup. The default row stores
            ' 1, which CBool turns into True.
            LanguageSetup(CBool(tSettings.Rows(0).Item("MPCB")))
            LoadSettings()
        Else

            ' Without a settings file, LanguageSetup(True), SetDefault and the language index
            ' mapping run, then the file is saved and read back.
            LanguageSetup(True)


            SetDefault()

            Select Case Sprache
                Case "DE"
                    LanguageSelect.SelectedIndex = 0
                Case "EN"
                    LanguageSelect.SelectedIndex = 0
                Case "DK"
                    LanguageSelect.SelectedIndex = 7
                Case "FR"
                    LanguageSelect.SelectedIndex = 8
                Case "NL"
                    LanguageSelect.SelectedIndex = 8
                Case "HU"
                    LanguageSelect.SelectedIndex = 6
                Case "IT"
                    LanguageSelect.SelectedIndex = 1
                Case "ES"
                    LanguageSelect.SelectedIndex = 2
                Case "CZ"
                    LanguageSelect.SelectedIndex = 5
                Case "PL"
                    LanguageSelect.SelectedIndex = 4
                Case "PT"
                    LanguageSelect.SelectedIndex = 2
                Case "RO"
                    LanguageSelect.SelectedIndex = 12
                Case "RU"
                    LanguageSelect.SelectedIndex = 10
                Case "TR"
                    LanguageSelect.SelectedIndex = 11
                Case Else
                    LanguageSelect.SelectedIndex = 0

            End Select

            SaveSettings()
            Settings.Clear()
            Settings.ReadXml(setfname)

        End If


        ' MontageFlush starts disabled.
        MontageFlush.Enabled = False
        ' DVImport is pointed at the Products table.
        DVImport.Table = Products


        Dim myFilename As String
        ' Command returns all arguments as one string. Removing the quotes turns "C:\My
        ' Projects\a.quatalor" into C:\My Projects\a.quatalor. Two arguments would still reach LoadFile as
        ' one name.
        myFilename = Command()
        ' With no arguments Command returns an empty string, and nothing is loaded.
        If myFilename <> "" Then
            myFilename = Replace(myFilename, Chr(34), "")
            LoadFile(myFilename)
        End If

    End Sub

End Class

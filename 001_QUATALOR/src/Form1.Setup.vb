Imports System.Drawing.Drawing2D

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Shown together with StromPanel only on the battery step of SubMenuClicked, and hidden by
    ''' that method's reset on every other step.
    ''' </summary>
    Friend WithEvents DataPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' Visible only on the parts-list step; SubMenuClicked reads its visibility to decide whether
    ''' the tab strip shows and how wide it is.
    ''' </summary>
    Friend WithEvents ListPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' Hidden by SubMenuClicked on the battery step.
    ''' </summary>
    Friend WithEvents pdfbox As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Created once in the constructor together with the other dialogs and kept for the form's
    ''' lifetime.
    ''' </summary>
    Friend Redundanzabfrage As RedundanzAbfrage

    ' Farben und Schriften, auch von den anderen Fenstern gelesen
    Public Shared DPI As Single
    Public Shared Blau As New SolidBrush(Color.FromArgb(0, 102, 179))
    Public Shared BlauBlau As New SolidBrush(Color.FromArgb(0, 51, 153))
    Public Shared GrauDunkel As New SolidBrush(Color.FromArgb(200, 200, 200))
    Public Shared GrauHell As New SolidBrush(Color.FromArgb(224, 224, 224))
    ''' <summary>
    ''' Has no value until it is assigned outside the constructor; StromPanel_Paint draws its row
    ''' labels with it, so it must be set before that panel paints.
    ''' </summary>
    Public Shared drawFontMittel As Font
    Public Shared LogoIxdalin As Bitmap
    ''' <summary>
    ''' Untyped list; anything read back from it has to be cast by the reader.
    ''' </summary>
    Public Shared PLColor As New ArrayList
    Private PLList As New ArrayList
    Private BlauDunkel As New SolidBrush(Color.FromArgb(0, 70, 140))
    Private Moongreen As New SolidBrush(Color.FromArgb(120, 190, 120))
    ''' <summary>
    ''' Declared without New, so it stays Nothing until assigned.
    ''' </summary>
    Private ModuleColor As SolidBrush
    Private Schraffiert1500 As Brush = New HatchBrush(HatchStyle.ForwardDiagonal, Color.White, Color.FromArgb(120, 190, 120))
    Private ActiveMarker As New Pen(Color.FromArgb(0, 142, 207))
    ''' <summary>
    ''' StromPanel_Paint frames the current panel's figures with this pen when an overload flag is
    ''' set.
    ''' </summary>
    Private RedMarker As New Pen(Color.Red)
    Private ActivePen As New Pen(Color.FromArgb(0, 51, 102))
    Private DrawConnectionPen As New Pen(Color.FromArgb(0, 51, 102))
    Private ErwPen As New Pen(Color.Gray)
    Private LoeschPen As New Pen(Color.Red)
    Private ModulePen As New Pen(Color.FromArgb(0, 51, 102))
    Private SchattenLinie As New Pen(Color.FromArgb(180, 180, 180))
    Private MenuLines As New Pen(Color.White)
    Private SubMenuLines As New Pen(Color.FromArgb(200, 200, 200))
    ''' <summary>
    ''' None of these fonts is created here; StromPanel_Paint relies on drawFontGrossBold and
    ''' drawFontMittelBold already being set.
    ''' </summary>
    Private drawFont, drawFontBold, drawFontGross, drawFontGrossBold, drawFontHeadline, drawFontKlein As Font
    Private drawFontMenuTitle, drawFontMittelBold, drawFontSubmenu, drawFontTopMenu, drawFontmini, drawFontminibold As Font

    ' Bilder
    Private Banner, BannerBlue, DruckLogo, EXPicon, LSNIicon, LoeschIcon, Logo20, Lupe, OUTIcon, Warnicon, MainBackbuffer As Bitmap
    Private PanelDisplay, PanelSlots, PanelAkku, PanelAkkuBig, PanelADC, PanelADCLeer, PanelFMR As Bitmap
    Private Banner_stream, Boschlogo_stream, Drucklogo_stream, EXPIcon_stream, LSNIIcon_stream, LoeschIcon_stream As IO.Stream
    Private OUTIcon_stream, WarnIcon_stream, logo20_stream, lupe_stream As IO.Stream
    ''' <summary>
    ''' The assembly that contains Form1, taken once when the field is initialised; my_namespace
    ''' below is its simple name.
    ''' </summary>
    Private executing_assembly As System.Reflection.Assembly = GetType(Form1).Assembly
    Private my_namespace As String = executing_assembly.GetName.Name

    ' Layout
    Private Balken1, Balken2, Balken3, Balken4, Balken5, Balken6, Balken7, Balken8, Balken9 As Rectangle
    Private Balken10, Balken11, Balken12, Balken13, Balken14, Balken15, Balken16, Balken17, Balken18 As Rectangle
    Private Balken11Layout As RectangleF
    Private Logo, Luperect As Rectangle
    ''' <summary>
    ''' Index range 0 to 63, the same 64 slots as the per-panel arrays that the constructor ReDims
    ''' to 63.
    ''' </summary>
    Private FMRect(63) As Rectangle
    ''' <summary>
    ''' Second overload flag per panel; StromPanel_Paint shows the warning when either this or
    ''' Overload is set for the panel.
    ''' </summary>
    Private Overload1(63) As Boolean
    ''' <summary>
    ''' TopMenuChoiceSel is a tick counter for Timer2: its parity tells whether the blink is in its
    ''' odd or even phase.
    ''' </summary>
    Private AllCount, icount, lcount, eOffset, Offset, ZBoxHeight, PLRedundanz, TopMenuChoiceSel As Integer
    Private LoopNameString, sTitle As String
    Private SettingsDefaultRow As DataRow

    ' Steuerelemente der Parameterseite
    Private StandbyLabelFront As New Label
    Private StandbyLabel As New Label
    Private AlarmLabelFront As New Label
    Private AlarmLabel As New Label
    Private LDLabelFront As New Label
    Private LDLabel As New Label
    Private LQLabelFront As New Label
    Private LQLabel As New Label
    Private BatVarAhLabel As New Label
    Private SaveButtonBack As New Label
    Private LineCalcButtonBack As New Label
    Private GLTCalcButtonBack As New Label
    Private PLCalcButtonBack As New Label
    Private VorschriftenInfo As New Label
    Private LanguageTextBox As New TextBox
    Private Bat12Ah As New CheckBox
    Private Standby1 As New RadioButton
    Private Standby2 As New RadioButton
    Private Standby3 As New RadioButton
    Private toolTip2 As New ToolTip
    ''' <summary>
    ''' Grid table styles; each style can be attached to one grid only.
    ''' </summary>
    Private DStyle As New DataGridTableStyle
    Private DStyleZ As New DataGridTableStyle
    Private PLView, PLLoopView, PLZView, ModuleView As DataView

    ' Spalten
    Private cMelderID As New DataColumn("MelderID", GetType(String))
    Private cMelderName As New DataColumn("MelderName", GetType(String))
    Private cZentrale As New DataColumn("Zentrale", GetType(Int32))
    Private cArt As New DataColumn("Art", GetType(String))
    Private cLoop As New DataColumn("Loop", GetType(Int32))
    Private cMelderAnzahl As New DataColumn("MelderAnzahl", GetType(Int32))
    Private CRuheM As New DataColumn("Ruhestrom", GetType(Single))
    Private CAlarmM As New DataColumn("Alarmstrom", GetType(Single))
    Private cMelderText As New DataColumn("MelderText", GetType(String))
    Private CRuheMAux As New DataColumn("RuhestromAux", GetType(Single))
    Private CAlarmMAux As New DataColumn("AlarmstromAux", GetType(Single))
    Private CMLSNi As New DataColumn("LSNi", GetType(Boolean))
    Private CPLType As New DataColumn("PLtype", GetType(String))
    Private cXArt As New DataColumn("XArt", GetType(String))
    Private cVepos As New DataColumn("Vepos", GetType(String))
    Private cHide As New DataColumn("Hide", GetType(Boolean))
    Private cHideAnzahl As New DataColumn("HideAnzahl", GetType(Int32))
    Private cOut As New DataColumn("Out", GetType(Boolean))

    ''' <summary>
    ''' Second set with exactly the same names and types as the one above, as separate objects so it
    ''' can sit in another table.
    ''' </summary>
    Private cLMelderID As New DataColumn("MelderID", GetType(String))
    Private cLMelderName As New DataColumn("MelderName", GetType(String))
    Private cLZentrale As New DataColumn("Zentrale", GetType(Int32))
    Private cLArt As New DataColumn("Art", GetType(String))
    Private cLLoop As New DataColumn("Loop", GetType(Int32))
    Private cLMelderAnzahl As New DataColumn("MelderAnzahl", GetType(Int32))
    Private CLRuheM As New DataColumn("Ruhestrom", GetType(Single))
    Private CLAlarmM As New DataColumn("Alarmstrom", GetType(Single))
    Private cLMelderText As New DataColumn("MelderText", GetType(String))
    Private CLRuheMAux As New DataColumn("RuhestromAux", GetType(Single))
    Private CLAlarmMAux As New DataColumn("AlarmstromAux", GetType(Single))
    Private CLMLSNi As New DataColumn("LSNi", GetType(Boolean))
    Private CLPLType As New DataColumn("PLtype", GetType(String))
    Private cLXArt As New DataColumn("XArt", GetType(String))
    Private cLVepos As New DataColumn("Vepos", GetType(String))
    Private cLHide As New DataColumn("Hide", GetType(Boolean))
    Private cLHideAnzahl As New DataColumn("HideAnzahl", GetType(Int32))
    Private cLOut As New DataColumn("Out", GetType(Boolean))

    ''' <summary>
    ''' Zentrale appears again as cZentrale1 for the same one-table-per-column reason.
    ''' </summary>
    Private cZentrale1 As New DataColumn("Zentrale", GetType(Int32))
    Private cLoopNR As New DataColumn("LoopNR", GetType(Int32))
    Private cLoopType As New DataColumn("LoopType", GetType(String))
    Private cLoopName As New DataColumn("LoopName", GetType(String))
    Private cLoopBez As New DataColumn("LoopBez", GetType(String))
    Private cLoopDevices As New DataColumn("Devices", GetType(Int32))
    Private CMelder As New DataColumn("Melder", GetType(Int32))
    Private CKoppler As New DataColumn("Koppler", GetType(Int32))
    Private CmMelder As New DataColumn("mMelder", GetType(Int32))
    Private CSignalgeber As New DataColumn("Signalgeber", GetType(Int32))
    Private CZubehoer As New DataColumn("Zubehoer", GetType(Int32))
    Private CRuhe As New DataColumn("Ruhestrom", GetType(Single))
    Private CAlarm As New DataColumn("Alarmstrom", GetType(Single))
    Private cLoopPosition As New DataColumn("LoopPosition", GetType(Int32))
    Private cLoopVisible As New DataColumn("LoopVisible", GetType(Boolean))
    Private cModuleSlots As New DataColumn("ModuleSlots", GetType(Int32))
    Private cLSNi As New DataColumn("LSNi", GetType(Boolean))
    Private cRuheAux As New DataColumn("RuhestromAux", GetType(Single))
    Private cAlarmAux As New DataColumn("AlarmstromAux", GetType(Single))
    Private cLoopValid As New DataColumn("Loopvalid", GetType(Boolean))
    Private CAuxExtraRuhe As New DataColumn("AuxExtraRuhe", GetType(Single))
    Private CAuxExtraUnbuffered As New DataColumn("AuxExtraunbuffered", GetType(Single))
    Private CAuxExtraCZM As New DataColumn("AuxExtraCZM", GetType(Int32))
    Private CAuxExtraAlarm As New DataColumn("AuxExtraAlarm", GetType(Single))
    Private CLoopDevicesLSNi As New DataColumn("LoopDevicesLSNi", GetType(Int32))
    Private CmaxLength As New DataColumn("maxLength", GetType(Int32))
    Private CLoopSpannung As New DataColumn("LoopSpannung", GetType(Single))
    Private CLoopSymmetrisch As New DataColumn("LoopSymmetrisch", GetType(Boolean))
    Private CLoopSpannungAux As New DataColumn("LoopSpannungAux", GetType(Single))
    Private CmaxLengthAux As New DataColumn("maxLengthAux", GetType(Int32))
    Private CGLTLength As New DataColumn("GLTLength", GetType(Int32))
    Private CLoesch As New DataColumn("Loesch", GetType(Int32))
    Private CLoopATEX As New DataColumn("LoopATEX", GetType(Boolean))
    Private CLoopStiche As New DataColumn("LoopStiche", GetType(Int32))

    ''' <summary>
    ''' ZentraleID and ZentraleName are read by StromPanel_Paint through ZView2, which sorts on the
    ''' ID and prints the name.
    ''' </summary>
    Private cZentraleID As New DataColumn("ZentraleID", GetType(Int32))
    Private cZentraleName As New DataColumn("ZentraleName", GetType(String))
    Private cZentralePartID As New DataColumn("ZentralePartID", GetType(String))
    Private cZentraleArt As New DataColumn("ZentraleArt", GetType(Int32))
    Private cZentraleLoops As New DataColumn("ZentraleLoops", GetType(Int32))
    Private cZentraleErweiterungen As New DataColumn("ZentraleErweiterungen", GetType(Int32))
    Private cZentraleRedundanz As New DataColumn("ZentraleRedundanz", GetType(Int32))
    Private cZentraleNZZ As New DataColumn("ZentraleNZZ", GetType(Boolean))
    Private cZentraleValid As New DataColumn("Zentralevalid", GetType(Boolean))
    Private cZentraleFlush As New DataColumn("ZentraleFlush", GetType(Boolean))
    Private cZentraleLWL As New DataColumn("ZentraleLWL", GetType(Int32))
    Private cZentraleVAS As New DataColumn("ZentraleVAS", GetType(Boolean))

    ''' <summary>
    ''' Project-level fields are mostly strings, apart from the cable length as Double and a set of
    ''' integer flags and codes.
    ''' </summary>
    Private cProjectID As New DataColumn("ProjectID", GetType(Int32))
    Private cProjectName As New DataColumn("ProjectName", GetType(String))
    Private cProjectText As New DataColumn("ProjectText", GetType(String))
    Private cProjectStandby As New DataColumn("ProjectStandby", GetType(String))
    Private cProjectAlarm As New DataColumn("ProjectAlarm", GetType(String))
    Private cProjectType As New DataColumn("ProjectType", GetType(String))
    Private cProjectVersion As New DataColumn("ProjectVersion", GetType(String))
    Private cProjectCable As New DataColumn("ProjectCable", GetType(Double))
    Private cProjectStandard As New DataColumn("ProjectStandard", GetType(String))
    Private cProjectMounting As New DataColumn("ProjectMounting", GetType(String))
    Private cProjectSpec As New DataColumn("ProjectSpec", GetType(Int32))
    Private cProjectMPC As New DataColumn("ProjectMPC", GetType(Int32))
    Private cProjectMountingExtra As New DataColumn("ProjectMountingExtra", GetType(Int32))
    Private cProjectMountingNZZ As New DataColumn("ProjectMountingNZZ", GetType(Int32))
    Private cProjectMountingNET As New DataColumn("ProjectMountingNET", GetType(Int32))
    Private cProjectMountingRing As New DataColumn("ProjectMountingRing", GetType(Int32))
    Private cProjectFPA1200 As New DataColumn("ProjectFPA1200", GetType(Int32))
    Private cProjectEN54 As New DataColumn("ProjectEN54", GetType(Int32))

    ''' <summary>
    ''' Alarm, Standby, Battery, LD and LQ are held as strings, not numbers.
    ''' </summary>
    Private cMounting As New DataColumn("Mounting", GetType(Int32))
    Private cMicc As New DataColumn("Micc", GetType(Int32))
    Private cNZZ As New DataColumn("NZZ", GetType(Int32))
    Private cCountryspec As New DataColumn("Countryspec", GetType(Int32))
    Private cPanelcontroller As New DataColumn("Panelcontroller", GetType(Int32))
    Private cAlarmpar As New DataColumn("Alarm", GetType(String))
    Private cStandbypar As New DataColumn("Standby", GetType(String))
    Private cBatterypar As New DataColumn("Battery", GetType(String))
    Private cLDpar As New DataColumn("LD", GetType(String))
    Private cLQpar As New DataColumn("LQ", GetType(String))
    Private cLNet As New DataColumn("NET", GetType(Int32))
    Private cBus As New DataColumn("BUS", GetType(Int32))
    Private cMPCB As New DataColumn("MPCB", GetType(Int32))
    Private cEN54 As New DataColumn("EN54", GetType(Int32))
    Private csID As New DataColumn("ID", GetType(String))
    Private csSort As New DataColumn("Sort", GetType(Int32))

    ''' <summary>
    ''' The order matters. The default instance is registered first, then the designer controls are
    ''' built, then the tables, which must exist before the views bound to them, then the dialogs,
    ''' code-built controls and arrays.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Only the first Form1 becomes the default instance: either it is created while
        ' m_InitializingDefInstance is set, or Form1 declares the assembly's entry point.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            ElseIf System.Reflection.Assembly.GetExecutingAssembly.EntryPoint IsNot Nothing AndAlso System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                m_vb6FormDefInstance = Me
            End If
        End If
        InitializeComponent()

        ' The settings file is expected in the application's startup folder under the fixed name
        ' settings.xml.
        setfname = Application.StartupPath & "\settings.xml"
        BlauHell = New SolidBrush(Color.FromArgb(0, 142, 207))
        BlauMarine = New SolidBrush(Color.FromArgb(0, 51, 102))

        ' Each table gets its name here. They start with no columns and are not yet part of PSet.
        tMelder = New DataTable("Melder")
        tLoops = New DataTable("Loops")
        tZentrale = New DataTable("Zentrale")
        tProject = New DataTable("Project")
        tLegacy = New DataTable("Legacy")
        tSettings = New DataTable("Settings")
        tSorting = New DataTable("Sorting")
        ' An empty DataSet; the tables above are not added to it here.
        PSet = New DataSet

        ' Many views share one table so that each can keep its own RowFilter and Sort without
        ' disturbing the others, while all of them see the same live rows.
        DView = New DataView(tMelder) : MelderView1 = New DataView(tMelder) : DView1 = New DataView(tMelder)
        LoadViewMelder = New DataView(tMelder) : CrossCheckViewMelder = New DataView(tMelder) : BView = New DataView(tMelder)
        StromView = New DataView(tMelder) : BCMViewMelder = New DataView(tMelder) : AddBattViewMelder = New DataView(tMelder)
        delViewMelder = New DataView(tMelder) : MPCmelderView = New DataView(tMelder) : ZCountView = New DataView(tMelder)
        MelderViewEN54 = New DataView(tMelder) : PLDragViewMelder = New DataView(tMelder) : NZZView = New DataView(tMelder)
        FlushView = New DataView(tMelder) : PLView = New DataView(tMelder) : ModuleView = New DataView(tMelder)
        LoopViewDD = New DataView(tLoops) : LoopView1 = New DataView(tLoops) : LoopviewFNFS = New DataView(tLoops)
        LoopViewPlaner1 = New DataView(tLoops) : LoopViewNummer = New DataView(tLoops) : LoopviewBCM = New DataView(tLoops)
        LoopviewRest = New DataView(tLoops) : LoopViewCopy = New DataView(tLoops) : LoopviewFNBCM = New DataView(tLoops)
        LoopView3 = New DataView(tLoops) : CrossCheckViewLoops = New DataView(tLoops) : LoopViewVolt = New DataView(tLoops)
        LoopViewVolt2 = New DataView(tLoops) : StromLoopView = New DataView(tLoops) : LoopViewErw = New DataView(tLoops)
        LoopViewContext = New DataView(tLoops) : delViewLoop = New DataView(tLoops) : LoopCopyTemp = New DataView(tLoops)
        LoopPropView = New DataView(tLoops) : LoopViewEN54 = New DataView(tLoops) : LoopView = New DataView(tLoops)
        LoopViewDO = New DataView(tLoops) : PLLoopView = New DataView(tLoops)
        ZViewFNFS = New DataView(tZentrale) : ZViewBCM = New DataView(tZentrale) : ZViewVolt = New DataView(tZentrale)
        ZView2 = New DataView(tZentrale) : ZViewPL = New DataView(tZentrale) : ZView1 = New DataView(tZentrale)
        ZView = New DataView(tZentrale) : PLZView = New DataView(tZentrale)
        ' These views are created without a table, so they have no rows until one is assigned to
        ' them.
        DVProducts = New DataView : DVProducts1 = New DataView : ACCProducts = New DataView : ADDProducts = New DataView
        TView = New DataView : DVImport = New DataView : SearchView = New DataView : dtStView = New DataView
        ' Two styles for the list grid; only the second gets a mapping name here.
        DstyleList = New DataGridTableStyle : DstyleList1 = New DataGridTableStyle
        ' Mono refuses two table styles with the same (even empty) mapping name in one grid; GenerateSList swaps these two.
        DstyleList1.MappingName = "SListe"

        ' The dialogs are created once and reused; SubMenuClicked moves and shows PL and hides
        ' Form2 rather than creating new ones.
        Form2 = New Form2 : Prop = New Prop : PL = New PL : YNB = New YesNoBox : Form_calc = New Form_calc
        Copyabfrage = New CopyAbfrage : Redundanzabfrage = New RedundanzAbfrage

        ' These controls are created here in code, so anything else reading them needs the
        ' constructor to have run first.
        ProjektBez = New TextBox : BatVarAh = New TextBox : ProjektBezText = New TextBox
        StandbyText = New TextBox : AlarmText = New TextBox : LDText = New TextBox : LQText = New TextBox
        Norm3 = New CheckBox : MontageWand = New CheckBox : MontageRahmen = New CheckBox : MontageMICC = New CheckBox
        MontageNZZ = New CheckBox : MontageNet = New CheckBox : MontageBus = New CheckBox : MontageRing = New CheckBox
        MontageFlush = New CheckBox : CheckOld = New CheckBox : CheckMPCA = New CheckBox : CheckMPCB = New CheckBox
        CheckVAS = New CheckBox : CheckEN54 = New CheckBox : Bat40Ah = New CheckBox : Bat24Ah = New CheckBox
        VorschriftenEMEA = New CheckBox : VorschriftenGB = New CheckBox : VorschriftenBE = New CheckBox
        LanguageSelect = New TipComboBox : BatLabel = New Label : GLTCalcButton = New Label : PLCalcButton = New Label
        SaveButton = New Label : LineCalcButton = New Label : toolTip1 = New ToolTip

        ' Every per-panel array covers indices 0 to 63. StromPanel_Paint indexes them with the
        ' selected tab, so a panel count above 64 would fall outside.
        ReDim Zentrale(63), Overload(63), EmptyPSF(63), Batteries(63), modCount(63), LFeuer(63), LErweit(63), LGLT(63)
        ReDim SRuhestrom(63), SAlarmstrom(63), SRuhestromAux(63), SAlarmstromAux(63)
        ' Two-dimensional: 64 panels by indices 0 to 127.
        ReDim LLoop(63, 127), Modules(63, 127)
        ' SubmenuString row 2 holds the entries of submenu 3, and SubMenuClicked reads column
        ' SubMenuChoice - 1. Choice 16, for example, reads SubmenuString(2, 15); 32 columns allow
        ' choices 1 to 32.
        ReDim MainMenuRect(2), SubMenuEntries(2), SubMenuRect(31), SubmenuString(2, 31), TopMenuRect(11)
    End Sub

    ''' <summary>
    ''' Only the designer container is disposed, and only on an explicit Dispose, not from
    ''' finalisation.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Blinks the chosen top-menu entry once, then runs it.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' Starting from an even value, the first tick makes it odd and repaints. The second tick
        ' makes it even again, repaints, stops the timer and runs the chosen entry.
        TopMenuChoiceSel = TopMenuChoiceSel + 1
        Invalidate()
        If TopMenuChoiceSel Mod 2 = 0 Then
            ' The timer is stopped before the menu action runs, so no further tick can run the
            ' same entry again.
            Timer2.Enabled = False
            TopMenuClicked()
        End If
    End Sub

    ''' <summary>
    ''' Battery and current view of the panel shown: the figures of the last CalcBatteries run.
    ''' </summary>
    Private Sub StromPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles StromPanel.Paint
        Dim gr As Graphics = e.Graphics
        ' On the battery step the tab strip has no extra parts-list pages in front, so the tab
        ' index is the panel index directly.
        Dim Z As Integer = TabControl1.SelectedIndex
        ' Sorting by ID puts row Z in ascending ID order each time, whatever sort this view had
        ' before.
        ZView2.Sort = "ZentraleID"
        ' Leaves the panel blank when no tab is selected (index -1) or when the index has no
        ' matching row.
        If Z < 0 Or Z >= ZView2.Count Then Exit Sub
        Dim Zeilen() As String = {TString("StromRuhe"), TString("StromAlarm"), TString("StromRuheAux"), TString("StromAlarmAux"), TString("StromBatt")}
        ' Currents are shown with one decimal, e.g. 12.34 becomes "12.3 mA". The last line
        ' combines a count with the Ah text box, e.g. 2 and "12" give "2 x 12 Ah".
        Dim Werte() As String = {Format(SRuhestrom(Z), "0.0") & " mA", Format(SAlarmstrom(Z), "0.0") & " mA", Format(SRuhestromAux(Z), "0.0") & " mA", Format(SAlarmstromAux(Z), "0.0") & " mA", Batteries(Z) & " x " & BatVarAh.Text & " Ah"}
        ' The selected panel's name is drawn as the heading above the figures.
        gr.DrawString(ZView2(Z).Item("ZentraleName").ToString, drawFontGrossBold, BlauMarine, 20, 15)
        ' Rows are 25 pixels apart from y = 50, so the fifth row lands at y = 150; the values
        ' column starts at x = 260.
        For i As Integer = 0 To Zeilen.Length - 1
            gr.DrawString(Zeilen(i), drawFontMittel, BlauMarine, 20, 50 + i * 25)
            gr.DrawString(Werte(i), drawFontMittelBold, BlauMarine, 260, 50 + i * 25)
        Next
        ' With five rows the red frame runs from y = 10 to 195, and the warning at y = 180 falls
        ' inside it, just below the last row.
        If Overload(Z) Or Overload1(Z) Then
            gr.DrawRectangle(RedMarker, 10, 10, 500, 60 + Zeilen.Length * 25)
            gr.DrawString(TString("StromOverload"), drawFontMittelBold, Brushes.Red, 20, 55 + Zeilen.Length * 25)
        End If
    End Sub

End Class

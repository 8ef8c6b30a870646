''' <summary>Start-up, the main window's menus and drawing, and closing.</summary>
Public Class StartTests

    <Fact>
    Public Sub SplashOpensMainWindowAndShowsVersion()
        Settle()
        ' The language is written before the splash opens, and the English window title is checked
        ' below.
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Ixdalin\QUATALOR").SetValue("Language", "EN")
        ' Clearing the shared instance makes the tick create the main window, so the checks below
        ' see that new instance.
        QUATALOR.Form1.DefInstance = Nothing
        Dim s As New QUATALOR.splash
        s.Show()
        Assert.Contains(QUATALOR.Form1.QUATALORVersion, CType(GetPrivate(s, "vlabel"), Label).Text)
        ' The tick is raised directly rather than by waiting for the timer.
        CallPrivate(s, "Timer1_Tick", s, EventArgs.Empty)
        Assert.True(QUATALOR.Form1.DefInstance.Visible)
        Assert.False(s.Visible)
        ' Opening the main window stops the timer, so it does not show the window again every 4 s.
        Assert.False(CType(GetPrivate(s, "Timer1"), Timer).Enabled)
        Assert.Equal("Fire System Designer " & QUATALOR.Form1.QUATALORVersion, QUATALOR.Form1.DefInstance.Text)
    End Sub

    <Fact>
    Public Sub MainWindowDrawsMenusAndParameterPageInEnglishForALanguageWithoutTexts()
        ' Without its Trans column TString would stop the program with a message box.
        Assert.True(CType(GetPrivate(StartForm1(), "Trans"), DataTable).Columns.Contains("FR"))
        ' Asking for FR, a language with a column in Trans but no texts, must fall back to
        ' English, as the TM1 text shows.
        Dim f As QUATALOR.Form1 = StartForm1("FR")
        f.Refresh()
        Dim top() As Rectangle = GetPrivate(f, "TopMenuRect")
        Dim main() As Rectangle = GetPrivate(f, "MainMenuRect")
        ' Widths above 0 show the menus were laid out by the refresh.
        Assert.True(top(11).Width > 0)
        Assert.True(main(2).Width > 0)
        Assert.True(GetPrivate(f, "NormPanel").Visible)
        Assert.Equal("Open", CallPrivate(f, "TString", "TM1"))
    End Sub

    <Fact>
    Public Sub TopMenuEntryBlinksThenRunsOnce()
        Dim f As QUATALOR.Form1 = StartForm1()
        SetPrivate(f, "TopMenuChoice", 11)
        Dim zoom As Single = GetPrivate(f, "ZoomFaktor")
        ' The first tick only makes the entry blink, so the zoom is unchanged.
        CallPrivate(f, "Timer2_Tick", f, EventArgs.Empty)
        Assert.Equal(zoom, GetPrivate(f, "ZoomFaktor"))
        ' The second tick runs the entry once and turns Timer2 off, so it does not run again.
        CallPrivate(f, "Timer2_Tick", f, EventArgs.Empty)
        Assert.True(GetPrivate(f, "ZoomFaktor") > zoom)
        Assert.False(CType(GetPrivate(f, "Timer2"), Timer).Enabled)
    End Sub

    <Fact>
    Public Sub BatteryStepDrawsCurrentViewOfShownPanel()
        Dim f As QUATALOR.Form1 = StartForm1()
        ProductTests.Drop(f, 2, "")
        SetPrivate(f, "Submenu", 3)
        ' These two values select the entry the test name calls the battery step; clicking it
        ' shows StromPanel with currents above 0.
        SetPrivate(f, "SubMenuChoice", 15)
        CallPrivate(f, "SubMenuClicked")
        Dim sp As PictureBox = GetPrivate(f, "StromPanel")
        Assert.True(sp.Visible)
        Dim ruhe() As Single = GetPrivate(f, "SRuhestrom")
        Assert.True(ruhe(0) > 0)
        Dim bmp As New Bitmap(600, 300)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            CallPrivate(f, "StromPanel_Paint", sp, New PaintEventArgs(g, New Rectangle(0, 0, 600, 300)))
        End Using
        Dim drawn As Integer = 0
        ' Counts non-white pixels along row 60 between x 250 and 400. Any count above 0 means the
        ' view drew there.
        For x As Integer = 250 To 400
            If bmp.GetPixel(x, 60).ToArgb <> Color.White.ToArgb Then drawn += 1
        Next
        Assert.True(drawn > 0)
    End Sub

    <Fact>
    Public Sub PanelTabSwitchesThePanelShown()
        Dim f As QUATALOR.Form1 = StartForm1()
        ProductTests.Drop(f, 2, "")
        ProductTests.Drop(f, 2, "")
        Dim tabs As TabControl = GetPrivate(f, "TabControl1")
        Assert.Equal(2, tabs.TabCount)
        Dim zv As DataView = GetPrivate(f, "ZView")
        Dim cm As CurrencyManager = GetPrivate(f, "ZentraleCurrencyManager")
        For i As Integer = 0 To 1
            tabs.SelectedIndex = i
            ' After each selection, the Click handler runs. The shown panel's row in ZView must
            ' then be panel i + 1.
            CallPrivate(f, "TabControl1_Click", tabs, EventArgs.Empty)
            Assert.Equal(i + 1, zv(cm.Position)("ZentraleID"))
        Next
    End Sub

    ''' <summary>Paints the plan of the shown panel into a bitmap, as Plan.Paint does on screen.</summary>
    Private Shared Function PaintPlan(ByVal f As QUATALOR.Form1) As Bitmap
        Dim plan As Control = GetPrivate(f, "Plan")
        Dim bmp As New Bitmap(900, 600)
        Using g As Graphics = Graphics.FromImage(bmp)
            CallPrivate(f, "Plan_Paint", plan, New PaintEventArgs(g, New Rectangle(0, 0, 900, 600)))
        End Using
        Return bmp
    End Function

    <Fact>
    Public Sub PlanDrawsModuleLoopBarsAndShowsAPaintErrorOnce()
        Dim f As QUATALOR.Form1 = StartForm1()
        ProductTests.Drop(f, 2, "")
        ProductTests.Drop(f, 3, "9.000.000.101", 4)
        Dim tLoops As DataTable = GetPrivate(f, "tLoops")
        ' All loops are made visible so both loop bars are painted.
        For Each r As DataRow In tLoops.Rows
            r("LoopVisible") = True
        Next
        ' The loop bars of the BCM (slot 1) and of the CZM (slot 4) take the colours of their module slots.
        Dim bmp As Bitmap = PaintPlan(f)
        Dim lv As DataView = GetPrivate(f, "LoopView")
        Dim ll(,) As Rectangle = GetPrivate(f, "LLoop")
        Assert.Equal(2, lv.Count)
        Assert.StartsWith("BCM", lv(0)("LoopType"))
        Assert.StartsWith("CZM", lv(1)("LoopType"))
        ' Samples a point 500 right and 25 down inside each loop bar's rectangle.
        Assert.Equal(Color.Orange.ToArgb, bmp.GetPixel(ll(0, 0).X + 500, ll(0, 0).Y + 25).ToArgb)
        Assert.Equal(QUATALOR.Form1.BlauHell.Color.ToArgb, bmp.GetPixel(ll(0, 1).X + 500, ll(0, 1).Y + 25).ToArgb)
        ' A loop outside the module slots stops the paint; its error is shown once, not on every repaint.
        ' The window is hidden, so only the two paints here draw the plan.
        f.Hide()
        Dim czm As DataRow = tLoops.Select("LoopType LIKE 'CZM*'")(0)
        czm("LoopPosition") = 200
        ' Of the two paints made with the bad position, only one error must come out.
        Assert.Single(Answer(Sub()
                                 PaintPlan(f)
                                 PaintPlan(f)
                             End Sub))
        ' With the position back in its slot, the plan paints again.
        czm("LoopPosition") = 4
        PaintPlan(f)
    End Sub

    <Fact>
    Public Sub PanelBodyMenuSwapsThePanelType()
        Dim f As QUATALOR.Form1 = StartForm1()
        ' Frame mounting, so the panel is a case panel (ZentraleArt 2).
        CallPrivate(f, "MontageClicked", GetPrivate(f, "MontageRahmen"), EventArgs.Empty)
        ProductTests.Drop(f, 2, "")
        Dim tZentrale As DataTable = GetPrivate(f, "tZentrale")
        Assert.Equal(2, tZentrale.Rows(0)("ZentraleArt"))
        PaintPlan(f)
        ' A right click on the panel body, beside the module slots.
        Dim z() As Rectangle = GetPrivate(f, "Zentrale")
        Dim pp As Panel = GetPrivate(f, "PlanPanel")
        Dim zoom As Single = GetPrivate(f, "ZoomFaktor")
        ' The real cursor is moved for the popup and put back afterwards.
        Dim pointer As Point = Cursor.Position
        Cursor.Position = f.PointToScreen(New Point(CInt((z(0).X + 80) * zoom) + pp.Left + pp.AutoScrollPosition.X, CInt((z(0).Y + 10) * zoom) + pp.Top + pp.AutoScrollPosition.Y))
        Dim menu As ContextMenu = GetPrivate(f, "ContextMenu1")
        CallPrivate(f, "ContextMenu1_Popup", menu, EventArgs.Empty)
        Cursor.Position = pointer
        Dim swap As MenuItem = GetPrivate(f, "MenuItem4")
        Assert.Contains(swap, menu.MenuItems.Cast(Of MenuItem))
        ' The item names the other type. Clicking it changes ZentraleArt from 2 to 3.
        Assert.Equal("Change to MPH", swap.Text)
        swap.PerformClick()
        Assert.Equal(3, tZentrale.Rows(0)("ZentraleArt"))
    End Sub

    <Fact>
    Public Sub ClosingWithUnsavedChangesAsksAndCancelKeepsWindow()
        Dim f As QUATALOR.Form1 = StartForm1()
        Dim t As DataTable = GetPrivate(f, "tMelder")
        Dim r As DataRow = t.NewRow
        r("MelderID") = "4.998.137.277" : r("Zentrale") = 1 : r("Loop") = 0 : r("MelderAnzahl") = 1
        ' Adding a row straight to tMelder leaves unsaved changes, so closing must ask.
        t.Rows.Add(r)
        Dim ynb As Form = GetPrivate(f, "YNB")
        Dim asked As Boolean = False
        ' The question is shown from inside the Closing handler. Its message loop keeps this timer
        ' ticking, and the tick answers Cancel once the dialog is visible.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    If ynb.Visible Then asked = True : ynb.DialogResult = DialogResult.Cancel
                                End Sub
        closer.Start()
        Dim e As New System.ComponentModel.CancelEventArgs
        CallPrivate(f, "Form1_Closing", f, e)
        closer.Stop()
        Assert.True(asked)
        ' Cancel in the dialog cancels the close, so the window stays.
        Assert.True(e.Cancel)
    End Sub
End Class

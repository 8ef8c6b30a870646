''' <summary>Start-up, the main window's menus and drawing, and closing.</summary>
Public Class StartTests

    <Fact>
    Public Sub SplashOpensMainWindowAndShowsVersion()
        Settle()
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Ixdalin\QUATALOR").SetValue("Language", "EN")
        QUATALOR.Form1.DefInstance = Nothing
        Dim s As New QUATALOR.splash
        s.Show()
        Assert.Contains(QUATALOR.Form1.QUATALORVersion, CType(GetPrivate(s, "vlabel"), Label).Text)
        CallPrivate(s, "Timer1_Tick", s, EventArgs.Empty)
        Assert.True(QUATALOR.Form1.DefInstance.Visible)
        Assert.False(s.Visible)
        Assert.Equal("Fire System Designer " & QUATALOR.Form1.QUATALORVersion, QUATALOR.Form1.DefInstance.Text)
    End Sub

    <Fact>
    Public Sub MainWindowDrawsMenusAndParameterPageInEnglishForALanguageWithoutTexts()
        ' Without its Trans column TString would stop the program with a message box.
        Assert.True(CType(GetPrivate(StartForm1(), "Trans"), DataTable).Columns.Contains("FR"))
        Dim f As QUATALOR.Form1 = StartForm1("FR")
        f.Refresh()
        Dim top() As Rectangle = GetPrivate(f, "TopMenuRect")
        Dim main() As Rectangle = GetPrivate(f, "MainMenuRect")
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
        CallPrivate(f, "Timer2_Tick", f, EventArgs.Empty)
        Assert.Equal(zoom, GetPrivate(f, "ZoomFaktor"))
        CallPrivate(f, "Timer2_Tick", f, EventArgs.Empty)
        Assert.True(GetPrivate(f, "ZoomFaktor") > zoom)
        Assert.False(CType(GetPrivate(f, "Timer2"), Timer).Enabled)
    End Sub

    <Fact>
    Public Sub BatteryStepDrawsCurrentViewOfShownPanel()
        Dim f As QUATALOR.Form1 = StartForm1()
        ProductTests.Drop(f, 2, "")
        SetPrivate(f, "Submenu", 3)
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
            CallPrivate(f, "TabControl1_Click", tabs, EventArgs.Empty)
            Assert.Equal(i + 1, zv(cm.Position)("ZentraleID"))
        Next
    End Sub

    <Fact>
    Public Sub ClosingWithUnsavedChangesAsksAndCancelKeepsWindow()
        Dim f As QUATALOR.Form1 = StartForm1()
        Dim t As DataTable = GetPrivate(f, "tMelder")
        Dim r As DataRow = t.NewRow
        r("MelderID") = "4.998.137.277" : r("Zentrale") = 1 : r("Loop") = 0 : r("MelderAnzahl") = 1
        t.Rows.Add(r)
        Dim ynb As Form = GetPrivate(f, "YNB")
        Dim asked As Boolean = False
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    If ynb.Visible Then asked = True : ynb.DialogResult = DialogResult.Cancel
                                End Sub
        closer.Start()
        Dim e As New System.ComponentModel.CancelEventArgs
        CallPrivate(f, "Form1_Closing", f, e)
        closer.Stop()
        Assert.True(asked)
        Assert.True(e.Cancel)
    End Sub
End Class

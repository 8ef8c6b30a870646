''' <summary>Start-up, the main window's menus and drawing, and closing.</summary>
Public Class StartTests

    <Fact>
    Public Sub SplashOpensMainWindowAndShowsVersion()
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
    Public Sub MainWindowDrawsMenusAndParameterPage()
        Dim f As QUATALOR.Form1 = StartForm1()
        f.Refresh()
        Dim top() As Rectangle = GetPrivate(f, "TopMenuRect")
        Dim main() As Rectangle = GetPrivate(f, "MainMenuRect")
        Assert.True(top(11).Width > 0)
        Assert.True(main(0).Width > 0)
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

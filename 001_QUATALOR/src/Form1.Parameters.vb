Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub StandbyClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Ruhezeit in Stunden, Alarmzeit in Minuten. Keine Zahl: Fehlermarke, das Schrittmenü
        ' bleibt gesperrt (ParameterError), bis beide wieder Zahlen sind.
        If isNumeric(StandbyText.Text, Globalization.NumberStyles.Number) Then
            ErrorProvider1.SetError(StandbyText, "")
        Else
            ErrorProvider1.SetError(StandbyText, TString("StandbyLabelFront"))
        End If
        If isNumeric(AlarmText.Text, Globalization.NumberStyles.Number) Then
            ErrorProvider1.SetError(AlarmText, "")
        Else
            ErrorProvider1.SetError(AlarmText, TString("AlarmLabelFront"))
        End If
        ParameterError = ErrorProvider1.GetError(StandbyText) <> "" Or ErrorProvider1.GetError(AlarmText) <> "" Or ErrorProvider1.GetError(BatVarAh) <> ""
        If ParameterError Then Exit Sub

        tStandby = CInt(StandbyText.Text)
        tAlarm = CInt(AlarmText.Text)
        ' Neues Projekt: DSet.Clear leert tProject, bevor SetDefault die Zeile neu anlegt.
        If tProject.Rows.Count > 0 Then
            tProject.Rows(0).Item("ProjectStandby") = StandbyText.Text
            tProject.Rows(0).Item("ProjectAlarm") = AlarmText.Text
        End If
        CalcBatteries(False)
    End Sub

    Private Sub LChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim t As Double
        ' Wie Form_calc.LChanged: nur das Feld, in dem getippt wird, rechnet das andere um.
        ' Beispiel: 0,8 mm Durchmesser = 0,4² × 3,1415 = 0,50 mm².
        Select Case sender.name
            Case "LDtext"
                t = Val(Replace(LDText.Text, ",", "."))
                If ((t > 0) And (Me.ActiveControl Is LDText)) Then
                    LQText.Text = Format(((t / 2) ^ 2) * 3.1415, "0.00")
                End If
            Case "LQtext"
                t = Val(Replace(LQText.Text, ",", "."))
                If ((t > 0) And (Me.ActiveControl Is LQText)) Then
                    LDText.Text = Format(Math.Sqrt(t / 3.1415) * 2, "0.00")
                End If
        End Select

        ' ProjectCable (Item 7) ist der Durchmesser, CalcVoltage rechnet daraus den Querschnitt.
        t = Val(Replace(LDText.Text, ",", "."))
        If t > 0 And tProject.Rows.Count > 0 Then
            tProject.Rows(0).Item("ProjectCable") = t
            CalcVoltageAll()
        End If
    End Sub

    Private Sub AHClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' AutoCheck ist aus; AHchanged hakt das passende Kästchen an und rechnet neu.
        Select Case sender.name
            Case "40AH"
                BatVarAh.Text = 40
            Case "24AH"
                BatVarAh.Text = 24
            Case "12AH"
                BatVarAh.Text = 12
        End Select
    End Sub

    Private Sub AHchanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' CalcBatteries teilt durch BatVarAh, es muss eine Zahl über 0 sein.
        If isNumeric(BatVarAh.Text, Globalization.NumberStyles.Number) AndAlso Val(BatVarAh.Text) > 0 Then
            ErrorProvider1.SetError(BatVarAh, "")
        Else
            ErrorProvider1.SetError(BatVarAh, "Ah")
        End If
        ParameterError = ErrorProvider1.GetError(StandbyText) <> "" Or ErrorProvider1.GetError(AlarmText) <> "" Or ErrorProvider1.GetError(BatVarAh) <> ""
        If ErrorProvider1.GetError(BatVarAh) <> "" Then Exit Sub

        ' Nur das Kästchen der gewählten Größe ist angehakt, bei freier Eingabe keines.
        Bat40Ah.Checked = (Val(BatVarAh.Text) = 40)
        Bat24Ah.Checked = (Val(BatVarAh.Text) = 24)
        Bat12Ah.Checked = (Val(BatVarAh.Text) = 12)
        CalcBatteries(False)
    End Sub

    Private Sub VOClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Landesvorschriften: genau ein Kästchen angehakt (AutoCheck ist aus).
        VorschriftenEMEA.Checked = False
        VorschriftenGB.Checked = False
        VorschriftenBE.Checked = False
        sender.Checked = True
        Select Case sender.name
            Case "EMEA"
                CountrySpec = 1
                VorschriftenInfo.Text = TString("InfoEMEA")
            Case "GB"
                CountrySpec = 2
                VorschriftenInfo.Text = TString("InfoGB")
            Case "BE"
                CountrySpec = 3
                VorschriftenInfo.Text = TString("InfoBE")
        End Select
    End Sub

    Private Sub PCClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Zentralensteuerung je Eintrag der Sprachliste von LanguageSetup, nach der Sprache der
        ' Steuerung; Sprachen ohne eigene Steuerung bekommen die allgemeine (MPC 0000 A / B).
        ' MPC-A sind die Nummern, die SelectMPC als MPC-A erkennt.
        Dim MPCA() As String = {"4.998.153.215", "4.998.153.216", "4.998.153.217", "4.998.153.218", "4.998.137.257", _
            "4.998.153.222", "4.998.137.257", "4.998.137.257", "4.998.137.257", "4.998.137.257", "4.998.137.257", _
            "4.998.137.257", "4.998.153.223", "4.998.137.257", "4.998.137.257"}
        Dim MPCB() As String = {"9.000.000.021", "9.000.000.021", "9.000.000.021", "9.000.000.022", "9.000.000.023", _
            "9.000.000.026", "9.000.000.024", "9.000.000.026", "9.000.000.026", "9.000.000.026", "9.000.000.026", _
            "9.000.000.026", "9.000.000.025", "9.000.000.026", "9.000.000.026", "9.000.000.026"}
        Dim OldController As String = PanelController
        Dim zRow, mRow As DataRow
        Dim i As Integer

        ' MPC-A / MPC-B wie MPC_Clicked. LanguageSetup leert die Liste (SelectedIndex -1) und
        ' füllt sie neu; die Sprachwahl danach ruft diesen Handler wieder auf und rechnet.
        If Not sender Is Nothing Then
            If sender.name = "MPCA" Or sender.name = "MPCB" Then
                MPC_Clicked(sender, e)
                If LanguageSelect.SelectedIndex = -1 Then LanguageSelect.SelectedIndex = 0
                Exit Sub
            End If
        End If
        If LanguageSelect.SelectedIndex = -1 Then Exit Sub

        If CheckMPCB.Checked Then
            PanelController = MPCB(LanguageSelect.SelectedIndex)
            If Sprache = "DE" Then PanelController = "9.000.000.020"
        Else
            PanelController = MPCA(LanguageSelect.SelectedIndex)
        End If
        RemoteKeyPad = "9.000.000.001"
        FPA1200Kit = "F.01U.090.045FPA1200"
        FPA1200Manual = "F.01U.029.112"

        ' Die Steuerung schon gesetzter Zentralen tauschen (bei Redundanz sind es zwei).
        If PanelController <> OldController Then
            For Each zRow In tZentrale.Rows
                For Each mRow In tMelder.Select("Loop = 0 AND Zentrale = " & zRow("ZentraleID") & " AND MelderID = '" & OldController & "'")
                    For i = 1 To mRow("MelderAnzahl")
                        RemoveProduct(zRow("ZentraleID"), 0, OldController)
                        AddProduct(zRow("ZentraleID"), 0, PanelController, "")
                    Next
                Next
            Next
            Plan.Invalidate()
        End If

        If tProject.Rows.Count > 0 Then tProject.Rows(0).Item("ProjectMPC") = LanguageSelect.SelectedIndex
    End Sub

End Class

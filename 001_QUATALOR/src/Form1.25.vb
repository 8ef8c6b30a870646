Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Handler der Parameterseite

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
        Dim t As Single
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
    End Sub

End Class

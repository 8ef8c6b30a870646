' Computes cable lengths from the values typed into the form and keeps each diameter box and its
' cross-section box converted into one another. On load and on every activation, the
' checkRing/checkBus pair is synced from Form1's checkBus flag. In ring mode tAnzahl is fixed at 2
' and checkLWL is usable. In bus mode tAnzahl is editable and only copper stays selected. The two
' calculate buttons read the boxes only when clicked, and closing hides the form so the same
' instance can be shown again.
Option Strict Off
Option Explicit On
Imports System
Imports System.ComponentModel

Public Class Form_calc
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared title text that other code sets; Paint draws it in the blue header band.
    ''' </summary>
    Public Shared FCalcLabel As String
    ''' <summary>
    ''' A single tooltip instance, reused so repeated SetToolTip calls on checkLWL replace the text
    ''' rather than stacking.
    ''' </summary>
    Private toolTip2 As ToolTip = New ToolTip()

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub Form_calc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        toolTip2.AutoPopDelay = 5000
        toolTip2.InitialDelay = 100
        toolTip2.ReshowDelay = 500
        toolTip2.ShowAlways = True

        labelLD1.Text = Form1.DefInstance.TString("D1P")
        labelLD1.ForeColor = Form1.BlauMarine.Color
        labelLD2.Text = Form1.DefInstance.TString("D1P")
        labelLD2.ForeColor = Form1.BlauMarine.Color
        labelcross1.Text = Form1.DefInstance.TString("D1Q")
        labelcross1.ForeColor = Form1.BlauMarine.Color
        labelcross2.Text = Form1.DefInstance.TString("D1Q")
        labelcross2.ForeColor = Form1.BlauMarine.Color
        labelmcl1.Text = Form1.DefInstance.TString("D1S2")
        labelmcl1.ForeColor = Form1.BlauMarine.Color
        labelmcl2.Text = Form1.DefInstance.TString("D1S2")
        labelmcl2.ForeColor = Form1.BlauMarine.Color
        LabelAnz.Text = Form1.DefInstance.TString("FCALC3")
        LabelAnz.ForeColor = Form1.BlauMarine.Color
        btnCalcCANBUS.Text = Form1.DefInstance.TString("FCALC1")
        btnCalcCANBUS.ForeColor = Form1.BlauMarine.Color
        btnCalcFMR.Text = Form1.DefInstance.TString("FCALC1")
        btnCalcFMR.ForeColor = Form1.BlauMarine.Color
        cLength.ForeColor = Form1.BlauMarine.Color
        pLength.ForeColor = Form1.BlauMarine.Color
        clengthlwl.ForeColor = Form1.BlauMarine.Color
        checkLWL.Text = Form1.DefInstance.TString("FCALC4")
        checkLWL.ForeColor = Form1.BlauMarine.Color
        checkCopper.Text = Form1.DefInstance.TString("FCALC6")
        checkCopper.ForeColor = Form1.BlauMarine.Color
        labellwl.Text = Form1.DefInstance.TString("FCALC4")
        labellwl.ForeColor = Form1.BlauMarine.Color
        labelcopper.Text = Form1.DefInstance.TString("FCALC6")
        labelcopper.ForeColor = Form1.BlauMarine.Color
        LabelCabling.Text = Form1.DefInstance.TString("FCALC5")
        LabelCabling.ForeColor = Form1.BlauMarine.Color
        GroupBox2.Text = Form1.DefInstance.TString("Fcalc2") & " FMR-5000"
        ' Same ring/bus sync as in Activated; Load also needs it because Activated may not have
        ' run yet when the form first builds.
        If Form1.DefInstance.checkBus = False Then
            labelAnz1.Text = "(2)"
            checkRing.CheckState = CheckState.Checked
            checkBus.CheckState = CheckState.Unchecked
            tAnzahl.Text = 2
            tAnzahl.Enabled = False
            PBBus.Visible = False
            checkLWL.Enabled = True
        Else
            labelAnz1.Text = "(" & Form1.DefInstance.GetZCount & ")"
            checkRing.CheckState = CheckState.Unchecked
            checkBus.CheckState = CheckState.Checked
            tAnzahl.Enabled = True
            PBBus.Visible = True
            checkLWL.Checked = False
            checkLWL.Enabled = False
            checkCopper.Checked = True
        End If
        toolTip2.SetToolTip(Me.checkLWL, Form1.DefInstance.TString("F2FOC"))

        ' Making Form1 the owner keeps this window above the main form and minimizes it together
        ' with it.
        Me.Owner = Form1.DefInstance
        ' message loop wird entlastet               Bildaufbau etwas beschleunigt
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.Selectable, False)
        UpdateStyles()
        ' Text-change handlers are wired only after the boxes are filled, so initial values do not
        ' trigger conversions.
        AddHandler cDiameter.TextChanged, AddressOf LChanged
        AddHandler cCross.TextChanged, AddressOf LChanged
        AddHandler pDiameter.TextChanged, AddressOf PChanged
        AddHandler pCross.TextChanged, AddressOf PChanged
        AddHandler checkRing.Click, AddressOf checkChanged
        AddHandler checkBus.Click, AddressOf checkChanged
    End Sub

    Private Sub Form_calc_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
        Dim g As Graphics = e.Graphics
        g.Clear(Color.White)
        ' The bands are painted behind the controls: a header strip at y 40 and footer strips from
        ' y 300 down to 397.
        g.FillRectangle(Form1.Blau, 0, 40, Width, 25)
        g.DrawImage(Form1.LogoIxdalin, 160, 5, 125, 28)
        g.DrawString(FCalcLabel, Form1.drawFontMittel, Form1.BlauMarine, 16, 45)
        g.FillRectangle(Form1.GrauDunkel, 0, 300, Width, 77)
        g.FillRectangle(Form1.Blau, 0, 377, Width, 20)
    End Sub

    Private Sub Form_calc_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        ' Hiding plus e.Cancel keeps the instance alive, so control values survive between
        ' showings. The Enter keystroke is sent synchronously before focus returns to Form1.
        SendKeys.SendWait(Chr(13))
        Form1.DefInstance.Focus()
        Me.Hide()
        e.Cancel = True
    End Sub

    Private Sub btnCalcCANBUS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalcCANBUS.Click
        Dim AnzahlTeilnehmer As Integer
        Dim w As Double
        Dim v As Double
        Dim maxr As Double
        Dim res As Double

        ' In ring mode this is always 2; in bus mode it is 2 to 8, because of tanzahl_Validating.
        AnzahlTeilnehmer = Val(tAnzahl.Text)

        ' Val only understands a dot as the decimal separator, so "1,5" would read as 1 without
        ' this replace.
        w = Val(cCross.Text.Replace(",", "."))

        'M(i) = (Q(i) - 1) * T + K
        maxr = 1657180 / (125 * 200 + (AnzahlTeilnehmer - 1) * 118)
        ' maxr and res only feed the debug output below, not the displayed lengths.
        res = 2000 / (w * 56) * 1.1212
#If DEBUG Then
        Debug.WriteLine("AnzahlTeilnehmer = " & Form1.DefInstance.GetZCount & Chr(13) & Chr(10) & "maxr " & CStr(maxr) & Chr(13) & Chr(10) & "res " & CStr(res))
        Debug.WriteLine(Val(cCross.Text))
#End If
        ' Worked example: 2 stations and w = 0.5 give ((1*118 + 25000)*37)/0.5 = 1858732, so v is
        ' about 795.2. An empty cCross gives w = 0, the divisor becomes Infinity and v becomes 0,
        ' which is shown as "-".
        v = 1478000000 / (((AnzahlTeilnehmer - 1) * 118 + 25000) * 37 / w)

        ' checkcableChanged keeps at least one of checkLWL and checkCopper checked, so these three
        ' branches cover every reachable state.
        If checkLWL.Checked = True And checkCopper.Checked = True Then
            ' With both cable types, the copper length is capped at 800 m and the checkLWL length
            ' is fixed at 700 m.
            If v > 800 Then
                v = 800
            End If
            clengthlwl.Text = Format(700.0F, "####.0") & " m"
            If v > 1000 Then
                v = 1000
            End If
            If v = 0 Then
                cLength.Text = "-"
            Else
                cLength.Text = Format(CSng(v), "####.0") & " m"
            End If
        ElseIf checkLWL.Checked = True And checkCopper.Checked = False Then
            ' With only checkLWL, the result is the fixed 700 m whatever the inputs.
            v = 700
            clengthlwl.Text = Format(CSng(v), "####.0") & " m"
            cLength.Text = "-"
        ElseIf checkLWL.Checked = False And checkCopper.Checked = True Then
            If v > 1000 Then
                v = 1000
            End If
            clengthlwl.Text = "-"
            If v = 0 Then
                cLength.Text = "-"
            Else
                cLength.Text = Format(CSng(v), "####.0") & " m"
            End If
        End If
    End Sub

    Private Sub btnCalcFMR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalcFMR.Click
        Dim v As Double

        ' The length is linear in the cross-section, for example 1,5 becomes 1.5 and 434 * 1.5
        ' shows "651.0 m". Empty or non-numeric text gives "0.0 m".
        v = 434 * Val(pCross.Text.Replace(",", "."))

        pLength.Text = Format(CSng(v), "####.0") & " m"

    End Sub

    Private Sub LChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim t As Single
        Dim p As Single
        ' The handler is shared by both boxes, and the late-bound Name of the sender picks the
        ' conversion direction.
        Dim h As Object = sender.name()
        Select Case h
            Case "cDiameter"
                t = Val(Replace(cDiameter.Text, ",", "."))
                ' The ActiveControl check stops the feedback loop: setting cCross.Text raises its
                ' TextChanged, but cCross is not the focused box, so it is not converted back.
                ' Worked example: diameter 2 gives (1)^2*3.1415, which shows as "3.142".
                If ((t > 0) And (Me.ActiveControl Is cDiameter)) Then
                    p = Convert.ToString((((t / 2) ^ 2) * 3.1415))
                    cCross.Text = Format(p, "0.000")
                End If
            Case "cCross"
                t = Val(Replace(cCross.Text, ",", "."))
                If ((t > 0) And (Me.ActiveControl Is cCross)) Then
                    ' The inverse of the area formula: a cross-section of 3.1415 gives sqrt(1)*2,
                    ' which shows as "2.000". Zero or negative input leaves the diameter
                    ' untouched.
                    p = Convert.ToString((Math.Sqrt(t / 3.1415) * 2))
                    cDiameter.Text = Format(p, "0.000")
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Makes the two checkboxes behave like radio buttons by forcing the clicked one on and the
    ''' other off.
    ''' </summary>
    Private Sub checkChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles checkRing.Click, checkBus.Click
        Dim se As Object
        se = sender.name()

        Select Case se
            Case "checkRing"
                checkRing.CheckState = CheckState.Checked
                checkBus.CheckState = CheckState.Unchecked
                PBBus.Visible = False
                ' A ring always has exactly 2 stations, so the count is locked.
                tAnzahl.Text = 2
                tAnzahl.Enabled = False
                checkLWL.Enabled = True
                toolTip2.SetToolTip(Me.checkLWL, Form1.DefInstance.TString("F2FOC"))
            Case "checkBus"
                PBBus.Visible = True
                checkBus.CheckState = CheckState.Checked
                checkRing.CheckState = CheckState.Unchecked
                tAnzahl.Enabled = True
                ' Bus mode allows only copper, so checkLWL is cleared and disabled.
                checkLWL.Checked = False
                checkLWL.Enabled = False
                checkCopper.Checked = True
        End Select
    End Sub

    Private Sub checkcableChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles checkCopper.Click, checkLWL.Click
        Dim h As Object
        h = sender.name()

        ' Unchecking one cable type checks the other, so the calculation never sees both off.
        Select Case h
            Case "checkLWL"
                If checkLWL.Checked = False Then
                    checkCopper.Checked = True
                End If

            Case "checkCopper"
                If checkCopper.Checked = False Then
                    checkLWL.Checked = True
                End If
        End Select
        toolTip2.SetToolTip(Me.checkLWL, Form1.DefInstance.TString("F2FOC"))
    End Sub

    Private Sub PChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim t As Single
        Dim p As Single
        Dim h As Object = sender.name()

        Select Case h
            Case "pDiameter"
                t = Val(Replace(pDiameter.Text, ",", "."))
                ' Same focus-guarded two-way conversion as LChanged, applied to the
                ' pDiameter/pCross pair.
                If ((t > 0) And (Me.ActiveControl Is pDiameter)) Then
                    p = Convert.ToString((((t / 2) ^ 2) * 3.1415))
                    pCross.Text = Format(p, "0.000")
                End If
            Case "pCross"
                t = Val(Replace(pCross.Text, ",", "."))
                If ((t > 0) And (Me.ActiveControl Is pCross)) Then
                    p = Convert.ToString((Math.Sqrt(t / 3.1415) * 2))
                    pDiameter.Text = Format(p, "0.000")
                End If
        End Select
    End Sub

    Private Sub Form_calc_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Repeats the Load sync each time the form is activated, so a change to Form1's mode is
        ' picked up when the form is shown again. labelAnz1 shows Form1's count for reference,
        ' while tAnzahl keeps the user's value.
        If Form1.DefInstance.checkBus = False Then
            labelAnz1.Text = "(2)"
            checkRing.CheckState = CheckState.Checked
            checkBus.CheckState = CheckState.Unchecked
            tAnzahl.Text = 2
            tAnzahl.Enabled = False
            PBBus.Visible = False
            checkLWL.Enabled = True
        Else
            labelAnz1.Text = "(" & Form1.DefInstance.GetZCount & ")"
            checkBus.CheckState = CheckState.Checked
            checkRing.CheckState = CheckState.Unchecked
            tAnzahl.Enabled = True
            PBBus.Visible = True
            checkLWL.Checked = False
            checkLWL.Enabled = False
            checkCopper.Checked = True
        End If
    End Sub

    Private Sub tanzahl_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tAnzahl.Validating
        ' The accepted range is 2 to 8 inclusive. Anything else, including an empty or non-numeric
        ' entry, is reset to "2", and e.Cancel keeps focus in the box.
        If (IsNumeric(tAnzahl.Text) = False Or (Val(tAnzahl.Text) < 2 Or Val(tAnzahl.Text) > 8)) Then
            tAnzahl.Text = "2"
            e.Cancel = True
        Else
            e.Cancel = False
        End If
    End Sub 'tanzahl_Validating
End Class

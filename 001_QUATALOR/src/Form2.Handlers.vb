' Handles events for a secondary settings window: it edits numeric text boxes, check boxes and a
' data grid, and passes each change to fill routines on the main form (`Form1.DefInstance`), after
' which it repaints that form's `Plan` control. Most numeric boxes follow one pattern: a `*_Do`
' routine, run on Enter and on `Leave`, turns empty text into 0, resets values above a fixed limit
' to 0, calls the matching `Form1` fill method, then invalidates `Plan`. `Load` localizes every
' caption through `TString`, sizes the grid font for the screen DPI and wires a per-row tooltip on
' the grid. Two fields hold state across events: `hitRow` remembers the grid row whose tooltip is
' showing, and `LSNSticheOld` keeps the previous `LSNStiche` value that `FillStiche` receives.
Imports System.Windows.Forms.DataGrid

Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws each list item by hand: the default background, a gray frame along the item bounds,
    ''' then the focus rectangle. Index is -1 when there is no item to draw, and nothing is painted
    ''' then.
    ''' </summary>
    Private Sub ListBox1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        If e.Index >= 0 Then
            e.DrawBackground()
            ' The pen is disposed right after use because it holds a GDI+ resource. A 5-pixel pen
            ' is centred on the outline, so only part of its width falls inside the item bounds.
            Dim pen As New Drawing.Pen(Drawing.Color.Gray)
            pen.Width = 5
            e.Graphics.DrawRectangle(pen, e.Bounds)
            pen.Dispose()
            e.DrawFocusRectangle()
        End If
    End Sub
    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Divides by `Form1.DPI` relative to 96 so the text keeps the pixel height of 8 points at
        ' 96 DPI. For example, with `DPI` = 120, `rsize` = 8 / 120 * 96 = 6.4 points.
        rsize = 8 / Form1.DPI * 96
        DataGrid1.Font = New Font("Arial", rsize, FontStyle.Regular)
        ' Fixed size that holds the bands drawn in `Form2_Paint`, whose lowest band ends at y =
        ' 425.
        Size = New System.Drawing.Size(384, 455)
        ' Owning the form to the main window keeps it above that window and minimizes it together
        ' with it.
        Owner = Form1.DefInstance
        ' initialize to an arbitrary value
        hitRow = -1

        ' One tooltip serves the grid and both `LWL` check boxes; `ShowAlways` lets it appear even
        ' while this form is not the active window.
        toolTip1 = New ToolTip()
        toolTip1.InitialDelay = 300 ' milliseconds
        toolTip1.ShowAlways = True

        ' Attached in code rather than by `Handles`. Because closing only hides the form, `Load`
        ' and this line run once per instance, so the handler is never doubled.
        AddHandler DataGrid1.MouseMove, AddressOf dataGrid1_MouseMove

        ' These labels and boxes share the colour of the dark band that `Form2_Paint` fills
        ' between y = 315 and y = 405.
        LabelAS.BackColor = Form1.GrauDunkel.Color
        LabelRS.BackColor = Form1.GrauDunkel.Color
        Ruhestrom.BackColor = Form1.GrauDunkel.Color
        RuhestromZ.BackColor = Form1.GrauDunkel.Color
        Alarmstrom.BackColor = Form1.GrauDunkel.Color
        AlarmstromZ.BackColor = Form1.GrauDunkel.Color
        RuhestromAux.BackColor = Form1.GrauDunkel.Color
        RuhestromzAux.BackColor = Form1.GrauDunkel.Color
        AlarmstromAux.BackColor = Form1.GrauDunkel.Color
        AlarmstromZAux.BackColor = Form1.GrauDunkel.Color

        ' Every caption is looked up by key through `Form1.TString`, so displayed wording is
        ' changed in that lookup, not here.
        CheckSymmetry.Text = Form1.DefInstance.TString("F2CSYM")
        Feedback.Text = Form1.DefInstance.TString("F2FB")

        Label1.Text = Form1.DefInstance.TString("F2Label1")
        Label2.Text = Form1.DefInstance.TString("F2Label2")

        Label10.Text = Form1.DefInstance.TString("F2Label10")
        Label11.Text = Form1.DefInstance.TString("F2Label11")
        Label12.Text = Form1.DefInstance.TString("F2Label12")
        Label13.Text = Form1.DefInstance.TString("F2Label13")
        Label14.Text = Form1.DefInstance.TString("F2Label14")
        Label15.Text = Form1.DefInstance.TString("F2Label15")
        Label16.Text = Form1.DefInstance.TString("F2Label16")
        Label2.Text = Form1.DefInstance.TString("F2Label2")
        Label3.Text = Form1.DefInstance.TString("F2Label3")
        Label4.Text = Form1.DefInstance.TString("F2Label4")
        Label5.Text = Form1.DefInstance.TString("F2Label5")
        Label6.Text = Form1.DefInstance.TString("F2Label6")
        Label7.Text = Form1.DefInstance.TString("F2Label7")
        Label8.Text = Form1.DefInstance.TString("F2Label8")
        Label9.Text = Form1.DefInstance.TString("F2Label9")

        LabelRL.Text = Form1.DefInstance.TString("F2LabelRL")
        LabelSP.Text = Form1.DefInstance.TString("F2LabelSP")

        Line1.Text = Form1.DefInstance.TString("F2LabelL1")
        Line2.Text = Form1.DefInstance.TString("F2LabelL2")
        Line3.Text = Form1.DefInstance.TString("F2LabelL3")
        Line4.Text = Form1.DefInstance.TString("F2LabelL4")
        Redundant.Text = Form1.DefInstance.TString("F2LabelRD")
        TextBox1.Text = Form1.DefInstance.TString("F2TB1")
        TextBox5.Text = Form1.DefInstance.TString("F2TB5")

        zlabel1.Text = Form1.DefInstance.TString("F2ZL1")
        zlabel2.Text = Form1.DefInstance.TString("F2ZL2")

        Zone1Check.Text = Form1.DefInstance.TString("F2ZL1C")
        Zone2Check.Text = Form1.DefInstance.TString("F2ZL2C")
        Neunzehnzoll.Text = Form1.DefInstance.TString("F2NZZ")

        UGM1.Text = Form1.DefInstance.TString("F2UGM1")
        UGM2.Text = Form1.DefInstance.TString("F2UGM2")
        UGM3.Text = Form1.DefInstance.TString("F2UGM3")

        ' The colon is appended after lookup. Both fibre check boxes get the same tooltip key.
        LabelLWL.Text = Form1.DefInstance.TString("FCALC4") & ":"
        toolTip1.SetToolTip(chkLWLIN, Form1.DefInstance.TString("F2FOC"))
        toolTip1.SetToolTip(chkLWLOut, Form1.DefInstance.TString("F2FOC"))

        Label18.Text = Form1.DefInstance.TString("F2STOERUNG") & ":"
        chkBattery.Text = Form1.DefInstance.TString("F2STOERUNG1")
        chkMain.Text = Form1.DefInstance.TString("F2STOERUNG2")
        chkSum.Text = Form1.DefInstance.TString("F2STOERUNG3")
        chkLoesch.Text = Form1.DefInstance.TString("F2LOESCH1")
        chkVAS.Text = Form1.DefInstance.TString("F2VAS")

        ' User painting with double buffering lets `Form2_Paint` clear and fill the whole form
        ' without flicker. Turning off `Selectable` keeps the form itself from taking focus, and
        ' `UpdateStyles` applies both settings at once.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.Selectable, False)
        Me.UpdateStyles()
    End Sub
    ''' <summary>
    ''' Closing is cancelled and the form is only hidden, so the same instance and its field values
    ''' stay in place for the next time it is shown. Enter is sent first, so a field whose KeyPress
    ''' handler reacts to Enter applies its value before focus returns to the main window. A count
    ''' being typed into the grid is committed directly.
    ''' </summary>
    Private Sub Form2_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        CommitCell()
        ' `SendWait` blocks until the Enter key has been processed, so the focused field's handler
        ' has finished before focus moves to the main form on the next line.
        SendKeys.SendWait(vbCr)
        Form1.DefInstance.Focus()
        Me.Hide()
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Commits the grid cell being edited to its row, as Enter would: under Mono a sent keystroke
    ''' reaches no cell.
    ''' </summary>
    Friend Sub CommitCell()
        ' Ends the edit of the current cell through the column style of the table style named
        ' "Melder", and keeps the typed value (abort is False); a table style with that name must
        ' exist. `EndCurrentEdit` then pushes the finished row into the bound data source.
        DataGrid1.EndEdit(DataGrid1.TableStyles("Melder").GridColumnStyles(DataGrid1.CurrentCell.ColumnNumber), DataGrid1.CurrentCell.RowNumber, False)
        BindingContext(DataGrid1.DataSource).EndCurrentEdit()
    End Sub

    Private Sub LName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LName.TextChanged

    End Sub

    Private Sub LName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LName.KeyPress
        If e.KeyChar = vbCr Then
            ' Pushes the typed name into the bound data right away, so the plan redraw below shows
            ' it (Mono's EndCurrentEdit alone does not read the box). Handled keeps Enter from
            ' reaching the text box.
            LName.DataBindings(0).WriteValue()
            LName.DataBindings(0).BindingManagerBase.EndCurrentEdit()
            Form1.DefInstance.Plan.Invalidate()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same as the `LName` Enter handling, for the zone name box. It relies on `ZName` having at
    ''' least one data binding, since index 0 is used.
    ''' </summary>
    Private Sub ZName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ZName.KeyPress
        If e.KeyChar = vbCr Then
            ZName.DataBindings(0).WriteValue()
            ZName.DataBindings(0).BindingManagerBase.EndCurrentEdit()
            Form1.DefInstance.Plan.Invalidate()
            e.Handled = True
        End If
    End Sub

    Private Sub Form2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Paints the layout from top to bottom: a white background, the logo at the top right, a
        ' blue title strip (y 40–65) carrying `F2Label`, a dark band (y 315–405) and a blue footer
        ' (y 405–425). `Me.Width` makes every band span the full width.
        Dim dst As System.Drawing.Graphics = e.Graphics
        dst.Clear(Color.White)

        dst.FillRectangle(Form1.Blau, 0, 40, Me.Width, 25)
        dst.DrawImage(Form1.LogoIxdalin, 220, 5, 140, 30)
        dst.DrawString(F2Label, Form1.drawFontMittel, Form1.BlauMarine, 16, 45)
        dst.FillRectangle(Form1.GrauDunkel, 0, 315, Me.Width, 90)
        dst.FillRectangle(Form1.Blau, 0, 405, Me.Width, 20)

    End Sub
    Private Sub Form2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

    End Sub

    Private Sub Neunzehnzoll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Neunzehnzoll.CheckedChanged
    End Sub
    Private Sub DIN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DIN.CheckedChanged
    End Sub
    ''' <summary>
    ''' Uses `Click` rather than `CheckedChanged`, so only a user click calls `SwitchDINcheck`;
    ''' setting `Checked` from code does not raise `Click`.
    ''' </summary>
    Private Sub DIN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DIN.Click
        Form1.DefInstance.SwitchDINcheck()
    End Sub
    Private Sub Neunzehnzoll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Neunzehnzoll.Click
        Form1.DefInstance.SwitchNZZcheck()
    End Sub
    ''' <summary>
    ''' `ShowDialog` blocks here until the `Redundanzabfrage` window closes; the other state calls
    ''' `SwitchRedundanz(0)` directly.
    ''' </summary>
    Private Sub Redundant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Redundant.Click
        If Redundant.CheckState = CheckState.Unchecked Then
            Form1.DefInstance.Redundanzabfrage.ShowDialog()
        Else
            Form1.DefInstance.SwitchRedundanz(0)
        End If
    End Sub

    ''' <summary>
    ''' Assigning `Text` inside its own `TextChanged` raises the event again, but the loop stops as
    ''' soon as the formatted text equals the current text. The same holds for the three handlers
    ''' below.
    ''' </summary>
    Private Sub Ruhestrom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ruhestrom.TextChanged
        Ruhestrom.Text = Format(Ruhestrom.Text, "Fixed")
    End Sub
    Private Sub Alarmstrom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Alarmstrom.TextChanged
        Alarmstrom.Text = Format(Alarmstrom.Text, "Fixed")
    End Sub
    Private Sub Ruhestromaux_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RuhestromAux.TextChanged
        RuhestromAux.Text = Format(RuhestromAux.Text, "Fixed")
    End Sub
    Private Sub Alarmstromaux_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AlarmstromAux.TextChanged
        AlarmstromAux.Text = Format(AlarmstromAux.Text, "Fixed")
    End Sub
    ''' <summary>
    ''' Keeps the two buffered currents (`Ruhe`, `Alarm`) and the unbuffered current within shared
    ''' limits, then passes them to `Form1`. Checks run in order: each buffered value plus
    ''' unbuffered may not exceed 5600, a buffered value above 2800 clears unbuffered, each value
    ''' alone may not exceed 5600, and unbuffered above 2800 clears both buffered values.
    ''' </summary>
    Private Sub BC_Do()
        If BCAuxstromRuhe.Text = "" Then BCAuxstromRuhe.Text = 0
        If BCAuxstromAlarm.Text = "" Then BCAuxstromAlarm.Text = 0

        ' When the sum is too large, the field that has focus is cleared, or both when neither has
        ' focus. `Val` of empty text is 0, so an empty unbuffered box adds nothing here. Example:
        ' `Ruhe` 3000 plus unbuffered 3000 with unbuffered focused gives 6000 > 5600, so
        ' unbuffered becomes 0.
        If Val(BCAuxstromRuhe.Text) + Val(BCAuxunbuffered.Text) > 5600 Then
            If BCAuxstromRuhe.Focused Then
                BCAuxstromRuhe.Text = 0
            ElseIf BCAuxunbuffered.Focused Then
                BCAuxunbuffered.Text = 0
            Else
                BCAuxstromRuhe.Text = 0
                BCAuxunbuffered.Text = 0
            End If
        End If
        If Val(BCAuxstromAlarm.Text) + Val(BCAuxunbuffered.Text) > 5600 Then
            If BCAuxstromAlarm.Focused Then
                BCAuxstromAlarm.Text = 0
            ElseIf BCAuxunbuffered.Focused Then
                BCAuxunbuffered.Text = 0
            Else
                BCAuxstromAlarm.Text = 0
                BCAuxunbuffered.Text = 0
            End If
        End If

        ' A buffered value above 2800 leaves no room for unbuffered current, whatever unbuffered
        ' holds.
        If Val(BCAuxstromRuhe.Text) > 2800 Then BCAuxunbuffered.Text = 0
        If Val(BCAuxstromAlarm.Text) > 2800 Then BCAuxunbuffered.Text = 0


        ' Catches a single value above 5600 that the sum checks left standing. For example, `Ruhe`
        ' 6000 with unbuffered focused: the sum check zeroes unbuffered, and only this line resets
        ' `Ruhe`.
        If Val(BCAuxstromRuhe.Text) > 5600 Then BCAuxstromRuhe.Text = 0
        If Val(BCAuxstromAlarm.Text) > 5600 Then BCAuxstromAlarm.Text = 0
        If BCAuxunbuffered.Text = "" Then BCAuxunbuffered.Text = 0
        If Val(BCAuxunbuffered.Text) > 5600 Then BCAuxunbuffered.Text = 0
        ' Applied last, so an unbuffered value above 2800 wins over both buffered values. Example
        ' on `Leave` with no focus: `Ruhe` 2000, `Alarm` 2000 and unbuffered 3000 pass every
        ' earlier check, then `Ruhe` and `Alarm` become 0.
        If Val(BCAuxunbuffered.Text) > 2800 Then
            BCAuxstromRuhe.Text = 0
            BCAuxstromAlarm.Text = 0
        End If
        ' `Val("-5")` is -5, so a negative entry skips its fill call, while the plan is still
        ' repainted below.
        If Val(BCAuxstromRuhe.Text) >= 0 Then Form1.DefInstance.FillBCRuhe()
        If Val(BCAuxstromAlarm.Text) >= 0 Then Form1.DefInstance.FillBCAux()
        If Val(BCAuxunbuffered.Text) >= 0 Then Form1.DefInstance.FillBCAuxunbuffered()
        Form1.DefInstance.Plan.Invalidate()
    End Sub
    ''' <summary>
    ''' The three check boxes first settle all current values through `BC_Do`, so `FillBCMStoerung`
    ''' runs on validated numbers.
    ''' </summary>
    Private Sub BCStoerung_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBattery.CheckedChanged, chkMain.CheckedChanged, chkSum.CheckedChanged
        BC_Do()
        Form1.DefInstance.FillBCMStoerung()
    End Sub
    Private Sub BCAuxstromRuhe_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BCAuxstromRuhe.KeyPress
        ' Enter or Tab applies the value. Setting `Handled` keeps the character out of the box.
        If e.KeyChar = vbCr Or e.KeyChar = vbTab Then
            BC_Do()
            e.Handled = True
        End If
    End Sub
    Private Sub BCAuxstromAlarm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BCAuxstromAlarm.KeyPress
        If e.KeyChar = vbCr Or e.KeyChar = vbTab Then
            BC_Do()
            e.Handled = True
        End If
    End Sub
    Private Sub BCAuxunbuffered_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BCAuxunbuffered.KeyPress
        If e.KeyChar = vbCr Or e.KeyChar = vbTab Then
            BC_Do()
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Running the same validation on `Leave` applies values when focus moves by mouse, not only by
    ''' key.
    ''' </summary>
    Private Sub BCAuxunbuffered_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles BCAuxunbuffered.Leave
        BC_Do()
    End Sub
    Private Sub BCAuxstromRuhe_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles BCAuxstromRuhe.Leave
        BC_Do()
    End Sub
    Private Sub BCAuxstromAlarm_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles BCAuxstromAlarm.Leave
        BC_Do()
    End Sub

    ''' <summary>
    ''' Any of the four line check boxes triggers the same `FillCZMAux` call.
    ''' </summary>
    Private Sub Line1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Line1.CheckedChanged, Line2.CheckedChanged, Line4.CheckedChanged, Line3.CheckedChanged
        Form1.DefInstance.FillCZMAux()
    End Sub

    ''' <summary>
    ''' Both fields share one limit: empty becomes 0 and anything above 300 becomes 0, so 350 ends
    ''' up 0. `FillCZMAux` serves both fields, so it runs whichever field was edited.
    ''' </summary>
    Private Sub CZMAUX_Do()

        If CZMAux.Text = "" Then CZMAux.Text = 0
        If CZMRuhe.Text = "" Then CZMRuhe.Text = 0

        If Val(CZMAux.Text) > 300 Then CZMAux.Text = 0
        If Val(CZMRuhe.Text) > 300 Then CZMRuhe.Text = 0

        If Val(CZMAux.Text) >= 0 Then Form1.DefInstance.FillCZMAux()
        If Val(CZMRuhe.Text) >= 0 Then Form1.DefInstance.FillCZMAux()
        Form1.DefInstance.Plan.Invalidate()
    End Sub
    Private Sub CZMAux_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CZMAux.KeyPress
        If e.KeyChar = vbCr Then
            CZMAUX_Do()
            e.Handled = True
        End If
    End Sub
    Private Sub CZMRuhe_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CZMRuhe.KeyPress
        If e.KeyChar = vbCr Then
            CZMAUX_Do()
            e.Handled = True
        End If
    End Sub
    Private Sub CZMaux_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CZMAux.Leave
        CZMAUX_Do()
    End Sub
    Private Sub CZMRuhe_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CZMRuhe.Leave
        CZMAUX_Do()
    End Sub


    ''' <summary>
    ''' Each field is checked against 500 and filled in turn, so `FillLSNAuxR` runs after `LSNAUXR`
    ''' is settled but before `LSNAUXA` is.
    ''' </summary>
    Private Sub LSNAUX_Do()
        If LSNAUXR.Text = "" Then LSNAUXR.Text = 0
        If Val(LSNAUXR.Text) > 500 Then LSNAUXR.Text = 0
        If Val(LSNAUXR.Text) >= 0 Then Form1.DefInstance.FillLSNAuxR()
        If LSNAUXA.Text = "" Then LSNAUXA.Text = 0
        If Val(LSNAUXA.Text) > 500 Then LSNAUXA.Text = 0
        If Val(LSNAUXA.Text) >= 0 Then Form1.DefInstance.FillLSNAuxA()
        Form1.DefInstance.Plan.Invalidate()
    End Sub
    ''' <summary>
    ''' Only Enter applies the value here; Tab is not handled, unlike the battery-current boxes.
    ''' </summary>
    Private Sub LSNAUXR_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LSNAUXR.KeyPress
        If e.KeyChar = vbCr Then
            LSNAUX_Do()
            e.Handled = True
        End If
    End Sub
    Private Sub LSNAUXR_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LSNAUXR.Leave
        LSNAUX_Do()
    End Sub

    ''' <summary>
    ''' The limit is read from the `GLTmax` box, and `FillGLT` runs before the limit check and again
    ''' after a reset. Example: with `GLTmax` 10, an entry of 12 is filled, reset to 0 and filled
    ''' again. An empty `GLTmax` counts as 0, so any positive entry is reset.
    ''' </summary>
    Private Sub LSNGLT_Do()
        If LSNGLT.Text = "" Then LSNGLT.Text = 0
        If Val(LSNGLT.Text) >= 0 Then Form1.DefInstance.FillGLT()
        If Val(LSNGLT.Text) > Val(GLTmax.Text) Then
            LSNGLT.Text = 0
            Form1.DefInstance.FillGLT()
        End If
        Form1.DefInstance.Plan.Invalidate()
    End Sub
    Private Sub LSNGLT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LSNGLT.KeyPress
        If e.KeyChar = vbCr Then
            LSNGLT_Do()
            e.Handled = True
        End If
    End Sub
    Private Sub LSNGLT_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LSNGLT.Leave
        LSNGLT_Do()
    End Sub

    Private Sub LSNAUXA_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LSNAUXA.KeyPress
        If e.KeyChar = vbCr Then
            LSNAUX_Do()
            e.Handled = True
        End If

    End Sub

    Private Sub LSNAUXA_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LSNAUXA.Leave
        LSNAUX_Do()
    End Sub

    Private Sub CheckSymmetry_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckSymmetry.CheckedChanged
        Form1.DefInstance.FillSymmetry()
    End Sub
    Private Sub CheckATEX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckATEX.CheckedChanged
        Form1.DefInstance.FillATEX()
    End Sub

    ''' <summary>
    ''' `Click` rather than `CheckedChanged`, so setting `Checked` from code does not call
    ''' `FillLoesch`.
    ''' </summary>
    Private Sub CheckLoesch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLoesch.Click
        Form1.DefInstance.FillLoesch()
    End Sub

    Private Sub LSNStiche_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LSNStiche.Enter
        ' Stores the value at entry so `FillStiche` can compare old and new counts. Non-numeric
        ' text gives 0, and `CInt` rounds half to even, so "2.5" is stored as 2.
        LSNSticheOld = CInt(Val(LSNStiche.Text))
    End Sub

    Private Sub LSNStiche_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LSNStiche.Leave
        If LSNStiche.Text = "" Then LSNStiche.Text = 0
        Form1.DefInstance.FillStiche(LSNSticheOld)
        ' This runs after a Leave, and also after Enter in the key-down handler below; an empty
        ' or non-numeric field counts as 0.
        LSNSticheOld = CInt(Val(LSNStiche.Text))
    End Sub

    ''' <summary>
    ''' Enter applies the count and moves the stored old value forward, so a later `Leave` passes
    ''' equal old and new values. Example: entering at 3 and typing 5 then Enter calls
    ''' `FillStiche(3)`; tabbing away then calls `FillStiche(5)`.
    ''' </summary>
    Private Sub LSNStiche_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LSNStiche.KeyDown
        If e.KeyCode = Keys.Enter Then
            If LSNStiche.Text = "" Then LSNStiche.Text = 0
            Form1.DefInstance.FillStiche(LSNSticheOld)
            LSNSticheOld = CInt(Val(LSNStiche.Text))
        End If
    End Sub


    '** NAC 1 Routines **
    Private Sub NAC1_Do()
        ' Limit for this field is 230: empty becomes 0 and larger values are reset to 0 before
        ' `FillNAC` runs.
        If NAC1.Text = "" Then NAC1.Text = 0
        If Val(NAC1.Text) > 230 Then NAC1.Text = 0
        If Val(NAC1.Text) >= 0 Then Form1.DefInstance.FillNAC()
        Form1.DefInstance.Plan.Invalidate()
    End Sub

    Private Sub NAC1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NAC1.KeyPress
        If e.KeyChar = vbCr Then
            NAC1_Do()
            e.Handled = True
        End If
    End Sub
    '*** NAC 1 Leave ***
    Private Sub NAC1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles NAC1.Leave
        NAC1_Do()
    End Sub

    ''' <summary>
    ''' Same rules and limit as `NAC1_Do`, and the same `FillNAC` call, which therefore covers both
    ''' fields.
    ''' </summary>
    Private Sub NAC2_Do()
        If NAC2.Text = "" Then NAC2.Text = 0
        If Val(NAC2.Text) > 230 Then NAC2.Text = 0
        If Val(NAC2.Text) >= 0 Then Form1.DefInstance.FillNAC()
        Form1.DefInstance.Plan.Invalidate()
    End Sub

    Private Sub NAC2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NAC2.KeyPress
        If e.KeyChar = vbCr Then
            NAC2_Do()
            e.Handled = True
        End If
    End Sub

    Private Sub NAC2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles NAC2.Leave
        NAC2_Do()
    End Sub
    ''' <summary>
    ''' Unchecking zeroes and disables `NAC1` before `FillNAC`, so an unchecked zone contributes 0.
    ''' Checking re-enables the box but keeps its current value.
    ''' </summary>
    Private Sub Zone1Check_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Zone1Check.CheckedChanged
        If Zone1Check.CheckState = CheckState.Checked Then
            NAC1.Enabled = True
        Else
            NAC1.Text = 0
            NAC1.Enabled = False
        End If
        If Val(NAC1.Text) >= 0 Then Form1.DefInstance.FillNAC()
    End Sub

    ''' <summary>
    ''' Mirror of the zone 1 handler for `NAC2`.
    ''' </summary>
    Private Sub Zone2Check_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Zone2Check.CheckedChanged
        If Zone2Check.CheckState = CheckState.Checked Then
            NAC2.Enabled = True
        Else
            NAC2.Text = 0
            NAC2.Enabled = False
        End If
        If Val(NAC2.Text) >= 0 Then Form1.DefInstance.FillNAC()
    End Sub

    Private Sub Feedback_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Feedback.CheckedChanged
        Form1.DefInstance.FillRMH()
    End Sub

    Private Sub UGM1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UGM1.CheckedChanged

    End Sub
    Private Sub UGM2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UGM2.CheckedChanged
        Form1.DefInstance.FillUGM()
    End Sub
    Private Sub UGM3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UGM3.CheckedChanged
        Form1.DefInstance.FillUGM()
    End Sub
    ''' <summary>
    ''' Shows the text of one cell of the hovered row as the grid tooltip, changing it only when the
    ''' pointer enters a different row.
    ''' </summary>
    Private Sub dataGrid1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim grid As System.Windows.Forms.DataGrid
        grid = DataGrid1

        ' Gets the position where the mouse pointer moved.
        Dim pt As New Point(e.X, e.Y)

        ' Gets information about which DataGridCell is at the specified position.
        Dim hti As DataGrid.HitTestInfo = grid.HitTest(pt)

        ' Gets the binding manager of the DataGrid.
        Dim cm As BindingManagerBase = Me.BindingContext(grid.DataSource, grid.DataMember)

        ' If the row that is displayed in the ToolTip is not the same as the row that the mouse
        ' just moved over, this code shows a new ToolTip for that row.
        If hti.Row < cm.Count AndAlso hti.Type = DataGrid.HitTestType.Cell AndAlso hti.Row <> hitRow Then

            ' If ToolTip is already being displayed, this code hides the current ToolTip.
            If Not toolTip1 Is Nothing Then
                ' Deactivating first makes the tooltip appear again with the new text instead of
                ' keeping the old one.
                If toolTip1.Active = True Then
                    toolTip1.Active = False
                End If
            End If

            Dim tiptext As String = ""
            ' The tooltip column depends on the first table style: column 3 for "Melder", column 4
            ' for any other mapping. A `DBNull` cell converts to an empty string.
            If DataGrid1.TableStyles(0).MappingName = "Melder" Then
                tiptext = DataGrid1(hti.Row, 3).ToString
            Else
                tiptext = DataGrid1(hti.Row, 4).ToString
            End If

            If tiptext <> "" Then

                hitRow = hti.Row

                ' Creates the ToolTip.
                toolTip1.SetToolTip(DataGrid1, tiptext)

                ' Displays the ToolTip.
                toolTip1.Active = True

            Else

                ' An empty cell leaves the tooltip inactive and resets `hitRow`, so moving back
                ' onto a row with text shows a tooltip again.
                hitRow = -1
            End If
        End If

    End Sub

    Private Sub LWL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLWLIN.CheckedChanged, chkLWLOut.CheckedChanged
        ' `sender.name` is late-bound and passes "chkLWLIN" or "chkLWLOut", so `FillLWL` can tell
        ' which box changed.
        Form1.DefInstance.FillLWL(sender.name)
    End Sub



End Class

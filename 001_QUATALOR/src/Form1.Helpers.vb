' Provides helper routines for the main form. They translate interface text through TView and read
' registry values. They also search the Products table and steer the submenu and ListBox1 to a
' hit, and they owner-draw and add tooltips to TabControl1. The search keeps oldSearch and
' sPointer between calls, so pressing Enter again with the same text steps to the next match. A
' tab click either rebuilds the parts lists or moves the Zentrale currency manager and redraws the
' panels. After the form come small control subclasses: a double-buffered panel, a drag-ready list
' box, a combo box whose item updates are disabled, and a grid column that paints in BlauHell and
' BlauMarine and shows "OUT" for empty or false values.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '1.177 deklarationen verschoben
    '1.151 Speicherverwaltung

    '1.177 SearchView als Membervariable deklariert, Tview für Speicherung der Texte, LoopViewVolt = View für Verdrahtugn auf allen LoopsXX, ZView = markierte Zentrale
    Dim SearchView As DataView
    '1.336 TabControl für Zentralen

    '1.441 Projektdaten
    '1.544 Umstellung Anzeige von alle Melder aller Zentralen auf jeweils gewählte Zentrale

    '2.0.1685.21963 Neues Menü

    '2.0.1685.21999 Neues Fenster für die Eigenschaften (Form2)
    Dim SaveButton As Label
    ''' <summary>
    ''' Timer1 and Timer4 set these labels back to BlauHell when they tick.
    ''' </summary>
    Dim LineCalcButton As Label

    ' 2.13 language addon

    '2.365
    Private oldSearch As String
    ''' <summary>
    ''' oldSearch holds the last upper-cased search text, and sPointer indexes the current match in
    ''' SearchView. sPointer grows when the same text is searched again and starts at 0 for new
    ''' text.
    ''' </summary>
    Private sPointer As Integer
    '2196.38036
    Public Shared BlauMarine As System.Drawing.SolidBrush

    ''' <summary>
    ''' Looks up the key in TView and returns the text in the column named by Sprache. A null or
    ''' empty translation falls back to the "EN" column, and a null English text gives "". An
    ''' unknown key gives "" and a debug line. Any exception, such as Sprache naming a missing
    ''' column, ends the program.
    ''' </summary>
    Function TString(ByVal StringToTrans As String) As String
        ' 2.14 language addon
        ' returns the translation of StringToTrans in the current language
        '2196.36814 Convert umgestellt
        '1.335neuer Datentyp

        Dim Zeile As Integer
        Dim Trans As String
        Try
            ' DataView.Find searches the view's Sort column, so TView must be sorted on the key
            ' column, or the lookup misses.
            Zeile = TView.Find(StringToTrans)
            If Zeile <> -1 Then
                If Not IsDBNull(TView(Zeile).Item(Sprache)) Then ' 2.22 IsNothing nach Microsoft
                    Trans = TView(Zeile).Item(Sprache)
                    If Trans = "" Then Trans = TView(Zeile).Item("EN")
                Else
                    If Not IsDBNull(TView(Zeile).Item("EN")) Then
                        Trans = TView(Zeile).Item("EN")
                    Else
                        Trans = ""
                    End If
                End If
                TString = Trans
            Else
                ' String nicht gefunden
                Debug.WriteLine(StringToTrans & " missing.")
                TString = ""
            End If
        Catch
            ' End stops the whole application, not just this call, so a bad language setting
            ' cannot continue.
            MsgBox("Illegal Language Selection")
            End
        End Try
    End Function


    ''' <summary>
    ''' Timer1 runs only once: it restores the color, repaints and then disables itself, so whatever
    ''' highlights SaveButton must enable Timer1 again to have it reset.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        '2.14.3500.20515
        SaveButton.BackColor = BlauHell.Color
        Invalidate() '2.14.3500.20605
        Timer1.Enabled = False
    End Sub
    Private Sub Timer4_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer4.Tick
        '2.14.3500.20705
        LineCalcButton.BackColor = BlauHell.Color
        Invalidate()
        Timer4.Enabled = False
    End Sub
    ''' <summary>
    ''' Maps the RegistryHive value to the matching Registry root and opens the subkey read-only. It
    ''' returns the value as a string, or Nothing if the key or value is absent. ErrInfo receives
    ''' the exception message, or a generic message when there is no error but also no value. A hive
    ''' not handled by the Select leaves oRootKey as Nothing, and the resulting exception ends up in
    ''' ErrInfo.
    ''' </summary>
    Function RegValue(ByVal Hive As RegistryHive, ByVal Key As String, ByVal ValueName As String, Optional ByRef ErrInfo As String = "") As String
        Dim oSubKey As Microsoft.Win32.RegistryKey
        Dim oRootKey As Microsoft.Win32.RegistryKey
        Dim Value As String

        Select Case Hive
            Case Microsoft.Win32.RegistryHive.ClassesRoot
                oRootKey = Microsoft.Win32.Registry.ClassesRoot
            Case Microsoft.Win32.RegistryHive.CurrentConfig
                oRootKey = Microsoft.Win32.Registry.CurrentConfig
            Case Microsoft.Win32.RegistryHive.CurrentUser
                oRootKey = Microsoft.Win32.Registry.CurrentUser
            Case Microsoft.Win32.RegistryHive.DynData
                oRootKey = Microsoft.Win32.Registry.DynData
            Case Microsoft.Win32.RegistryHive.LocalMachine
                oRootKey = Microsoft.Win32.Registry.LocalMachine
            Case Microsoft.Win32.RegistryHive.PerformanceData
                oRootKey = Microsoft.Win32.Registry.PerformanceData
            Case Microsoft.Win32.RegistryHive.Users
                oRootKey = Microsoft.Win32.Registry.Users
        End Select
        Try
            oSubKey = oRootKey.OpenSubKey(Key)
            If Not oSubKey Is Nothing Then
                Value = oSubKey.GetValue(ValueName)
            End If
        Catch e As Exception
            ErrInfo = e.Message
        Finally
            ' Closing in Finally releases the key handle even when GetValue throws.
            If Not oSubKey Is Nothing Then oSubKey.Close()
            ' In VB, Nothing equals "", so a missing key, a missing value and an empty string
            ' value all give the "No value found" message. An earlier exception message is never
            ' overwritten.
            If ErrInfo = "" And Value = "" Then
                ErrInfo = "No value found for requested registry key"
            End If
        End Try
        Return Value
    End Function
    ''' <summary>
    ''' Filters LoopViewVolt to Zentrale = 1 and returns True as soon as any row has column 5 above
    ''' 127. The filter is left in place on LoopViewVolt after the call.
    ''' </summary>
    Private Function CheckForLSNI() As Boolean
        Dim i As Integer
        LoopViewVolt.RowFilter = "Zentrale = 1"
        For i = 0 To LoopViewVolt.Count - 1
            If LoopViewVolt(i).Item(5) > 127 Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Within Form1 this hides VB's IsNumeric. It parses with the current culture, so separators
    ''' follow the user's locale, and it ignores the parsed value.
    ''' </summary>
    Private Function isNumeric(ByVal val As String, ByVal NumberStyle As System.Globalization.NumberStyles) As Boolean
        Dim result As Double
        Return Double.TryParse(val, NumberStyle, System.Globalization.CultureInfo.CurrentCulture, result)
    End Function

#Region " Windows Form Designer generated code "

    Private Shared m_vb6FormDefInstance As Form1
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' Creates a new Form1 lazily when none exists or the last one was disposed.
    ''' m_InitializingDefInstance is True only while that constructor runs. The setter lets a caller
    ''' register an existing form instead.
    ''' </summary>
    Public Shared Property DefInstance() As Form1
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New Form1()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As Form1)
            m_vb6FormDefInstance = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' With Option Strict Off, e.Value is compared late-bound. For example, 520 turns AlarmstromAux
    ''' crimson only while Form2's header reads "LSN", and 500 or less sets it black. Above 500 with
    ''' another header, the current color stays.
    ''' </summary>
    Private Sub AUXAlarmBinding_Format(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs) Handles AUXAlarmBinding.Format
        If e.Value > 500 Then
            If Form2.LabelLSNHead.Text = "LSN" Then
                Form2.AlarmstromAux.ForeColor = Color.Crimson
            End If
        Else
            Form2.AlarmstromAux.ForeColor = Color.Black
        End If


    End Sub

    ''' <summary>
    ''' Resets Alarmstrom to black every time the bound value is formatted.
    ''' </summary>
    Private Sub LSNAlarmBinding_Format(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs) Handles LSNAlarmBinding.Format
        'Color DB sollte funktionieren!

        Form2.Alarmstrom.ForeColor = Color.Black

    End Sub
    ''' <summary>
    ''' In "Stückliste" mode, tab 0 builds the list for all Zentralen (-1), and tab 1 builds the
    ''' output list and hides PL. Tabs from 2 up map to ZView row index minus 2, so tab 3 uses
    ''' ZView(1). In other modes the tab index is the ZView row directly.
    ''' </summary>
    Private Sub TabControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.Click
        Dim ZentraleID As Integer
        If XStep = "Stückliste" Then
            If TabControl1.SelectedIndex > 1 Then
                ZentraleID = ZView(TabControl1.SelectedIndex - 2)(0)

                '1.161
                GenerateSList(ZentraleID)
                CheckPlausibilities(ZentraleID)
                PL.Show()
            ElseIf TabControl1.SelectedIndex = 0 Then

                GenerateSList(-1)
                CheckPlausibilities(-1)

                PL.Show()
            ElseIf TabControl1.SelectedIndex = 1 Then
                GenerateOutList()
                CheckPlausibilities(-1)
                PL.Hide()

            Else
                Return
            End If
        Else
            ZentraleID = ZView(TabControl1.SelectedIndex)(0)
            ' The ID is read before this re-sort, so it comes from ZView's current row order.
            ' Sorting on ZentraleID is what lets Find locate that ID for the currency manager.
            ' Moving the manager's Position makes the bound controls show that Zentrale before the
            ' panels repaint.
            ZView.Sort = "ZentraleID"
            ZentraleCurrencyManager.Position = ZView.Find(ZentraleID)
            ZentraleProperties(ZentraleID, False, 0)
            CheckPlausibilities(ZentraleID)
            Plan.Invalidate()
            StromPanel.Invalidate()
        End If



    End Sub

    ''' <summary>
    ''' Draws each tab itself. A selected tab gets a BlauHell fill and a rectangle grown by 2 pixels
    ''' on every side, and text is BlauMarine either way.
    ''' </summary>
    Private Sub TabControl1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles TabControl1.DrawItem
        ' owner draw tabControl1
        Dim tp As TabPage
        Dim theRect As Rectangle

        tp = TabControl1.TabPages(e.Index)
        theRect = TabControl1.GetTabRect(e.Index)
        ' 2196.37782 & 83
        Dim rectBrush As New SolidBrush(SystemColors.Control)


        Dim txtBrush As New SolidBrush(BlauMarine.Color)

        ' Drawing the Tab Page...
        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        If CBool(e.State And DrawItemState.Selected) Then
            rectBrush.Color = BlauHell.Color
            txtBrush.Color = BlauMarine.Color
            theRect.Inflate(2, 2)
        End If

        ' For side tabs the origin moves to the tab's centre and is rotated: 270° on the left, 90°
        ' on the right. Width and height are then swapped around the origin. For example, a tab at
        ' (0,10) sized 20×80 gets its centre at (10,50) and the rectangle (-40,-10) sized 80×20.
        ' ResetTransform afterwards keeps the next tab from drawing in rotated coordinates.
        If TabControl1.Alignment = TabAlignment.Left Or TabControl1.Alignment = TabAlignment.Right Then

            Dim angle As Single = 90
            If TabControl1.Alignment = TabAlignment.Left Then
                angle = 270
            End If

            ' translate transform origin to center
            Dim H As Single = theRect.Left + (theRect.Width \ 2)
            Dim k As Single = theRect.Top + (theRect.Height \ 2)
            Dim pf As New PointF(H, k)
            e.Graphics.TranslateTransform(pf.X, pf.Y)
            e.Graphics.RotateTransform(angle)

            ' reset bounds for center-origin
            theRect = New Rectangle(0 - (theRect.Height \ 2), 0 - (theRect.Width \ 2), theRect.Height, theRect.Width)
        End If

        ' fill
        e.Graphics.FillRectangle(rectBrush, theRect)

        ' draw
        e.Graphics.DrawString(tp.Text, e.Font, txtBrush, theRect, sf)

        ' reset transform
        e.Graphics.ResetTransform()
        ' These brushes and the StringFormat are created per draw call, so they are disposed here.
        rectBrush.Dispose()
        txtBrush.Dispose()
        sf.Dispose()

    End Sub

    Private Sub Search_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Search.KeyPress
        ' Only Enter (character 13) starts a search. Handled stops the key from being processed
        ' further by the text box.
        If e.KeyChar = Microsoft.VisualBasic.ChrW(13) Then
            SearchProduct(Search.Text)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Prepares text for a RowFilter LIKE pattern. [, ], * and % are wrapped in brackets so they
    ''' match literally, and a single quote is doubled because the filter quotes strings with '. For
    ''' example, 50%'A becomes 50[%]''A, and Nothing gives "".
    ''' </summary>
    Private Function EscapeFilterLike(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder()
        For Each ch As Char In Value
            Select Case ch
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(ch).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function


    ' 2.16 ListBoxToContents entfernt
    Private Sub SearchProduct(ByVal sString As String)
        '2196.34082 neuer code für die Behandlung von Suchstrings mit Ziffern
        '2210.39226 Neulackierung muss möglich sein, deswegen automatisch und verdeckt RowFilter zurücksetzen
        SearchView.RowFilter = ""
        ' The filter, table and ID sort are reset on every call, so the Find calls below search
        ' the whole Products table by ID.
        SearchView.Table = Products
        SearchView.Sort = "ID"

        ' The comparison uses upper case, so "abc" after "ABC" counts as a repeat and advances to
        ' the next match.
        If oldSearch = UCase(sString) Then
            sPointer = sPointer + 1
        Else
            sPointer = 0 '0 ist der erst treffer
        End If
        sString = UCase(sString)
        ' The typed text is kept before the reformatting below, so repeating it finds it again.
        oldSearch = sString
        Dim Row As Integer
        Dim i As Integer
        '2.0.1685.22002
        If Mid(sString, 2, 1) = "." And Mid(sString, 6, 1) = "." Then
            Row = SearchView.Find(sString)
            If Row <> -1 Then
                Submenu = 3
                SubMenuChoice = GetSubmenu(SearchView(Row).Item("Kategorie"))
                SubMenuClicked()
                Invalidate()
                i = FindID(sString)
                ListBox1.SelectedIndex = i
            End If
        Else
            If Len(sString) = 10 And isNumeric(Mid(sString, 5, 6), Globalization.NumberStyles.Number) Then
                sString = Mid$(sString, 1, 1) & "." & Mid$(sString, 2, 3) & "." & Mid$(sString, 5, 3) & "." & Mid$(sString, 8, 3)
                Row = SearchView.Find(sString)
                If Row <> -1 Then
                    Submenu = 3
                    SubMenuChoice = GetSubmenu(SearchView(Row).Item("Kategorie"))
                    SubMenuClicked()
                    Invalidate()
                    i = FindID(sString)
                    ListBox1.SelectedIndex = i
                End If
            ElseIf Len(sString) = 13 And isNumeric(Mid(sString, 5, 6), Globalization.NumberStyles.Number) Then
                sString = Mid$(sString, 1, 1) & "." & Mid$(sString, 2, 3) & "." & Mid$(sString, 5, 3) & "." & Mid$(sString, 8, 3) & "EXP"

                Row = SearchView.Find(sString)
                If Row <> -1 Then
                    Submenu = 3
                    SubMenuChoice = GetSubmenu(SearchView(Row).Item("Kategorie"))
                    SubMenuClicked()
                    Invalidate()
                    i = FindID(sString)
                    ListBox1.SelectedIndex = i
                End If
            Else
                ' Any other text is matched as a substring of Kurzname or Name. With CheckOld
                ' checked all rows qualify; otherwise only rows with no PDF or one of the listed
                ' PDF values do.
                If CheckOld.CheckState = CheckState.Checked Then
                    SearchView.RowFilter = _
                    "Kurzname LIKE '*" _
                    & EscapeFilterLike(sString) _
                    & "*' OR Name LIKE '*" _
                    & EscapeFilterLike(sString) _
                    & "*'"
                Else
                    SearchView.RowFilter = _
                    "(Kurzname LIKE '*" _
                    & EscapeFilterLike(sString) _
                    & "*' OR Name LIKE '*" _
                    & EscapeFilterLike(sString) _
                    & "*') AND (PDF IS NULL OR PDF = 'EXPO' OR PDF='EXPB' OR PDF='EA')"
                End If
                ' When nothing matches, spaces are swapped for non-breaking spaces (Chr(160)) and
                ' the filter is run again, so names stored with those still match.
                If SearchView.Count = 0 Then

                    sString = sString.Replace(" ", Chr(160))

                    If CheckOld.CheckState = CheckState.Checked Then
                        SearchView.RowFilter = _
                        "Kurzname LIKE '*" _
                        & EscapeFilterLike(sString) _
                        & "*' OR Name LIKE '*" _
                        & EscapeFilterLike(sString) _
                        & "*'"
                    Else
                        SearchView.RowFilter = _
                        "(Kurzname LIKE '*" _
                        & EscapeFilterLike(sString) _
                        & "*' OR Name LIKE '*" _
                        & EscapeFilterLike(sString) _
                        & "*') AND (PDF IS NULL OR PDF = 'EXPO' OR PDF='EXPB')"
                    End If
                End If
                ' sPointer wraps past the last match. With 3 matches, a fourth Enter makes
                ' sPointer 3, which is above 2, so it returns to the first match.
                If SearchView.Count > 0 Then

                    If sPointer > SearchView.Count - 1 Then
                        sPointer = 0
                    End If
                    Debug.WriteLine("Suche: count: " & SearchView.Count & " sPointer = " & sPointer & "ID = " & SearchView(sPointer).Item("ID"))
                    Submenu = 3
                    SubMenuChoice = GetSubmenu(SearchView(sPointer).Item("Kategorie"))
                    SubMenuClicked()
                    Invalidate()
                    i = FindID(SearchView(sPointer).Item("ID"))
                    ListBox1.SelectedIndex = i
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Maps a product category to its submenu number, from 2 to 14. Any other category returns the
    ''' Integer default of 0.
    ''' </summary>
    Private Function GetSubmenu(ByVal Kategorie As String) As Integer
        Select Case Kategorie
            Case "Zentrale"
                GetSubmenu = 2
            Case "Modul"
                GetSubmenu = 3
            Case "Loops"
                GetSubmenu = 4
            Case "Melder"
                GetSubmenu = 5
            Case "RAS"
                GetSubmenu = 6
            Case "MelderErw"
                GetSubmenu = 7
            Case "Koppler"
                GetSubmenu = 8
            Case "Manueller Melder"
                GetSubmenu = 9
            Case "Signalgeber"
                GetSubmenu = 10
            Case "FE"
                GetSubmenu = 11
            Case "FE-LSN"
                GetSubmenu = 12
            Case "Zubehör"
                GetSubmenu = 13
            Case "GLT"
                GetSubmenu = 14
            Case Else

        End Select
    End Function
    '2196.34412 new function
    Private Function TestTab(ByVal pt As System.Drawing.Point) As Integer
        Dim Tab As TabPage
        Dim iIndex As Integer
        Dim rTab As Rectangle

        Try

            ' Returns the tab under the point, or -1 if there is none or anything throws. Each
            ' page's TabIndex property is passed to GetTabRect as its position.
            iIndex = -1
            For Each Tab In TabControl1.TabPages
                If Tab.TabIndex > -1 Then

                    rTab = TabControl1.GetTabRect(Tab.TabIndex)

                    If rTab.Contains(pt.X, pt.Y) Then
                        iIndex = Tab.TabIndex
                    End If
                End If
            Next
            TestTab = iIndex
        Catch
            TestTab = -1
        End Try
    End Function
#Region "neue prozeduren"
    Private Sub TabControl1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabControl1.MouseMove
        Dim iTab As Integer


        '2196.34701 mouseposition übergeben.
        iTab = TestTab(New Point(e.X, e.Y))
        If iTab >= 0 Then
            ' Tab texts are compared with their current translations, so the tooltips follow the
            ' language. Other tabs leave any earlier tooltip in place.
            If TabControl1.TabPages(iTab).Text = TString("SL1") Then ' Sammelmeldung
                '2196.34780 und tooltips eingebaut.
                toolTip1.SetToolTip(TabControl1, TString("ROLOVERALL"))
            End If
            If TabControl1.TabPages(iTab).Text = TString("SL2") Then ' Ausgabeliste
                toolTip1.SetToolTip(TabControl1, TString("ROLSTOCK"))
            End If
        End If
    End Sub

    Private Sub TabControl1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.MouseLeave
        ' Clearing the tooltip on leave stops the last tab's text from showing over the rest of
        ' the control.
        toolTip1.SetToolTip(TabControl1, Nothing)
    End Sub

#End Region

    Private Sub hiddenlabel_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hiddenlabel.DoubleClick
        '2196.45343 Fehler in Intermediate Language gefunden
    End Sub


End Class

''' <summary>
''' Sets user painting with double buffering so the panel repaints without flicker. UpdateStyles
''' applies the new styles at once.
''' </summary>
Public Class DPanel
    Inherits System.Windows.Forms.Panel
    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint _
          Or ControlStyles.DoubleBuffer, True)
        UpdateStyles()
    End Sub
End Class

Public Class DListbox
    Inherits ListBox
    Public dragItemIndex As Integer = -1
    Public dropIndex As Integer = -1
    ''' <summary>
    ''' dragItemIndex and dropIndex use -1 for "none". lastLine is the y position of the drop cue
    ''' line and starts at -4, above the visible area.
    ''' </summary>
    Public lastLine As Integer = -4

    Public Sub New()
        MyBase.New()
        AllowDrop = True
        SelectionMode = System.Windows.Forms.SelectionMode.One
        SetStyle(System.Windows.Forms.ControlStyles.DoubleBuffer, True)
        SetStyle(System.Windows.Forms.ControlStyles.ResizeRedraw, True)
    End Sub

    ''' <summary>
    ''' Draws straight onto the window handle outside a Paint event, from rectangle.X to x =
    ''' rectangle.Width at y = lastLine. The line is lost at the next repaint.
    ''' </summary>
    Public Sub DrawVisualCue(ByVal color As Color, ByRef rectangle As Rectangle)
        Using g As Graphics = Graphics.FromHwnd(Handle), p As New Pen(color)
            g.DrawLine(p, rectangle.X, Me.lastLine, rectangle.Width, Me.lastLine)
        End Using
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        MyBase.OnDrawItem(e)
    End Sub

End Class

'Drodown Tipanzeige parametriert bei Zubehör
Public Class TipComboBox
    Inherits ComboBox


    ' Override the RefreshItem method to prevent it from being
    ' called by the .NET framework.
    Protected Overrides Sub RefreshItem(ByVal index As Integer)
    End Sub

    ''' <summary>
    ''' Both overrides have empty bodies, so the base ComboBox's item refresh and bulk item
    ''' replacement do nothing for this control.
    ''' </summary>
    Protected Overrides Sub SetItemsCore(ByVal items As System.Collections.IList)
    End Sub

End Class

Public Class DataGridOutTextBoxColumn
    Inherits DataGridTextBoxColumn

    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)
        ' The grid's own brushes are kept so they can be told apart from the new ones when
        ' disposing.
        Dim gridBack As Brush = backBrush, gridFore As Brush = foreBrush
        Try
            ' If building the blue brushes throws, for example because a shared brush is Nothing,
            ' the catch leaves the grid's brushes in place and the cell still paints in Finally.
            backBrush = New SolidBrush(Form1.BlauHell.Color)
            foreBrush = New SolidBrush(Form1.BlauMarine.Color)
        Catch ex As Exception

        Finally
            MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
            ' Only the blue brushes built here are disposed, not the grid's own.
            If Not backBrush Is gridBack Then backBrush.Dispose()
            If Not foreBrush Is gridFore Then foreBrush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Shows "OUT" for DBNull or a value whose string form is "False". Any other value, such as
    ''' True, shows the "SL4" translation. This goes through DefInstance, which creates the form if
    ''' none exists.
    ''' </summary>
    Protected Overrides Function GetColumnValueAtRow(ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer) As Object
        ' display An/Aus String
        Dim v As Object = MyBase.GetColumnValueAtRow(source, rowNum)
        If v.GetType() Is GetType(DBNull) Then
            Return "OUT"
        End If
        Select Case CType(v, String)
            Case "False"
                Return "OUT"
            Case Else
                Return Form1.DefInstance.TString("SL4")
        End Select
    End Function


End Class

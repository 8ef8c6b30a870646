' Loads the translation table "Trans" from an Access database through Jet OLE DB into a DataSet,
' then shows it in a DataGrid as a read-only reference column beside the column of the language
' being edited. Two text boxes are bound to the same shared DataView as the grid, so they follow
' its current row, and typing in the translation box changes that row's cell. The edited language
' comes from a registry value at startup and later from the combo box. Row changes, navigation and
' language switches each write every pending change back through the adapter, opening the
' connection only for that call. updateInfo checks the typed text against the row's maxLen and
' Zeilen limits.
Option Explicit On
Imports System.resources
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Partial Public Class QUATALORLanguageEditorForm

    ''' <summary>
    ''' Win32 SendMessage import, called from updateInfo with the edit control handle of the
    ''' translation box.
    ''' </summary>
    <DllImport("user32", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function

    ''' <summary>
    ''' Holds the filled "Trans" table; saveToDB sends its pending row changes back through daTrans.
    ''' </summary>
    Dim MainDataSet As New System.Data.DataSet
    Dim sConnectionString As String

    Friend objConn As OleDb.OleDbConnection
    Dim daTrans As New OleDb.OleDbDataAdapter
    ''' <summary>
    ''' The builder makes the insert, update and delete commands from the select command set in
    ''' Load, so daTrans.Update needs no hand-written SQL.
    ''' </summary>
    Dim cbTrans As OleDb.OleDbCommandBuilder
    Dim cmTrans As CurrencyManager
    ''' <summary>
    ''' One table style with two columns: DCol holds the reference language and DCol1 the edited
    ''' one.
    ''' </summary>
    Dim DStyle As New DataGridTableStyle
    Dim DCol As New DataGridNoActiveCellColumn
    Dim DCol1 As New DataGridNoActiveCellColumn
    ''' <summary>
    ''' Set inside updateInfo when a limit is exceeded and reset at the end of each call, so every
    ''' check starts from False.
    ''' </summary>
    Dim tooBig As Boolean = False
    Dim first As Boolean = True

    Dim selectedRow As Integer
    Dim EditLanguage As String

    ''' <summary>
    ''' Win32 edit-control message ids passed to SendMessage.
    ''' </summary>
    Dim EM_GETLINECOUNT As Int64 = &HBA
    Dim EM_GETLINE As Int64 = &HC4

    ''' <summary>
    ''' Shared by the grid and both text box bindings; Load replaces dtTrans with the filled table,
    ''' and grid row indexes address dvTrans in its current sort order.
    ''' </summary>
    Public Shared dtTrans As New System.Data.DataTable("Trans")
    Public Shared dvTrans As New System.Data.DataView

    ''' <summary>
    ''' Only the Color of these brushes is read, to colour the grid's table style.
    ''' </summary>
    Public Shared Blau As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(180, 198, 217))
    Public Shared BlauHell As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(223, 233, 244))
    Public Shared BlauDunkel As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(130, 157, 186))
    Public Shared BlauMarine As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(21, 59, 99))
    Public Shared BlauBlau As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(34, 105, 181))

    Public Shared GrauHell As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(241, 241, 241))
    Public Shared GrauDunkel As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(221, 221, 221))
    Public Shared Grau70 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(70, 70, 70))

    ''' <summary>
    ''' A text box column whose Edit override never calls the base Edit, so clicking a cell opens no
    ''' editing box and the grid stays display-only.
    ''' </summary>
    Public Class DataGridNoActiveCellColumn
        Inherits DataGridTextBoxColumn

        Private SelectedRow As Integer

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Unselects the clicked row, which TranslationGrid_MouseUp then selects again as a whole
        ''' row; with 10 rows, rowNum 3 passes 3 &gt; -1 and 3 &lt; 11.
        ''' </summary>
        Protected Overloads Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As Rectangle, ByVal [readOnly] As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)
            Me.SelectedRow = rowNum

            If (SelectedRow > -1 And SelectedRow < source.List.Count + 1) Then
                MyBase.DataGridTableStyle.DataGrid.UnSelect(SelectedRow)
            End If
        End Sub
    End Class


    Public Sub New()
        MyBase.New()

        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()

    End Sub


    Private Sub QUATALORLanguageEditorForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The login dialog is modal; unless it reports a successful login, End stops the process
        ' before any database access.
        Dim LoginWin As New Login
        LoginWin.Owner = Me
        LoginWin.ShowDialog()
        LoginWin.Dispose()
        If LoginWin.loggedin = False Then
            End
        End If

        Me.Text = "QUATALOR LanguageEditor 1.3 (c) Sample Vendor 2008/2009"

        ' The database is expected in the Data subfolder of the folder the program starts from.
        sConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Data\Firebase6.mdb;Jet OLEDB:Database Password=<database-password>;"
        objConn = New OleDb.OleDbConnection(sConnectionString)

        ' Any failure while opening or filling shows a message and ends the program, so the rest
        ' of Load always has a filled table.
        Try
            objConn.Open()
            daTrans.SelectCommand = New OleDb.OleDbCommand("Select * from Trans", objConn)
            cbTrans = New OleDb.OleDbCommandBuilder(daTrans)
            daTrans.Fill(MainDataSet, "Trans")
            ' Pointing the shared view at the filled table is what gives the grid and the bindings
            ' their rows.
            dtTrans = MainDataSet.Tables("Trans")
            Me.TranslationGrid.AllowDrop = False
            Me.TranslationGrid.AllowSorting = False
            dvTrans.Table = dtTrans
            objConn.Close()
        Catch
            MsgBox("Cannot open Database. Please make sure FIREBASE6.MDB is in the same folder")
            End
        End Try

        Dim DBColumn As DataColumn

        ' Every column except ID, Class, maxLen, Zeilen and DE is offered for editing; columns ID,
        ' Class, maxLen, Zeilen, DE, EN, FR would give the choices EN and FR.
        For Each DBColumn In dtTrans.Columns
            If DBColumn.Caption = "ID" Or DBColumn.Caption = "Class" Or DBColumn.Caption = "maxLen" _
                Or DBColumn.Caption = "Zeilen" Or DBColumn.Caption = "DE" Then
            Else
                cbLanguage.Items.Add(DBColumn.Caption)
            End If
        Next

        ' Hidden columns are left out when bSave writes the DataSet as XML, so the export holds
        ' only the language columns.
        MainDataSet.Tables("Trans").Columns("ID").ColumnMapping = MappingType.Hidden
        MainDataSet.Tables("Trans").Columns("maxLen").ColumnMapping = MappingType.Hidden
        MainDataSet.Tables("Trans").Columns("Zeilen").ColumnMapping = MappingType.Hidden
        MainDataSet.Tables("Trans").Columns("Class").ColumnMapping = MappingType.Hidden

        TranslationGrid.DataSource = dvTrans
        TranslationGrid.RowHeadersVisible = False

        EditLanguage = "Polnisch"

        ' Sprache aus Registry holen:
        Dim ErrInfo As System.String
        Dim sprache As System.String
        ' RegValue returns the stored language or an empty value with ErrInfo filled; an empty
        ' result shows that message and falls back to EN.
        sprache = Me.RegValue(RegistryHive.LocalMachine, "SOFTWARE\Ixdalin\QUATALOR", "Language", ErrInfo)

        If sprache <> "" Then
            EditLanguage = sprache
        Else
            MsgBox(ErrInfo)
            EditLanguage = "EN"
        End If

        Me.lEditLanguage.Text = EditLanguage

        cmTrans = CType(Me.BindingContext.Item(dvTrans), CurrencyManager)

        If EditLanguage = "EN" Then
            ' Editing EN shows DE as reference; any other language shows EN.
            Me.ReferenceBox.DataBindings.Add(New Binding("Text", dvTrans, "DE"))
        Else
            Me.ReferenceBox.DataBindings.Add(New Binding("Text", dvTrans, "EN"))
        End If

        Me.cbLanguage.SelectedIndex = -1
        Me.TranslationBox.DataBindings.Clear()

        ' Bound to the same dvTrans as the grid, so the box always shows the edited language cell
        ' of the grid's current row.
        Me.TranslationBox.DataBindings.Add(New Binding("Text", dvTrans, EditLanguage))

        ' The style applies only while its MappingName matches the name of the table behind the
        ' grid's data source.
        DStyle.MappingName = "Trans"
        DStyle.HeaderBackColor = Blau.Color
        DStyle.HeaderForeColor = BlauMarine.Color
        DStyle.GridLineColor = BlauMarine.Color
        DStyle.ForeColor = BlauMarine.Color
        DStyle.RowHeadersVisible = False
        DStyle.GridLineStyle = DataGridLineStyle.None
        DStyle.BackColor = GrauHell.Color
        DStyle.AlternatingBackColor = GrauDunkel.Color

        If EditLanguage = "EN" Then
            DCol.MappingName = "DE"
            DCol.HeaderText = "DE"
        Else
            DCol.MappingName = "EN"
            DCol.HeaderText = "EN"
        End If

        ' Both columns are read-only, so translations can only be changed through TranslationBox.
        DCol.Width = 402
        DCol.ReadOnly = True
        DStyle.GridColumnStyles.Clear()
        DStyle.GridColumnStyles.Add(DCol)


        DCol1.MappingName = EditLanguage
        DCol1.HeaderText = EditLanguage
        DCol1.Width = 402
        DCol1.ReadOnly = True
        DStyle.GridColumnStyles.Add(DCol1)

        Me.TranslationGrid.TableStyles.Clear()
        Me.TranslationGrid.TableStyles.Add(DStyle)

        Me.TranslationGrid.Refresh()

        ' Initial label text for the first row; updateInfo below replaces both labels.
        Me.lLength.Text = "Max Length: " & dvTrans(TranslationGrid.CurrentRowIndex).Item("maxLen") & "     Max Rows: " & dvTrans(TranslationGrid.CurrentRowIndex).Item("Zeilen")
        Me.lField.Text = "Field: " & dvTrans(TranslationGrid.CurrentRowIndex).Item("ID")

        resizeBoxes()
        updateInfo()

        TranslationGrid.Select(0)
        ' Sorting by the edited column reorders the view, which also changes which record each
        ' grid row index refers to.
        dvTrans.Sort = EditLanguage & " ASC"

    End Sub

    ''' <summary>
    ''' Each change of the current cell resizes the boxes for the new row, rechecks its limits, then
    ''' saves all pending changes of the table.
    ''' </summary>
    Private Sub TranslationGrid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TranslationGrid.CurrentCellChanged
        resizeBoxes()
        updateInfo()
        saveToDB()
    End Sub

    ''' <summary>
    ''' Clicks on a cell or row header trigger the same refresh and save as a cell change.
    ''' </summary>
    Private Sub TranslationGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TranslationGrid.MouseDown
        Dim myHitTest As DataGrid.HitTestInfo = TranslationGrid.HitTest(e.X, e.Y)
        If myHitTest.Type = DataGrid.HitTestType.RowHeader Or myHitTest.Type = DataGrid.HitTestType.Cell Then
            resizeBoxes()
            updateInfo()
            saveToDB()
        End If
    End Sub

    Private Sub bSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bSave.Click
        ' The file is named after EditLanguage as set in Load, so a choice in the combo box does
        ' not change it; with EditLanguage "FR" the file is FR.exp in the startup folder.
        dtTrans.DataSet.WriteXml(Application.StartupPath & "\" & EditLanguage & ".exp")
    End Sub

    Private Sub bUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bUp.Click
        goUp()
    End Sub

    Private Sub bDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bDown.Click
        goDown()
    End Sub

    ''' <summary>
    ''' Moves only while a row follows: with 10 rows, index 8 becomes 9, index 9 stays; focus,
    ''' selection of the box text and the save happen either way.
    ''' </summary>
    Private Sub goDown()
        ' Eine Zeile nach unten gehen
        If TranslationGrid.CurrentRowIndex < dvTrans.Count - 1 Then
            TranslationGrid.UnSelect(TranslationGrid.CurrentRowIndex)
            TranslationGrid.CurrentRowIndex = TranslationGrid.CurrentRowIndex + 1
            TranslationGrid.Select(TranslationGrid.CurrentRowIndex)
            TranslationGrid.Invalidate()

        End If
        TranslationBox.Focus()
        TranslationBox.SelectAll()
        saveToDB()
    End Sub

    ''' <summary>
    ''' Stops at row 0; unlike goDown it focuses the box without selecting its text.
    ''' </summary>
    Private Sub goUp()
        ' Eine Zeile hoch gehen
        If TranslationGrid.CurrentRowIndex > 0 Then
            TranslationGrid.UnSelect(TranslationGrid.CurrentRowIndex)
            TranslationGrid.CurrentRowIndex = TranslationGrid.CurrentRowIndex - 1
            TranslationGrid.Select(TranslationGrid.CurrentRowIndex)
            TranslationGrid.Invalidate()
        End If
        TranslationBox.Focus()
        saveToDB()
    End Sub

    Private Sub cbLanguage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLanguage.SelectedIndexChanged
        ' Under Mono a cleared binding stays attached and would still write the box into its old column.
        For Each b As Binding In Me.TranslationBox.DataBindings : b.DataSourceUpdateMode = DataSourceUpdateMode.Never : Next
        For Each b As Binding In Me.ReferenceBox.DataBindings : b.DataSourceUpdateMode = DataSourceUpdateMode.Never : Next
        Me.TranslationBox.DataBindings.Clear()
        Me.TranslationBox.DataBindings.Add(New Binding("Text", dvTrans, cbLanguage.Text))

        Me.ReferenceBox.DataBindings.Clear()

        ' Same reference rule as in Load: DE when EN is chosen, EN otherwise.
        If cbLanguage.Text <> "EN" Then
            Me.ReferenceBox.DataBindings.Add(New Binding("Text", dvTrans, "EN"))
        Else
            Me.ReferenceBox.DataBindings.Add(New Binding("Text", dvTrans, "DE"))
        End If

        DStyle.MappingName = "Trans"
        DStyle.HeaderBackColor = Blau.Color
        DStyle.HeaderForeColor = BlauMarine.Color
        DStyle.GridLineColor = BlauMarine.Color
        DStyle.ForeColor = BlauMarine.Color
        DStyle.RowHeadersVisible = False
        DStyle.GridLineStyle = DataGridLineStyle.None
        DStyle.BackColor = GrauHell.Color
        DStyle.AlternatingBackColor = GrauDunkel.Color

        DCol1.MappingName = ""
        DCol1.HeaderText = ""

        If cbLanguage.Text <> "EN" Then
            DCol.MappingName = "EN"
            DCol.HeaderText = "EN"
        Else
            DCol.MappingName = "DE"
            DCol.HeaderText = "DE"
        End If

        DCol.Width = 402
        DCol.ReadOnly = True
        DStyle.GridColumnStyles.Clear()
        DStyle.GridColumnStyles.Add(DCol)

        DCol1.MappingName = cbLanguage.Text
        DCol1.HeaderText = cbLanguage.Text
        DCol1.Width = 402
        DCol1.ReadOnly = True
        DStyle.GridColumnStyles.Add(DCol1)

        TranslationGrid.TableStyles.Clear()
        TranslationGrid.TableStyles.Add(DStyle)

        TranslationGrid.Refresh()

        saveToDB()
        ' The timer runs updateInfo once on its next tick, after the new binding has filled the
        ' box, then switches itself off.
        checkerTimer.Enabled = True
        ' Sorting by the newly chosen column reorders the rows the grid shows.
        dvTrans.Sort = cbLanguage.Text & " ASC"
    End Sub

    Private Sub resizeBoxes()

        ' A Zeilen of 1 makes both boxes single-line; otherwise they get 18 pixels per allowed
        ' line, so Zeilen 3 gives a height of 54.
        If dvTrans(TranslationGrid.CurrentRowIndex).Item("Zeilen") = 1 Then
            TranslationBox.Multiline = False
            ReferenceBox.Multiline = False
        Else
            TranslationBox.Multiline = True
            TranslationBox.Height = CInt(dvTrans(TranslationGrid.CurrentRowIndex).Item("Zeilen") * 18)
            ReferenceBox.Multiline = True
            ReferenceBox.Height = CInt(dvTrans(TranslationGrid.CurrentRowIndex).Item("Zeilen") * 18)
        End If

    End Sub

    Private Sub TranslationBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TranslationBox.KeyUp
        ' Rechecks the limits after every key so the colour and counts follow the typing.
        updateInfo()
    End Sub

    Private Sub updateInfo()
        Dim lines As String
        Dim lineCount As Integer
        Dim charCount As Integer
        lineCount = 0
        charCount = 0

        Dim lengthCheck As Int32 = SendMessage(Me.TranslationBox.Handle, EM_GETLINECOUNT, 0, 0)
        ' charCount ends as the length of the longest line; an empty box has no lines, leaving
        ' both counts at 0 and the box white.
        For Each lines In TranslationBox.Lines
            charCount = CInt(IIf(charCount > lines.Length, charCount, lines.Length))
            ' A line longer than maxLen counts as too big only for single-line fields; multi-line
            ' fields are limited only by their number of lines.
            If lines.Length > dvTrans(TranslationGrid.CurrentRowIndex).Item("maxLen") Then
                If dvTrans(TranslationGrid.CurrentRowIndex).Item("Zeilen") = 1 Then
                    tooBig = True
                End If
            End If
            lineCount = lineCount + 1
        Next
        ' With Zeilen 2, a text of three lines gives lineCount 3 > 2 and turns the box tomato red.
        If lineCount > dvTrans(TranslationGrid.CurrentRowIndex).Item("Zeilen") Then
            tooBig = True
        End If

        If tooBig = True Then
            TranslationBox.BackColor = System.Drawing.Color.Tomato
        Else
            TranslationBox.BackColor = System.Drawing.Color.White
        End If

        tooBig = False

        ' Multi-line fields report lines against Zeilen; single-line fields report characters
        ' against maxLen, such as "Characters: 7 (Max: 5)" for a seven-character text.
        If Not dvTrans(TranslationGrid.CurrentRowIndex).Item("Zeilen") = 1 Then
            lLength.Text = "Lines: " & lineCount & "  (Max: " & dvTrans(TranslationGrid.CurrentRowIndex).Item("Zeilen") & ")     New line = CTRL-Return"
        Else
            lLength.Text = "Characters: " & charCount & "  (Max: " & dvTrans(TranslationGrid.CurrentRowIndex).Item("maxLen") & ")"
        End If
        lField.Text = "Field: " & dvTrans(TranslationGrid.CurrentRowIndex).Item("ID") & "   Max Characters: " & dvTrans(TranslationGrid.CurrentRowIndex).Item("maxLen") & "    Max Lines: " & dvTrans(TranslationGrid.CurrentRowIndex).Item("Zeilen")

    End Sub

    Private Sub checkerTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles checkerTimer.Tick
        updateInfo()
        checkerTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' Update writes every added, changed or deleted row of the table, not only the current one;
    ''' rows not written because of an error keep their changed state and are sent again by the next
    ''' call.
    ''' </summary>
    Private Sub saveToDB()
        Try
            objConn.Open()
            daTrans.Update(MainDataSet, "Trans")
        Catch
            MsgBox(Err.Description & " " & Err.Erl)
        Finally
            ' Closed also after a failed update, so the next save can open it again.
            objConn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Makes the clicked cell current and highlights its whole row again after the column's Edit
    ''' override unselected it.
    ''' </summary>
    Private Sub TranslationGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TranslationGrid.MouseUp
        Dim myHitTest As DataGrid.HitTestInfo = TranslationGrid.HitTest(e.X, e.Y)
        If myHitTest.Type = DataGrid.HitTestType.Cell Then
            TranslationGrid.CurrentCell = New DataGridCell(myHitTest.Row, myHitTest.Column)

            TranslationGrid.Select(myHitTest.Row)
        End If
    End Sub

    Private Sub QUATALORLanguageEditorForm_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Disposed first, so owned forms are unhooked while the window's fonts still live.
        Me.Dispose() : End
    End Sub

    ''' <summary>
    ''' Highlights the current row again after keyboard navigation in the grid.
    ''' </summary>
    Private Sub TranslationGrid_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TranslationGrid.KeyUp
        TranslationGrid.Select(TranslationGrid.CurrentRowIndex)
    End Sub


    ''' <summary>
    ''' Maps the hive to its root key, opens the subkey for reading and returns the value as a
    ''' string, or an empty value if the key or value is absent.
    ''' </summary>
    Public Function RegValue(ByVal Hive As RegistryHive, ByVal Key As String, ByVal ValueName As String, Optional ByRef ErrInfo As String = "") As String
        Dim RegRoot As RegistryKey
        Dim RegSubK As RegistryKey
        Dim Value As String
        Select Case Hive
            Case RegistryHive.ClassesRoot : RegRoot = Registry.ClassesRoot
            Case RegistryHive.CurrentConfig : RegRoot = Registry.CurrentConfig
            Case RegistryHive.CurrentUser : RegRoot = Registry.CurrentUser
            Case RegistryHive.DynData : RegRoot = Registry.DynData
            Case RegistryHive.LocalMachine : RegRoot = Registry.LocalMachine
            Case RegistryHive.PerformanceData : RegRoot = Registry.PerformanceData
            Case RegistryHive.Users : RegRoot = Registry.Users
        End Select
        Try
            RegSubK = RegRoot.OpenSubKey(Key)
            If Not RegSubK Is Nothing Then
                Value = CType(RegSubK.GetValue(ValueName), String)
            End If

        Catch Ex As Exception
            ' A value that cannot be converted to a string or a key that cannot be opened ends up
            ' here, and its message becomes ErrInfo.
            ErrInfo = Ex.Message
        Finally
            ' With no exception and no value, ErrInfo gets a fixed message, so the caller always
            ' has text to show when the result is empty.
            If ErrInfo = "" And Value = "" Then ErrInfo = "No value found for requested registry key"
        End Try

        Return Value
    End Function

End Class

' Keeps the project-level settings of the main form and loads the product catalogue they work
' against. InitFirebase fills PSet from the database file, links Products to ACC, overlays
' localized names, and then appends variant rows before any product view is bound to Products. The
' click handlers dispatch on the late-bound sender.name and flip groups of check boxes that
' exclude each other. They share flags such as Wandmontage, checkBus, maxDevices and
' FPA1200Visible, and GetZCount and CheckforBProducts count rows for RemoteKeyPad in views whose
' tables are set elsewhere. Closing asks through YNB whether to save only when DSet has pending
' changes.
Imports DataSetHelper
Imports System.Data.OleDb

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Switched on by SaveButtonClicked right after the clicked button is whitened.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

#End Region

    'Projekt-Selektion
    Private Standard As String

    Private Zentrale() As System.Drawing.Rectangle

    'Daten
    Private DSet As DataSet

    'Grid
    Private tZentrale As System.Data.DataTable
    ''' <summary>
    ''' Row 0 holds ProjectStandard, written by NormClicked, which needs at least one row to exist.
    ''' </summary>
    Private tProject As System.Data.DataTable

    'View
    Private DVProducts As System.Data.DataView
    ''' <summary>
    ''' DVProducts, DVProducts1, ACCProducts and ADDProducts are all pointed at the same Products
    ''' table at the end of InitFirebase, so they differ only in their own filters and sorts.
    ''' </summary>
    Private DVProducts1 As System.Data.DataView
    Private ACCProducts As System.Data.DataView
    Private ADDProducts As System.Data.DataView
    ''' <summary>
    ''' Bound to Trans and sorted by ID in InitFirebase.
    ''' </summary>
    Private TView As System.Data.DataView

    ''' <summary>
    ''' Sorted by MelderID before each Find, because DataView.Find searches on the current sort key.
    ''' </summary>
    Private MPCmelderView As System.Data.DataView
    ''' <summary>
    ''' GetZCount overwrites its RowFilter on every call and leaves it on the EXP variant.
    ''' </summary>
    Private ZCountView As System.Data.DataView
    ''' <summary>
    ''' EN54Clicked clears its filter so that every loop row is visited.
    ''' </summary>
    Private LoopViewEN54 As System.Data.DataView
    Private MelderViewEN54 As System.Data.DataView
    ''' <summary>
    ''' Its row count is added in GetZCount and compared against 2 when NET is clicked.
    ''' </summary>
    Private ZView As System.Data.DataView

    'Parts
    Private PSet As DataSet
    Private Products As DataTable
    ''' <summary>
    ''' Replaced in InitFirebase by a copy of Products taken after the EXPO renaming and before the
    ''' variant rows are appended.
    ''' </summary>
    Private EXPProducts As DataTable
    ''' <summary>
    ''' Holds either the table named by LocalLanguage or, if that cannot be read, ENWL.
    ''' </summary>
    Private LLanguage As DataTable
    Private Trans As DataTable

    'Koppler
    Private Koppler() As Integer

    ''' <summary>
    ''' Kept in step with ProjektBez by the key and change handlers below.
    ''' </summary>
    Private sProjektName As String
    Private sErklärung As String

    Private Form2 As Form2

    Private Prop As Prop
    Private PL As PL
    ''' <summary>
    ''' Shown by the Closing handler to ask whether changes are to be saved.
    ''' </summary>
    Private YNB As YesNoBox
    Private Form_calc As Form_calc

    Private YNBRes As DialogResult

    Private ProjektBezText As System.Windows.Forms.TextBox

    Private Norm3 As System.Windows.Forms.CheckBox
    Private MontageWand As System.Windows.Forms.CheckBox
    Private MontageRahmen As System.Windows.Forms.CheckBox

    Private MontageMICC As System.Windows.Forms.CheckBox
    Private MontageNZZ As System.Windows.Forms.CheckBox
    Private MontageNet As System.Windows.Forms.CheckBox
    Private MontageBus As System.Windows.Forms.CheckBox
    Private MontageRing As System.Windows.Forms.CheckBox

    Private CheckOld As System.Windows.Forms.CheckBox
    Private CheckMPCA As System.Windows.Forms.CheckBox
    Private CheckMPCB As System.Windows.Forms.CheckBox
    Private CheckVAS As System.Windows.Forms.CheckBox

    Private CheckEN54 As CheckBox

    Private LanguageSelect As TipComboBox
    Private Bat40Ah As System.Windows.Forms.CheckBox
    Private Bat24Ah As System.Windows.Forms.CheckBox
    Private BatLabel As System.Windows.Forms.Label

    Private Wandmontage As Boolean

    ''' <summary>
    ''' NormClicked sets this to 254.
    ''' </summary>
    Private maxDevices As Integer
    ''' <summary>
    ''' Device ID looked up both as it stands and with an "EXP" suffix, matching the rows that
    ''' InitFirebase renames or adds.
    ''' </summary>
    Private RemoteKeyPad As String

    ''' <summary>
    ''' "DE" limits LanguageSetup to one fixed entry and disables the choice.
    ''' </summary>
    Public Shared Sprache As String

    ''' <summary>
    ''' SQL text used to fill the Products table.
    ''' </summary>
    Private Product_Select As String
    ''' <summary>
    ''' Table name concatenated into a SELECT; if that query fails, ENWL is loaded instead.
    ''' </summary>
    Private LocalLanguage As String

    ''' <summary>
    ''' Becomes True only when BUS is accepted; RING and switching NET on set it back to False.
    ''' </summary>
    Public checkBus As Boolean

    ''' <summary>
    ''' Set by MontageDO only while Standard is "EN".
    ''' </summary>
    Private FPA1200Visible As Boolean
    ''' <summary>
    ''' While True, choosing NOVDS in NormClicked leaves maxDevices untouched.
    ''' </summary>
    Public FPA1200 As Boolean

    ''' <summary>
    ''' SelectNextControl starts from DataGrid1 and moves forward over tab stops, nested controls
    ''' included, wrapping around at the end.
    ''' </summary>
    Private Sub Form1_Activated(sender As System.Object, e As System.EventArgs) Handles MyBase.Activated
        Form2.SelectNextControl(Form2.DataGrid1, True, True, True, True)
    End Sub

    ''' <summary>
    ''' The three tool windows are hidden before anything is asked. Any exception raised while
    ''' closing ends in Application.Exit instead of leaving the form half closed.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            Me.PL.Hide()
            Me.Form_calc.Hide()
            Me.Prop.Hide()

            ' End stops the process at once, without further form events. With no changes there is
            ' nothing to ask about. Disposing first frees the owned forms here, while their fonts
            ' live: Mono's finalizers at End would otherwise fail unhooking them.
            If DSet.HasChanges = False Then
                'Dann ist auch nix zu speichern
                Me.Dispose() : End
            Else
                ' There are changes but no tMelder rows, so the form exits without asking.
                If tMelder.Rows.Count = 0 Then Me.Dispose() : End
                YNBRes = Me.YNB.ShowDialog
                Select Case YNBRes
                    Case System.Windows.Forms.DialogResult.Yes
                        Me.Speichern(False)
                        Me.Dispose() : End
                    Case System.Windows.Forms.DialogResult.No
                        Me.Dispose() : End
                    Case System.Windows.Forms.DialogResult.Cancel
                        ' Cancel keeps the form open with every change still pending.
                        e.Cancel = True
                End Select
            End If
        Catch
            Application.Exit()
        End Try
    End Sub
    ''' <summary>
    ''' The order of steps matters: every table is filled before the relation is added, and names
    ''' are overlaid before the EXPO IDs get a suffix. That way the IDs in the language table still
    ''' match Products.
    ''' </summary>
    Private Sub InitFirebase()
        Dim CfirebaseConnection As OleDbConnection
        Try
            ' Points to data\firebase6.mdb below the application's startup folder.
            Dim connString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\data\firebase6.mdb" & ";Jet OLEDB:Database Password=<password>;"

            Dim row As DataRow
            Dim newProduct As DataRow

            Dim MelderidCol As DataColumn
            Dim ACCidCol As DataColumn

            CfirebaseConnection = New OleDbConnection(connString)

            CfirebaseConnection.Open()

            Dim adapter As OleDbDataAdapter
            adapter = New OleDbDataAdapter

            adapter.SelectCommand = New OleDbCommand(Product_Select, CfirebaseConnection)
            adapter.Fill(PSet, "Products")

            adapter.SelectCommand = New OleDbCommand("Select * from ACC", CfirebaseConnection)
            adapter.Fill(PSet, "ACC")

            adapter.SelectCommand = New OleDbCommand("Select * from Trans", CfirebaseConnection)
            adapter.Fill(PSet, "Trans")

            ' If the configured language table cannot be read, ENWL fills the same "LocalLanguage"
            ' slot. The connection is closed in either branch, and a failure of the fallback
            ' reaches the outer Catch.
            Try
                adapter.SelectCommand = New OleDbCommand("Select * from " & LocalLanguage, CfirebaseConnection)
                adapter.Fill(PSet, "LocalLanguage")
                CfirebaseConnection.Close()
            Catch
                adapter.SelectCommand = New OleDbCommand("Select * from ENWL", CfirebaseConnection)
                adapter.Fill(PSet, "LocalLanguage")
                CfirebaseConnection.Close()
            End Try

            MelderidCol = PSet.Tables("Products").Columns("ID")
            ACCidCol = PSet.Tables("ACC").Columns("ID")

            ' Products.ID is the parent and ACC.ID the child. Passing False creates no
            ' constraints, so ACC rows whose ID is missing from Products do not throw.
            Dim RelationsEXP1 As New System.Data.DataRelation("Zubehoer", MelderidCol, ACCidCol, False)

            PSet.Relations.Add(RelationsEXP1)

            Products = PSet.Tables("Products")
            LLanguage = PSet.Tables("LocalLanguage")
            ' Replaced at the Products.Copy step further down.
            EXPProducts = PSet.Tables("EXPProducts")
            Trans = PSet.Tables("Trans")

            TView.Table = Trans
            TView.Sort = "ID"
            'Primärschlüssel auf ID
            Products.PrimaryKey = New DataColumn() {Products.Columns("ID")}
            Dim DV As System.Data.DataView
            DV = New System.Data.DataView(Products)
            DV.Sort = "ID"

            ' Each localized row overwrites Name and Kurztext of the product with the same ID. IDs
            ' with no product are only written to the debug output.
            For Each row In Me.LLanguage.Rows
                newProduct = Products.Rows.Find(row("ID"))
                If newProduct Is Nothing Then
                    Debug.WriteLine("Not in PRODUCTS " & row("ID"))
                Else
                    newProduct("Name") = row("Name")
                    newProduct("Kurztext") = row("Kurztext")
                End If
            Next

            ' Rows whose PDF contains "EXPO" are renamed in place, so product "X" becomes "XEXP"
            ' and no row with ID "X" is left.
            For Each row In Products.Rows
                If Not IsDBNull(row("PDF")) Then

                    If InStr(row("PDF"), "EXPO") > 0 Then
                        row("ID") = row("ID") & "EXP"
                    End If
                    If InStr(row("PDF"), "OUT") > 0 Then
                    End If

                End If
            Next

            ' The loop below walks this copy and not Products, because adding rows to a collection
            ' that For Each is walking throws InvalidOperationException.
            EXPProducts = Products.Copy

            ' The three PDF checks are independent, so one source row can add several variants.
            ' For example, PDF "EXPB EA" on ID "X" adds both "XEXP" and "XEA".
            For Each row In EXPProducts.Rows
                If Not IsDBNull(row("PDF")) Then

                    If InStr(row("PDF"), "EXPB") > 0 Then
                        newProduct = Products.NewRow

                        ' ItemArray copies every column value of the source row, and the lines
                        ' below then override the ID and name.
                        newProduct.ItemArray = row.ItemArray
                        newProduct("ID") = row("ID") & "EXP"
                        newProduct("Kurzname") = row("Kurzname") & " EXP"
                        ' Only the EXP variant gets its Auxruhe and Auxalarm values zeroed; the
                        ' other variants keep the source values.
                        newProduct("Auxruhe") = 0
                        newProduct("Auxalarm") = 0
                        Products.Rows.Add(newProduct)
                    End If

                    If InStr(row("PDF"), "EA") > 0 Then
                        newProduct = Products.NewRow

                        newProduct.ItemArray = row.ItemArray
                        newProduct("ID") = row("ID") & "EA"
                        newProduct("Kurzname") = row("Kurzname") & " EA"
                        Products.Rows.Add(newProduct)
                    End If

                    'Füge noch die Alarmgabe FPA1200 als Zubehörteil hinzu
                    If InStr(row("PDF"), "FPA1200") > 0 Then
                        newProduct = Products.NewRow

                        newProduct.ItemArray = row.ItemArray
                        newProduct("ID") = row("ID") & "FPA1200"
                        ' The FPA 1200 variant takes a fixed Kurzname and Langtext instead of ones
                        ' derived from the source row.
                        newProduct("Kurzname") = "FPA 1200"
                        newProduct("Langtext") = "03"
                        Products.Rows.Add(newProduct)
                    End If

                End If

            Next

            ' The views are bound only after every variant row exists.
            Me.DVProducts.Table = Products
            Me.DVProducts1.Table = Products

            Me.ACCProducts.Table = Products
            Me.ADDProducts.Table = Products

        Catch e As Exception
            If CfirebaseConnection IsNot Nothing Then CfirebaseConnection.Close()
            Debug.WriteLine(Err.Description)
            MsgBox(e.Message)
        End Try

    End Sub

    ''' <summary>
    ''' KeyPress is raised before the typed character reaches Text, so this stores the text as it
    ''' stood before that key.
    ''' </summary>
    Private Sub ProjectParameterKey(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ProjektBez.KeyPress
        sProjektName = ProjektBez.Text
    End Sub
    ''' <summary>
    ''' Dispatches on the late-bound control name; only "Projektbezeichnung" updates the name.
    ''' </summary>
    Private Sub ProjectParameter(ByVal sender As Object, ByVal e As EventArgs)
        If (sender.name = "Projektbezeichnung") Then

            sProjektName = ProjektBez.Text

        End If

    End Sub
    Private Sub ProjektBezChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        sProjektName = ProjektBez.Text
    End Sub

    Private Sub ProjektBezTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        sErklärung = ProjektBezText.Text
    End Sub

    ''' <summary>
    ''' The handler inverts whatever state it reads. If it reads Unchecked, it stores "VDS" and
    ''' maxDevices 254, and the box ends Checked unless CheckForLSNI is True, in which case it stays
    ''' Unchecked and a message is shown. If it reads Checked, it stores "NOVDS" and the box ends
    ''' Unchecked. An Indeterminate state matches neither branch.
    ''' </summary>
    Private Sub NormClicked(ByVal sender As Object, ByVal e As System.EventArgs)

        If sender.name = "Norm3" Then
            If (Norm3.CheckState = System.Windows.Forms.CheckState.Unchecked) Then
                tProject.Rows(0).Item("ProjectStandard") = "VDS"
                Me.maxDevices = 254

                If CheckForLSNI() Then

                    MsgBox(TString("CheckForLSNI"))

                Else 'keine LSNI
                    Norm3.CheckState = System.Windows.Forms.CheckState.Checked
                End If
            Else 'Norm3.checked
                If (Norm3.CheckState = System.Windows.Forms.CheckState.Checked) Then
                    tProject.Rows(0).Item("ProjectStandard") = "NOVDS"
                    If Not FPA1200 Then Me.maxDevices = 254
                    Norm3.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If
            End If
        End If
        ' Runs for every sender, even when the name is not "Norm3".
        CalcBatteries(False)
    End Sub

    ''' <summary>
    ''' Whitens the clicked button and enables Timer4. Form_calc is positioned 930 px right of this
    ''' form only while it is hidden, so a visible calculator keeps the place it was moved to.
    ''' </summary>
    Private Sub LineCalcButtonClicked(ByVal sender As Object, ByVal e As EventArgs)

        sender.backcolor = Color.White
        Me.Invalidate()

        Timer4.Enabled = True
        If Not Form_calc.Visible Then

            ' Math.Abs keeps the Y coordinate non-negative when the form sits above the screen
            ' top.
            Me.Form_calc.Location = New System.Drawing.Point(Me.Left + 930, Math.Abs(Me.Top + 270))

        End If

        Form_calc.FCalcLabel = TString("F1LineCalcPar")
        Me.Form_calc.Invalidate()
        Me.Form_calc.Show()

    End Sub

    ''' <summary>
    ''' Sums MelderAnzahl for RemoteKeyPad rows, then for its EXP rows, and adds one for each ZView
    ''' row. For example, counts 3 and 1, one EXP row of 2, and 2 ZView rows give 3+1+2+2 = 8.
    ''' </summary>
    Function GetZCount() As Integer
        Dim i As Integer
        Dim ZCount As Integer = 0
        Dim EndIndex As Integer


        ZCountView.RowFilter = "MelderID = '" & RemoteKeyPad & "'"
        ZCountView.Sort = "MelderID"

        If ZCountView.Count > 0 Then

            EndIndex = ZCountView.Count - 1

            For i = 0 To EndIndex
                ZCount = ZCount + ZCountView(i).Item("MelderAnzahl")
            Next
        End If

        ZCountView.RowFilter = "MelderID = '" & RemoteKeyPad & "EXP'"
        ZCountView.Sort = "MelderID"

        If ZCountView.Count > 0 Then

            EndIndex = ZCountView.Count - 1
            For i = 0 To EndIndex
                ZCount = ZCount + ZCountView(i).Item("MelderAnzahl")
            Next
        End If

        ' Each ZView row adds exactly one, whatever it contains.
        ZCount = ZCount + Me.ZView.Count

        Return ZCount

    End Function

    Private Sub SaveButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)

        sender.backcolor = Color.White
        Timer1.Enabled = True
        SaveSettings()

    End Sub

    ''' <summary>
    ''' Makes MPCA and MPCB exclusive. MPCA is refused while NET is checked. CBool of the MPCB
    ''' CheckState is True for Checked (1) and False for Unchecked (0), so choosing MPCA passes
    ''' False and choosing MPCB passes True.
    ''' </summary>
    Private Sub MPC_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim senderName As Object = sender.name
        Select Case senderName
            Case "MPCA"
                If MontageNet.Checked Then
                    MsgBox(TString("SMPC2"))
                Else
                    CheckMPCB.Checked = False
                    CheckMPCA.Checked = True
                    LanguageSetup(CBool(CheckMPCB.CheckState))
                End If

            Case "MPCB"
                CheckMPCB.Checked = True
                CheckMPCA.Checked = False
                LanguageSetup(CBool(CheckMPCB.CheckState))
        End Select
    End Sub

    Private Sub MontageExtraClicked(ByVal sender As Object, ByVal e As System.EventArgs)


        Dim Index As Integer
        Dim ExpFlag As Integer = 0
        MPCmelderView.Sort = "MelderID"

        ' ExpFlag ends between 0 and 2, counting whether RemoteKeyPad and its EXP variant are
        ' present.
        Index = MPCmelderView.Find(RemoteKeyPad)
        If Index <> -1 Then
            ExpFlag = ExpFlag + 1
        End If
        Index = MPCmelderView.Find(RemoteKeyPad & "EXP")
        If Index <> -1 Then
            ExpFlag = ExpFlag + 1
        End If

        Select Case sender.name
            Case "MICC"
                MontageNZZ.Checked = False
                MontageMICC.Checked = Not MontageMICC.Checked
            Case "NZZ"
                MontageMICC.Checked = False
                MontageNZZ.Checked = Not MontageNZZ.Checked
            ' NET toggles only with fewer than two ZView rows, MPCB checked and no keypad rows.
            ' The messages below still appear whenever their own condition holds, whether or not
            ' the box toggled.
            Case "NET"
                Debug.WriteLine(MPCmelderView.Find(RemoteKeyPad) = -1)
                'Da kein Melder vorhanden ist und MPCA / MPCB gewählt ist 
                If ZView.Count < 2 And CheckMPCB.Checked And ExpFlag = 0 Then
                    MontageNet.Checked = Not MontageNet.Checked
                End If

                If CheckMPCA.Checked Then
                    MsgBox(TString("SMPC1"))
                End If

                If ZView.Count > 1 Or ExpFlag > 0 Then
                    MsgBox(TString("SNET1"))
                End If

                ' Switching NET on reveals BUS and RING with RING preselected (CheckState 1 is
                ' Checked). Switching it off hides and clears both but leaves checkBus as it was.
                If MontageNet.CheckState = System.Windows.Forms.CheckState.Checked Then
                    MontageBus.Visible = True
                    MontageRing.Visible = True
                    MontageBus.CheckState = 0
                    MontageRing.CheckState = 1
                    Me.checkBus = False
                Else
                    MontageBus.Visible = False
                    MontageRing.Visible = False
                    MontageBus.CheckState = 0
                    MontageRing.CheckState = 0
                End If
            Case "BUS"
                ' BUS is refused above 8 panels, so a count of 9 is rejected and 8 is still
                ' accepted.
                If Me.GetZCount() > 8 Then
                    MsgBox(TString("SNET1"))
                Else
                    MontageBus.Checked = True
                    MontageRing.Checked = False
                    Me.checkBus = True
                End If

            Case "RING"
                MontageBus.Checked = False
                MontageRing.Checked = True
                Me.checkBus = False
        End Select

        If Me.tZentrale.Rows.Count > 0 Then
        End If

        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Makes the two mounting boxes behave like radio buttons, then derives all dependent settings
    ''' in MontageDO.
    ''' </summary>
    Private Sub MontageClicked(ByVal sender As Object, ByVal e As System.EventArgs)


        Select Case sender.name
            Case "Wandmontage"
                MontageWand.Checked = True
                MontageRahmen.Checked = False
            Case "Rahmenmontage"
                MontageWand.Checked = False
                MontageRahmen.Checked = True
        End Select

        MontageDO()

    End Sub

    ''' <summary>
    ''' Public so the battery and MICC settings can be re-derived from the current MontageWand
    ''' state. Wall mounting forces 24 Ah, disables the 40 Ah option and clears and disables MICC;
    ''' frame mounting selects 40 Ah and re-enables MICC without checking it.
    ''' </summary>
    Public Sub MontageDO()

        If MontageWand.CheckState = System.Windows.Forms.CheckState.Checked Then
            Wandmontage = True
            Me.Bat40Ah.Enabled = False
            Bat40Ah.CheckState = System.Windows.Forms.CheckState.Unchecked
            Bat24Ah.CheckState = System.Windows.Forms.CheckState.Checked
            ' The integer is converted to the text "24" on assignment.
            Me.BatVarAh.Text = 24
            Me.MontageMICC.CheckState = System.Windows.Forms.CheckState.Unchecked
            Me.MontageMICC.Enabled = False
            BatLabel.Text = TString("BatLabel2")

            'HACK FUER DIE VOR-EXTRA
            If Standard = "EN" Then
                FPA1200Visible = True
            End If
            '/HACK FUER DIE VOR-EXTRA

        Else
            Wandmontage = False
            Me.Bat40Ah.Enabled = True
            Bat24Ah.CheckState = System.Windows.Forms.CheckState.Unchecked
            Bat40Ah.CheckState = System.Windows.Forms.CheckState.Checked
            Me.BatVarAh.Text = 40
            Me.MontageMICC.Enabled = True
            BatLabel.Text = TString("BatLabel")

            'HACK FUER DIE VOR-EXTRA
            If Standard = "EN" Then
                FPA1200Visible = False
            End If
            '/HACK FUER DIE VOR-EXTRA
        End If

    End Sub

    ''' <summary>
    ''' Lets digits and control keys such as Backspace through; any other key is marked handled, so
    ''' the box never receives it.
    ''' </summary>
    Private Sub AHKeyPress(ByVal sender As Object, _
                ByVal e As KeyPressEventArgs)

        If Not Char.IsDigit(e.KeyChar) _
            And Not Char.IsControl(e.KeyChar) Then
            ' e.Handled auf True setzen, damit unpassende Zeichen
            ' vom Control ignoriert werden.
            e.Handled = True
        End If

    End Sub
    'Gibt zurück ob es sich um einen Melder handelt, der nur mit einer MPCB benutzt werden darf
    Private Function CheckforBProducts() As Boolean
        ' Four lookups on the MelderID sort; a single hit is enough to return True.
        Dim Index As Integer
        Dim Count As Integer = 0

        MPCmelderView.Sort = "MelderID"
        Index = MPCmelderView.Find(RemoteKeyPad)
        If Index <> -1 Then
            Count = Count + 1
        End If
        Index = MPCmelderView.Find(RemoteKeyPad & "EXP")
        If Index <> -1 Then
            Count = Count + 1
        End If

        Index = MPCmelderView.Find("F.01U.076.111")
        If Index <> -1 Then
            Count = Count + 1
        End If

        Index = MPCmelderView.Find("F.01U.076.112")
        If Index <> -1 Then
            Count = Count + 1
        End If

        If Count > 0 Then
            CheckforBProducts = True
        Else
            CheckforBProducts = False
        End If

    End Function

    ''' <summary>
    ''' The item list is cleared and rebuilt on every call. For "DE" one entry is added and
    ''' selected. Otherwise 15 entries (without MPCB) or 16 entries (MPCB) are listed with no
    ''' selection set, which after Clear leaves SelectedIndex at -1.
    ''' </summary>
    Private Sub LanguageSetup(ByVal mpcb As Boolean)

        LanguageSelect.Items.Clear()

        If Sprache = "DE" Then

            Me.LanguageSelect.Enabled = False

            If mpcb Then
                LanguageSelect.Items.Add("MPC 0000 B-DE")
            Else
                LanguageSelect.Items.Add("Deutsch")
            End If

            LanguageSelect.SelectedIndex = 0
        Else
            If Not mpcb Then
                LanguageSelect.Items.Add("Deutsch")
                LanguageSelect.Items.Add("English")
                LanguageSelect.Items.Add("Italiano")
                LanguageSelect.Items.Add("Español")
                LanguageSelect.Items.Add("Português")
                LanguageSelect.Items.Add("Polski")
                LanguageSelect.Items.Add("Česky")
                LanguageSelect.Items.Add("Magyar")
                LanguageSelect.Items.Add("Dansk")
                LanguageSelect.Items.Add("Français")
                LanguageSelect.Items.Add("Nederlands")
                LanguageSelect.Items.Add("Ελληνικά")
                LanguageSelect.Items.Add("русский")
                LanguageSelect.Items.Add("Türkçe")
                LanguageSelect.Items.Add("Romania")
            Else
                LanguageSelect.Items.Add("English EMEA")
                LanguageSelect.Items.Add("English APR")
                LanguageSelect.Items.Add("English EMEA-ZA")
                LanguageSelect.Items.Add("Italiano / Deutsch")
                LanguageSelect.Items.Add("Español")
                LanguageSelect.Items.Add("Português")
                LanguageSelect.Items.Add("Polski")
                LanguageSelect.Items.Add("Česky")
                LanguageSelect.Items.Add("Magyar")
                LanguageSelect.Items.Add("Dansk")
                LanguageSelect.Items.Add("Français / Nederlands")
                LanguageSelect.Items.Add("Ελληνικά")
                LanguageSelect.Items.Add("русский")
                LanguageSelect.Items.Add("Türkçe")
                LanguageSelect.Items.Add("Romania / English")
                LanguageSelect.Items.Add("Belgique – België")

            End If
            Me.LanguageSelect.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Unchecking Old while MPCA is selected passes CheckMPCB to PCClicked before MPCA is disabled.
    ''' </summary>
    Private Sub OldClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.CheckOld.Checked Then
            Me.CheckMPCA.Enabled = True
        Else
            If Me.CheckMPCA.Checked Then
                PCClicked(CheckMPCB, Nothing)
            End If
            Me.CheckMPCA.Enabled = False
        End If

    End Sub

    Private Sub VASClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.CheckVAS.Checked Then
        Else
        End If

    End Sub

    ''' <summary>
    ''' Form2 is hidden first, and CheckPlausibilitiesAll runs after either branch.
    ''' </summary>
    Private Sub EN54Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Index As Integer


        If Me.Form2.Visible Then

            Me.Form2.Hide()

        End If

        If CheckEN54.Checked Then

            '1.) Search for Row with responsible LoopNr.
            Me.LoopViewEN54.RowFilter = ""

            For Index = 0 To LoopViewEN54.Count - 1

                Dim ZID As Long
                Dim LNr As Integer

                ' A loop row with LoopStiche 3 leads to three AddProduct calls of the coupler ID
                ' on that panel and loop.
                If LoopViewEN54.Item(Index).Item("LoopStiche") > 0 Then

                    LNr = LoopViewEN54.Item(Index).Item("LoopNR")
                    ZID = LoopViewEN54.Item(Index).Item("Zentrale")

                    '2.) Add numbers of needed "Koppler"
                    For i As Integer = 0 To LoopViewEN54.Item(Index).Item("LoopStiche") - 1

                        AddProduct(ZID, LNr, "F.01U.096.884", "Koppler")

                    Next
                End If

            Next

        Else

            ' Unchecking does not delete the coupler rows; every row with that ID only gets its
            ' MelderAnzahl set to 0.
            Me.MelderViewEN54.RowFilter = "MelderID = 'F.01U.096.884'"

            For Index = Me.MelderViewEN54.Count - 1 To 0 Step -1

                Me.MelderViewEN54.Item(Index).Item("MelderAnzahl") = 0

            Next

            Me.Invalidate()

        End If

        CheckPlausibilitiesAll()
    End Sub

End Class

''' <summary>
''' The language editor's jobs (shared/JOBS.md 87-91), through its own Load and handlers. Its sign-in
''' dialog is answered from a timer inside the dialog's modal loop; the editor is disposed, never
''' closed (its Closed handler ends the program).
''' </summary>
Public Class EditorTests
    Implements IDisposable

    Private f As QUATALORLangaugeEditor.QUATALORLanguageEditorForm
    Private Key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Ixdalin\QUATALOR")
    Private OldLanguage As Object = Key.GetValue("Language", "EN")

    ''' <summary>Starts the editor with the given edit language in the registry, signed in with OK.</summary>
    Private Sub StartEditor(ByVal Language As String)
        Settle()
        Key.SetValue("Language", Language)
        ' Its shared table and view as in a new process.
        QUATALORLangaugeEditor.QUATALORLanguageEditorForm.dtTrans = New DataTable("Trans")
        QUATALORLangaugeEditor.QUATALORLanguageEditorForm.dvTrans = New DataView
        f = New QUATALORLangaugeEditor.QUATALORLanguageEditorForm
        Answer("bOK")
        f.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks the named button of the sign-in dialog once it is open.</summary>
    Private Shared Sub Answer(ByVal button As String)
        Dim t As New Timer
        t.Interval = 50
        AddHandler t.Tick, Sub()
                               For Each frm As Form In Application.OpenForms
                                   If TypeOf frm Is QUATALORLangaugeEditor.Login Then
                                       t.Stop()
                                       CType(GetPrivate(frm, button), Button).PerformClick()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ''' <summary>A column of one entry as the database file holds it, read through a new connection.</summary>
    Private Function DbText(ByVal id As String, ByVal column As String) As String
        Dim asm As Reflection.Assembly = f.GetType.Assembly
        Dim conn As Object = Activator.CreateInstance(asm.GetType("System.Data.OleDb.OleDbConnection"), GetPrivate(f, "sConnectionString"))
        Dim da As Object = Activator.CreateInstance(asm.GetType("System.Data.OleDb.OleDbDataAdapter"))
        da.SelectCommand = Activator.CreateInstance(asm.GetType("System.Data.OleDb.OleDbCommand"), "Select * from Trans", conn)
        Dim ds As New DataSet
        da.Fill(ds, "Trans")
        Return ds.Tables("Trans").Select("ID = '" & id & "'")(0)(column)
    End Function

    ''' <summary>Runs an SQL statement on the database file through a new connection, as another user would.</summary>
    Private Sub DbRun(ByVal sql As String)
        Dim asm As Reflection.Assembly = f.GetType.Assembly
        Dim conn As Object = Activator.CreateInstance(asm.GetType("System.Data.OleDb.OleDbConnection"), GetPrivate(f, "sConnectionString"))
        conn.Open()
        Activator.CreateInstance(asm.GetType("System.Data.OleDb.OleDbCommand"), sql, conn).ExecuteNonQuery()
        conn.Close()
    End Sub

    ''' <summary>One of the editor's controls (Friend).</summary>
    Private Function C(ByVal name As String) As Object
        Return GetPrivate(f, name)
    End Function

    Private Function Row() As DataRowView
        Return QUATALORLangaugeEditor.QUATALORLanguageEditorForm.dvTrans(C("TranslationGrid").CurrentRowIndex)
    End Function

    ''' <summary>The view index of the first single-line (or multi-line) entry.</summary>
    Private Shared Function FirstRow(ByVal multiLine As Boolean) As Integer
        Dim dv As DataView = QUATALORLangaugeEditor.QUATALORLanguageEditorForm.dvTrans
        For i As Integer = 0 To dv.Count - 1
            If (dv(i)("Zeilen") > 1) = multiLine Then Return i
        Next
    End Function

    Private Shared Function Column(ByVal dt As DataTable, ByVal name As String) As String
        For Each r As DataRow In dt.Rows
            Column &= r(name) & "|"
        Next
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If f IsNot Nothing Then f.Hide() : f.Dispose()
        Key.SetValue("Language", OldLanguage)
    End Sub

    <Fact>
    Public Sub LoadOpensTransWithLanguagesAndReferenceColumn()
        StartEditor("EN")
        Assert.True(QUATALORLangaugeEditor.QUATALORLanguageEditorForm.dtTrans.Rows.Count > 0)
        ' Every language code the planner takes from the registry (Form1_Load).
        Assert.Equal({"EN", "DK", "FR", "NL", "HU", "IT", "ES", "CZ", "PL", "PT", "RO", "RU", "TR"}, CType(C("cbLanguage"), ComboBox).Items.Cast(Of String))
        Assert.Equal("EN", C("lEditLanguage").Text)
        Assert.Equal(Row()("EN"), C("TranslationBox").Text)
        Assert.Equal(Row()("DE"), C("ReferenceBox").Text)
        Assert.Equal("DE", GetPrivate(f, "DCol").MappingName)
    End Sub

    <Fact>
    Public Sub MoveDownSavesChangedText()
        StartEditor("EN")
        Dim id As String = Row()("ID")
        Dim old As String = Row()("EN")
        C("TranslationBox").Focus()
        C("TranslationBox").Text = old & " (edited)"
        C("bDown").Focus()
        CallPrivate(f, "goDown")
        Assert.Equal(old & " (edited)", DbText(id, "EN"))
        QUATALORLangaugeEditor.QUATALORLanguageEditorForm.dtTrans.Select("ID = '" & id & "'")(0)("EN") = old
        CallPrivate(f, "goUp")
        Assert.Equal(old, DbText(id, "EN"))
    End Sub

    <Fact>
    Public Sub SaveAfterAFailedSaveReachesTheFile()
        StartEditor("EN")
        Dim id As String = Row()("ID")
        Dim old As String = Row()("EN")
        Dim sqlOld As String = "'" & old.Replace("'", "''") & "'"
        ' Another user changes the entry meanwhile, so the editor's save of it fails with a message.
        DbRun("UPDATE Trans SET EN = 'other' WHERE ID = '" & id & "'")
        C("TranslationBox").Focus()
        C("TranslationBox").Text = old & " (edited)"
        C("bDown").Focus()
        Assert.NotEmpty(TestHelpers.Answer(Sub() CallPrivate(f, "goDown")))
        Assert.Equal("other", DbText(id, "EN"))
        ' Once the change is undone, the next save reaches the file.
        DbRun("UPDATE Trans SET EN = " & sqlOld & " WHERE ID = '" & id & "'")
        Assert.Empty(TestHelpers.Answer(Sub() CallPrivate(f, "goUp")))
        Assert.Equal(old & " (edited)", DbText(id, "EN"))
        QUATALORLangaugeEditor.QUATALORLanguageEditorForm.dtTrans.Select("ID = '" & id & "'")(0)("EN") = old
        CallPrivate(f, "goDown")
        Assert.Equal(old, DbText(id, "EN"))
    End Sub

    <Fact>
    Public Sub TooLongOrTooManyLinesTurnsBoxRed()
        StartEditor("EN")
        C("TranslationGrid").CurrentRowIndex = FirstRow(False)
        C("TranslationBox").Text = New String("x"c, Row()("maxLen"))
        CallPrivate(f, "updateInfo")
        Assert.Equal(Color.White, C("TranslationBox").BackColor)
        C("TranslationBox").Text = New String("x"c, Row()("maxLen") + 1)
        CallPrivate(f, "updateInfo")
        Assert.Equal(Color.Tomato, C("TranslationBox").BackColor)
        C("TranslationGrid").CurrentRowIndex = FirstRow(True)
        C("TranslationBox").Text = New String("x"c, Row()("Zeilen") + 1).Replace("x", "x" & vbCrLf).Trim()
        CallPrivate(f, "updateInfo")
        Assert.Equal(Color.Tomato, C("TranslationBox").BackColor)
    End Sub

    <Fact>
    Public Sub SwitchLanguageRebindsAndLeavesOldColumn()
        StartEditor("DE")
        Dim dt As DataTable = QUATALORLangaugeEditor.QUATALORLanguageEditorForm.dtTrans
        Dim before As String = Column(dt, "DE")
        Assert.Equal(Row()("EN"), C("ReferenceBox").Text)
        C("cbLanguage").SelectedItem = "EN"
        Application.DoEvents()
        Assert.Equal("EN", C("TranslationBox").DataBindings(0).BindingMemberInfo.BindingField)
        Assert.Equal(Row()("EN"), C("TranslationBox").Text)
        Assert.Equal(Row()("DE"), C("ReferenceBox").Text)
        Assert.Equal("EN", GetPrivate(f, "DCol1").MappingName)
        Assert.Equal(before, Column(dt, "DE"))
    End Sub

    <Fact>
    Public Sub ExportWritesEditLanguageFile()
        StartEditor("EN")
        Dim file As String = IO.Path.Combine(Application.StartupPath, "EN.exp")
        IO.File.Delete(file)
        CallPrivate(f, "bSave_Click", Nothing, EventArgs.Empty)
        Dim xml As String = IO.File.ReadAllText(file)
        IO.File.Delete(file)
        Assert.Contains("<EN>" & Row()("EN") & "</EN>", xml)
        Assert.DoesNotContain("<maxLen>", xml)
    End Sub
End Class

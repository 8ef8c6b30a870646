Imports System.Drawing.Printing

''' <summary>Print (TM6) and Export (TM7/TM8) of a project of two panels.</summary>
Public Class PrintTests

    ' Two panels, each with one loop card and 40 catalogue parts, added as a loaded file adds them.
    Private Function Projekt() As QUATALOR.Form1
        Dim f As QUATALOR.Form1 = StartForm1()
        Dim tZentrale As DataTable = GetPrivate(f, "tZentrale")
        Dim tLoops As DataTable = GetPrivate(f, "tLoops")
        Dim tMelder As DataTable = GetPrivate(f, "tMelder")
        Dim Tabs As TabControl = GetPrivate(f, "TabControl1")
        Dim Produkte As DataView = GetPrivate(f, "DVProducts")
        Produkte.RowFilter = "PDF IS NULL"
        SetPrivate(f, "LoadFlag", True)
        Tabs.TabPages.Clear()
        For z As Integer = 1 To 2
            tZentrale.Rows.Add(z, "Panel " & z, "", z - 1, 1, 0, 0, False, True, False, 0, False)
            tLoops.Rows.Add(z, z, "LSN 0300 A", "Loop " & z, "", 0, 1, 0, 0, 0, 0, 0, 0, 3, True, 1, False, 0, 0, True, 0, 0, 0, 0, 0, 1000, 0, False, 0, 1000, 0, 0, False, 0)
            tMelder.Rows.Add(Produkte(0)("ID"), "LSN 0300 A", z, "Loops", 0, 1, 0, 0, "", 0, 0, False, "", "", "", False, 0, False)
            For i As Integer = 1 To 40
                tMelder.Rows.Add(Produkte(i + z * 40)("ID"), "Part " & i, z, "Melder", z, 1, 0, 0, "Part " & i, 0, 0, False, "", "", "", False, 0, False)
            Next
            Tabs.TabPages.Add("Panel " & z)
        Next
        SetPrivate(f, "LoadFlag", False)
        CType(GetPrivate(f, "ProjektBez"), TextBox).Text = "Print test"
        Return f
    End Function

    ' Mono's PreviewPrintController, like PrintDocument.Print itself, refuses to start without an
    ' installed printer, so the pages are raised here as a preview controller raises them: on a
    ' bitmap the size of a Letter page, until HasMorePages is False.
    <Fact>
    Public Sub PrintGivesHeaderPlansAndPartsList()
        Dim f As QUATALOR.Form1 = Projekt()
        Dim Dokument As PrintDocument = GetPrivate(f, "PrintDocument1")
        SetPrivate(f, "Druckseite", 0)
        Dim Seiten As New List(Of Bitmap)
        Dim e As PrintPageEventArgs
        Do
            Seiten.Add(New Bitmap(850, 1100))
            e = New PrintPageEventArgs(Graphics.FromImage(Seiten(Seiten.Count - 1)), New Rectangle(100, 100, 650, 900), New Rectangle(0, 0, 850, 1100), Nothing)
            CallPrivate(Dokument, "OnPrintPage", e)
        Loop While e.HasMorePages And Seiten.Count < 20
        ' Two plan pages and 81 parts on two more pages; the header line runs under every header.
        Assert.Equal(4, Seiten.Count)
        Assert.Equal(4, GetPrivate(f, "Druckseite"))
        For Each Seite As Bitmap In Seiten
            Assert.NotEqual(0, Seite.GetPixel(400, 150).A)
        Next
    End Sub

    <Fact>
    Public Sub ExportWritesProjectAndPartsList()
        Dim f As QUATALOR.Form1 = Projekt()
        Dim Datei As String = IO.Path.Combine(IO.Path.GetTempPath, "printtest.pdf")
        CallPrivate(f, "ExportPDF", Datei, True)
        Assert.True(PdfSharp.Pdf.IO.PdfReader.Open(Datei, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount >= 4)
        ' The parts list of panel 1 only, as the parts-list step shows it.
        CallPrivate(f, "GenerateSList", 1)
        CallPrivate(f, "ExportPDF", Datei, False)
        Assert.Equal(1, PdfSharp.Pdf.IO.PdfReader.Open(Datei, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount)
    End Sub

    ' After the output list, the parts list exports with its own columns; an export started on a
    ' catalogue step leaves the catalogue view that step lists and drags from as it was.
    <Fact>
    Public Sub ExportAfterOutputListKeepsListAndCatalogue()
        Dim f As QUATALOR.Form1 = Projekt()
        Dim Datei As String = IO.Path.Combine(IO.Path.GetTempPath, "printtest.pdf")
        CallPrivate(f, "GenerateOutList")
        CallPrivate(f, "GenerateSList", -1)
        CallPrivate(f, "ExportPDF", Datei, False)
        Dim Produkte As DataView = GetPrivate(f, "DVProducts")
        Produkte.RowFilter = "PDF = 'EXPB'"
        Produkte.Sort = "Langtext ASC, Kurzname ASC"
        CallPrivate(f, "ExportPDF", Datei, True)
        Assert.Equal("PDF = 'EXPB'", Produkte.RowFilter)
        Assert.Equal("Langtext ASC, Kurzname ASC", Produkte.Sort)
    End Sub
End Class

''' <summary>
''' Checks how Form1 converts listed invoice XML files into tab-separated xls sheets when its merge
''' button is clicked. Tests build invoices with Invoice, list them through the inherited Drop, and
''' run Genera, which clicks the button and returns the text of each message box closed meanwhile.
''' They then read the output back with Sheet.
''' </summary>
Public Class ConvertTests
    Inherits FormTest

    ''' <summary>Writes an invoice, one element a line, with one item and one DatiRiepilogo block for each VAT rate.</summary>
    Private Function Invoice(name As String, numero As Integer, ParamArray rates() As Integer) As String
        ' Header, date and ImportoTotaleDocumento are fixed, so only the number and the rates
        ' vary. Joining the lines with CRLF lets tests cut out exact element sequences.
        Dim lines As New List(Of String) From {
            "<?xml version=""1.0"" encoding=""UTF-8""?>", "<FatturaElettronica>", "<FatturaElettronicaHeader>",
            "<CedentePrestatore>", "<Denominazione>Forniture Rossi Srl</Denominazione>", "<Indirizzo>Via Roma</Indirizzo>",
            "<NumeroCivico>1</NumeroCivico>", "<CAP>00100</CAP>", "<Comune>Roma</Comune>", "<Provincia>RM</Provincia>", "</CedentePrestatore>",
            "<CessionarioCommittente>", "<Denominazione>Bianchi Spa</Denominazione>", "<Indirizzo>Corso Milano</Indirizzo>",
            "<NumeroCivico>2</NumeroCivico>", "<CAP>20100</CAP>", "<Comune>Milano</Comune>", "<Provincia>MI</Provincia>", "</CessionarioCommittente>",
            "</FatturaElettronicaHeader>", "<FatturaElettronicaBody>",
            "<Data>2024-03-15</Data>", "<Numero>" & numero & "</Numero>", "<ImportoTotaleDocumento>23.20</ImportoTotaleDocumento>",
            "<DatiBeniServizi>"}
        For Each vat In rates
            lines.AddRange({"<DettaglioLinee>", "<Descrizione>Articolo " & vat & "</Descrizione>", "<Quantita>1.00</Quantita>",
                            "<UnitaMisura>PZ</UnitaMisura>", "<PrezzoUnitario>10.00</PrezzoUnitario>", "<PrezzoTotale>10.00</PrezzoTotale>",
                            "<AliquotaIVA>" & vat & ".00</AliquotaIVA>", "</DettaglioLinee>"})
        Next
        For Each vat In rates
            ' Each item's taxable amount is 10.00, so the tax is the rate over ten: 22 gives 2.20
            ' and 10 gives 1.00.
            lines.AddRange({"<DatiRiepilogo>", "<AliquotaIVA>" & vat & ".00</AliquotaIVA>", "<ImponibileImporto>10.00</ImponibileImporto>",
                            "<Imposta>" & (vat / 10).ToString("0.00") & "</Imposta>", "</DatiRiepilogo>"})
        Next
        lines.AddRange({"</DatiBeniServizi>", "</FatturaElettronicaBody>", "</FatturaElettronica>"})
        Return NewFile(name, String.Join(vbCrLf, lines))
    End Function

    Private Function Genera() As String()
        ' Returns one entry per window closed during the click; an empty array means no message
        ' box appeared.
        Return Closing(Sub() form.btnMerge.PerformClick()).Select(Function(box) box.Text).ToArray()
    End Function

    Private Function Sheet(xml As String) As String()
        ' Output is expected beside the invoice with an xls extension and is read as plain text
        ' rows.
        Return File.ReadAllLines(Path.ChangeExtension(xml, "xls"))
    End Function

    <Fact>
    Public Sub GeneraWritesASheetBesideEachListedInvoiceAndSkipsFilesGoneFromDisk()
        Dim first = Invoice("a.xml", 17, 22, 10)
        Dim gone = Invoice("b.xml", 18, 22)
        Dim last = Invoice("c.xml", 19, 4)
        Drop(first, gone, last)
        File.Delete(gone)

        ' The run ends with a single message box that has empty text; the missing file adds no
        ' box.
        Assert.Equal({""}, Genera())

        ' Items fill sheet rows 8 and 9, so the formula sums column E, Imponibile, over them.
        ' Totale Iva 3.2 equals 2.20 plus 1.00 and is written with a point, unlike the
        ' comma-formatted cells.
        Assert.Equal({
            "Forniture Rossi Srl" & vbTab & vbTab & vbTab & "Bianchi Spa",
            "Via Roma 1" & vbTab & vbTab & vbTab & "Corso Milano 2",
            "00100 Roma RM" & vbTab & vbTab & vbTab & "20100 Milano MI",
            "",
            "Fattura n. 17" & vbTab & " del 2024-03-15",
            "",
            "Descrizione" & vbTab & "Quantita'" & vbTab & "UM" & vbTab & "Prezzo" & vbTab & "Imponibile" & vbTab & "Aliquota",
            "Articolo 22" & vbTab & "1,00" & vbTab & "PZ" & vbTab & "10,00" & vbTab & "10,00" & vbTab & "22,00",
            "Articolo 10" & vbTab & "1,00" & vbTab & "PZ" & vbTab & "10,00" & vbTab & "10,00" & vbTab & "10,00",
            "",
            "Riepilogo",
            "% Iva" & vbTab & "Imponibile" & vbTab & "Iva " & vbTab & "Totale Imponibile" & vbTab & "=somma(e8:e9)" & vbTab,
            "22,00" & vbTab & "10,00" & vbTab & "2,20" & vbTab & "Totale Iva" & vbTab & "3.2" & vbTab,
            "10,00" & vbTab & "10,00" & vbTab & "1,00" & vbTab & "Totale Documento" & vbTab & "23,20" & vbTab}, Sheet(first))
        Assert.Contains("Fattura n. 19" & vbTab & " del 2024-03-15", Sheet(last))
        Assert.False(File.Exists(Path.ChangeExtension(gone, "xls")))
    End Sub

    <Fact>
    Public Sub EveryVatRateGetsASummaryRow()
        Dim xml = Invoice("a.xml", 1, 4, 22, 10, 5)
        Drop(xml)

        Genera()

        ' Four items push the summary rows down to index 14: seven heading rows, four items, a
        ' blank, Riepilogo and the column header. The rows follow the order in which the rates
        ' were passed.
        Assert.Equal({"4,00", "22,00", "10,00", "5,00"}, Sheet(xml).Skip(14).Select(Function(row) row.Split(vbTab(0))(0)))
    End Sub

    <Fact>
    Public Sub AnItemWithoutQuantityOrUnitLeavesThoseCellsEmpty()
        Dim xml = Invoice("a.xml", 1, 22, 10)
        ' Cuts Quantita and UnitaMisura from the second item only; the match depends on Invoice
        ' joining elements with CRLF.
        File.WriteAllText(xml, File.ReadAllText(xml).Replace("Articolo 10</Descrizione>" & vbCrLf & "<Quantita>1.00</Quantita>" & vbCrLf & "<UnitaMisura>PZ</UnitaMisura>", "Articolo 10</Descrizione>"))
        Drop(xml)

        Genera()

        ' Index 8 is the second item row; the two missing values leave adjacent tabs.
        Assert.Equal("Articolo 10" & vbTab & vbTab & vbTab & "10,00" & vbTab & "10,00" & vbTab & "10,00", Sheet(xml)(8))
    End Sub

    <Fact>
    Public Sub GeneraWithAnEmptyListOnlyWarns()
        Dim boxes = Genera()

        Assert.Single(boxes)
        Assert.NotEqual("", boxes(0))
    End Sub

    <Fact>
    Public Sub TheFirstErrorIsShownAndStopsTheBatch()
        Dim before = Invoice("a.xml", 1, 22)
        Dim after = Invoice("c.xml", 3, 22)
        ' b.xml has no items and no DatiRiepilogo block, and the merge reports it as an error.
        Drop(before, Invoice("b.xml", 2), after)

        Assert.Equal({"Error!"}, Genera())

        ' a.xml, listed first, is converted before the error; c.xml, after it, is never reached.
        Assert.True(File.Exists(Path.ChangeExtension(before, "xls")))
        Assert.False(File.Exists(Path.ChangeExtension(after, "xls")))
    End Sub
End Class

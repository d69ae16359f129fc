' Lets the user drop XML invoice files onto a list view and converts each listed file into a
' tab-separated text file with an .xls extension next to the source. The drag handlers fill the
' list with each path and its size, and the merge button walks the list and calls fGenera once per
' file. fGenera reads the XML line by line using plain substring matching, so it relies on each
' element sitting on its own line in the expected order. Flags switched on by opening tags and off
' by closing tags decide which party or section the current line belongs to.
Imports System.IO

Public Class Form1

    Private Sub lstFiles_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstFiles.DragDrop

        Dim Files() As String
        Dim sItem As String
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Files = CType(e.Data.GetData(DataFormats.FileDrop), String())

            For Each sItem In Files

                Dim estensione As String
                estensione = My.Computer.FileSystem.GetFileInfo(sItem).Extension

                ' The extension is compared in upper case, so ".xml" and ".Xml" pass. The first
                ' non-XML file ends the whole drop, but files added earlier in the same drop stay
                ' in the list.
                If estensione.ToUpper <> ".XML" Then
                    MsgBox("Attenzione!! Devi selezionare dei file di tipo XML.")
                    Exit Sub
                End If

                Dim dimensione As String
                Dim arrotondata As Decimal

                dimensione = My.Computer.FileSystem.GetFileInfo(sItem).Length
                ' The byte count is stored in a String and converted back to divide by 1024. For
                ' example, 3000 bytes gives 2.9296875, which rounds to 2.93 and is shown as "2.93
                ' kb".
                dimensione = CType(dimensione, Double) / 1024 ' DIMENSIONE IN KB
                arrotondata = Decimal.Round(dimensione, 2, MidpointRounding.AwayFromZero)

                ' The item text holds the full path, which btnMerge_Click later reads back as the
                ' input file. The first subitem holds the size.
                With lstFiles.Items.Add(sItem)
                    .StateImageIndex = 0
                    .SubItems.Add(arrotondata & " kb")
                End With
            Next
        End If
    End Sub

    Private Sub lstFiles_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstFiles.DragEnter
        ' Only file drops get the Copy effect, so other dragged data is refused before
        ' lstFiles_DragDrop runs.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        lstFiles.Items.Clear()
    End Sub

    Private Sub btnMerge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMerge.Click
        If lstFiles.Items.Count <= 0 Then
            MsgBox("Attenzione!! Devi selezionare dei file xml.")
            Exit Sub
        End If

        Dim item As ListViewItem

        'convertire file 
        For Each item In lstFiles.Items
            Try
                ' Paths that no longer exist are skipped without a message. The first exception
                ' from any file stops the batch, but outputs already written for earlier files are
                ' kept.
                If System.IO.File.Exists(item.Text) Then
                    Dim nomeFile As String
                    nomeFile = My.Computer.FileSystem.GetFileInfo(item.Text).Name
                    fGenera(item.Text, nomeFile)
                End If

            Catch ex As System.Exception
                MessageBox.Show(ex.Message, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        Next

        MessageBox.Show("Ok.")
    End Sub


    Private Sub fGenera(ByVal fileXml As String, ByVal fileXls As String)
        Dim sr As StreamReader = New StreamReader(fileXml)

        Dim sr1 As String = ""
        Dim testata As String
        Dim riga As String
        Dim quantita As String = ""
        Dim prezzo As String = ""
        Dim imponibile As String = ""
        Dim iva As String = ""
        Dim um As String = ""

        Dim descrizione As String = ""
        Dim numero As String
        Dim data As String
        Dim imponibileTotale As String

        Dim prv As String
        Dim cap As String
        Dim scit As String
        Dim ind As String
        Dim codfis As String
        Dim codfis2 As String
        Dim civi As String

        Dim testata2 As String
        Dim ind2 As String
        Dim civi2 As String
        Dim cap2 As String
        Dim scit2 As String
        Dim prv2 As String

        Dim prestatore As Boolean
        Dim cesCom As Boolean
        Dim beni As Boolean

        ' The output path is the input path with its extension changed to xls, so it is written
        ' beside the XML file. CreateText overwrites any existing file with that name.
        Dim outFile As StreamWriter = File.CreateText(Path.ChangeExtension(fileXml, "xls"))
        ' The counter starts at 7 and goes up once per written item row. Its final value closes
        ' the sum formula in the summary header.
        Dim ultimaRiga As Integer = 7
        Dim sep As String = vbTab
        Dim cntRiep As Integer = 0
        ' Five rows by three columns hold, for each DatiRiepilogo block, the VAT rate, the taxable
        ' amount and the tax, in that order.
        Dim arrRiep(4, 2)
        Dim totIva As Double = 0

        Dim intb As Object = 0

        Try
            Do
                intb += 1

                If intb = 134 Then
                    intb = intb
                End If

                sr1 = sr.ReadLine()
                'file finito, esci loop 
                If IsNothing(sr1) Then
                    Exit Do
                End If


                If sr1.Contains("CodiceFiscale") Then
                    ' In VB, a String that is still Nothing compares equal to "". The first
                    ' CodiceFiscale line therefore fills codfis, and each later one overwrites
                    ' codfis2.
                    If codfis = "" Then
                        codfis = sr1.Replace("<CodiceFiscale>", "").Replace("</CodiceFiscale>", "")
                    Else
                        codfis2 = sr1.Replace("<CodiceFiscale>", "").Replace("</CodiceFiscale>", "")
                    End If
                End If


                'Nuova fattura: intestazione 
                If sr1.Contains("<Data>") Then
                    ' The invoice number and document total are assumed to be on the next two
                    ' lines. Afterwards sr1 holds the total line, so all the checks below examine
                    ' that line instead of the Data line.
                    data = sr1.Replace("<Data>", "").Replace("</Data>", "")
                    sr1 = sr.ReadLine() 'Leggo il numero della fattura 
                    numero = sr1.Replace("<Numero>", "").Replace("</Numero>", "")
                    sr1 = sr.ReadLine() 'Leggo il prezzo tot 
                    imponibileTotale = sr1.Replace("<ImportoTotaleDocumento>", "").Replace("</ImportoTotaleDocumento>", "")
                    outFile.WriteLine("")
                    outFile.WriteLine("Fattura n. " & numero & sep & " del " & data)
                    outFile.WriteLine("")
                    outFile.WriteLine("Descrizione" & sep & "Quantita'" & sep & "UM" & sep & "Prezzo" & sep & "Imponibile" & sep & "Aliquota")
                End If

                'prendere dati cedente 
                If sr1.Contains("<CedentePrestatore>") Then
                    ' The line that carries the opening tag is itself tested while the flag is
                    ' already set, and the closing line is tested after the flag is cleared.
                    prestatore = True
                End If
                If sr1.Contains("</CedentePrestatore>") Then
                    prestatore = False
                End If

                If sr1.Contains("<CessionarioCommittente>") Then
                    cesCom = True
                End If
                If sr1.Contains("</CessionarioCommittente>") Then
                    cesCom = False
                End If


                ' Both parties use the same tag names, so only the prestatore and cesCom flags
                ' keep seller fields apart from buyer fields. Because matching is by substring,
                ' any line in the section whose text contains a tag name is taken.
                If prestatore Then
                    If sr1.Contains("Denominazione") Then
                        testata = Trim(sr1.Replace("<Denominazione>", "").Replace("</Denominazione>", ""))
                    End If
                    If sr1.Contains("Indirizzo") Then
                        ind = Trim(sr1.Replace("<Indirizzo>", "").Replace("</Indirizzo>", ""))
                    End If
                    If sr1.Contains("NumeroCivico") Then
                        civi = Trim(sr1.Replace("<NumeroCivico>", "").Replace("</NumeroCivico>", ""))
                    End If
                    If sr1.Contains("CAP") Then
                        cap = Trim(sr1.Replace("<CAP>", "").Replace("</CAP>", ""))
                    End If
                    If sr1.Contains("Comune") Then
                        scit = Trim(sr1.Replace("<Comune>", "").Replace("</Comune>", ""))
                    End If
                    If sr1.Contains("Provincia") Then
                        prv = Trim(sr1.Replace("<Provincia>", "").Replace("</Provincia>", ""))
                    End If
                End If


                If cesCom Then
                    If sr1.Contains("Denominazione") Then
                        testata2 = Trim(sr1.Replace("<Denominazione>", "").Replace("</Denominazione>", ""))
                    End If
                    If sr1.Contains("Indirizzo") Then
                        ind2 = Trim(sr1.Replace("<Indirizzo>", "").Replace("</Indirizzo>", ""))
                    End If
                    If sr1.Contains("NumeroCivico") Then
                        civi2 = Trim(sr1.Replace("<NumeroCivico>", "").Replace("</NumeroCivico>", ""))
                    End If
                    If sr1.Contains("CAP") Then
                        cap2 = Trim(sr1.Replace("<CAP>", "").Replace("</CAP>", ""))
                    End If
                    If sr1.Contains("Comune") Then
                        scit2 = Trim(sr1.Replace("<Comune>", "").Replace("</Comune>", ""))
                    End If
                    If sr1.Contains("Provincia") Then
                        prv2 = Trim(sr1.Replace("<Provincia>", "").Replace("</Provincia>", ""))
                    End If
                End If


                ' The three-line header pairs seller and buyer columns. It is written as soon as
                ' the buyer's Provincia is read. Clearing prv2 then stops it from being written
                ' again until another buyer Provincia appears.
                If Not prv2 = "" Then
                    outFile.WriteLine(Trim(testata) & sep & sep & sep & Trim(testata2))
                    outFile.WriteLine(ind & " " & civi & sep & sep & sep & ind2 & " " & civi2)
                    outFile.WriteLine(cap & " " & scit & " " & prv & sep & sep & sep & cap2 & " " & scit2 & " " & prv2)
                    prv2 = ""
                End If


                'prendio inizio del array 
                If sr1.Contains("DatiBeniServizi") Then
                    'inizia array
                    beni = True
                End If
                'prendio fine del array 
                If sr1.Contains("/DatiBeniServizi") Then
                    ' The closing tag also contains "DatiBeniServizi", so on that line the check
                    ' above first sets beni to True and this one then clears it. The order of the
                    ' two checks keeps the flag off from the closing line onward.
                    beni = False
                End If

                'mentre sono nell ararry 
                If beni Then
                    'è una descrizione 
                    If sr1.Contains("Descrizione") Then
                        descrizione = sr1.Replace("<Descrizione>", "").Replace("</Descrizione>", "")
                    End If
                    'è la quantita
                    If sr1.Contains("Quantita") Then
                        quantita = sr1.Replace("<Quantita>", "").Replace("</Quantita>", "")
                    End If
                    'unita misura 
                    If sr1.Contains("UnitaMisura") Then
                        um = sr1.Replace("<UnitaMisura>", "").Replace("</UnitaMisura>", "")
                    End If
                    'è il singolo prezzo
                    If sr1.Contains("PrezzoUnitario") Then
                        prezzo = sr1.Replace("<PrezzoUnitario>", "").Replace("</PrezzoUnitario>", "")
                    End If
                    'è l'imponibile 
                    If sr1.Contains("PrezzoTotale") Then
                        imponibile = sr1.Replace("<PrezzoTotale>", "").Replace("</PrezzoTotale>", "")
                    End If
                    'è l'aliquota
                    If sr1.Contains("AliquotaIVA") Then
                        iva = sr1.Replace("<AliquotaIVA>", "").Replace("</AliquotaIVA>", "")
                    End If

                    'stampare riga 
                    If Not iva = "" Then
                        ' A row is written only when AliquotaIVA is read, so the other fields of
                        ' an item must come before it. Dots become commas to match the comma
                        ' decimal separator expected in the spreadsheet.
                        outFile.WriteLine(descrizione & sep & quantita.Replace(".", ",") & sep & um & sep & prezzo.Replace(".", ",") & sep & imponibile.Replace(".", ",") & sep & iva.Replace(".", ","))
                        ultimaRiga += 1
                        ' Only iva, quantita and um are cleared. A later item that lacks
                        ' Descrizione, PrezzoUnitario or PrezzoTotale repeats the previous item's
                        ' value.
                        iva = ""
                        quantita = ""
                        um = ""
                    End If
                End If

                If sr1.Contains("<DatiRiepilogo>") Then
                    ' The next three lines are read here and assumed to be AliquotaIVA,
                    ' ImponibileImporto and Imposta. Because they are consumed inside this pass,
                    ' the summary's AliquotaIVA never reaches the item checks above.
                    sr1 = sr.ReadLine()
                    arrRiep(cntRiep, 0) = sr1.Replace("<AliquotaIVA>", "").Replace("</AliquotaIVA>", "")
                    sr1 = sr.ReadLine()
                    arrRiep(cntRiep, 1) = sr1.Replace("<ImponibileImporto>", "").Replace("</ImponibileImporto>", "")
                    sr1 = sr.ReadLine()
                    arrRiep(cntRiep, 2) = sr1.Replace("<Imposta>", "").Replace("</Imposta>", "")
                    ' Val always reads a dot as the decimal separator, whatever the culture. For
                    ' example, "22.00" adds 22 to totIva.
                    totIva += Val(arrRiep(cntRiep, 2))
                    cntRiep += 1

                End If

            Loop While Not sr1 Is Nothing


            outFile.WriteLine("")
            outFile.WriteLine("Riepilogo")
            ' The header row carries a sum formula over column E starting at row 8. With three
            ' items, ultimaRiga is 10 and the cell reads "=somma(e8:e10)".
            outFile.WriteLine("% Iva" & sep & "Imponibile" & sep & "Iva " & sep & "Totale Imponibile" & sep & "=somma(e8:e" & ultimaRiga & ")" & sep & "")

            ' GetUpperBound(0) is 4, so all five slots are visited. Row 0 also carries the VAT
            ' total, row 1 the document total, and rows beyond 1 carry no extra columns.
            For xx = 0 To arrRiep.GetUpperBound(0)
                If xx = 0 Then
                    ' Row 0 is written unconditionally. Without any DatiRiepilogo block, Replace on
                    ' Nothing throws, and the caller shows the error and stops the batch.
                    outFile.WriteLine(arrRiep(xx, 0).Replace(".", ",") & sep & arrRiep(xx, 1).Replace(".", ",") & sep & arrRiep(xx, 2).Replace(".", ",") & sep & "Totale Iva" & sep & totIva & sep & "")
                End If
                ' This row is printed only when a second summary block was read. imponibileTotale
                ' comes from the last ImportoTotaleDocumento line seen.
                If xx = 1 And Not IsNothing(arrRiep(xx, 0)) Then
                    outFile.WriteLine(arrRiep(xx, 0).Replace(".", ",") & sep & arrRiep(xx, 1).Replace(".", ",") & sep & arrRiep(xx, 2).Replace(".", ",") & sep & "Totale Documento" & sep & imponibileTotale.Replace(".", ",") & sep & "")
                End If
                If xx > 1 Then
                    If Not IsNothing(arrRiep(xx, 0)) Then outFile.WriteLine(arrRiep(xx, 0).Replace(".", ",") & sep & arrRiep(xx, 1).Replace(".", ",") & sep & arrRiep(xx, 2).Replace(".", ",") & sep & "" & sep & "" & sep & "")
                End If
            Next

        Finally
            ' Both streams are closed whether or not an exception occurred. The exception itself
            ' still reaches btnMerge_Click.
            sr.Close()
            outFile.Close()
        End Try
        ' The file opens only after a conversion that completed without an exception, using the
        ' application associated with the xls extension.
        If CkApri.Checked Then Process.Start(Path.ChangeExtension(fileXml, "xls")) 'Apro il file excel 

    End Sub


    'per cancellare dati lista 
    Private Sub lstFiles_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstFiles.KeyDown
        If e.KeyData = Keys.Delete Then
            Dim item As ListViewItem
            Dim cnt As Integer
            For Each item In lstFiles.SelectedItems
                Me.lstFiles.SelectedItems(cnt).Remove()
            Next
        End If
    End Sub

    Private Function fGeneraAnagrafiche() As List(Of String)

    End Function

    Private Sub lstFiles_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstFiles.SelectedIndexChanged

    End Sub
End Class

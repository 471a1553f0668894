' Builds reports from a folder of NFC-e XML files (model 65) and passes the same files to the
' business layer for correction. btnSelecionarPasta fills txtCaminho, and both btnGerar and the
' backXML worker read the folder from there. btnGerar draws one PDF row per note, adding database
' status fields from NFCeBLL. It also sums product values per CST, stores each row through
' InsereRelatorioNFCE, then saves and opens the PDF. The worker turns each file into an NFCeType
' with item and payment lists for CorrigeVendaNFCe, or with no folder regenerates keys for pending
' contingency records. It signals the progress bar with codes -2 (set maximum) and -1 (add
' UserState).
Imports System.ComponentModel
Imports BLL
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports Types
Imports Types.NFe
Public Class frmrelatorioXML
    ''' <summary>
    ''' Cancelling the dialog leaves txtCaminho as it was, so an earlier folder choice stays in
    ''' effect.
    ''' </summary>
    Private Sub btnSelecionarPasta_Click(sender As Object, e As EventArgs) Handles btnSelecionarPasta.Click
        Dim resultado As DialogResult = FolderBrowserDialog1.ShowDialog()

        If resultado = DialogResult.OK Then
            txtCaminho.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Uses company 1 for NFCeBLL, whereas the correction worker uses empresaGlobal.
    ''' </summary>
    Private Sub btnGerar_Click(sender As Object, e As EventArgs) Handles btnGerar.Click
        Dim empbll As New empresaBLL
        Dim nfeBLL As New NFCeBLL(empbll.selecionaempresa(1))
        Dim cfgBLL As New ConfigBLL
        ' The table is ensured and then emptied before the path is checked, so clicking with an
        ' empty path still clears earlier report rows.
        cfgBLL.CriarTableNFCE()
        nfeBLL.LimpaRelatorioNFCE()
        If txtCaminho.Text <> "" Then
            ' GetFiles without a search option lists only the folder's top level, in no guaranteed
            ' order, so row order follows the file system.
            Dim xmls As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(txtCaminho.Text)
            Dim xttNFE As XmlDocument = New System.Xml.XmlDocument
            ' Vertical position in points of the next row; the header sits at 0 and each row adds
            ' 12.
            Dim wTellY As Integer = 12
            ' Holds anonymous {cst, valor, qtd} objects; being typed as Object, their members are
            ' reached by late binding.
            Dim listaCst As New List(Of Object)
            Dim pdfDoc As New PdfSharp.Pdf.PdfDocument
            pdfDoc.Info.Author = "Taltatix Sistemas"
            pdfDoc.Info.CreationDate = Date.Now
            Dim oPage As PdfSharp.Pdf.PdfPage = pdfDoc.AddPage
            Dim oGraphics As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(oPage)
            Dim oFont As New PdfSharp.Drawing.XFont("Verdana", 6, PdfSharp.Drawing.XFontStyle.Bold)
            ' Rows drawn on the current page; at 65 a new page starts.
            Dim linhas As Integer = 0
            oGraphics.DrawString("DATA", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(5, 0, 50, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
            oGraphics.DrawString("CHAVE", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(60, 0, 250, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
            oGraphics.DrawString("SERIE", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(250, 0, 80, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
            oGraphics.DrawString("COO", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(300, 0, 50, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
            oGraphics.DrawString("VALOR", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(350, 0, 60, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
            oGraphics.DrawString("IDNFCE", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(400, 0, 60, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
            oGraphics.DrawString("IDUDATA", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(450, 0, 60, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
            oGraphics.DrawString("ENVIO", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(490, 0, 60, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
            oGraphics.DrawString("CANCELAMENTO", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(535, 0, 60, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
            Dim totalvaloraux As Decimal
            For Each _xml As String In xmls
                ' Replace is case-sensitive, so a name ending in ".XML" keeps its extension and
                ' then fails to match a key in the lookup below.
                Dim namearq As String = (Path.GetFileName(_xml)).Replace(".xml", "")
                Dim nfce As New NFCeType
                ' The lookup runs for every file, including non-XML ones, before the extension
                ' test.
                nfce = nfeBLL.selecionar(filtroId.chave, 0, namearq)
                If Path.GetExtension(_xml).ToUpper = ".XML" Then
                    ' The one XmlDocument is reused; Load discards the previous file's content.
                    xttNFE.Load(_xml)
                    ' Files without a model, such as event files, are skipped.
                    If xttNFE.GetElementsByTagName("mod").Item(0)?.InnerText = "65" Then
                        ' Parses dhEmi, formats it with the current culture and keeps the first
                        ' ten characters, which is the date part when the short date format is ten
                        ' characters long.
                        Dim _data As String = Mid(CDate(xttNFE.GetElementsByTagName("dhEmi").Item(0).InnerText).ToString, 1, 10)
                        Dim _valor As String = xttNFE.GetElementsByTagName("vNF").Item(0).InnerText
                        Dim _serie As String = xttNFE.GetElementsByTagName("serie").Item(0).InnerText
                        Dim _coo As String = xttNFE.GetElementsByTagName("nNF").Item(0).InnerText

                        oGraphics.DrawString(_data & " ", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(5, wTellY, 50, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                        oGraphics.DrawString(namearq & " ", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(60, wTellY, 250, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                        oGraphics.DrawString(_serie & " ", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(250, wTellY, 80, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                        oGraphics.DrawString(_coo & " ", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(300, wTellY, 50, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                        oGraphics.DrawString(_valor, oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(350, wTellY, 60, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                        ' The four database columns are drawn only when the lookup found a record;
                        ' otherwise they stay blank on that row.
                        If Not IsNothing(nfce.idNfce) Then
                            oGraphics.DrawString(nfce.idNfce, oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(400, wTellY, 60, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                            oGraphics.DrawString(nfce.idudata, oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(450, wTellY, 60, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                            oGraphics.DrawString(nfce.statusEnvio, oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(490, wTellY, 60, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                            oGraphics.DrawString(IIf(nfce.statusCancelamento.Length = 0, "N", nfce.statusCancelamento), oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(535, wTellY, 60, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                        End If
                        ' vNF uses a dot as decimal separator, so the invariant culture reads
                        ' "12.50" as 12.5, and the Double is widened into the Decimal total.
                        totalvaloraux = totalvaloraux + Convert.ToDouble(_valor, System.Globalization.CultureInfo.InvariantCulture)
                        wTellY += 12
                        linhas += 1
                        ' 65 rows at 12 points from y=12 put the last row at 12 + 64*12 = 780, and
                        ' the next one starts a fresh page with the header redrawn.
                        If linhas = 65 Then
                            ' Later drawing, including the CST summary and the total, goes to this
                            ' newest page; oPage still refers to the first page and is only read
                            ' for its size.
                            oGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(pdfDoc.AddPage)
                            oGraphics.DrawString("DATA", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(5, 0, 50, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                            oGraphics.DrawString("CHAVE", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(60, 0, 250, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                            oGraphics.DrawString("SERIE", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(250, 0, 80, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                            oGraphics.DrawString("COO", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(300, 0, 50, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                            oGraphics.DrawString("VALOR", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(350, 0, 60, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                            oGraphics.DrawString("IDNFCE", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(400, 0, 60, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                            oGraphics.DrawString("IDUDATA", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(450, 0, 60, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                            oGraphics.DrawString("ENVIO", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(490, 0, 60, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                            oGraphics.DrawString("CANCELAMENTO", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(535, 0, 60, 100), PdfSharp.Drawing.XStringFormats.TopCenter)
                            wTellY = 12
                            linhas = 0
                        End If
                        ' CST is read at index 0, 3, 6… and paired with vProd at index 0, 1, 2…,
                        ' which lines up when each item carries exactly three CST elements in
                        ' document order.
                        Dim nCstTemp As Integer = 0
                        Dim nValorTemp As Integer = 0
                        While Not IsNothing(xttNFE.GetElementsByTagName("CST").Item(nCstTemp))
                            ' Initializers fix the types as Integer, Double and Integer, so the
                            ' strings assigned below are converted on assignment.
                            Dim cstTemp = New With {.cst = 0, .valor = 0.0, .qtd = 1}
                            cstTemp.cst = xttNFE.GetElementsByTagName("CST").Item(nCstTemp).InnerText
                            ' The dot becomes a comma, so the conversion to Double reads "10.00"
                            ' as 10 under a culture whose decimal separator is a comma.
                            cstTemp.valor = xttNFE.GetElementsByTagName("vProd").Item(nValorTemp).InnerText.Replace(".", ",")
                            ' Groups by CST: two items with CST 00 worth 10 and 5 give one entry
                            ' with valor 15 and qtd 2; a new CST enters with qtd 1.
                            If listaCst.Where(Function(x) x.cst = cstTemp.cst).Count > 0 Then
                                listaCst.Where(Function(x) x.cst = cstTemp.cst).First.valor += cstTemp.valor
                                listaCst.Where(Function(x) x.cst = cstTemp.cst).First.qtd += 1
                            Else
                                listaCst.Add(cstTemp)
                            End If
                            nCstTemp += 3
                            nValorTemp += 1
                        End While


                        ' Anonymous object with typed fields, so serie and coo are converted to
                        ' Integer on assignment before the row is written to the report table.
                        Dim relatorioNFCE = New With {.data = "", .chave = "", .serie = 0, .coo = 0, .valor = 0.0, .idnfce = 0, .idudata = 0, .statusenvio = "", .statuscancelamento = ""}
                        relatorioNFCE.data = _data
                        relatorioNFCE.chave = namearq
                        relatorioNFCE.serie = _serie
                        relatorioNFCE.coo = _coo
                        ' Same comma swap as the CST values, so CDec depends on a comma-decimal
                        ' current culture.
                        relatorioNFCE.valor = CDec(_valor.Replace(".", ","))
                        ' When the lookup found no record, these fields are copied from the object
                        ' as returned.
                        relatorioNFCE.idnfce = nfce.idNfce
                        relatorioNFCE.idudata = nfce.idudata
                        relatorioNFCE.statusenvio = nfce.statusEnvio
                        relatorioNFCE.statuscancelamento = nfce.statusCancelamento
                        nfeBLL.InsereRelatorioNFCE(relatorioNFCE)
                    End If
                End If
            Next
            ' Each summary line goes 12 points below the previous one, starting 12 below wTellY;
            ' IndexOf finds the entry by reference, giving positions 1, 2, 3…
            If listaCst.Count > 0 Then
                For Each lcst In listaCst
                    oGraphics.DrawString("CST" & lcst.cst & " - " & FormatCurrency(lcst.valor, 2) & " - Qtd: " & lcst.qtd.ToString.Trim, oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(-20, wTellY + ((listaCst.IndexOf(lcst) + 1) * 12), oPage.Width.Point, oPage.Height.Point), PdfSharp.Drawing.XStringFormats.TopCenter)
                Next
            End If
            wTellY += 12
            ' The total sits at a fixed y of 820 on the last page, whatever the number of rows
            ' above it.
            oGraphics.DrawString("TOTAL--------------------------------------------------------- ", oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(0, 820, oPage.Width.Point, oPage.Height.Point), PdfSharp.Drawing.XStringFormats.TopCenter)
            oGraphics.DrawString(totalvaloraux, oFont, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(220, 820, oPage.Width.Point, oPage.Height.Point), PdfSharp.Drawing.XStringFormats.TopCenter)
            ' Process.Start on a file path opens it in the viewer associated with PDF files.
            pdfDoc.Save("C:\taltatix\Relatorio.PDF")
            Process.Start("C:\taltatix\Relatorio.PDF")

        Else
            MsgBox("Favor selecionar caminho dos Arquivos XML!", MsgBoxStyle.Information)
        End If

    End Sub


    Private Sub Label9_Click(sender As Object, e As EventArgs) Handles Label9.Click
    End Sub

    Private Sub txtCaminho_TextChanged(sender As Object, e As EventArgs) Handles txtCaminho.TextChanged
    End Sub

    ''' <summary>
    ''' RunWorkerAsync throws InvalidOperationException if the worker is still running from an
    ''' earlier click.
    ''' </summary>
    Private Sub btnCorrigeXML_Click(sender As Object, e As EventArgs) Handles btnCorrigeXML.Click
        backXML.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Runs on a worker thread. With a folder it rebuilds sales from XML files; without one, and
    ''' with chkemContingencia checked, it regenerates keys for pending database records.
    ''' </summary>
    Private Sub backXML_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs) Handles backXML.DoWork
        Dim backgroundThread As BackgroundWorker = DirectCast(sender, BackgroundWorker)
        If txtCaminho.Text <> "" Then
            Dim xmls As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(txtCaminho.Text)
            Dim xttNFE As XmlDocument = New XmlDocument
            Dim corrigidos As Integer = 0
            Dim bllNfce As New NFCeBLL(empresaGlobal)
            For Each arqxml As String In xmls
                Dim itens As New List(Of itemType)
                Dim nota As New NFCeType
                Dim formpgtoList As New List(Of pgtoCupom)
                ' Sends -2 with the total file count, non-XML files included, so the bar's maximum
                ' is the file count even if fewer files get corrected.
                backgroundThread.ReportProgress(-2, xmls.Count)

                If Path.GetExtension(arqxml).ToUpper = ".XML" Then
                    xttNFE.Load(arqxml)
                    If xttNFE.GetElementsByTagName("mod").Item(0)?.InnerText = "65" Then
                        ' The contingency entry time, when present, takes precedence over the
                        ' emission time as the note date.
                        If xttNFE.GetElementsByTagName("dhCont").Count > 0 Then
                            nota.data = xttNFE.GetElementsByTagName("dhCont").Item(0).InnerText
                        Else
                            nota.data = xttNFE.GetElementsByTagName("dhEmi").Item(0).InnerText
                        End If
                        ' The comma swap prepares these decimal strings for conversion under a
                        ' comma-decimal culture.
                        nota.venda = Replace(xttNFE.GetElementsByTagName("vNF").Item(0).InnerText, ".", ",")
                        nota.serieNfce = CInt(xttNFE.GetElementsByTagName("serie").Item(0).InnerText)
                        nota.numNfce = CInt(xttNFE.GetElementsByTagName("nNF").Item(0).InnerText)
                        ' The key is the infNFe Id attribute with its "NFe" prefix removed.
                        nota.chave = Replace(xttNFE.GetElementsByTagName("infNFe").Item(0).Attributes.GetNamedItem("Id").Value, "NFe", "")
                        ' nProt exists only in files holding an authorization protocol; its value
                        ' fills both protocolo and recibo.
                        If xttNFE.GetElementsByTagName("nProt").Count > 0 Then
                            nota.protocolo = xttNFE.GetElementsByTagName("nProt").Item(0).InnerText
                            nota.recibo = xttNFE.GetElementsByTagName("nProt").Item(0).InnerText
                        End If
                        nota.arquivo = arqxml
                        Dim xmlString As String = xttNFE.OuterXml
                        ' The whole document is kept as UTF-8 bytes in the note.
                        Dim xmlbyte As Byte() = System.Text.Encoding.UTF8.GetBytes(xmlString)
                        nota.xml = xmlbyte
                        For Each linha In xttNFE.GetElementsByTagName("prod")
                            Dim item As New itemType
                            ' Only items whose product code is above zero, or not a number, get
                            ' their fields filled, but every prod element still adds an item.
                            If Not IsNumeric(linha.GetElementsByTagName("cProd").Item(0).InnerText) OrElse linha.GetElementsByTagName("cProd").Item(0).InnerText > 0 Then
                                item.prod.codigo = linha.GetElementsByTagName("cProd").Item(0).InnerText
                                item.qtd = Replace(linha.GetElementsByTagName("qCom").Item(0).InnerText, ".", ",")
                                item.valorreal = Replace(linha.GetElementsByTagName("vUnCom").Item(0).InnerText, ".", ",")
                                item.valor = Replace(linha.GetElementsByTagName("vProd").Item(0).InnerText, ".", ",")
                            End If
                            itens.Add(item)

                        Next
                        ' One payment for each detPag of the pag group.
                        For Each linha In xttNFE.GetElementsByTagName("detPag")
                            Dim formpgto As New pgtoCupom
                            ' The string tPag is compared with 0 through late binding; a
                            ' non-numeric value raises InvalidCastException, and a zero leaves an
                            ' empty payment that is still added.
                            If linha.GetElementsByTagName("tPag").Item(0).InnerText > 0 Then
                                formpgto.nome = linha.GetElementsByTagName("tPag").Item(0).InnerText
                                formpgto.valor = Replace(linha.GetElementsByTagName("vPag").Item(0).InnerText, ".", ",")
                            End If
                            formpgtoList.Add(formpgto)
                        Next
                        ' The two branches differ only in the last argument, which carries
                        ' chkInsereXML's state; each True result counts as one correction and
                        ' moves the bar by 1.
                        If chkInsereXML.Checked Then
                            Dim CorrigirXML As Boolean = bllNfce.CorrigeVendaNFCe(itens, nota, formpgtoList, empresaGlobal, True)
                            If CorrigirXML Then
                                corrigidos += 1
                                backgroundThread.ReportProgress(-1, 1)

                            End If
                        Else
                            Dim CorrigirXML As Boolean = bllNfce.CorrigeVendaNFCe(itens, nota, formpgtoList, empresaGlobal, False)
                            If CorrigirXML Then
                                corrigidos += 1
                                backgroundThread.ReportProgress(-1, 1)
                            End If
                        End If


                    End If
                End If
            Next
        Else
            ' Without a folder, records come from the database instead of files.
            If chkemContingencia.Checked Then
                Dim nfceList As New List(Of NFCeType)
                Dim bllNfce As New NFCeBLL(empresaGlobal)
                nfceList = bllNfce.selecionarNFCPendenteConciliacao(empresaGlobal, True)
                backgroundThread.ReportProgress(-2, nfceList.Count)
                For Each item In nfceList
                    ' Only records without a key are rebuilt; others are counted in the maximum
                    ' but never move the bar.
                    If item.chave.Length = 0 Then
                        Dim aux As Boolean = item.emissaoAux.Equals("S")
                        Dim vChave = ""
                        Dim cnf = ""
                        Dim cDV = ""

                        ' The note gets a new number for its series before cnf is built from it.
                        item.numNfce = bllNfce.PegarNumnfce(item.serieNfce)
                        ' cnf is the current year times the invoice number, passed to
                        ' funcoes.completa with "0" as fill, length 8 and "L".
                        cnf = BLL.funcoes.completa((Now.Year * item.numNfce), "0"c, 8, "L")

                        ' The emission type is 9 when the record is flagged as contingency ("S")
                        ' and 1 otherwise; the check digit from calculaDV is appended to form the
                        ' full key.
                        vChave = frmPrincipal.geraChave(cnf, item.numNfce, item.serieNfce, empresaGlobal, item.data, IIf(item.emContingencia.Equals("S"), 9, 1), aux)
                        cDV = frmPrincipal.calculaDV(vChave)
                        vChave = vChave & cDV
                        item.chave = vChave

                        ' Only a non-empty key is saved, and each save moves the bar by 1.
                        If item.chave.Length > 0 Then
                            bllNfce.CorrigeEmContingencia(item)
                            backgroundThread.ReportProgress(-1, 1)
                        End If
                    End If
                Next
            Else
                MsgBox("Favor selecionar o caminho com os arquivos XMl.", MsgBoxStyle.Information)

            End If
        End If
    End Sub

    ''' <summary>
    ''' ProgressPercentage carries a command code, not a percentage. Increments happen at most once
    ''' per file or record, so Value never exceeds the maximum set by -2.
    ''' </summary>
    Private Sub backXML_ProgressChanged(sender As Object, e As ComponentModel.ProgressChangedEventArgs) Handles backXML.ProgressChanged
        If e.ProgressPercentage = -2 Then
            progressbar.Maximum = e.UserState
        End If
        If e.ProgressPercentage = -1 Then
            progressbar.Value += e.UserState
        End If
    End Sub

    ''' <summary>
    ''' Exceptions thrown in DoWork arrive here as e.Error; "Concluido!" shows even when nothing was
    ''' corrected, and the bar resets in both cases.
    ''' </summary>
    Private Sub backXML_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles backXML.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            MsgBox("Erro ao corrigir XMLs. Detalhes: " & e.Error.Message, MsgBoxStyle.Critical)
        Else
            MsgBox("Concluido!", MsgBoxStyle.Information)
        End If
        progressbar.Value = 0
    End Sub
End Class

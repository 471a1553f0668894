Imports System.Drawing
Imports System.Drawing.Printing
Imports PdfSharp.Drawing
Imports QRCoder

''' <summary>
''' DANFE da NFC-e e comprovante de cancelamento em bobina de 80 mm: impressos com PrintDocument
''' na impressora da configuração ou gravados em PDF (\NFCE\PDF\chave.PDF), pelo mesmo desenho.
''' </summary>
Public Class impressoraBLL
    Private Const FONTE As String = "Verdana"
    ''' <summary>
    ''' Width in points of an 80 mm roll: 80 / 25.4 × 72 ≈ 226.77. MARGEM applies on every side, so
    ''' text gets 226.77 − 16 = 210.77 points.
    ''' </summary>
    Private Const LARGURA As Double = 226.77, MARGEM As Double = 8
    Private empresa As empresaType

    ''' <summary>
    ''' Uma linha do cupom: texto à esquerda ou centralizado e, opcionalmente, outro à direita.
    ''' </summary>
    Private Class Linha
        ''' <summary>
        ''' Texto may be Nothing on a right-only line, and desenhar treats it as an empty string.
        ''' </summary>
        Public Texto, Direita As String
        ''' <summary>
        ''' Tamanho is the font size in points and also sets the row height (1.4 × size) and the
        ''' wrap width.
        ''' </summary>
        Public Tamanho As Double = 7, Negrito, Centro As Boolean
    End Class

    Public Sub New(empresa As empresaType)
        Me.empresa = empresa
    End Sub

    ''' <summary>
    ''' Imprime a DANFE ou, com pdf, grava o PDF. Devolve False quando a impressora não existe ou
    ''' a impressão falha.
    ''' </summary>
    Public Function imprimirDANF(nfce As NFCeType, empresa As empresaType, config As configType, url As String, urlQrCode As String, pdf As Boolean) As Boolean
        ' Built without the cancellation flag, so conteudo leaves out the access key; the key is
        ' appended below in grouped form.
        Dim linhas = conteudo(nfce, empresa, False)
        linhas.Add(New Linha With {.Texto = "Consulte pela Chave de Acesso em", .Centro = True, .Negrito = True})
        linhas.Add(New Linha With {.Texto = url, .Centro = True, .Tamanho = 6})
        ' Splits the key into 11 blocks of 4 characters with Mid (positions 1–4, 5–8, … 41–44),
        ' covering a 44-character access key; a shorter key just yields shorter or empty blocks.
        linhas.Add(New Linha With {.Texto = String.Join(" ", Enumerable.Range(0, 11).Select(Function(i) Mid(nfce.chave, i * 4 + 1, 4))), .Centro = True})
        ' The QR payload comes from NFCeBLL, and ModuleMatrix is the grid of dark/light modules
        ' that desenhar scales to 120 points.
        Dim qr = New QRCodeGenerator().CreateQrCode(New NFCeBLL(empresa).retornaSringQrCode(nfce, urlQrCode, config), QRCodeGenerator.ECCLevel.M).ModuleMatrix
        ' The PDF branch returns True without looking at the printer, and errors while saving are
        ' not caught here.
        If pdf Then
            gravarPdf(linhas, qr, DiretorioAplicativo() & "\NFCE\PDF\" & nfce.chave & ".PDF")
            Return True
        End If
        ' Any printing exception is reported as False, the same result as a missing printer.
        Try
            Return imprimir(linhas, qr, config.impressora, "DANFE NFCe " & nfce.numNfce)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Imprime o comprovante de cancelamento: os dados da nota com "CANCELADA", o protocolo e o
    ''' motivo do cancelamento.
    ''' </summary>
    Public Sub imprimirCancelamentoDANF(nfce As NFCeType, empresa As empresaType, config As configType)
        ' No QR code is drawn for cancellations (qr is Nothing), and conteudo adds the full key
        ' line.
        Dim linhas = conteudo(nfce, empresa, True)
        ' Inserted at index 0 so the heading comes before the issuer name.
        linhas.Insert(0, New Linha With {.Texto = "NFC-e CANCELADA", .Centro = True, .Negrito = True, .Tamanho = 10})
        linhas.Add(New Linha With {.Texto = "CANCELADA", .Centro = True, .Negrito = True, .Tamanho = 10})
        linhas.Add(New Linha With {.Texto = "Protocolo de cancelamento: " & nfce.protocoloCancelamento, .Centro = True})
        linhas.Add(New Linha With {.Texto = "Motivo: " & nfce.motivoCancelamento, .Centro = True})
        ' Unlike imprimirDANF, a missing printer raises an exception here, and print errors are
        ' not caught.
        If Not imprimir(linhas, Nothing, config.impressora, "Cancelamento NFCe " & nfce.numNfce) Then
            Throw New Exception("Impressora " & config.impressora & " não encontrada.")
        End If
    End Sub

    ''' <summary>
    ''' Emitente (a loja auxiliar quando a nota é dela), itens, totais, pagamentos, consumidor,
    ''' número, série, chave e protocolo (ou o aviso de contingência) da nota.
    ''' </summary>
    Private Function conteudo(nfce As NFCeType, empresa As empresaType, cancelamento As Boolean) As List(Of Linha)
        ' The machine's company is the default issuer; a note from an auxiliary store replaces
        ' these three values and the address.
        Dim nome = empresa.nome, cnpj = empresa.cnpj, ie = empresa.ie
        Dim endereco = empresa.endereco & ", " & empresa.numero & " - " & empresa.bairro & " - " & empresa.cidade & "/" & empresa.estado
        If nfce.emissaoAux = "S" Then
            Dim loja = New lojaBLL().selecionaLoja()
            ' Only an exact trimmed match with store 3's CNPJ selects store 3; any other value,
            ' including an empty one, prints store 2's data.
            If nfce.cnpjAuxiliar.Trim <> "" AndAlso nfce.cnpjAuxiliar.Trim = loja.CNPJAUX3 Then
                nome = loja.NomeAux3 : cnpj = loja.CNPJAUX3 : ie = loja.IEAux3
                endereco = loja.EnderecoAux3 & ", " & loja.NumeroAux3 & " - " & loja.BairroAux3 & " - " & loja.CidadeAux3 & "/" & loja.UFAux3
            Else
                nome = loja.NomeAux : cnpj = loja.CNPJAUX : ie = loja.IEAux
                endereco = loja.EnderecoAux & ", " & loja.NumeroAux & " - " & loja.BairroAux & " - " & loja.CidadeAux & "/" & loja.UFAux
            End If
        End If
        ' venda is declared as Object, and an entregaType also fits here because it inherits
        ' PreVendaType.
        Dim venda As PreVendaType = nfce.venda
        ' Loaded once so that each payment code can be mapped to its description below.
        Dim formas = New formaPgtoBLL().selecionaFormas()
        Dim l As New List(Of Linha) From {
            New Linha With {.Texto = nome, .Centro = True, .Negrito = True, .Tamanho = 8},
            New Linha With {.Texto = "CNPJ: " & Format(CDbl("0" & cnpj), "00\.000\.000\/0000\-00") & "  IE: " & ie, .Centro = True},
            New Linha With {.Texto = endereco, .Centro = True},
            New Linha With {.Texto = "Documento Auxiliar da Nota Fiscal de Consumidor Eletrônica", .Centro = True, .Negrito = True},
            New Linha With {.Texto = "Código Descrição", .Direita = "Qtde x Vl.Unit = Vl.Total", .Negrito = True}}
        ' Each item takes two rows: code and description, then the quantity × price = total
        ' right-aligned.
        For Each item In venda.itens
            l.Add(New Linha With {.Texto = item.prod.codigo & " " & item.prod.descricao})
            ' "0.###" drops trailing zeros, so 2 prints as "2" and 1.5 as "1.5"; prices use two
            ' decimals in the current culture.
            l.Add(New Linha With {.Direita = Format(item.qtd, "0.###") & " " & item.prod.unidade & " x " & FormatNumber(item.valorreal, 2) & " = " & FormatNumber(item.valor, 2)})
        Next
        l.Add(New Linha With {.Texto = "Qtde. total de itens", .Direita = venda.itens.Count.ToString})
        ' The gross total is the sum of item totals, while the amount due below comes from
        ' venda.valor rather than from this sum.
        l.Add(New Linha With {.Texto = "Valor total R$", .Direita = FormatNumber(venda.itens.Sum(Function(i) i.valor), 2)})
        If venda.desconto > 0 Then l.Add(New Linha With {.Texto = "Desconto R$", .Direita = FormatNumber(venda.desconto, 2)})
        l.Add(New Linha With {.Texto = "Valor a Pagar R$", .Direita = FormatNumber(venda.valor, 2), .Negrito = True})
        l.Add(New Linha With {.Texto = "FORMA PAGAMENTO", .Direita = "VALOR PAGO R$", .Negrito = True})
        For Each pgto In venda.pagamentos
            ' Payments store the tPag code in nome, and an unknown code is printed as it is.
            Dim forma = formas.FirstOrDefault(Function(f) f.tPag = pgto.nome)
            l.Add(New Linha With {.Texto = If(forma Is Nothing, pgto.nome, forma.descricao), .Direita = FormatNumber(pgto.valor, 2)})
        Next
        ' In VB an empty or Nothing CPF compares equal to "", so both print as unidentified.
        l.Add(New Linha With {.Texto = If(venda.cpfCliente = "", "CONSUMIDOR NÃO IDENTIFICADO", "CONSUMIDOR CPF: " & venda.cpfCliente), .Centro = True, .Negrito = True})
        ' The number is padded to 9 digits and the series to 3, so number 123 in series 1 prints
        ' as 000000123 and 001.
        l.Add(New Linha With {.Texto = "NFC-e nº " & Format(nfce.numNfce, "000000000") & " Série " & Format(nfce.serieNfce, "000") & " " & nfce.data.ToString("dd/MM/yyyy HH:mm:ss"), .Centro = True, .Negrito = True})
        If nfce.tpAmbNfce = 2 Then l.Add(New Linha With {.Texto = "EMITIDA EM AMBIENTE DE HOMOLOGAÇÃO - SEM VALOR FISCAL", .Centro = True, .Negrito = True})
        ' A contingency note has no protocol yet, so the notice replaces the authorization lines.
        If nfce.emContingencia = "S" Then
            l.Add(New Linha With {.Texto = "EMITIDA EM CONTINGÊNCIA", .Centro = True, .Negrito = True, .Tamanho = 9})
            l.Add(New Linha With {.Texto = "Pendente de autorização", .Centro = True})
        Else
            l.Add(New Linha With {.Texto = "Protocolo de autorização: " & nfce.protocolo, .Centro = True})
            ' The authorization date shown is the note's own data value.
            l.Add(New Linha With {.Texto = "Data de autorização: " & nfce.data.ToString("dd/MM/yyyy HH:mm:ss"), .Centro = True})
        End If
        ' Only the cancellation receipt prints the key in full here; the DANFE prints it grouped
        ' after conteudo returns.
        If cancelamento Then l.Add(New Linha With {.Texto = "Chave de acesso: " & nfce.chave, .Centro = True})
        Return l
    End Function

    ''' <summary>
    ''' Desenha as linhas, quebrando as longas, e o QR Code abaixo delas; devolve a altura usada.
    ''' escreve recebe texto, y, tamanho, negrito e alinhamento (0 esquerda, 1 centro, 2 direita).
    ''' </summary>
    Private Function desenhar(linhas As List(Of Linha), qr As List(Of BitArray), escreve As Action(Of String, Double, Double, Boolean, Integer), quadrado As Action(Of Double, Double, Double)) As Double
        ' y is the top of the next row in points, starting below the top margin.
        Dim y = MARGEM
        For Each l In linhas
            ' Approximate characters per row, assuming each character is 0.6 × the font size wide:
            ' size 7 gives 210.77 / 4.2 ≈ 50, and size 10 gives 35.
            Dim porLinha = CInt((LARGURA - 2 * MARGEM) / (l.Tamanho * 0.6)), atual = ""
            For Each palavra In If(l.Texto, "").Split(" "c)
                ' Greedy wrap: a word that would overflow starts a new row, and a single word
                ' longer than the limit is never split.
                If atual <> "" AndAlso (atual & " " & palavra).Length > porLinha Then
                    escreve(atual, y, l.Tamanho, l.Negrito, If(l.Centro, 1, 0))
                    y += l.Tamanho * 1.4
                    atual = palavra
                Else
                    atual = If(atual = "", palavra, atual & " " & palavra)
                End If
            Next
            ' Writes the last or only row. The right text goes on this same row, so a wrapped line
            ' keeps its value beside its final part.
            escreve(atual, y, l.Tamanho, l.Negrito, If(l.Centro, 1, 0))
            If l.Direita <> "" Then escreve(l.Direita, y, l.Tamanho, l.Negrito, 2)
            y += l.Tamanho * 1.4
        Next
        If qr IsNot Nothing Then
            ' The QR is scaled to a 120-point square centered horizontally: x0 = (226.77 − 120) /
            ' 2 ≈ 53.4, and a 25-row matrix gives 4.8-point modules.
            Dim modulo = 120 / qr.Count, x0 = (LARGURA - 120) / 2
            For i = 0 To qr.Count - 1
                For j = 0 To qr(i).Count - 1
                    If qr(i)(j) Then quadrado(x0 + j * modulo, y + i * modulo, modulo)
                Next
            Next
            y += 120
        End If
        ' The returned height includes the bottom margin and becomes the page height in gravarPdf.
        Return y + MARGEM
    End Function

    Private Sub gravarPdf(linhas As List(Of Linha), qr As List(Of BitArray), arquivo As String)
        Using doc As New PdfSharp.Pdf.PdfDocument
            Dim pagina = doc.AddPage()
            pagina.Width = XUnit.FromPoint(LARGURA)
            ' A first pass with empty drawing delegates only measures the content, so the page is
            ' sized before anything is drawn on it.
            pagina.Height = XUnit.FromPoint(desenhar(linhas, qr, Sub(t, y, tam, neg, al)
                                                                  End Sub, Sub(x, y, lado)
                                                                           End Sub))
            Using g = XGraphics.FromPdfPage(pagina)
                ' Indexed by the alignment code: 0 left, 1 center, 2 right.
                Dim formatos = {XStringFormats.TopLeft, XStringFormats.TopCenter, XStringFormats.TopRight}
                ' The second pass draws for real, placing each string in a box the full text width
                ' and 1.4 × size tall, aligned inside it.
                desenhar(linhas, qr, Sub(t, y, tam, neg, al) g.DrawString(t, New XFont(FONTE, tam, If(neg, XFontStyle.Bold, XFontStyle.Regular)), XBrushes.Black, New XRect(MARGEM, y, LARGURA - 2 * MARGEM, tam * 1.4), formatos(al)),
                         Sub(x, y, lado) g.DrawRectangle(XBrushes.Black, x, y, lado, lado))
            End Using
            doc.Save(arquivo)
        End Using
    End Sub

    ''' <summary>
    ''' Imprime com PrintDocument na impressora dada; False se ela não existe.
    ''' </summary>
    Private Function imprimir(linhas As List(Of Linha), qr As List(Of BitArray), impressora As String, titulo As String) As Boolean
        Using doc As New PrintDocument
            ' Exact, case-sensitive comparison with the installed printer names; when the printer
            ' is absent nothing is printed and False is returned.
            If Not PrinterSettings.InstalledPrinters.Cast(Of String).Contains(impressora) Then Return False
            doc.PrinterSettings.PrinterName = impressora
            doc.DocumentName = titulo
            ' Zero margins, because desenhar already applies MARGEM.
            doc.DefaultPageSettings.Margins = New Margins(0, 0, 0, 0)
            ' One call draws everything; HasMorePages is never set, so the output is a single page
            ' whatever its length.
            AddHandler doc.PrintPage, Sub(s, e)
                                          ' Em pontos; a fonte em World (unidade da página): no Mono, GraphicsUnit.Point na impressora sai 4/3 maior.
                                          e.Graphics.PageUnit = GraphicsUnit.Point
                                          Dim formatos = {StringAlignment.Near, StringAlignment.Center, StringAlignment.Far}
                                          ' NoWrap because desenhar has already wrapped the text;
                                          ' NoClip keeps text visible when it exceeds its box.
                                          desenhar(linhas, qr, Sub(t, y, tam, neg, al) e.Graphics.DrawString(t, New Font(FONTE, CSng(tam), If(neg, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.World), Brushes.Black, New RectangleF(MARGEM, y, LARGURA - 2 * MARGEM, tam * 1.4), New StringFormat(StringFormatFlags.NoWrap Or StringFormatFlags.NoClip) With {.Alignment = formatos(al)}),
                                                   Sub(x, y, lado) e.Graphics.FillRectangle(Brushes.Black, CSng(x), CSng(y), CSng(lado), CSng(lado)))
                                      End Sub
            ' Print raises PrintPage, and the True returned afterwards only means the job was
            ' handed to the printer.
            doc.Print()
        End Using
        Return True
    End Function
End Class

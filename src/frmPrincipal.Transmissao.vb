Imports System.IO
Imports System.Xml
Imports BLL
Imports Types
Imports Types.NFe

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the NFC-e of the note's sale, signs it and sends it. Number and series come from the
    ''' company (the auxiliary store's, with its certificate and CSC, when emissaoAux is "S"); a
    ''' note already issued in contingency keeps its number, date and key. In contingency the note
    ''' is issued with tpEmis 9 and left for conciliaContingencia. Every failure is stored on the
    ''' note (statusEnvio "N" and informacoes) and not rethrown. dadosAux goes to geraChave.
    ''' </summary>
    Private Sub transmitirNFCe(ByVal nfce As NFCeType, empresa As empresaType, dadosAux As Boolean)
        ' Any exception below, including those thrown for a missing sale or a failed signature,
        ' reaches the Catch, which saves the note with whatever number, series, key and file it
        ' had been given by then.
        Try
            Dim aux As Boolean = nfce.emissaoAux.Equals("S")
            Dim objAssinatura As AssinaturaDigital
            If aux Then
                ModuleNFCe.atualizaLojAaux(nfce.cnpjAuxiliar)
                ' The auxiliary signer is built once and kept in ModuleNFCe.assinarAux, so every
                ' later auxiliary note reuses the certificate selected here.
                If IsNothing(ModuleNFCe.assinarAux) Then
                    ModuleNFCe.assinarAux = New AssinaturaDigital()
                    ModuleNFCe.assinarAux.SelecionarCertificado(empresa, True, False)
                End If
                objAssinatura = ModuleNFCe.assinarAux
            Else
                objAssinatura = ModuleNFCe.assinar
            End If

            ' The sale is loaded as impressaoDANF loads it when the note came without its items.
            If IsNothing(nfce.venda) OrElse nfce.venda.itens.Count = 0 Then
                Dim venda As PreVendaType
                ' Lookup order: by udata id, then by delivery id. When the note has neither, it
                ' looks up the note's own id first as a pre-sale and then as a delivery, copying
                ' whichever id is found back onto the note.
                If nfce.idudata > 0 Then
                    venda = New VendaBLL().selecionaVenda(caixaType.filtroPesquisa.FILTRAR_UDATA, nfce.idudata, False)
                ElseIf nfce.identrega > 0 Then
                    venda = New EntregaBLL().selecionaEntrega(nfce.identrega, entregaType.filtroPesquisaIDS.ID, False)
                Else
                    venda = New VendaBLL().selecionaVenda(caixaType.filtroPesquisa.FILTRAR_PRE_VENDA_IDS, nfce.idNfce, False)
                    If venda.idudata > 0 Then
                        nfce.idudata = venda.idudata
                    Else
                        venda = New EntregaBLL().selecionaEntrega(nfce.idNfce, entregaType.filtroPesquisaIDS.ID_RET, False)
                        nfce.identrega = DirectCast(venda, entregaType).identrega
                    End If
                End If
                ' All lookup paths meet here, so a sale that is missing or has no items stops the
                ' transmission with this message.
                If venda.itens.Count = 0 Then Throw New Exception("Venda da NFCe não encontrada ou sem itens")
                nfce.venda = venda
                nfce.tipopgto = venda.tipoPgtoVenda
            End If
            Dim vendaNota As PreVendaType = nfce.venda

            ' A note already issued in contingency is rebuilt with the same number, date and key.
            Dim jaEmitida As Boolean = nfce.emContingencia.Equals("S") And nfce.chave.Length = 44
            ' Example: a note flagged "S" with a 44-character key keeps tpEmis 9 even after the
            ' company has left contingency, while a new note gets 9 only while
            ' empresa.emContingencia is "S".
            Dim tpEmis As Integer = IIf(jaEmitida Or empresa.emContingencia.Equals("S"), 9, 1)
            Dim serie As Integer = IIf(jaEmitida, nfce.serieNfce, IIf(aux, empresa.serieNFCeAux, empresa.serieNFCe))
            Dim numero As Integer = IIf(jaEmitida, nfce.numNfce, IIf(aux, empresa.numNfceAux, empresa.numNFCe))
            Dim data As Date = IIf(jaEmitida, nfce.data, Now)

            ' cNF as frmConferenciaXml.gerarChave builds it, so Gerar Chave gives the same key.
            Dim cnf As String = completa(data.Year * numero, "0", 8, "L")
            Dim chave As String = geraChave(cnf, numero, serie, empresa, data, tpEmis, dadosAux Or aux)
            ' The check digit is appended to the key returned by geraChave; this full key is the
            ' one whose length is tested above and that becomes the Id "NFe" & chave.
            Dim dv As Integer = calculaDV(chave)
            chave = chave & dv

            ' These values are set on the note before the XML is built, so the Catch and the later
            ' atualizarNfce calls store them even if a following step fails.
            nfce.numNfce = numero
            nfce.serieNfce = serie
            nfce.chave = chave
            nfce.data = data
            nfce.tpAmbNfce = CInt(configGlobal.tpAmbNFCe)
            nfce.docNfce = soNro(vendaNota.cpfCliente)
            ' The name joins idNfce, the series passed through completa, the number and "-AUX" for
            ' auxiliary notes; for example idNfce 57 with number 1234 on an auxiliary note gives
            ' "57-", the series, then "-1234-AUX.XML".
            nfce.arquivo = utilitarios.funcoes.DiretorioAplicativo() & "\nfce\envio\" & nfce.idNfce & "-" & completa(serie, "0", 3, "L") & "-" & numero & IIf(aux, "-AUX", "") & ".XML"

            Dim doc As New nfe.TNFe
            doc.infNFe = New nfe.TNFeInfNFe With {.Id = "NFe" & chave}
            With doc.infNFe
                .ide = New nfe.TNFeInfNFeIde With {.cUF = CODUF(IIf(aux, lojaglobal.UFAux, empresa.estado)), .cNF = cnf, .natOp = "VENDA",
                    .serie = serie, .nNF = numero, .dhEmi = Format(data, "yyyy-MM-ddTHH:mm:sszzz"), .cMunFG = IIf(aux, lojaglobal.CodMunicAux, empresa.codMunicipio),
                    .tpEmis = tpEmis, .cDV = dv, .tpAmb = nfce.tpAmbNfce, .verProc = Application.ProductVersion}
                If tpEmis = 9 Then
                    ' The contingency entry time is used only when it is set and not later than
                    ' the emission date; otherwise dhCont equals dhEmi. Example: entry at 10:00
                    ' for a note at 10:05 gives dhCont 10:00, while an unset (Date.MinValue) entry
                    ' gives 10:05.
                    Dim entrada As Date = IIf(empresa.dataEntradaContingencia > Date.MinValue And empresa.dataEntradaContingencia <= data, empresa.dataEntradaContingencia, data)
                    .ide.dhCont = Format(entrada, "yyyy-MM-ddTHH:mm:sszzz")
                    .ide.xJust = "Sem comunicacao com o servico de autorizacao da SEFAZ"
                End If

                If aux Then
                    .emit = New nfe.TNFeInfNFeEmit With {.CNPJ = soNro(lojaglobal.CNPJAUX), .xNome = Types.funcoes.TiraAcento(lojaglobal.NomeAux), .IE = soNro(lojaglobal.IEAux),
                        .enderEmit = New nfe.TEnderEmi With {.xLgr = lojaglobal.EnderecoAux, .nro = lojaglobal.NumeroAux, .xBairro = lojaglobal.BairroAux, .cMun = lojaglobal.CodMunicAux,
                            .xMun = lojaglobal.CidadeAux, .UF = lojaglobal.UFAux, .CEP = soNro(lojaglobal.CEPAUX), .fone = soNro(lojaglobal.FoneAux)}}
                Else
                    .emit = New nfe.TNFeInfNFeEmit With {.CNPJ = soNro(empresa.cnpj), .xNome = Types.funcoes.TiraAcento(empresa.nome), .xFant = Types.funcoes.TiraAcento(empresa.fantasia), .IE = soNro(empresa.ie),
                        .enderEmit = New nfe.TEnderEmi With {.xLgr = empresa.endereco, .nro = empresa.numero, .xBairro = empresa.bairro, .cMun = empresa.codMunicipio,
                            .xMun = empresa.cidade, .UF = empresa.estado, .CEP = soNro(empresa.cep), .fone = soNro(empresa.fone)}}
                End If
                ' Both emitter branches share this step, so address accents are stripped for
                ' either; an empty phone is set to Nothing instead of being kept as an empty
                ' string.
                With .emit.enderEmit
                    .xLgr = Types.funcoes.TiraAcento(.xLgr) : .xBairro = Types.funcoes.TiraAcento(.xBairro) : .xMun = Types.funcoes.TiraAcento(.xMun)
                    If .fone = "" Then .fone = Nothing
                End With
                ' The comparison is exact after trimming, so any other spelling or case of the
                ' regime gives CRT 3.
                .emit.CRT = IIf(empresa.optante.Trim = "SIMPLES NACIONAL", "1", "3")

                ' 11 digits make a CPF and 14 a CNPJ; any other length, including an empty
                ' document, leaves the note without a dest group.
                If nfce.docNfce.Length = 11 Then
                    .dest = New nfe.TNFeInfNFeDest With {.CPF = nfce.docNfce}
                ElseIf nfce.docNfce.Length = 14 Then
                    .dest = New nfe.TNFeInfNFeDest With {.CNPJ = nfce.docNfce}
                End If

                ' The sale discount is shared among the items in proportion to their totals; the
                ' last item takes what rounding leaves.
                Dim totalItens As Decimal = vendaNota.itens.Sum(Function(x) x.precototal)
                Dim restoDesconto As Decimal = vendaNota.desconto
                Dim totPis, totCofins, vBC, vICMS, vBCST, vST, vProd, vDesc As Decimal
                ' Reads a numeric property by name from the ICMS item, whose concrete type varies.
                ' A missing property or a Nothing value counts as 0, and the text is parsed with
                ' the invariant culture, so "12.34" reads as 12.34.
                Dim lerValor = Function(o As Object, campo As String) As Decimal
                                   Dim p = o.GetType().GetProperty(campo)
                                   If p Is Nothing OrElse p.GetValue(o) Is Nothing Then Return 0
                                   Return Decimal.Parse(p.GetValue(o).ToString, Globalization.CultureInfo.InvariantCulture)
                               End Function
                Dim dets As New List(Of nfe.TNFeInfNFeDet)
                For Each i As itemType In vendaNota.itens
                    ' Example: a discount of 10.00 over items of 33.33, 33.33 and 33.34 (total
                    ' 100.00) gives 3.33, 3.33 and, to the last item, the remaining 3.34, so the
                    ' shares add up to the sale discount. A zero total divides by 1 instead.
                    Dim rateio As Decimal = IIf(i Is vendaNota.itens.Last, restoDesconto, Math.Round(vendaNota.desconto * i.precototal / IIf(totalItens = 0, 1, totalItens), 2))
                    restoDesconto -= rateio
                    ' The item's own discount plus its share is the value used for vDesc, for the
                    ' ICMS call and for the totals.
                    Dim desconto As Decimal = i.desconto + rateio

                    Dim det As New nfe.TNFeInfNFeDet With {.nItem = dets.Count + 1}
                    det.prod = New nfe.TNFeInfNFeDetProd With {.cProd = i.prod.codigo, .xProd = Types.funcoes.TiraAcento(i.prod.descricao), .NCM = i.prod.ncm, .CFOP = i.prod.cfop,
                        .uCom = i.prod.unidade, .qCom = mformatNum(i.qtd, 4), .vUnCom = mformatNum(i.valorreal, 2), .vProd = mformatNum(i.precototal, 2),
                        .uTrib = i.prod.unidade, .qTrib = mformatNum(i.qtd, 4), .vUnTrib = mformatNum(i.valorreal, 2)}
                    ' In homologation the first item must carry this description.
                    If nfce.tpAmbNfce = WebService.ServerEnvironment.Homologacao And dets.Count = 0 Then det.prod.xProd = "NOTA FISCAL EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL"
                    If desconto > 0 Then det.prod.vDesc = mformatNum(desconto, 2)

                    det.imposto = New nfe.TNFeInfNFeDetImposto With {.ICMS = New nfe.TNFeInfNFeDetImpostoICMS}
                    escreve_icms(i, det.imposto.ICMS, desconto, 0)
                    Dim pis As New nfe.TNFeInfNFeDetImpostoPIS
                    ' totPis and totCofins are not summed in this method; the totals below use
                    ' whatever escreve_pis and escreve_cofins leave in them, and each group is
                    ' attached only when it received an Item.
                    escreve_pis(i, pis, totPis, det.imposto.ICMS)
                    If pis.Item IsNot Nothing Then det.imposto.PIS = pis
                    Dim cofins As New nfe.TNFeInfNFeDetImpostoCOFINS
                    escreve_cofins(i, cofins, totCofins, det.imposto.ICMS)
                    If cofins.Item IsNot Nothing Then det.imposto.COFINS = cofins

                    ' The ICMS totals add the values written into each ICMS item, while vProd and
                    ' vDesc add the item values rounded to 2 decimals.
                    vBC += lerValor(det.imposto.ICMS.Item, "vBC")
                    vICMS += lerValor(det.imposto.ICMS.Item, "vICMS")
                    vBCST += lerValor(det.imposto.ICMS.Item, "vBCST")
                    vST += lerValor(det.imposto.ICMS.Item, "vICMSST")
                    vProd += Math.Round(i.precototal, 2)
                    vDesc += Math.Round(desconto, 2)
                    dets.Add(det)
                Next
                .det = dets.ToArray

                ' Example: vProd 100.00, vDesc 10.00 and vST 0 give vNF 90.00.
                Dim vNF As Decimal = vProd - vDesc + vST
                .total = New nfe.TNFeInfNFeTotal With {.ICMSTot = New nfe.TNFeInfNFeTotalICMSTot With {.vBC = mformatNum(vBC, 2), .vICMS = mformatNum(vICMS, 2),
                    .vBCST = mformatNum(vBCST, 2), .vST = mformatNum(vST, 2), .vProd = mformatNum(vProd, 2), .vDesc = mformatNum(vDesc, 2),
                    .vPIS = mformatNum(totPis, 2), .vCOFINS = mformatNum(totCofins, 2), .vNF = mformatNum(vNF, 2)}}
                .transp = New nfe.TNFeInfNFeTransp

                ' Payments as the POS wrote them (nome is the tPag code); without any, cash.
                Dim pagos = vendaNota.pagamentos.Select(Function(p) New nfe.TNFeInfNFePagDetPag With {.tPag = completa(p.nome.Trim, "0", 2, "L"), .vPag = mformatNum(p.valor, 2)}).ToList
                ' With no payments recorded, a single payment with code "01" for the whole vNF is
                ' written.
                If pagos.Count = 0 Then pagos.Add(New nfe.TNFeInfNFePagDetPag With {.tPag = "01", .vPag = mformatNum(vNF, 2)})
                .pag = New nfe.TNFeInfNFePag With {.detPag = pagos.ToArray}
                ' Change comes from the recorded payments only: 100.00 paid on a vNF of 90.00
                ' gives vTroco 10.00. With no payments the sum is 0, so no vTroco is written.
                Dim troco As Decimal = vendaNota.pagamentos.Sum(Function(p) p.valor) - vNF
                If troco > 0 Then .pag.vTroco = mformatNum(troco, 2)

                .infAdic = New nfe.TNFeInfNFeInfAdic With {.infCpl = IIf(nfce.idudata > 0, "Venda " & nfce.idudata, "Entrega " & nfce.identrega)}
            End With

            ' The note is serialized to its file and signed in place on infNFe; a failed signature
            ' reaches the Catch with vResultadoString as its message.
            Serializar(doc, nfce.arquivo)
            If Not objAssinatura.Assinar(nfce.arquivo, "infNFe") Then
                Throw New Exception(objAssinatura.vResultadoString)
            End If

            ' infNFeSupl goes after infNFe and before Signature. The signature covers infNFe only,
            ' so adding it now keeps it valid, and the offline QR code can use the DigestValue.
            Dim xmlNota As New XmlDocument
            xmlNota.Load(nfce.arquivo)
            Dim ns As String = "http://www.portalfiscal.inf.br/nfe"
            Dim supl As XmlElement = xmlNota.CreateElement("infNFeSupl", ns)
            supl.AppendChild(xmlNota.CreateElement("qrCode", ns)).InnerText = retornarStringQrCode(nfce)
            ' urlChave is built from empresaGlobal's state and configGlobal's environment, not
            ' from the auxiliary store's UF.
            supl.AppendChild(xmlNota.CreateElement("urlChave", ns)).InnerText = WSNFCe.GetUrlServico(CODUF(empresaGlobal.estado), configGlobal.tpAmbNFCe, WebService.version.v400, WebService.service.ConsultaNFCe)
            xmlNota.DocumentElement.InsertAfter(supl, xmlNota.GetElementsByTagName("infNFe").Item(0))
            File.WriteAllText(nfce.arquivo, xmlNota.InnerXml, System.Text.Encoding.UTF8)

            nfce.empresa = empresa
            ' Only a company that is still in contingency stops here; a note rebuilt with tpEmis 9
            ' after the company has left contingency goes on to be transmitted below.
            If tpEmis = 9 And empresa.emContingencia.Equals("S") Then
                log("nfce emitida em contingencia")
                nfce.emContingencia = "S"
                nfce.statusEnvio = ""
                nfce.informacoes = "Emitida em contingência, aguardando envio"
                nfBLL.atualizarNfce(nfce)
                nfBLL.concluirOperacao(nfce, lojaglobal)
                Exit Sub
            End If

            ' "P" is stored before the web-service call, so the note is recorded as in progress
            ' while the call runs.
            nfce.statusEnvio = "P"
            nfBLL.atualizarNfce(nfce)

            ' Only notes from AM ask for a synchronous answer (indSinc 1); all others send 0. The
            ' branches below handle both a receipt (103) and a processed batch (104).
            Dim indSinc As Integer = IIf(empresa.estado = "AM", 1, 0)
            Dim xmlEnvio As New XmlDocument
            ' idLote is "0" followed by the current short date and long time with "/" and ":"
            ' removed, so its form depends on the machine's date and time formats.
            xmlEnvio.LoadXml("<enviNFe versao=""4.00"" xmlns=""http://www.portalfiscal.inf.br/nfe"">" &
                             "<idLote>0" & Replace(FormatDateTime(Date.Now, DateFormat.ShortDate), "/", "") & Replace(FormatDateTime(Date.Now, DateFormat.LongTime), ":", "") & "</idLote>" &
                             "<indSinc>" & indSinc & "</indSinc>" & xmlNota.DocumentElement.OuterXml & "</enviNFe>")

            log("Envia xml ws")
            ' The certificate comes from the signer chosen above, so auxiliary notes are sent with
            ' the auxiliary certificate.
            WSNFCe.certificado = objAssinatura.ocertificadoGlobal
            WSNFCe.ambiente = nfce.tpAmbNfce
            Dim xmlRetorno As XmlDocument = WSNFCe.Autorizacao(xmlEnvio)

            ' Only the first cStat of the reply is read. 103 stores the receipt and queries it,
            ' 104 hands the reply to consultaNFCe, and any other status marks the note "N" with
            ' the text "cStat - xMotivo".
            Dim cStat As String = xmlRetorno.GetElementsByTagName("cStat").Item(0).InnerText
            If cStat = "103" Then
                nfce.recibo = xmlRetorno.GetElementsByTagName("nRec").Item(0).InnerText
                nfBLL.atualizarNfce(nfce)
                consultaNFCe(nfce)
            ElseIf cStat = "104" Then
                consultaNFCe(nfce, 1, xmlRetorno)
            Else
                nfce.statusEnvio = "N"
                nfce.informacoes = cStat & " - " & xmlRetorno.GetElementsByTagName("xMotivo").Item(0).InnerText
                nfBLL.atualizarNfce(nfce)
            End If

        Catch ex As Exception
            log("Erro ao transmitir nfce: " & ex.Message)
            nfce.statusEnvio = "N"
            nfce.informacoes = "Erro ao transmitir NFCe. Detalhes: " & ex.Message
            nfBLL.atualizarNfce(nfce)
        End Try
    End Sub

End Class

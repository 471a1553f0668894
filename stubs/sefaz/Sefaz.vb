' Substituto dos web services da SEFAZ para a NFC-e 4.00 (autorização síncrona e por recibo, consulta de
' recibo, consulta de protocolo, status do serviço, inutilização, recepção de evento de cancelamento) e do
' serviço do Bloco X do PAF-ECF (transmissão, consulta, reprocessamento e cancelamento de arquivo), em
' SOAP 1.2 sobre HTTP no 127.0.0.1. Confere assinatura e chave de acesso, numera protocolos e recibos e
' guarda o que autorizou num arquivo de estado, de onde respondem consultas, cancelamentos e duplicidades.
' Uso: mono sefaz.exe [porta=8090] [arquivo de estado=sefaz-estado.xml] [processamento do lote em ms=1000]
Imports System.Globalization
Imports System.IO.Compression
Imports System.Net
Imports System.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml

Module Sefaz
    Const NS As String = "http://www.portalfiscal.inf.br/nfe"
    Const VER As String = "<verAplic>SUBSTITUTO-1.0</verAplic>"
    Dim estado As New XmlDocument, arquivoEstado As String = "sefaz-estado.xml", atrasoLote As Integer = 1000

    Sub Main(args As String())
        Dim porta = If(args.Length > 0, args(0), "8090")
        If args.Length > 1 Then arquivoEstado = args(1)
        If args.Length > 2 Then atrasoLote = CInt(args(2))
        If File.Exists(arquivoEstado) Then estado.Load(arquivoEstado) Else estado.LoadXml("<sefaz prot=""0"" rec=""0""/>")
        Dim ouvinte As New HttpListener
        ouvinte.Prefixes.Add("http://127.0.0.1:" & porta & "/")
        ouvinte.Start()
        Console.WriteLine("SEFAZ substituta em http://127.0.0.1:" & porta & "/ (estado em " & arquivoEstado & ")")
        Do
            Dim ctx = ouvinte.GetContext()
            Dim saida As String
            Try
                saida = Atender(New StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd())
                estado.Save(arquivoEstado)
            Catch ex As Exception
                ctx.Response.StatusCode = 500
                saida = Envelope("<soap12:Fault><soap12:Code><soap12:Value>soap12:Receiver</soap12:Value></soap12:Code><soap12:Reason>" &
                                 "<soap12:Text xml:lang=""pt"">" & SecurityElement.Escape(ex.Message) & "</soap12:Text></soap12:Reason></soap12:Fault>")
            End Try
            Dim dados = Encoding.UTF8.GetBytes(saida)
            ctx.Response.ContentType = "application/soap+xml; charset=utf-8"
            ctx.Response.OutputStream.Write(dados, 0, dados.Length)
            ctx.Response.Close()
        Loop
    End Sub

    Function Atender(corpo As String) As String
        Dim env As New XmlDocument With {.PreserveWhitespace = True}
        env.LoadXml(corpo)
        Dim op = env.GetElementsByTagName("Body", "http://www.w3.org/2003/05/soap-envelope")(0).ChildNodes.OfType(Of XmlElement).First()
        If op.LocalName <> "nfeDadosMsg" Then
            Return Envelope("<" & op.LocalName & "Response xmlns=""" & op.NamespaceURI & """><" & op.LocalName & "Result>" &
                            BlocoX(op.LocalName, V(op, "pXml").Trim()) & "</" & op.LocalName & "Result></" & op.LocalName & "Response>")
        End If
        Dim msg As New XmlDocument With {.PreserveWhitespace = True}
        msg.LoadXml(op.ChildNodes.OfType(Of XmlElement).First().OuterXml)
        Dim ret As String
        Select Case msg.DocumentElement.LocalName
            Case "enviNFe" : ret = Autorizar(msg)
            Case "consReciNFe" : ret = ConsultarRecibo(msg)
            Case "consSitNFe" : ret = ConsultarSituacao(msg)
            ' This stub always answers 107, in operation, whereas the SEFAZ status service also
            ' reports other statuses when the service is stopped or down.
            Case "consStatServ" : ret = Cab("retConsStatServ", msg, "107", "Serviço em Operação", V(msg, "cUF")) & "<tMed>1</tMed></retConsStatServ>"
            Case "inutNFe" : ret = Inutilizar(msg)
            Case "envEvento" : ret = Evento(msg)
            Case Else : Throw New Exception("Mensagem não reconhecida: " & msg.DocumentElement.LocalName)
        End Select
        Return Envelope("<nfeResultMsg xmlns=""" & op.NamespaceURI & """>" & ret & "</nfeResultMsg>")
    End Function

    Function Envelope(corpo As String) As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?><soap12:Envelope xmlns:soap12=""http://www.w3.org/2003/05/soap-envelope""><soap12:Body>" & corpo & "</soap12:Body></soap12:Envelope>"
    End Function

    ''' <summary>Texto do primeiro elemento com esse nome abaixo de no ("" se não há).</summary>
    Function V(no As XmlNode, nome As String) As String
        Dim l = If(TypeOf no Is XmlDocument, DirectCast(no, XmlDocument).GetElementsByTagName(nome), DirectCast(no, XmlElement).GetElementsByTagName(nome))
        Return If(l.Count > 0, l(0).InnerText, "")
    End Function

    Function Agora() As String
        Return DateTime.Now.ToString("yyyy-MM-ddTHH:mm:sszzz", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Abre o retorno: raiz, tpAmb, verAplic, cStat, xMotivo, cUF e dhRecbto.</summary>
    Function Cab(raiz As String, msg As XmlDocument, cStat As String, xMotivo As String, cUF As String, Optional meio As String = "") As String
        Return "<" & raiz & " versao=""4.00"" xmlns=""" & NS & """><tpAmb>" & V(msg, "tpAmb") & "</tpAmb>" & VER & meio &
               "<cStat>" & cStat & "</cStat><xMotivo>" & xMotivo & "</xMotivo><cUF>" & cUF & "</cUF><dhRecbto>" & Agora() & "</dhRecbto>"
    End Function

    Function Numero(contador As String, prefixo As String, digitos As Integer) As String
        Dim n = CLng(estado.DocumentElement.GetAttribute(contador)) + 1
        estado.DocumentElement.SetAttribute(contador, n)
        Return prefixo & n.ToString().PadLeft(digitos, "0"c)
    End Function

    Function Guardar(nome As String, ParamArray atributos() As String) As XmlElement
        Dim e = estado.CreateElement(nome)
        For i = 0 To atributos.Length - 1 Step 2
            e.SetAttribute(atributos(i), atributos(i + 1))
        Next
        Return estado.DocumentElement.AppendChild(e)
    End Function

    Function Achar(xpath As String) As XmlElement
        Return estado.DocumentElement.SelectSingleNode(xpath)
    End Function

    ''' <summary>A assinatura irmã de alvo confere com o certificado do KeyInfo e aponta para alvo (ou para o documento).</summary>
    Function AssinaturaValida(doc As XmlDocument, alvo As XmlElement) As Boolean
        Dim sig = alvo.ParentNode.ChildNodes.OfType(Of XmlElement).FirstOrDefault(Function(e) e.LocalName = "Signature" AndAlso e.NamespaceURI = SignedXml.XmlDsigNamespaceUrl)
        If sig Is Nothing Then Return False
        Try
            Dim s As New SignedXml(doc)
            s.LoadXml(sig)
            Dim uri = DirectCast(s.SignedInfo.References(0), Reference).Uri
            If uri <> "" AndAlso uri <> "#" & alvo.GetAttribute("Id") Then Return False
            Dim cert = DirectCast(s.KeyInfo.OfType(Of KeyInfoX509Data).First().Certificates(0), X509Certificate2)
            ' Passing True checks only the signature against the certificate in KeyInfo. The SEFAZ
            ' also validates the certificate itself, including its chain and validity, and this
            ' stub does not.
            Return s.CheckSignature(cert, True)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>Dígito verificador da chave de acesso: módulo 11 com pesos 2 a 9 da direita para a esquerda.</summary>
    Function DV(chave43 As String) As Integer
        Dim soma = 0, peso = 2
        For i = chave43.Length - 1 To 0 Step -1
            soma += CInt(chave43(i).ToString()) * peso
            peso = If(peso = 9, 2, peso + 1)
        Next
        Return If(soma Mod 11 < 2, 0, 11 - soma Mod 11)
    End Function

    Function Protocolo(chave As String, dh As String, nProt As String, digVal As String, cStat As String, xMotivo As String, tpAmb As String) As String
        Return "<protNFe versao=""4.00""><infProt><tpAmb>" & tpAmb & "</tpAmb>" & VER & "<chNFe>" & chave & "</chNFe><dhRecbto>" & dh & "</dhRecbto>" &
               If(nProt = "", "", "<nProt>" & nProt & "</nProt><digVal>" & digVal & "</digVal>") & "<cStat>" & cStat & "</cStat><xMotivo>" & xMotivo & "</xMotivo></infProt></protNFe>"
    End Function

    ''' <summary>Valida uma NF-e do lote e, se aceita, guarda-a autorizada; devolve o protNFe.</summary>
    Function Protocolar(msg As XmlDocument, nfe As XmlElement) As String
        Dim inf As XmlElement = nfe("infNFe")
        Dim chave = inf.GetAttribute("Id").Replace("NFe", "")
        Dim ide As XmlElement = inf("ide")
        Dim tpAmb = V(ide, "tpAmb"), dh = Agora()
        Dim dhEmi = V(ide, "dhEmi")
        Dim doDocumento = V(ide, "cUF") & Mid(dhEmi, 3, 2) & Mid(dhEmi, 6, 2) & V(inf("emit"), "CNPJ").PadLeft(14, "0"c) & V(ide, "mod") &
                          V(ide, "serie").PadLeft(3, "0"c) & V(ide, "nNF").PadLeft(9, "0"c) & V(ide, "tpEmis") & V(ide, "cNF") & V(ide, "cDV")
        If Not AssinaturaValida(msg, inf) Then Return Protocolo(chave, dh, "", "", "297", "Rejeição: Assinatura difere do calculado", tpAmb)
        ' This stub checks only the signature, the access key and duplicity. The SEFAZ also
        ' validates the schema and many business rules, so a note this stub authorizes can still
        ' be rejected by the SEFAZ.
        If Not (chave.Length = 44 AndAlso chave.All(AddressOf Char.IsDigit) AndAlso DV(Left(chave, 43)) = CInt(Right(chave, 1)) AndAlso chave = doDocumento) Then
            Return Protocolo(chave, dh, "", "", "502", "Rejeição: Erro na Chave de Acesso - Campo Id não corresponde à concatenação dos campos correspondentes", tpAmb)
        End If
        If Achar("nota[@chave='" & chave & "']") IsNot Nothing Then Return Protocolo(chave, dh, "", "", "204", "Rejeição: Duplicidade de NF-e", tpAmb)
        Dim nProt = Numero("prot", tpAmb & V(ide, "cUF") & Now.ToString("yy"), 10)
        Dim digVal = V(nfe, "DigestValue")
        Guardar("nota", "chave", chave, "nProt", nProt, "dh", dh, "digVal", digVal, "tpAmb", tpAmb, "cnpj", V(inf("emit"), "CNPJ"), "serie", V(ide, "serie"), "nNF", V(ide, "nNF"))
        Return Protocolo(chave, dh, nProt, digVal, "100", "Autorizado o uso da NF-e", tpAmb)
    End Function

    ''' <summary>enviNFe: indSinc 1 responde já com os protocolos (104); 0 devolve um recibo (103).</summary>
    Function Autorizar(msg As XmlDocument) As String
        Dim prots = String.Join("", msg.GetElementsByTagName("NFe").OfType(Of XmlElement).Select(Function(n) Protocolar(msg, n)).ToList())
        Dim cUF = V(msg, "cUF")
        ' This stub protocols every NF-e of a synchronous batch. The SEFAZ accepts only one NF-e
        ' per batch when indSinc is 1.
        If V(msg, "indSinc") = "1" Then Return Cab("retEnviNFe", msg, "104", "Lote processado", cUF) & prots & "</retEnviNFe>"
        Dim nRec = Numero("rec", cUF & "1", 12)
        Guardar("lote", "nRec", nRec, "pronto", DateTime.Now.AddMilliseconds(atrasoLote).Ticks).InnerXml = prots
        Return Cab("retEnviNFe", msg, "103", "Lote recebido com sucesso", cUF) & "<infRec><nRec>" & nRec & "</nRec><tMed>1</tMed></infRec></retEnviNFe>"
    End Function

    Function ConsultarRecibo(msg As XmlDocument) As String
        Dim nRec = V(msg, "nRec").Trim(), lote = Achar("lote[@nRec='" & nRec & "']"), cUF = Left(nRec, 2)
        If lote Is Nothing Then Return Cab("retConsReciNFe", msg, "106", "Lote não localizado", cUF, "<nRec>" & nRec & "</nRec>") & "</retConsReciNFe>"
        If DateTime.Now.Ticks < CLng(lote.GetAttribute("pronto")) Then Return Cab("retConsReciNFe", msg, "105", "Lote em processamento", cUF, "<nRec>" & nRec & "</nRec>") & "</retConsReciNFe>"
        Return Cab("retConsReciNFe", msg, "104", "Lote processado", cUF, "<nRec>" & nRec & "</nRec>") & lote.InnerXml & "</retConsReciNFe>"
    End Function

    Function ConsultarSituacao(msg As XmlDocument) As String
        Dim chave = V(msg, "chNFe").Trim(), nota = Achar("nota[@chave='" & chave & "']")
        If nota Is Nothing Then Return Cab("retConsSitNFe", msg, "217", "Rejeição: NF-e não consta na base de dados da SEFAZ", Left(chave, 2)) & "<chNFe>" & chave & "</chNFe></retConsSitNFe>"
        Dim prot = Protocolo(chave, nota.GetAttribute("dh"), nota.GetAttribute("nProt"), nota.GetAttribute("digVal"), "100", "Autorizado o uso da NF-e", nota.GetAttribute("tpAmb"))
        If nota.GetAttribute("canc") = "" Then Return Cab("retConsSitNFe", msg, "100", "Autorizado o uso da NF-e", Left(chave, 2)) & "<chNFe>" & chave & "</chNFe>" & prot & "</retConsSitNFe>"
        Return Cab("retConsSitNFe", msg, "101", "Cancelamento de NF-e homologado", Left(chave, 2)) & "<chNFe>" & chave & "</chNFe>" & prot &
               "<procEventoNFe versao=""1.00"">" & RetEvento(nota.GetAttribute("tpAmb"), Left(chave, 2), "135", "Evento registrado e vinculado a NF-e", chave, "1", nota.GetAttribute("canc")) & "</procEventoNFe></retConsSitNFe>"
    End Function

    Function Inutilizar(msg As XmlDocument) As String
        Dim inf As XmlElement = msg.GetElementsByTagName("infInut")(0)
        Dim cnpj = V(inf, "CNPJ"), serie = V(inf, "serie"), ini = CLng(V(inf, "nNFIni")), fin = CLng(V(inf, "nNFFin")), cStat = "102", xMotivo = "Inutilização de número homologado", nProt = ""
        Dim faixa = "[@cnpj='" & cnpj & "' and @serie='" & serie & "'"
        If Not AssinaturaValida(msg, inf) Then
            cStat = "297" : xMotivo = "Rejeição: Assinatura difere do calculado"
        ElseIf ini > fin Then
            cStat = "242" : xMotivo = "Rejeição: Número inicial maior que o número final"
        ElseIf Achar("inut" & faixa & " and not(@fin < " & ini & " or @ini > " & fin & ")]") IsNot Nothing Then
            cStat = "256" : xMotivo = "Rejeição: Uma NF-e da faixa já está inutilizada na Base de dados da SEFAZ"
        ElseIf Achar("nota" & faixa & " and @nNF >= " & ini & " and @nNF <= " & fin & "]") IsNot Nothing Then
            cStat = "241" : xMotivo = "Rejeição: Um número da faixa já foi utilizado"
        Else
            nProt = Numero("prot", V(inf, "tpAmb") & V(inf, "cUF") & Now.ToString("yy"), 10)
            Guardar("inut", "cnpj", cnpj, "serie", serie, "ini", ini, "fin", fin, "nProt", nProt)
        End If
        Return "<retInutNFe versao=""4.00"" xmlns=""" & NS & """><infInut><tpAmb>" & V(inf, "tpAmb") & "</tpAmb>" & VER & "<cStat>" & cStat & "</cStat><xMotivo>" & xMotivo &
               "</xMotivo><cUF>" & V(inf, "cUF") & "</cUF><ano>" & V(inf, "ano") & "</ano><CNPJ>" & cnpj & "</CNPJ><mod>65</mod><serie>" & serie & "</serie><nNFIni>" & ini &
               "</nNFIni><nNFFin>" & fin & "</nNFFin><dhRecbto>" & Agora() & "</dhRecbto>" & If(nProt = "", "", "<nProt>" & nProt & "</nProt>") & "</infInut></retInutNFe>"
    End Function

    Function RetEvento(tpAmb As String, cOrgao As String, cStat As String, xMotivo As String, chave As String, nSeq As String, nProt As String) As String
        Return "<retEvento versao=""1.00""><infEvento><tpAmb>" & tpAmb & "</tpAmb>" & VER & "<cOrgao>" & cOrgao & "</cOrgao><cStat>" & cStat & "</cStat><xMotivo>" & xMotivo &
               "</xMotivo><chNFe>" & chave & "</chNFe><tpEvento>110111</tpEvento><xEvento>Cancelamento</xEvento><nSeqEvento>" & nSeq & "</nSeqEvento><dhRegEvento>" & Agora() &
               "</dhRegEvento>" & If(nProt = "", "", "<nProt>" & nProt & "</nProt>") & "</infEvento></retEvento>"
    End Function

    ''' <summary>envEvento: cancelamento (110111) de NF-e autorizada, com o protocolo dela.</summary>
    Function Evento(msg As XmlDocument) As String
        Dim rets As New StringBuilder
        For Each inf As XmlElement In msg.GetElementsByTagName("infEvento").OfType(Of XmlElement).ToList()
            Dim chave = V(inf, "chNFe"), nota = Achar("nota[@chave='" & chave & "']"), cStat = "135", xMotivo = "Evento registrado e vinculado a NF-e", nProt = ""
            If Not AssinaturaValida(msg, inf) Then
                cStat = "297" : xMotivo = "Rejeição: Assinatura difere do calculado"
            ElseIf V(inf, "tpEvento") <> "110111" Then
                cStat = "490" : xMotivo = "Rejeição: Tipo de evento não atendido"
            ElseIf nota Is Nothing Then
                cStat = "217" : xMotivo = "Rejeição: NF-e não consta na base de dados da SEFAZ"
            ElseIf nota.GetAttribute("canc") <> "" Then
                cStat = "573" : xMotivo = "Rejeição: Duplicidade de Evento"
            ElseIf V(inf, "nProt") <> nota.GetAttribute("nProt") Then
                cStat = "222" : xMotivo = "Rejeição: Protocolo de Autorização de Uso difere do cadastrado"
            Else
                nProt = Numero("prot", V(inf, "tpAmb") & V(inf, "cOrgao") & Now.ToString("yy"), 10)
                nota.SetAttribute("canc", nProt)
            End If
            rets.Append(RetEvento(V(inf, "tpAmb"), V(inf, "cOrgao"), cStat, xMotivo, chave, V(inf, "nSeqEvento"), nProt))
        Next
        Return "<retEnvEvento versao=""1.00"" xmlns=""" & NS & """><idLote>" & V(msg, "idLote") & "</idLote><tpAmb>" & V(msg, "tpAmb") & "</tpAmb>" & VER & "<cOrgao>" &
               V(msg, "cOrgao") & "</cOrgao><cStat>128</cStat><xMotivo>Lote de evento processado</xMotivo>" & rets.ToString() & "</retEnvEvento>"
    End Function

    ''' <summary>
    ''' Bloco X. Transmitir: o zip (base64) precisa conter um arquivo assinado; recibo "0" recebido ou "2" rejeitado.
    ''' Consultar: "0" passa a "1" processado. Reprocessar volta a "0" (se o arquivo era válido); Cancelar dá "2".
    ''' </summary>
    Function BlocoX(operacao As String, pXml As String) As String
        Dim recibo = pXml, mensagem = ""
        If operacao = "Transmitir" Then
            Dim valido = False, dataRef = ""
            Try
                Using zip As New ZipArchive(New MemoryStream(Convert.FromBase64String(pXml)))
                    Dim arq As New XmlDocument With {.PreserveWhitespace = True}
                    arq.Load(zip.Entries(0).Open())
                    dataRef = V(arq, "DataReferencia") & V(arq, "DataReferenciaInicial")
                    valido = AssinaturaValida(arq, arq.GetElementsByTagName("Mensagem")(0))
                    mensagem = If(valido, "Arquivo recebido com sucesso", "Assinatura do arquivo ausente ou inválida")
                End Using
            Catch ex As Exception
                mensagem = "Arquivo inválido: " & ex.Message
            End Try
            recibo = Numero("rec", "", 10)
            Guardar("blocox", "recibo", recibo, "situacao", If(valido, "0", "2"), "dataref", dataRef, "valido", valido.ToString())
        ElseIf pXml.StartsWith("<") Then
            Dim m As New XmlDocument With {.PreserveWhitespace = True}
            m.LoadXml(pXml)
            recibo = V(m, "Recibo")
            If Not AssinaturaValida(m, m.GetElementsByTagName("Mensagem")(0)) Then Return Resposta(recibo, "2", "", "Assinatura da mensagem ausente ou inválida")
        End If
        Dim b = Achar("blocox[@recibo='" & recibo.Replace("'", "") & "']")
        If b Is Nothing Then Return Resposta(recibo, "2", "", "Recibo não encontrado")
        Select Case operacao
            Case "ConsultarProcessamentoArquivo"
                If b.GetAttribute("situacao") = "0" Then b.SetAttribute("situacao", "1")
                mensagem = If(b.GetAttribute("situacao") = "1", "Arquivo processado", "Arquivo rejeitado")
            Case "ReprocessarArquivo"
                b.SetAttribute("situacao", If(b.GetAttribute("valido") = "True", "0", "2"))
                mensagem = If(b.GetAttribute("valido") = "True", "Arquivo recebido para reprocessamento", "Arquivo inválido não pode ser reprocessado")
            Case "CancelarArquivo"
                b.SetAttribute("situacao", "2")
                mensagem = "Arquivo cancelado"
            Case "Transmitir"
            Case Else
                Throw New Exception("Operação não reconhecida: " & operacao)
        End Select
        Return Resposta(recibo, b.GetAttribute("situacao"), b.GetAttribute("dataref"), mensagem)
    End Function

    Function Resposta(recibo As String, situacao As String, dataRef As String, mensagem As String) As String
        Return "<Resposta Versao=""1.0""><Recibo>" & SecurityElement.Escape(recibo) & "</Recibo><SituacaoProcessamentoCodigo>" & situacao & "</SituacaoProcessamentoCodigo>" &
               "<SituacaoProcessamentoDescricao>" & {"Recebido", "Processado", "Rejeitado"}(CInt(situacao)) & "</SituacaoProcessamentoDescricao><DataReferencia>" & dataRef &
               "</DataReferencia><Mensagem>" & SecurityElement.Escape(mensagem) & "</Mensagem></Resposta>"
    End Function
End Module

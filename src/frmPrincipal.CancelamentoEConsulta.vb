' Cancels NFC-e documents and checks whether submitted ones were authorized. It builds fiscal XML
' messages, signs or sends them through WSNFCe, and writes the results back to the nfce object and
' through nfBLL. cancelamentoNFCe builds a cancellation event, saves and signs it on disk, sends
' it, and on acceptance stores the protocol and response file and then prints. consultaNFCe polls
' a receipt or reads a supplied synchronous response, retries by access key, and on authorization
' merges the protocol into the final file through gerarXMLComProtocolo. Both pick their signer
' from ModuleNFCe, creating the auxiliary one on first use, and share the form-level
' empresaGlobal, configGlobal and nfBLL; criaDiretorios creates the folder tree these paths
' assume.
Imports Types.empresaType
Imports System.Xml
Imports System.Math
Imports System.Drawing.Printing
Imports System.IO

Imports System.Threading
Imports System.Printing
Imports System.Text

Imports System.IO.Compression
Imports System.ServiceModel
Imports System
Imports System.Runtime.InteropServices
Imports Ionic.Zip

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds, signs and transmits a cancellation event for an authorized NFC-e, updating nfce and
    ''' saving it through nfBLL in every outcome. Any exception from parsing, signing, transport or
    ''' a rejected status lands in the outer Catch. That Catch marks statusCancelamento "N" and
    ''' stores the message in informacoes instead of rethrowing.
    ''' </summary>
    Private Sub cancelamentoNFCe(ByVal nfce As Types.NFe.NFCeType, empresa As Types.empresaType)
        Try
            Dim documentoXml As String = ""

            Dim xmlEnvio As New XmlDocument
            Dim arqEnvio As String = ""
            Dim xmlRetorno As New XmlDocument


            Dim impressora As New BLL.impressoraBLL(empresaGlobal)


            ' idLote is "0" followed by the digits of the current short date and long time with
            ' separators removed, so its length and order depend on the machine's culture formats.
            ' The Id concatenates "ID", event type 110111, the key and sequence "01", matching
            ' nSeqEvento 1. The CNPJ is 14 characters taken from position 7 of the key. The
            ' justification has its accents stripped and is XML-escaped, so quotes or ampersands
            ' in user text stay well-formed.
            documentoXml = "<envEvento xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""1.00""> <idLote>0" & Replace(FormatDateTime(Date.Now, DateFormat.ShortDate), "/", "") & Replace(FormatDateTime(Date.Now, DateFormat.LongTime), ":", "") & "</idLote>" &
                           "<evento versao=""1.00"">" &
                           "<infEvento Id=""ID" & "110111" & nfce.chave & "01" & """>" &
                           "<cOrgao>" & CODUF(empresa.estado) & "</cOrgao>" &
                           "<tpAmb>" & nfce.tpAmbNfce & "</tpAmb>" &
                           "<CNPJ>" & Mid(nfce.chave, 7, 14) & "</CNPJ>" &
                           "<chNFe>" & nfce.chave & "</chNFe>" &
                           "<dhEvento>" & Format(Now, "yyyy-MM-ddTHH:mm:sszzz") & "</dhEvento>" &
                           "<tpEvento>" & "110111" & "</tpEvento>" &
                           "<nSeqEvento>1</nSeqEvento>" &
                           "<verEvento>1.00</verEvento>" &
                           "<detEvento versao=""1.00"">" &
                           "<descEvento>Cancelamento</descEvento>" &
                           "<nProt>" & nfce.protocolo & "</nProt>" &
                           "<xJust>" & System.Security.SecurityElement.Escape(Types.funcoes.TiraAcento(nfce.motivoCancelamento)) & "</xJust>" &
                           "</detEvento>" &
                           "</infEvento>" &
                           "</evento>" &
                           "</envEvento>"

            xmlEnvio.LoadXml(documentoXml)
            ' The series is padded to three digits and followed by the number, so series 1, number
            ' 123 gives NFCE-001123.XML, or NFCE-001123-AUX.XML for auxiliary emissions. The
            ' response file below reuses this pattern with a CANC- prefix.
            arqEnvio = utilitarios.funcoes.DiretorioAplicativo() & "\NFCE\CANCELAMENTO\NFCE-" & Microsoft.VisualBasic.Right(New String("0", 3) & nfce.serieNfce.ToString, 3) & nfce.numNfce & IIf(nfce.emissaoAux.Equals("S"), "-AUX", "") & ".XML"

            ' The request must exist on disk because Assinar signs the file by its path, not the
            ' in-memory document.
            xmlEnvio.Save(arqEnvio)

            Dim objAssinatura As AssinaturaDigital
            ' Auxiliary emissions first call atualizaLojAaux with the auxiliary CNPJ. They then
            ' use a separate signer kept in ModuleNFCe, which is created and given a certificate
            ' only the first time. Other emissions use the main shared signer as it is.
            If nfce.emissaoAux.Equals("S") Then
                ModuleNFCe.atualizaLojAaux(nfce.cnpjAuxiliar)
                If IsNothing(ModuleNFCe.assinarAux) Then
                    ModuleNFCe.assinarAux = New AssinaturaDigital()
                    ModuleNFCe.assinarAux.SelecionarCertificado(empresa, True, False)
                End If

                objAssinatura = ModuleNFCe.assinarAux
            Else
                objAssinatura = ModuleNFCe.assinar
            End If

            If objAssinatura.Assinar(arqEnvio, "infEvento") Then

                ' Reloads the file so the request sent carries the signature Assinar wrote into
                ' infEvento.
                xmlEnvio.Load(arqEnvio)
                ' WSNFCe keeps the certificate and environment as shared state, so both are set
                ' right before each call.
                WSNFCe.certificado = objAssinatura.ocertificadoGlobal
                WSNFCe.ambiente = nfce.tpAmbNfce
                xmlRetorno = WSNFCe.RecepcaoEvento(xmlEnvio)

                ' Success requires both batch cStat 128 and event cStat 135 inside infEvento. Any
                ' other combination throws with the most specific xMotivo available, ending in the
                ' outer Catch.
                If xmlRetorno.GetElementsByTagName("cStat").Item(0).InnerText = "128" Then

                    If xmlRetorno.GetElementsByTagName("infEvento").Count > 0 Then
                        If xmlRetorno.GetElementsByTagName("infEvento").Item(0)("cStat").InnerText = "135" Then
                            nfce.informacoes = xmlRetorno.GetElementsByTagName("infEvento").Item(0)("xMotivo").InnerText
                            nfce.statusCancelamento = "S"
                            ' Takes the first nProt in the response as the cancellation protocol.
                            nfce.protocoloCancelamento = xmlRetorno.GetElementsByTagName("nProt").Item(0).InnerText
                            xmlRetorno.Save(utilitarios.funcoes.DiretorioAplicativo() + "\NFCE\CANCELAMENTO\CANC-NFCE-" & Microsoft.VisualBasic.Right(New String("0", 3) & nfce.serieNfce.ToString, 3) & nfce.numNfce & IIf(nfce.emissaoAux.Equals("S"), "-AUX", "") & ".XML")

                            ' The response is saved and then read back, so xmlCancelado holds the
                            ' exact bytes written to disk.
                            nfce.xmlCancelado = System.IO.File.ReadAllBytes(utilitarios.funcoes.DiretorioAplicativo() + "\NFCE\CANCELAMENTO\CANC-NFCE-" & Microsoft.VisualBasic.Right(New String("0", 3) & nfce.serieNfce.ToString, 3) & nfce.numNfce & IIf(nfce.emissaoAux.Equals("S"), "-AUX", "") & ".XML")

                            ' The record is saved before printing, so a print failure does not
                            ' undo the recorded cancellation; it only sets impresso to "N" and
                            ' saves again.
                            nfBLL.atualizarNfce(nfce)

                            'imprime DANF cancelada
                            Try
                                impressora.imprimirCancelamentoDANF(nfce, empresa, configGlobal)
                            Catch ex As Exception
                                nfce.impresso = "N"
                                nfBLL.atualizarNfce(nfce)
                            End Try
                        Else
                            If xmlRetorno.GetElementsByTagName("infEvento").Count > 0 Then
                                Throw New Exception(xmlRetorno.GetElementsByTagName("infEvento").Item(0)("xMotivo").InnerText)
                            Else
                                Throw New Exception(xmlRetorno.GetElementsByTagName("xMotivo").Item(0).InnerText)
                            End If
                        End If
                    Else
                        Throw New Exception(xmlRetorno.GetElementsByTagName("xMotivo").Item(0).InnerText)
                    End If
                Else
                    Throw New Exception(xmlRetorno.GetElementsByTagName("xMotivo").Item(0).InnerText)
                End If

            Else
                Throw New Exception("Erro ao assinar xml de cancelametno")

            End If
            ' Reached only when no exception occurred.
            atualizaInfo()
        Catch ex As Exception
            nfce.statusCancelamento = "N"
            nfce.informacoes = "Erro ao realizar cancelamento da NFce. Detalhes: " & ex.Message
            nfBLL.atualizarNfce(nfce)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the QR code query service URL for the company's state code, the configured
    ''' environment and the version 4.00 layout, then passes it to NFCeBLL to build the QR string.
    ''' No return type is declared, so callers receive Object.
    ''' </summary>
    Private Function retornarStringQrCode(ByVal nfce As Types.NFe.NFCeType)
        Dim urlPar As String = ""
        Dim bllNfce = New BLL.NFCeBLL(empresaGlobal)

        urlPar = WSNFCe.GetUrlServico(CODUF(empresaGlobal.estado), configGlobal.tpAmbNFCe, WebService.version.v400, WebService.service.ConsultaQrCode)


        Return bllNfce.retornaSringQrCode(nfce, urlPar, configGlobal)


    End Function

    ''' <summary>
    ''' Decides whether a submitted NFC-e was authorized. With indSinc 0 it waits, queries the
    ''' receipt and then loops; with any other value it treats xmlSinc as the authorization response
    ''' already received. It returns True only after storing the protocol, building the final file
    ''' and concluding the sale; every other path saves nfce as not sent and returns False.
    ''' Exceptions are rethrown with a prefix, so callers must handle them.
    ''' </summary>
    Private Function consultaNFCe(ByVal nfce As Types.NFe.NFCeType, Optional indSinc As Integer = 0, Optional xmlSinc As XmlDocument = Nothing) As Boolean
        Try

            Dim objAssinatura As AssinaturaDigital
            If nfce.emissaoAux.Equals("S") Then
                If IsNothing(ModuleNFCe.assinarAux) Then
                    ModuleNFCe.assinarAux = New AssinaturaDigital()
                    ModuleNFCe.assinarAux.SelecionarCertificado(empresaGlobal, True, False)
                End If

                objAssinatura = ModuleNFCe.assinarAux
            Else
                objAssinatura = ModuleNFCe.assinar
            End If

            Dim documentoXml As String = ""
            Dim xmlEnvio As New XmlDocument
            Dim xmlRetorno As New XmlDocument
            Dim motivo As String
            Dim conta As Integer

            'conulta nfce

            If indSinc = 0 Then

                ' tempEsperaCnsultNfce is in seconds, and the same pause comes before each
                ' follow-up query below.
                Thread.Sleep(configGlobal.tempEsperaCnsultNfce * 1000)


                documentoXml = "<consReciNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""><tpAmb>" + nfce.tpAmbNfce.ToString + "</tpAmb><nRec>" + nfce.recibo.Trim + "</nRec></consReciNFe>"

                xmlEnvio.LoadXml(documentoXml)

                ' Counts transport failures: tentativa runs from 0 to 4, so the receipt query is
                ' tried five times with one-second pauses before the last error is rethrown.
                Dim tentativa = 0

                While True
                    Try
                        log("envia xml de consulta de nfce")
                        WSNFCe.certificado = objAssinatura.ocertificadoGlobal
                        WSNFCe.ambiente = nfce.tpAmbNfce
                        xmlRetorno = WSNFCe.RetAutorizacao(xmlEnvio)
                        Exit While
                    Catch ex As Exception
                        Thread.Sleep(1000)
                        If tentativa >= 4 Then
                            Throw New Exception("Erro ao comunicar com o ws. Detalhes: " & ex.Message)
                        End If
                        tentativa += 1

                        Continue While
                    End Try
                End While

                log("Salva retorno da consulta nfce")
                ' Saves the raw receipt response in the recibo folder, named by id, three-digit
                ' series and number, with -AUX for auxiliary emissions.
                xmlRetorno.Save(utilitarios.funcoes.DiretorioAplicativo() + "\nfce\envio\recibo\" + "consReciNFe-" & nfce.idNfce.ToString & "-" & BLL.funcoes.completa(nfce.serieNfce, "0", 3, "L") & "-" & nfce.numNfce & IIf(nfce.emissaoAux.Equals("S"), "-AUX", "") & ".XML")

            Else

                xmlRetorno = xmlSinc

            End If

            'motivo deve conter o status da operação
            motivo = If(xmlRetorno.GetElementsByTagName("infProt").Count > 0, xmlRetorno.GetElementsByTagName("infProt").Item(0)("xMotivo"), xmlRetorno.GetElementsByTagName("xMotivo").Item(0)).InnerText
            ' motivo is read once from the first response and reused for every later outcome. A
            ' first response without infProt, such as batch in processing (105), gives its own
            ' xMotivo.
            conta = 1


            ' conta counts consultation rounds. It starts at 1, each key query (consSitNFe) adds
            ' 1, and queries run only while conta is at most 3, so at most three key queries
            ' follow the first response.
            While True

                If ((xmlRetorno.GetElementsByTagName("cStat").Count > 0)) Then


                    'recibo enviado
                    If xmlRetorno.GetElementsByTagName("cStat").Item(0).InnerText = "103" Or xmlRetorno.GetElementsByTagName("cStat").Item(0).InnerText = "104" Or xmlRetorno.GetElementsByTagName("cStat").Item(0).InnerText = "100" Then
                        log("lote processado com sucesso")

                        'verifica status do protocolo de reto da nota 
                        If xmlRetorno.GetElementsByTagName("infProt").Count > 0 Then
                            ' Authorization is accepted for infProt cStat 100 or 150, and the
                            ' protocol, key and any xMsg are then copied from the response.
                            If (xmlRetorno.GetElementsByTagName("infProt").Item(0)("cStat").InnerText = "100") Or (xmlRetorno.GetElementsByTagName("infProt").Item(0)("cStat").InnerText = "150") Then


                                'numero do protocolo recebido
                                'grava o numero do protocolo no banco

                                log("protocolo de autorização recebido com sucesso")

                                nfce.protocolo = xmlRetorno.GetElementsByTagName("nProt").Item(0).InnerText
                                nfce.informacoes = motivo
                                nfce.chave = xmlRetorno.GetElementsByTagName("chNFe").Item(0).InnerText

                                If xmlRetorno.GetElementsByTagName("xMsg").OfType(Of XmlNode)().Count > 0 Then
                                    nfce.Xmsg = xmlRetorno.GetElementsByTagName("xMsg").Item(0).InnerText
                                End If

                                ' The note number becomes the nine characters starting at position
                                ' 26 of the returned key, so it follows the authorized key rather
                                ' than the local counter.
                                nfce.numNfce = Mid(nfce.chave, 26, 9)
                                nfce.statusEnvio = "S"


                                If Not empresaGlobal.emContingencia = "S" Then

                                    ' Outside contingency, an empty recibo is filled with the
                                    ' protocol number.
                                    If nfce.recibo = "" Then
                                        nfce.recibo = nfce.protocolo
                                    End If
                                End If
                                'deserializa o documento xml
                                Dim nfe As Types.NFe.nfe.TNFe

                                ' Reads the emission date from the file at nfce.arquivo. A failure
                                ' here is only logged and leaves nfce.data unchanged.
                                Try
                                    xmlEnvio.Load(nfce.arquivo)
                                    nfe = BLL.funcoes.Deserializar(xmlEnvio.OuterXml, GetType(Types.NFe.nfe.TNFe))
                                    nfce.data = CDate(nfe.infNFe.ide.dhEmi.Replace("T", " "))
                                Catch ex As Exception
                                    log("Erro ao deserealizar documento")
                                End Try

                                log("gera xml com protocolo")

                                Try
                                    gerarXMLComProtocolo(nfce.arquivo, xmlRetorno)
                                    ' This path mirrors the one gerarXMLComProtocolo writes. That
                                    ' method reports errors in a message box instead of throwing,
                                    ' so this file check is what decides whether nfce.xml is
                                    ' updated.
                                    Dim caminho As String = utilitarios.funcoes.DiretorioAplicativo() + "\nfce\envio\concretizadas\" + "PROT-" + Mid(nfce.arquivo, nfce.arquivo.LastIndexOf("\") + 2)
                                    If File.Exists(caminho) Then
                                        nfce.xml = File.ReadAllBytes(caminho)
                                    End If
                                Catch ex As Exception
                                    log("Erro ao gerar arquivo xml final")
                                End Try

                                ' Saved before concluirOperacao, which receives the note with
                                ' empresa set to the current company.
                                nfBLL.atualizarNfce(nfce)
                                nfce.empresa = empresaGlobal
                                nfBLL.concluirOperacao(nfce, lojaglobal)


                                Return True
                            End If
                        End If

                        'consulta a situação de nfce
                        If conta <= 3 Then
                            ' The batch was accepted but the note is not yet authorized, so the
                            ' situation is queried by access key and the loop restarts with that
                            ' response.
                            Thread.Sleep(configGlobal.tempEsperaCnsultNfce * 1000)
                            documentoXml = "<consSitNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""><tpAmb>" + nfce.tpAmbNfce.ToString + "</tpAmb><xServ>CONSULTAR</xServ><chNFe>" + nfce.chave + "</chNFe></consSitNFe>"
                            xmlEnvio.LoadXml(documentoXml)
                            xmlRetorno = WSNFCe.ConsultaProtocolo(xmlEnvio)
                            conta = conta + 1
                            Continue While
                        Else
                            'mais de tres tentativa de buscar a situação do xml

                            'verifica se nota rejeitada e apresenta o motivo
                            nfce.recibo = ""
                            ' After three key queries without authorization, the receipt is
                            ' cleared and the note is saved as not sent with the first motivo.
                            nfce.statusEnvio = "N"
                            nfce.informacoes = motivo
                            nfBLL.atualizarNfce(nfce)

                            ' For infProt cStat 204, 218, 205, 635 or 539, the company record is
                            ' reloaded and the counter matching this emission is advanced by one
                            ' and saved. That counter is numNfceAux when the sale CNPJ equals the
                            ' store's CNPJAUX, numnfceaux3 for other auxiliary CNPJs, and numNFCe
                            ' for main emissions. Any other code leaves the counters unchanged.
                            Select Case xmlRetorno.GetElementsByTagName("infProt").Item(0)("cStat").InnerText
                                Case 204, 218, 205, 635, 539
                                    empresaGlobal = empresaBLL.selecionaempresa(empresaGlobal.nromaquina)
                                    Dim lj = New BLL.lojaBLL()
                                    Dim l As Types.lojaType = lj.selecionaLoja
                                    If nfce.emissaoAux = "S" Then



                                        If nfce.venda.cnpj = l.CNPJAUX Then

                                            empresaGlobal.numNfceAux += 1

                                        Else

                                            empresaGlobal.numnfceaux3 += 1

                                        End If

                                    Else
                                        empresaGlobal.numNFCe = empresaGlobal.numNFCe + 1
                                    End If
                                    empresaBLL.atualizar(empresaGlobal)
                            End Select

                            Return False
                        End If


                    ElseIf xmlRetorno.GetElementsByTagName("cStat").Item(0).InnerText = "105" Then
                        ' The batch is still being processed: after the pause, the same
                        ' three-query limit applies. Once conta passes 3, the note fails with a
                        ' delay message.
                        Thread.Sleep(configGlobal.tempEsperaCnsultNfce * 1000)

                        'recibo em processamento pela sefaz consulta o recibo novamente
                        log("lote em processamento")
                        If conta <= 3 Then
                            documentoXml = "<consSitNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""><tpAmb>" + nfce.tpAmbNfce.ToString + "</tpAmb><xServ>CONSULTAR</xServ><chNFe>" + nfce.chave + "</chNFe></consSitNFe>"
                            xmlEnvio.LoadXml(documentoXml)
                            xmlRetorno = WSNFCe.ConsultaProtocolo(xmlEnvio)
                            conta = conta + 1
                            Continue While
                        Else

                            'mais de tres tentativa de buscar a situação do xml
                            nfce.informacoes = "Atraso no processamento do lote, operação cancelada. "
                            nfce.statusEnvio = "N"
                            nfBLL.atualizarNfce(nfce)
                            Return False
                        End If


                    End If
                End If

                ' Reached when cStat is missing or has a value neither branch handles. The first
                ' time (conta 1), one key query is made and the loop repeats; after that the loop
                ' ends and the note is treated as not authorized.
                If conta > 1 Then Exit While

                Thread.Sleep(configGlobal.tempEsperaCnsultNfce * 1000)
                documentoXml = "<consSitNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""><tpAmb>" + nfce.tpAmbNfce.ToString + "</tpAmb><xServ>CONSULTAR</xServ><chNFe>" + nfce.chave + "</chNFe></consSitNFe>"
                xmlEnvio.LoadXml(documentoXml)
                xmlRetorno = WSNFCe.ConsultaProtocolo(xmlEnvio)
                conta = conta + 1

            End While

            ' Clears the number and key so the record no longer holds them. The synchronous
            ' response, if there is one, is kept as the stored xml.
            nfce.statusEnvio = "N"
            nfce.numNfce = 0
            nfce.chave = ""
            nfce.informacoes = motivo

            If xmlSinc IsNot Nothing Then
                nfce.xml = System.Text.Encoding.UTF8.GetBytes(xmlSinc.OuterXml)
            End If

            nfBLL.atualizarNfce(nfce)

            Return False

        Catch ex As Exception
            Throw New Exception("Erro ao Consultar Recibo. Det.: " & ex.Message)
        End Try


    End Function

    ''' <summary>
    ''' Wraps the sent NFe element and the response's first protNFe element in a new nfeProc root.
    ''' The result goes to concretizadas as PROT- plus the sent file's name. Errors, including a
    ''' missing source file, are shown in a message box and are not passed on.
    ''' </summary>
    Private Sub gerarXMLComProtocolo(ByVal caminhoXmlEnvio As String, ByVal xmlRetorno As XmlDocument)
        Dim arqfinal As String
        Dim xmlfinal As New XmlDocument
        Dim xmlenvio As New XmlDocument
        Try
            If File.Exists(caminhoXmlEnvio) Then
                ' LastIndexOf is zero-based and Mid is one-based, so +2 starts just after the last
                ' backslash. For C:\x\NFCE-001123.XML the backslash is at index 4, and Mid from 6
                ' gives NFCE-001123.XML.
                arqfinal = utilitarios.funcoes.DiretorioAplicativo() + "\nfce\envio\concretizadas\" & "PROT-" & Mid(caminhoXmlEnvio, caminhoXmlEnvio.LastIndexOf("\") + 2)

                xmlenvio.Load(caminhoXmlEnvio)

                xmlfinal.LoadXml("<nfeProc versao=""4.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""></nfeProc>")

                ' ImportNode with deep True copies each element into xmlfinal, because nodes
                ' cannot be appended across documents.
                xmlfinal.GetElementsByTagName("nfeProc").Item(0).AppendChild(xmlfinal.ImportNode(xmlenvio.GetElementsByTagName("NFe").Item(0), True))
                xmlfinal.GetElementsByTagName("nfeProc").Item(0).AppendChild(xmlfinal.ImportNode(xmlRetorno.GetElementsByTagName("protNFe").Item(0), True))

                xmlfinal.Save(arqfinal)
            Else
                Throw New Exception("Arquivo não encontrado")
            End If
        Catch ex As Exception
            MsgBox("Erro ao gerar xml final com protocolo. Detalhes: " & ex.Message)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Creates the nfce folder tree under the application folder, checking each level before
    ''' creating it. cancelamentoNFCe writes to \NFCE\CANCELAMENTO, which is the same folder as
    ''' \nfce\cancelamento on Windows' case-insensitive file system.
    ''' </summary>
    Private Sub criaDiretorios()
        If Not System.IO.Directory.Exists(utilitarios.funcoes.DiretorioAplicativo() + "\nfce") Then
            System.IO.Directory.CreateDirectory(utilitarios.funcoes.DiretorioAplicativo() + "\nfce")
        End If

        If Not System.IO.Directory.Exists(utilitarios.funcoes.DiretorioAplicativo() + "\nfce\envio") Then
            System.IO.Directory.CreateDirectory(utilitarios.funcoes.DiretorioAplicativo() + "\nfce\envio")
        End If

        If Not System.IO.Directory.Exists(utilitarios.funcoes.DiretorioAplicativo() + "\nfce\envio\qrcode") Then
            System.IO.Directory.CreateDirectory(utilitarios.funcoes.DiretorioAplicativo() + "\nfce\envio\qrcode")
        End If

        If Not System.IO.Directory.Exists(utilitarios.funcoes.DiretorioAplicativo() + "\nfce\envio\concretizadas") Then
            System.IO.Directory.CreateDirectory(utilitarios.funcoes.DiretorioAplicativo() + "\nfce\envio\concretizadas")
        End If

        If Not System.IO.Directory.Exists(utilitarios.funcoes.DiretorioAplicativo() + "\nfce\envio\recibo") Then
            System.IO.Directory.CreateDirectory(utilitarios.funcoes.DiretorioAplicativo() + "\nfce\envio\recibo")
        End If

        If Not System.IO.Directory.Exists(utilitarios.funcoes.DiretorioAplicativo() + "\nfce\cancelamento") Then
            System.IO.Directory.CreateDirectory(utilitarios.funcoes.DiretorioAplicativo() + "\nfce\cancelamento")
        End If

        If Not System.IO.Directory.Exists(utilitarios.funcoes.DiretorioAplicativo() + "\nfce\inutilizacao") Then
            System.IO.Directory.CreateDirectory(utilitarios.funcoes.DiretorioAplicativo() + "\nfce\inutilizacao")
        End If

        If Not System.IO.Directory.Exists(utilitarios.funcoes.DiretorioAplicativo() + "\nfce\PDF") Then
            System.IO.Directory.CreateDirectory(utilitarios.funcoes.DiretorioAplicativo() + "\nfce\PDF")
        End If


    End Sub

    ''' <summary>
    ''' When fecha is False the user must confirm: a refusal cancels the close, while acceptance
    ''' clears emExecucao and aborts threadContingencia. When fecha is True the form closes without
    ''' asking and only emExecucao is cleared.
    ''' </summary>
    Private Sub frmPrincipal_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not fecha Then
            Dim resposta = MsgBox("Esta aplicação é responsável por transmitir NFCe. Deseja realmente fecha-la?", MsgBoxStyle.YesNo)
            If Not resposta = MsgBoxResult.Yes Then
                e.Cancel = True
            Else
                emExecucao = False
                threadContingencia.Abort()
                Exit Sub
            End If
        End If
        emExecucao = False
    End Sub

End Class

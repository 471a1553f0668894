' Prints the NFC-e DANF and handles the Bloco X exchange of Redução Z and monthly stock files. For
' printing, the code first finds the sale or delivery linked to the NFC-e, then prints it or
' exports it to PDF, and records the outcome through nfBLL and inserefiscal. For Bloco X, an
' Assinar method signs the XML when it has no Signature element, makes sure a RespostaBlocoX
' record exists, and writes a sibling .zip. The matching Enviar method sends that zip as Base64,
' while the Consultar and reprocessar methods send a receipt-based message. Every web call first
' copies the signer's certificate into ModuleNFCe.WSNFCe.certificado. Each response is then
' matched to its stored record, saved, and shown through AtualizaDataGridPafECF.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports BLL
Imports NFCeTaltatix.ModuleNFCe
Imports Types
Imports Types.NFe
Imports utilitarios
Imports Ionic.Zip
Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the linked sale or delivery when nfce.venda is empty, then prints. It returns True
    ''' whenever no exception occurs, even if imprimirDANF reports failure. False comes only from
    ''' the catch block, which stores the exception message on the NFC-e.
    ''' </summary>
    Private Function impressaoDANF(nfce As NFCeType, Optional PDF As Boolean = False) As Boolean

        Try
            Dim impressora As New impressoraBLL(empresaGlobal)

            ' Both URLs use the same UF code and environment, and tpAmbNFCe "1" selects production
            ' while any other value selects homologation. One URL is for consultation and the
            ' other is for the QR code, and both are handed to imprimirDANF.
            Dim url = ModuleNFCe.WSNFCe.GetUrlServico(CODUF(empresaGlobal.estado), If(configGlobal.tpAmbNFCe = "1", WebService.ServerEnvironment.producao, WebService.ServerEnvironment.homologacao), WebService.version.v400, WebService.service.ConsultaNFCe)
            Dim urlQrCode = ModuleNFCe.WSNFCe.GetUrlServico(CODUF(empresaGlobal.estado), If(configGlobal.tpAmbNFCe = "1", WebService.ServerEnvironment.producao, WebService.ServerEnvironment.homologacao), WebService.version.v400, WebService.service.ConsultaQrCode)

            If IsNothing(nfce.venda) Then
                Dim bllVenda As New VendaBLL()
                Dim entregaBll As New EntregaBLL
                ' With neither id set, the NFC-e id is used to search first for a pre-sale venda
                ' and then for a delivery. The record found fills venda, its id and tipopgto,
                ' which later steps read. If both searches return id 0, the Throw sends control to
                ' the catch block.
                If nfce.idudata = 0 And nfce.identrega = 0 Then
                    log("verifica se tem vinculo com alguma venda")
                    Dim venda = bllVenda.selecionaVenda(Types.caixaType.filtroPesquisa.FILTRAR_PRE_VENDA_IDS, nfce.idNfce, False)
                    If venda.idudata > 0 Then
                        nfce.venda = venda
                        nfce.idudata = venda.idudata
                        nfce.tipopgto = venda.tipoPgtoVenda
                    Else
                        Dim entrega = entregaBll.selecionaEntrega(nfce.idNfce, Types.entregaType.filtroPesquisaIDS.ID_RET, False)
                        If entrega.identrega > 0 Then
                            nfce.venda = entrega
                            nfce.identrega = entrega.identrega
                            nfce.tipopgto = entrega.tipoPgtoVenda
                        Else
                            Throw New Exception("Identrega e idudata nao informados")
                        End If
                    End If
                ElseIf nfce.idudata > 0 Then
                    nfce.venda = bllVenda.selecionaVenda(Types.caixaType.filtroPesquisa.FILTRAR_UDATA, nfce.idudata, False)
                ElseIf nfce.identrega > 0 Then
                    nfce.venda = entregaBll.selecionaEntrega(nfce.identrega, Types.entregaType.filtroPesquisaIDS.ID, False)
                Else
                    Throw New Exception("Identrega e idudata nao informados")
                End If
            End If

            ' In PDF mode the result of imprimirDANF is not checked, and nothing is written back
            ' to the database.
            If PDF Then
                impressora.imprimirDANF(nfce, empresaGlobal, configGlobal, url, urlQrCode, True)
            Else
                ' A successful print marks the NFC-e as sent and printed and saves it before the
                ' fiscal entry is added.
                If impressora.imprimirDANF(nfce, empresaGlobal, configGlobal, url, urlQrCode, False) Then
                    Dim bllVenda As New VendaBLL()
                    nfce.statusEnvio = "S"
                    nfce.impresso = "S"
                    nfce.empresa = empresaGlobal
                    nfBLL.atualizarNfce(nfce)
                    ' Payment type "F" passes True to inserefiscal, and any other type passes
                    ' False. The last argument is identrega only when idudata is 0: idudata 0 with
                    ' identrega 57 passes 57, while idudata 12 passes 0.
                    If nfce.venda.tipopgtovenda = "F" Then
                        bllVenda.inserefiscal(nfce.idudata, nfce.numNfce, nfce.serieNfce, "NFCE", True, If(nfce.idudata = 0, nfce.identrega, 0))
                    Else
                        bllVenda.inserefiscal(nfce.idudata, nfce.numNfce, nfce.serieNfce, "NFCE", False, If(nfce.idudata = 0, nfce.identrega, 0))
                    End If
                Else
                    nfce.impresso = "N"
                    nfce.informacoes = "Erro ao realizar Impressao DANF"

                    nfBLL.atualizarNfce(nfce)
                End If
            End If

            Return True

        Catch ex As Exception
            ' Any failure above, including a missing sale or delivery, is recorded on the NFC-e as
            ' not printed, with the detail saved in informacoes.
            nfce.impresso = "N"
            nfce.informacoes = "Problema ao realizar impressão da DANF. Detalhes: " & ex.Message

            nfBLL.atualizarNfce(nfce)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Builds a Manutencao/Mensagem/Recibo message and saves it to disk. It signs the Mensagem
    ''' element in that file, reloads the signed file, and sends its text to ConsultarEventoPafECF
    ''' as a "Reduçao Z" query. Returns True only when the saved response has processing code "1".
    ''' </summary>
    Public Function ConsultarArquivoECFReducaoZ(Recibo As String, IdECFImprimir As Int64, empresa As empresaType)
        Try
            Dim mensagem As String
            Dim xml = New XmlDocument
            Dim Xrecbx = New RespostaBlocoX
            Dim nomeXml As String
            ' The file name comes from the ECF id, so id 15 gives
            ' "...\reducaoz\Recibo\rec-15.xml". An earlier file for the same id is deleted before
            ' the new message is written.
            nomeXml = BLL.funcoes.DiretorioAplicativo() & "\reducaoz\Recibo\" & "rec" & "-" & IdECFImprimir & ".xml"

            ModuleNFCe.WSNFCe.certificado = ModuleNFCe.assinar.ocertificadoGlobal
            If (File.Exists(nomeXml)) Then
                File.Delete(nomeXml)
            End If
            mensagem = "<?xml version=""1.0"" encoding=""utf-8""?>" &
                "<Manutencao Versao=""1.0"">" &
                "<Mensagem>" &
                "<Recibo>" & Recibo & "</Recibo>" &
                "</Mensagem>" &
                "</Manutencao>"

            ' Recibo is concatenated straight into the XML text, so a receipt containing < or &
            ' makes LoadXml throw. The outer catch reports that error as a service error.
            xml.LoadXml(mensagem)
            xml.Save(nomeXml)

            ' Assinar signs the file on disk rather than the in-memory document, so the file must
            ' be reloaded to send the signed version.
            If ModuleNFCe.assinar.Assinar(nomeXml, "Mensagem") Then
                xml.Load(nomeXml)

            Else
                Throw New Exception("Erro ao assinar xml de consulta recibo")
            End If

            Xrecbx = ModuleNFCe.WSNFCe.ConsultarEventoPafECF(xml.OuterXml, "Reduçao Z", IdECFImprimir)

            Dim bbllretornoX As New RespostaBlocoXBLL()
            Dim objretorno As New RespostaBlocoX()
            ' RetornarRegistroRespostaBlocoX finds the stored record for this response. Copying
            ' its IdRespostaBlocoX keys both the save and the grid row to that record.
            objretorno = bbllretornoX.RetornarRegistroRespostaBlocoX(Xrecbx)
            Xrecbx.IdRespostaBlocoX = objretorno.IdRespostaBlocoX

            If bbllretornoX.SalvarRespostaBlocoX(Xrecbx) Then
                AtualizaDataGridPafECF(Xrecbx)

                ' "1" is the only processing code treated as success; every other code returns
                ' False.
                If Xrecbx.SituacaoProcessamentoCodigo = "1" Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            ' Every error reaches the caller as a new Exception with this prefix. Only the message
            ' text is kept, not the original exception type or its InnerException.
            Throw New Exception("Erro ao invocar serviço. Destalhes: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same steps as the Redução Z query, with three differences. It writes
    ''' "rep-&lt;id&gt;.xml", adds a Motivo element with the text "Erro", and sends through
    ''' cancelaReprocessaBlocoX with the caller's tipo.
    ''' </summary>
    Public Function reprocessarArquivo(Recibo As String, IdECFImprimir As Int64, ie As String, tipo As String) As Boolean
        Try
            Dim mensagem As String
            Dim xml = New XmlDocument
            Dim Xrecbx = New RespostaBlocoX
            Dim nomeXml As String
            nomeXml = BLL.funcoes.DiretorioAplicativo() & "\reducaoz\Recibo\" & "rep" & "-" & IdECFImprimir & ".xml"

            ModuleNFCe.WSNFCe.certificado = ModuleNFCe.assinar.ocertificadoGlobal
            If (File.Exists(nomeXml)) Then
                File.Delete(nomeXml)
            End If

            ' The line breaks and indentation in this multi-line literal are part of the string.
            ' LoadXml drops them because PreserveWhitespace is False by default.
            mensagem = "<?xml version=""1.0"" encoding=""utf-8""?><Manutencao Versao=""1.0"">
                     <Mensagem>
                     <Recibo>" & Recibo & "</Recibo>
                     <Motivo>Erro</Motivo>
                     </Mensagem>
                     </Manutencao>"

            xml.LoadXml(mensagem)
            xml.Save(nomeXml)

            If ModuleNFCe.assinar.Assinar(nomeXml, "Mensagem") Then
                xml.Load(nomeXml)

            Else
                Throw New Exception("Erro ao assinar xml de consulta recibo")
            End If

            Xrecbx = ModuleNFCe.WSNFCe.cancelaReprocessaBlocoX(xml.OuterXml, tipo, IdECFImprimir)

            Dim bbllretornoX As New RespostaBlocoXBLL()
            Dim objretorno As New RespostaBlocoX()
            objretorno = bbllretornoX.RetornarRegistroRespostaBlocoX(Xrecbx)
            Xrecbx.IdRespostaBlocoX = objretorno.IdRespostaBlocoX

            If bbllretornoX.SalvarRespostaBlocoX(Xrecbx) Then
                AtualizaDataGridPafECF(Xrecbx)

                If Xrecbx.SituacaoProcessamentoCodigo = "1" Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro ao invocar serviço. Destalhes: " & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Unlike the Redução Z query, no message is built or signed here. Recibo is passed to
    ''' ConsultarEventoPafECF as given, with type "Estoque".
    ''' </summary>
    Public Function ConsultarArquivoEstoqueMensal(Recibo As String, IdEstoqueMensal As Int64)
        Try

            Dim Xrecbx = New RespostaBlocoX


            ModuleNFCe.WSNFCe.certificado = ModuleNFCe.assinar.ocertificadoGlobal
            Xrecbx = ModuleNFCe.WSNFCe.ConsultarEventoPafECF(Recibo, "Estoque", IdEstoqueMensal)

            Dim bbllretornoX As New RespostaBlocoXBLL()
            Dim objretorno As New RespostaBlocoX()
            objretorno = bbllretornoX.RetornarRegistroRespostaBlocoX(Xrecbx)
            Xrecbx.IdRespostaBlocoX = objretorno.IdRespostaBlocoX

            If bbllretornoX.SalvarRespostaBlocoX(Xrecbx) Then
                AtualizaDataGridPafECF(Xrecbx)
                If Xrecbx.SituacaoProcessamentoCodigo = "1" Then
                    Return True
                Else
                    Return False
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro ao invocar serviço. Destalhes: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Relies on the zip that AssinarArquivoPafEcfReducaoZ writes next to the XML. When that zip is
    ''' missing, zipArquivo stays empty and the empty string is still sent.
    ''' </summary>
    Public Function EnviarArquivoPafEcfReducaoZ(XEcfImprimir As ECFImprimirType) As Boolean

        Try

            Dim Xrecbx = New RespostaBlocoX

            ModuleNFCe.WSNFCe.certificado = ModuleNFCe.assinar.ocertificadoGlobal

            Dim zipArquivo As String = ""
            ' The last three characters of the path are replaced. For example, "C:\rz\a.xml"
            ' becomes "C:\rz\a.zip", the ".zip" written by AssinarArquivoPafEcfReducaoZ.
            If My.Computer.FileSystem.FileExists(Mid(XEcfImprimir.Arquivo, 1, XEcfImprimir.Arquivo.Length - 3) & "zip") Then

                Using streamZip As FileStream = New FileStream(Mid(XEcfImprimir.Arquivo, 1, XEcfImprimir.Arquivo.Length - 3) & "zip", FileMode.Open)
                    Dim binaryReader As BinaryReader = New BinaryReader(streamZip)
                    ' The whole archive is read into memory and Base64-encoded, which is the form
                    ' passed to EnviarEventoPafECF.
                    zipArquivo = Convert.ToBase64String(binaryReader.ReadBytes(streamZip.Length))
                    streamZip.Close()
                End Using
            End If
            ' "Reduçao Z" is the same label used by the query and by the record that
            ' AssinarArquivoPafEcfReducaoZ inserts.
            Xrecbx = ModuleNFCe.WSNFCe.EnviarEventoPafECF(zipArquivo, "Reduçao Z", XEcfImprimir.IDECFIMPRIMIR)
            Dim bbllretornoX As New RespostaBlocoXBLL()
            Dim objretorno As New RespostaBlocoX()
            objretorno = bbllretornoX.RetornarRegistroRespostaBlocoX(Xrecbx)
            Xrecbx.IdRespostaBlocoX = objretorno.IdRespostaBlocoX
            If bbllretornoX.SalvarRespostaBlocoX(Xrecbx) Then
                AtualizaDataGridPafECF(Xrecbx)
                If Xrecbx.SituacaoProcessamentoCodigo = "1" Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro ao invocar serviço. Destalhes: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Column 0 holds IdRespostaBlocoX as text. The first row whose trimmed column 0 equals the
    ''' response id has columns 1 to 8 overwritten; otherwise a new row is added in the same column
    ''' order. For example, a response with id 42 updates the row showing "42".
    ''' </summary>
    Public Function AtualizaDataGridPafECF(xmlRetorno As RespostaBlocoX)
        Dim grdHas As Boolean = False
        ' An empty grid skips the search and adds the row directly.
        If DataGridPafECF.Rows.Count > 0 Then
            For Each X As DataGridViewRow In DataGridPafECF.Rows

                If X.Cells(0).Value.ToString().Trim = xmlRetorno.IdRespostaBlocoX.ToString().Trim Then
                    X.Cells(1).Value = xmlRetorno.Recibo
                    X.Cells(2).Value = xmlRetorno.Tipo
                    X.Cells(3).Value = xmlRetorno.DataReferencia
                    X.Cells(4).Value = xmlRetorno.SituacaoProcessamentoCodigo
                    X.Cells(5).Value = xmlRetorno.SituacaoProcessamentoDescricao
                    X.Cells(6).Value = xmlRetorno.Mensagem
                    X.Cells(7).Value = xmlRetorno.IdEcfImprimir
                    X.Cells(8).Value = xmlRetorno.IdEstoqueMensal
                    grdHas = True
                    Exit For
                End If

            Next

            If Not grdHas Then
                DataGridPafECF.Rows.Add(xmlRetorno.IdRespostaBlocoX.ToString().Trim, xmlRetorno.Recibo, xmlRetorno.Tipo, xmlRetorno.DataReferencia, xmlRetorno.SituacaoProcessamentoCodigo, xmlRetorno.SituacaoProcessamentoDescricao, xmlRetorno.Mensagem, xmlRetorno.IdEcfImprimir, xmlRetorno.IdEstoqueMensal)
            End If
        Else
            DataGridPafECF.Rows.Add(xmlRetorno.IdRespostaBlocoX.ToString().Trim, xmlRetorno.Recibo, xmlRetorno.Tipo, xmlRetorno.DataReferencia, xmlRetorno.SituacaoProcessamentoCodigo, xmlRetorno.SituacaoProcessamentoDescricao, xmlRetorno.Mensagem, xmlRetorno.IdEcfImprimir, xmlRetorno.IdEstoqueMensal)

        End If
    End Function

    ''' <summary>
    ''' Mirrors EnviarArquivoPafEcfReducaoZ, but is keyed by IdEstoqueMensal and sends with type
    ''' "Estoque". It reads the zip written by AssinarArquivoPafEcfEstoqueMensal.
    ''' </summary>
    Public Function EnviarArquivoPafEcfEstoqueMensal(XEstoqueMensal As EstoqueMensalType) As Boolean

        Try

            Dim Xrecbx = New RespostaBlocoX

            ModuleNFCe.WSNFCe.certificado = ModuleNFCe.assinar.ocertificadoGlobal

            Dim zipArquivo As String = ""
            ' Uses the same swap of the last three characters for "zip" as the Redução Z send.
            If My.Computer.FileSystem.FileExists(Mid(XEstoqueMensal.Arquivo, 1, XEstoqueMensal.Arquivo.Length - 3) & "zip") Then

                Using streamZip As FileStream = New FileStream(Mid(XEstoqueMensal.Arquivo, 1, XEstoqueMensal.Arquivo.Length - 3) & "zip", FileMode.Open)
                    Dim binaryReader As BinaryReader = New BinaryReader(streamZip)
                    zipArquivo = Convert.ToBase64String(binaryReader.ReadBytes(streamZip.Length))
                    streamZip.Close()
                End Using
            End If
            Xrecbx = ModuleNFCe.WSNFCe.EnviarEventoPafECF(zipArquivo, "Estoque", XEstoqueMensal.IdEstoqueMensal)

            Dim bbllretornoX As New RespostaBlocoXBLL()
            Dim objretorno As New RespostaBlocoX()
            objretorno = bbllretornoX.RetornarRegistroRespostaBlocoX(Xrecbx)
            Xrecbx.IdRespostaBlocoX = objretorno.IdRespostaBlocoX
            If bbllretornoX.SalvarRespostaBlocoX(Xrecbx) Then
                AtualizaDataGridPafECF(Xrecbx)
                If Xrecbx.SituacaoProcessamentoCodigo = "1" Then
                    Return True
                Else
                    Return False
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro ao invocar serviço. Destalhes: " & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Signs the Redução Z XML in place under Mensagem when it is unsigned, and makes sure a
    ''' RespostaBlocoX record exists for the ECF id. It then rebuilds the sibling .zip. Returns True
    ''' once the zip is saved and False when signing fails. When the XML file does not exist, it
    ''' returns assinado, which is still False.
    ''' </summary>
    Public Function AssinarArquivoPafEcfReducaoZ(XEcfImprimir As ECFImprimirType, empresa As empresaType) As Boolean

        Dim conteudo As String
        Dim assinado As Boolean = False
        Try

            If File.Exists(XEcfImprimir.Arquivo) Then

                Dim streamReader As StreamReader = File.OpenText(XEcfImprimir.Arquivo)
                conteudo = streamReader.ReadToEnd()
                streamReader.Close()


                Dim documento = New XmlDocument With {
                    .PreserveWhitespace = False
                }
                documento.LoadXml(conteudo)

                ' Any element named Signature anywhere in the document counts as already signed.
                ' The signature itself is not checked.
                If (documento.GetElementsByTagName("Signature").Count > 0) Then
                    assinado = True
                End If

                'caso o arquivo nao esteja assinado...
                If (Not assinado) Then
                    '... tenta assinar
                    Dim assinar As AssinaturaDigital = ModuleNFCe.assinar

                    If File.Exists(XEcfImprimir.Arquivo) Then

                        If Not assinar.Assinar(XEcfImprimir.Arquivo, "Mensagem") Then
                            Return False
                        End If

                    End If


                End If

                Dim XRetornoX As New RespostaBlocoX()
                Dim BLLretornoX As New RespostaBlocoXBLL()
                XRetornoX.IdEcfImprimir = XEcfImprimir.IDECFIMPRIMIR
                XRetornoX.IdRespostaBlocoX = 0
                ' The lookup is by IdEcfImprimir with IdRespostaBlocoX set to 0, and a returned id
                ' of 0 is treated as no stored record. The record inserted here is the one that
                ' later send and query responses match.
                XRetornoX = BLLretornoX.RetornarRegistroRespostaBlocoX(XRetornoX)
                If XRetornoX.IdRespostaBlocoX = 0 Then
                    Dim XRetornoINSERT As New RespostaBlocoX()
                    XRetornoINSERT.Tipo = "Reduçao Z"
                    XRetornoINSERT.IdEcfImprimir = XEcfImprimir.IDECFIMPRIMIR
                    BLLretornoX.InserirRespostaBlocoX(XRetornoINSERT)
                End If
                ' The old zip is removed before a new one is saved at the same path. The archive
                ' therefore holds the XML as it is now, after signing.
                If File.Exists(Mid(XEcfImprimir.Arquivo, 1, XEcfImprimir.Arquivo.Length - 3) & "zip") Then

                    File.Delete(Mid(XEcfImprimir.Arquivo, 1, XEcfImprimir.Arquivo.Length - 3) & "zip")
                End If

                Try
                    Dim zip As ZipFile = New ZipFile()
                    ' An empty directory-in-archive puts the XML at the root of the zip under its
                    ' own file name.
                    zip.AddFile(XEcfImprimir.Arquivo, "")
                    zip.Save(Mid(XEcfImprimir.Arquivo, 1, XEcfImprimir.Arquivo.Length - 3) & "zip")
                    Return True
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try


            Else
                ' This branch is reached only when the XML file is missing, so the result is
                ' False.
                Return assinado

            End If


        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Performs the same steps as AssinarArquivoPafEcfReducaoZ, but for the monthly stock file.
    ''' Records are keyed by IdEstoqueMensal and inserted with Tipo "Estoque". The zip written here
    ''' is what EnviarArquivoPafEcfEstoqueMensal sends.
    ''' </summary>
    Public Function AssinarArquivoPafEcfEstoqueMensal(XEstoqueMensal As EstoqueMensalType, empresa As empresaType) As Boolean

        Dim conteudo As String
        Dim assinado As Boolean = False
        Try

            If File.Exists(XEstoqueMensal.Arquivo) Then

                Dim streamReader As StreamReader = File.OpenText(XEstoqueMensal.Arquivo)
                conteudo = streamReader.ReadToEnd()
                streamReader.Close()


                Dim documento = New XmlDocument With {
                    .PreserveWhitespace = False
                }
                documento.LoadXml(conteudo)

                If (documento.GetElementsByTagName("Signature").Count > 0) Then
                    assinado = True
                End If

                'caso o arquivo nao esteja assinado...
                If (Not assinado) Then
                    '... tenta assinar
                    Dim assinar As AssinaturaDigital = ModuleNFCe.assinar

                    If File.Exists(XEstoqueMensal.Arquivo) Then

                        If Not assinar.Assinar(XEstoqueMensal.Arquivo, "Mensagem") Then
                            Return False
                        End If

                    End If


                End If
                Dim XRetornoX As New RespostaBlocoX()
                Dim BLLretornoX As New RespostaBlocoXBLL()
                XRetornoX.IdEstoqueMensal = XEstoqueMensal.IdEstoqueMensal
                XRetornoX.IdRespostaBlocoX = 0
                ' A returned IdRespostaBlocoX of 0 means no record exists yet for this stock id,
                ' so one is inserted.
                XRetornoX = BLLretornoX.RetornarRegistroRespostaBlocoX(XRetornoX)
                If XRetornoX.IdRespostaBlocoX = 0 Then
                    Dim XRetornoINSERT As New RespostaBlocoX()
                    XRetornoINSERT.Tipo = "Estoque"
                    XRetornoINSERT.IdEstoqueMensal = XEstoqueMensal.IdEstoqueMensal
                    BLLretornoX.InserirRespostaBlocoX(XRetornoINSERT)
                End If
                If File.Exists(Mid(XEstoqueMensal.Arquivo, 1, XEstoqueMensal.Arquivo.Length - 3) & "zip") Then

                    File.Delete(Mid(XEstoqueMensal.Arquivo, 1, XEstoqueMensal.Arquivo.Length - 3) & "zip")
                End If

                Try
                    Dim zip As ZipFile = New ZipFile()
                    zip.AddFile(XEstoqueMensal.Arquivo, "")
                    zip.Save(Mid(XEstoqueMensal.Arquivo, 1, XEstoqueMensal.Arquivo.Length - 3) & "zip")
                    Return True
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try


            Else
                ' This branch is reached only when the stock XML file is missing, so the result is
                ' False.
                Return assinado

            End If


        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class

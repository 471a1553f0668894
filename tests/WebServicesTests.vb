Imports System.IO
Imports System.IO.Compression
Imports System.Xml

''' <summary>
''' Sobe a SEFAZ substituta (stubs/sefaz) na porta 8091 do tests.dll.config, com estado novo e lote
''' processado em 300 ms, e seleciona o certificado da empresa semeada (scripts/certificado.sh).
''' </summary>
Public Class SefazSubstituta
    Implements IDisposable
    Public ReadOnly Processo As Process
    Public ReadOnly Assinatura As New AssinaturaDigital

    Public Sub New()
        Banco.Shell("bash scripts/certificado.sh")
        Banco.Recriar()
        Dim estado = Path.Combine(Path.GetTempPath(), "sefaz-testes-" & Guid.NewGuid().ToString() & ".xml")
        Processo = Process.Start(New ProcessStartInfo("mono", Banco.Raiz & "/stubs/sefaz/bin/Debug/net48/sefaz.exe 8091 " & estado & " 300") With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        Processo.StandardOutput.ReadLine()
        Assert.True(Assinatura.SelecionarCertificado(New empresaBLL().selecionaempresa(1)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Processo.Kill()
    End Sub
End Class

''' <summary>
''' Cada serviço pelo WebServicesNFCe do programa contra a SEFAZ substituta, nas respostas em que o
''' código do programa se ramifica.
''' </summary>
Public Class WebServicesTests
    Implements IClassFixture(Of SefazSubstituta)
    Private ReadOnly assinar As AssinaturaDigital
    Private ReadOnly ws As New WebServicesNFCe With {.ambiente = "2"}

    Public Sub New(sefaz As SefazSubstituta)
        assinar = sefaz.Assinatura
        ws.certificado = assinar.ocertificadoGlobal
    End Sub

    Private Function Xml(texto As String) As XmlDocument
        Dim d As New XmlDocument
        d.LoadXml(texto)
        Return d
    End Function

    ''' <summary>Grava o XML num arquivo, assina a tag com o Assinar do programa e devolve o texto assinado.</summary>
    Private Function Assinado(texto As String, tag As String, Optional nome As String = "nfce") As String
        Dim arq = Path.Combine(Path.GetTempPath(), nome & "-" & Guid.NewGuid().ToString() & ".xml")
        File.WriteAllText(arq, texto)
        Assert.True(assinar.Assinar(arq, tag), assinar.vResultadoString)
        Return File.ReadAllText(arq).TrimStart(ChrW(&HFEFF))
    End Function

    Private Function Chave(nNF As Integer, Optional dvErrado As Boolean = False) As String
        Dim base = "41" & Now.ToString("yyMM") & "11222333000181" & "65001" & nNF.ToString("D9") & "1" & "20260001"
        Dim soma = 0
        For i = 0 To 42
            soma += CInt(base(42 - i).ToString()) * (2 + i Mod 8)
        Next
        Return base & ((If(soma Mod 11 < 2, 0, 11 - soma Mod 11) + If(dvErrado, 1, 0)) Mod 10)
    End Function

    Private Function EnviNFe(chave As String, indSinc As Integer, Optional adultera As Boolean = False) As XmlDocument
        Dim nfe = Assinado("<NFe xmlns=""http://www.portalfiscal.inf.br/nfe""><infNFe versao=""4.00"" Id=""NFe" & chave & """><ide><cUF>41</cUF><cNF>" & Mid(chave, 36, 8) &
            "</cNF><mod>65</mod><serie>1</serie><nNF>" & CInt(Mid(chave, 26, 9)) & "</nNF><dhEmi>" & Now.ToString("yyyy-MM-dd") & "T10:00:00-03:00</dhEmi><tpEmis>1</tpEmis><cDV>" &
            Right(chave, 1) & "</cDV><tpAmb>2</tpAmb></ide><emit><CNPJ>11222333000181</CNPJ></emit><total><vNF>20.50</vNF></total></infNFe></NFe>", "infNFe")
        If adultera Then nfe = nfe.Replace("20.50", "2.05")
        Return Xml("<enviNFe versao=""4.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""><idLote>1</idLote><indSinc>" & indSinc & "</indSinc>" & nfe & "</enviNFe>")
    End Function

    Private Function Situacao(chave As String) As XmlDocument
        Return ws.ConsultaProtocolo(Xml("<consSitNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""><tpAmb>2</tpAmb><xServ>CONSULTAR</xServ><chNFe>" & chave & "</chNFe></consSitNFe>"))
    End Function

    Private Function Tag(doc As XmlDocument, nome As String) As String
        Return doc.GetElementsByTagName(nome)(0).InnerText
    End Function

    <Fact>
    Public Sub AutorizacaoPorReciboPassaDeEmProcessamentoAAutorizadaEReenvioEDuplicidade()
        Dim ch = Chave(11)
        Dim envio = ws.Autorizacao(EnviNFe(ch, 0))
        Assert.Equal("103", Tag(envio, "cStat"))
        Dim consRec = Xml("<consReciNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""><tpAmb>2</tpAmb><nRec>" & Tag(envio, "nRec") & "</nRec></consReciNFe>")
        Assert.Equal("105", Tag(ws.RetAutorizacao(consRec), "cStat"))
        Threading.Thread.Sleep(400)
        Dim ret = ws.RetAutorizacao(consRec)
        Assert.Equal({"104", "100", ch}, {Tag(ret, "cStat"), ret.GetElementsByTagName("infProt")(0)("cStat").InnerText, Tag(ret, "chNFe")})
        Assert.Equal(Tag(ret, "nProt"), Tag(Situacao(ch), "nProt"))
        Dim dup = ws.Autorizacao(EnviNFe(ch, 1))
        Assert.Equal({"104", "Rejeição: Duplicidade de NF-e"}, {Tag(dup, "cStat"), dup.GetElementsByTagName("infProt")(0)("xMotivo").InnerText})
    End Sub

    <Fact>
    Public Sub AutorizacaoSincronaRejeitaAssinaturaEDigitoErradosEConsultaNaoAchaANota()
        Assert.Equal("297", ws.Autorizacao(EnviNFe(Chave(12), 1, adultera:=True)).GetElementsByTagName("infProt")(0)("cStat").InnerText)
        Assert.Equal("502", ws.Autorizacao(EnviNFe(Chave(13, dvErrado:=True), 1)).GetElementsByTagName("infProt")(0)("cStat").InnerText)
        Assert.Equal("Rejeição: NF-e não consta na base de dados da SEFAZ", Tag(Situacao(Chave(12)), "xMotivo"))
    End Sub

    <Fact>
    Public Sub StatusServicoEmOperacao()
        Dim ret = ws.StatusServico(Xml("<consStatServ xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""><tpAmb>2</tpAmb><cUF>41</cUF><xServ>STATUS</xServ></consStatServ>"))
        Assert.Equal({"107", "Serviço em Operação"}, {Tag(ret, "cStat"), Tag(ret, "xMotivo")})
    End Sub

    <Fact>
    Public Sub InutilizacaoHomologaFaixaUmaVez()
        Dim inut = Function() ws.Inutilizacao(Xml(Assinado("<inutNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""><infInut Id=""ID41" & Now.ToString("yy") &
            "1122233300018165001000000100000010099""><tpAmb>2</tpAmb><xServ>INUTILIZAR</xServ><cUF>41</cUF><ano>" & Now.ToString("yy") & "</ano><CNPJ>11222333000181</CNPJ>" &
            "<mod>65</mod><serie>1</serie><nNFIni>100</nNFIni><nNFFin>10099</nNFFin><xJust>INumeracao nao utilizada</xJust></infInut></inutNFe>", "infInut")))
        Dim ret = inut()
        Assert.Equal("102", Tag(ret, "cStat"))
        Assert.Equal(15, Tag(ret, "nProt").Length)
        Assert.Equal("256", Tag(inut(), "cStat"))
    End Sub

    <Fact>
    Public Sub CancelamentoRegistraEventoDaNotaAutorizadaUmaVez()
        Dim ch = Chave(21)
        Dim nProt = Tag(ws.Autorizacao(EnviNFe(ch, 1)), "nProt")
        Dim evento = Function(chNFe As String) ws.RecepcaoEvento(Xml(Assinado("<envEvento xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""1.00""><idLote>1</idLote><evento versao=""1.00"">" &
            "<infEvento Id=""ID110111" & chNFe & "01""><cOrgao>41</cOrgao><tpAmb>2</tpAmb><CNPJ>11222333000181</CNPJ><chNFe>" & chNFe & "</chNFe><dhEvento>" & Now.ToString("yyyy-MM-ddTHH:mm:ss") &
            "-03:00</dhEvento><tpEvento>110111</tpEvento><nSeqEvento>1</nSeqEvento><verEvento>1.00</verEvento><detEvento versao=""1.00""><descEvento>Cancelamento</descEvento><nProt>" & nProt &
            "</nProt><xJust>Cliente desistiu da compra</xJust></detEvento></infEvento></evento></envEvento>", "infEvento")))
        Dim ret = evento(ch)
        Assert.Equal({"128", "135"}, {Tag(ret, "cStat"), ret.GetElementsByTagName("infEvento")(0)("cStat").InnerText})
        Assert.NotEqual(nProt, Tag(ret, "nProt"))
        Assert.Equal("573", evento(ch).GetElementsByTagName("infEvento")(0)("cStat").InnerText)
        Assert.Equal("217", evento(Chave(22)).GetElementsByTagName("infEvento")(0)("cStat").InnerText)
        Assert.Equal("101", Tag(Situacao(ch), "cStat"))
    End Sub

    <Fact>
    Public Sub BlocoXRecebeArquivoAssinadoProcessaNaConsultaERejeitaOResto()
        Dim zip = Function(conteudo As String)
                      Using m As New MemoryStream
                          Using z As New ZipArchive(m, ZipArchiveMode.Create)
                              Using w As New StreamWriter(z.CreateEntry("arquivo.xml").Open())
                                  w.Write(conteudo)
                              End Using
                          End Using
                          Return Convert.ToBase64String(m.ToArray())
                      End Using
                  End Function
        Dim rz = "<ReducaoZ Versao=""1.0""><Mensagem><DataReferencia>2026-12-14</DataReferencia></Mensagem></ReducaoZ>"
        Dim envio = ws.EnviarEventoPafECF(zip(Assinado(rz, "Mensagem", "reducaoz")), "Reduçao Z", 7)
        Assert.Equal({"0", "2026-12-14", "7", "0"}, {envio.SituacaoProcessamentoCodigo, envio.DataReferencia, envio.IdEcfImprimir.ToString(), envio.IdEstoqueMensal.ToString()})
        Dim consulta = ws.ConsultarEventoPafECF(Assinado("<Manutencao Versao=""1.0""><Mensagem><Recibo>" & envio.Recibo & "</Recibo></Mensagem></Manutencao>", "Mensagem"), "Reduçao Z", 7)
        Assert.Equal({envio.Recibo, "1"}, {consulta.Recibo, consulta.SituacaoProcessamentoCodigo})
        Assert.Equal("0", ws.cancelaReprocessaBlocoX(Assinado("<Manutencao Versao=""1.0""><Mensagem><Recibo>" & envio.Recibo & "</Recibo><Motivo>Erro</Motivo></Mensagem></Manutencao>", "Mensagem"), "Reduçao Z", 7).SituacaoProcessamentoCodigo)
        Dim semAssinatura = ws.EnviarEventoPafECF(zip(rz), "Estoque", 5)
        Assert.Equal({"2", "5"}, {semAssinatura.SituacaoProcessamentoCodigo, semAssinatura.IdEstoqueMensal.ToString()})
        Assert.Equal("2", ws.ConsultarEventoPafECF("999999", "Estoque", 5).SituacaoProcessamentoCodigo)
    End Sub

    <Fact>
    Public Sub UrlDaUfOuDoSvrs()
        Assert.Equal("https://homologacao.nfce.sefa.pr.gov.br/nfce/NFeAutorizacao4", ws.GetUrlServico("41", WebService.ServerEnvironment.Homologacao, WebService.version.v400, WebService.service.Autorizacao))
        Assert.Equal("http://www.fazenda.pr.gov.br/nfce/qrcode", ws.GetUrlServico("41", "1", WebService.version.v400, WebService.service.ConsultaQrCode))
        Assert.StartsWith("https://nfce.svrs.rs.gov.br/", ws.GetUrlServico("42", 1, WebService.version.v400, WebService.service.StatusServico))
    End Sub

    <Fact>
    Public Sub AssinarRecusaTagAusenteERepetida()
        Dim arq = Path.GetTempFileName()
        File.WriteAllText(arq, "<inutNFe><infInut Id=""ID1"" /></inutNFe>")
        Assert.False(assinar.Assinar(arq, "infNFe"))
        Assert.Equal(4, assinar.vResultado)
        File.WriteAllText(arq, "<enviNFe><NFe><infNFe Id=""NFe1"" /></NFe><NFe><infNFe Id=""NFe2"" /></NFe></enviNFe>")
        Assert.False(assinar.Assinar(arq, "infNFe"))
        Assert.Equal(5, assinar.vResultado)
    End Sub
End Class

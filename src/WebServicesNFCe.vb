Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Xml
Imports Types

''' <summary>
''' Cliente SOAP 1.2 dos serviços da NFC-e 4.00 e do Bloco X. As URLs vêm de WebServices.xml (pasta do
''' programa); o appSetting "servidorSefaz", quando existe, troca esquema, host e porta delas no envio.
''' </summary>
Public Class WebServicesNFCe
    ''' <summary>
    ''' When set, it is attached as the TLS client certificate on every request from Postar; Nothing
    ''' sends requests without one.
    ''' </summary>
    Public certificado As X509Certificate2
    ''' <summary>
    ''' Integer key used to choose both the NFC-e URL in GetUrlServico and the Bloco X URL in
    ''' BlocoX. It starts at the Homologacao value.
    ''' </summary>
    Public ambiente As Integer = WebService.ServerEnvironment.Homologacao

    Private Const nsBlocoX As String = "http://webservices.sef.sc.gov.br/wsDfeSiv/"
    ''' <summary>
    ''' servicos, namespaces and urlsBlocoX are shared by all instances and filled by the first
    ''' constructor that loads the file successfully.
    ''' </summary>
    Private Shared servicos As List(Of WebService)
    Private Shared namespaces As List(Of NfceNamespace)
    Private Shared urlsBlocoX As New Dictionary(Of Integer, String)

    Public Sub New()
        ' servicos is assigned only after parsing succeeds, so a failed load leaves it Nothing and
        ' the next New tries again. Later instances skip the file.
        If servicos IsNot Nothing Then Exit Sub
        Try
            Dim arquivo As New XmlDocument
            arquivo.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WebServices.xml"))
            Dim lista As New List(Of WebService)
            For Each no As XmlElement In arquivo.GetElementsByTagName("WebService")
                ' Enum.Parse throws on a uf, servico or versao value that is not an enum member,
                ' and CInt throws on an empty ambiente. Any of these aborts the whole load.
                lista.Add(New WebService With {
                    .estado = [Enum].Parse(GetType(WebService.UF), no.GetAttribute("uf")),
                    .ambiente = CInt(no.GetAttribute("ambiente")),
                    .servico = [Enum].Parse(GetType(WebService.service), no.GetAttribute("servico")),
                    .versao = [Enum].Parse(GetType(WebService.version), no.GetAttribute("versao")),
                    .url = no.GetAttribute("url")})
            Next
            For Each no As XmlElement In arquivo.GetElementsByTagName("BlocoX")
                ' A later BlocoX element with the same ambiente overwrites the earlier URL.
                urlsBlocoX(CInt(no.GetAttribute("ambiente"))) = no.GetAttribute("url")
            Next
            ' Layout 4.00: namespace http://www.portalfiscal.inf.br/nfe/wsdl/NFe<Serviço>4.
            namespaces = New List(Of NfceNamespace)
            ' One entry per service, all marked v400. Autorizacao, for example, gets a namespace
            ' ending in NFeAutorizacao4.
            For Each s As WebService.service In [Enum].GetValues(GetType(WebService.service))
                namespaces.Add(New NfceNamespace With {.servico = s, .versao = WebService.version.v400,
                               .Namespace = "http://www.portalfiscal.inf.br/nfe/wsdl/NFe" & s.ToString() & "4"})
            Next
            servicos = lista
        Catch ex As Exception
            ' Only the message of the original exception is carried into the new one.
            Throw New Exception("Erro ao carregar WebServices.xml. Detalhes: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' URL do serviço para a UF (código, ex. "41") e ambiente (1/2); sem entrada da UF, a do SVRS.
    ''' </summary>
    Public Function GetUrlServico(uf As String, ambiente As Object, versao As WebService.version, servico As WebService.service) As String
        ' CInt throws if uf is not numeric, as can happen when CodigoUF reads an unexpected value.
        Dim amb As Integer = CInt(ambiente)
        ' Looks for the given UF first, then the SVRS entry. A UF with no matching row for this
        ' ambiente, versao and servico falls back to the SVRS URL.
        For Each estado In {CInt(uf), CInt(WebService.UF.SVRS)}
            Dim ws = servicos.FirstOrDefault(Function(w) w.estado = estado AndAlso w.ambiente = amb AndAlso w.versao = versao AndAlso w.servico = servico)
            If ws IsNot Nothing Then Return ws.url
        Next
        Throw New Exception("Serviço " & servico.ToString() & " não configurado para a UF " & uf & " (ambiente " & amb & ").")
    End Function

    Public Function Autorizacao(xml As XmlDocument) As XmlDocument
        Return Enviar(xml, WebService.service.Autorizacao)
    End Function

    Public Function RetAutorizacao(xml As XmlDocument) As XmlDocument
        Return Enviar(xml, WebService.service.RetAutorizacao)
    End Function

    Public Function ConsultaProtocolo(xml As XmlDocument) As XmlDocument
        Return Enviar(xml, WebService.service.ConsultaProtocolo)
    End Function

    Public Function StatusServico(xml As XmlDocument) As XmlDocument
        Return Enviar(xml, WebService.service.StatusServico)
    End Function

    Public Function Inutilizacao(xml As XmlDocument) As XmlDocument
        Return Enviar(xml, WebService.service.Inutilizacao)
    End Function

    Public Function RecepcaoEvento(xml As XmlDocument) As XmlDocument
        Return Enviar(xml, WebService.service.RecepcaoEvento)
    End Function

    Public Function EnviarEventoPafECF(zipBase64 As String, tipo As String, id As Long) As RespostaBlocoX
        Return BlocoX("Transmitir", zipBase64, tipo, id)
    End Function

    Public Function ConsultarEventoPafECF(xmlOuRecibo As String, tipo As String, id As Long) As RespostaBlocoX
        Return BlocoX("ConsultarProcessamentoArquivo", xmlOuRecibo, tipo, id)
    End Function

    ''' <summary>
    ''' Redução Z é reprocessada; os demais tipos (estoque) são cancelados.
    ''' </summary>
    Public Function cancelaReprocessaBlocoX(xml As String, tipo As String, id As Long) As RespostaBlocoX
        ' The comparison is exact against "Reduçao Z"; any other tipo string, including "Estoque",
        ' sends CancelarArquivo.
        Return BlocoX(If(tipo = "Reduçao Z", "ReprocessarArquivo", "CancelarArquivo"), xml, tipo, id)
    End Function

    ''' <summary>
    ''' Envia a mensagem em nfeDadosMsg e devolve o conteúdo de nfeResultMsg (retEnviNFe, retConsSitNFe, ...).
    ''' </summary>
    Private Function Enviar(xml As XmlDocument, servico As WebService.service) As XmlDocument
        ' The same namespace wraps the message body and is sent as the SOAP action. First cannot
        ' fail once the constructor has filled namespaces for every service.
        Dim ns As String = namespaces.First(Function(n) n.servico = servico AndAlso n.versao = WebService.version.v400).Namespace
        Dim url As String = GetUrlServico(CodigoUF(xml), ambiente, WebService.version.v400, servico)
        ' Only the document element is embedded, so an XML declaration in the input document is
        ' dropped.
        Dim resposta = Postar(url, "<nfeDadosMsg xmlns=""" & ns & """>" & xml.DocumentElement.OuterXml & "</nfeDadosMsg>", ns)
        Dim resultado = resposta.GetElementsByTagName("nfeResultMsg", ns)
        ' Whitespace is not preserved when parsing, so FirstChild is the returned element itself,
        ' such as retEnviNFe.
        If resultado.Count = 0 OrElse resultado(0).FirstChild Is Nothing Then Throw New Exception("Retorno inválido do web service: " & resposta.OuterXml)
        Dim retorno As New XmlDocument
        ' The result is copied into its own document so callers can use DocumentElement directly.
        retorno.LoadXml(resultado(0).FirstChild.OuterXml)
        Return retorno
    End Function

    ''' <summary>
    ''' A UF vem da mensagem: cUF, cOrgao, ou os dois primeiros dígitos da chave ou do recibo.
    ''' </summary>
    Private Function CodigoUF(xml As XmlDocument) As String
        ' The first tag found wins, in this order. GetElementsByTagName matches by name anywhere
        ' in the document; for example, a chNFe starting with 41 yields "41".
        For Each tag In {"cUF", "cOrgao", "chNFe", "nRec"}
            If xml.GetElementsByTagName(tag).Count > 0 Then Return Left(xml.GetElementsByTagName(tag)(0).InnerText.Trim(), 2)
        Next
        ' With none of the four tags present, the SVRS code is used, which leads GetUrlServico
        ' straight to the SVRS entry.
        Return CInt(WebService.UF.SVRS).ToString()
    End Function

    Private Function BlocoX(operacao As String, conteudo As String, tipo As String, id As Long) As RespostaBlocoX
        Dim url As String = ""
        ' The lookup uses the instance's ambiente; a missing key throws here, before any request
        ' is made.
        If Not urlsBlocoX.TryGetValue(ambiente, url) Then Throw New Exception("Serviço do Bloco X não configurado (ambiente " & ambiente & ").")
        ' SecurityElement.Escape turns <, >, &, quotes and apostrophes into entities, so the XML
        ' or base64 payload travels as text inside pXml. The action is the namespace followed by
        ' the operation name.
        Dim resposta = Postar(url, "<" & operacao & " xmlns=""" & nsBlocoX & """><pXml>" & System.Security.SecurityElement.Escape(conteudo) & "</pXml></" & operacao & ">", nsBlocoX & operacao)
        Dim r = resposta.GetElementsByTagName("Resposta")
        If r.Count = 0 Then Throw New Exception("Retorno inválido do Bloco X: " & resposta.OuterXml)
        ' Reads a named child of the first Resposta element and returns "" when that child is
        ' absent.
        Dim campo = Function(nome As String) If(r(0)(nome) Is Nothing, "", r(0)(nome).InnerText)
        ' The id goes to IdEstoqueMensal when tipo is "Estoque" and to IdEcfImprimir otherwise;
        ' the other field is set to 0.
        Return New RespostaBlocoX With {.Recibo = campo("Recibo"), .Tipo = tipo, .DataReferencia = campo("DataReferencia"),
            .SituacaoProcessamentoCodigo = campo("SituacaoProcessamentoCodigo"), .SituacaoProcessamentoDescricao = campo("SituacaoProcessamentoDescricao"),
            .Mensagem = campo("Mensagem"), .IdEcfImprimir = If(tipo = "Estoque", 0, id), .IdEstoqueMensal = If(tipo = "Estoque", id, 0)}
    End Function

    Private Function Postar(url As String, corpo As String, acao As String) As XmlDocument
        Dim servidor As String = ConfigurationManager.AppSettings("servidorSefaz")
        ' Keeps the configured scheme, host and port and appends the path and query of the listed
        ' URL. TrimEnd removes a trailing slash so the joined URL does not get a double slash.
        If Not String.IsNullOrEmpty(servidor) Then url = servidor.TrimEnd("/"c) & New Uri(url).PathAndQuery
        Dim envelope As String = "<?xml version=""1.0"" encoding=""utf-8""?><soap12:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" " &
            "xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap12=""http://www.w3.org/2003/05/soap-envelope""><soap12:Body>" & corpo & "</soap12:Body></soap12:Envelope>"
        Dim dados As Byte() = Encoding.UTF8.GetBytes(envelope)
        Dim req = DirectCast(WebRequest.Create(url), HttpWebRequest)
        req.Method = "POST"
        ' SOAP 1.2 carries the action as a parameter of the content type instead of a SOAPAction
        ' header.
        req.ContentType = "application/soap+xml; charset=utf-8; action=""" & acao & """"
        ' The length is the UTF-8 byte count, not the string length, since accented characters
        ' take more than one byte.
        req.ContentLength = dados.Length
        If certificado IsNot Nothing Then req.ClientCertificates.Add(certificado)
        Using s = req.GetRequestStream()
            s.Write(dados, 0, dados.Length)
        End Using
        Dim resposta As New XmlDocument
        ' GetResponse throws WebException on an HTTP error status, and LoadXml throws if the body
        ' is not XML. Either way no XmlDocument is returned.
        Using resp = req.GetResponse(), leitor As New StreamReader(resp.GetResponseStream(), Encoding.UTF8)
            resposta.LoadXml(leitor.ReadToEnd())
        End Using
        Return resposta
    End Function
End Class

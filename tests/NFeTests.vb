Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Xml
Imports NFCeTaltatix
Imports Types.NFe.nfe

''' <summary>
''' A NFC-e que frmPrincipal monta: chave de acesso, grupos de ICMS/PIS/COFINS, QR Code e a
''' emissão em contingência por transmitirNFCe (assinada, com infNFeSupl, numeração avançada).
''' </summary>
Public Class NFeTests
    ''' <summary>
    ''' FormatterServices.GetUninitializedObject builds the form without running its constructor or
    ''' field initializers, so it has no controls. Only methods that need no controls can be called
    ''' on it, and any instance field they read, such as nfBLL, must be set by reflection.
    ''' </summary>
    Private ReadOnly form As frmPrincipal = FormatterServices.GetUninitializedObject(GetType(frmPrincipal))
    ''' <summary>
    ''' ModuleNFCe is reached by name, and its globals are Shared fields, so SetValue and GetValue
    ''' take Nothing as the target.
    ''' </summary>
    Private ReadOnly modulo As Type = GetType(frmPrincipal).Assembly.GetType("NFCeTaltatix.ModuleNFCe")
    Private ReadOnly empresa As empresaType

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test starts from a recreated database.
    ''' The global company, config and store are reloaded from it before any form method runs.
    ''' </summary>
    Public Sub New()
        Banco.Recriar()
        empresa = New empresaBLL().selecionaempresa(1)
        modulo.GetField("empresaGlobal").SetValue(Nothing, empresa)
        modulo.GetField("configGlobal").SetValue(Nothing, New ConfigBLL().retornaConfig())
        modulo.GetField("lojaglobal").SetValue(Nothing, New lojaBLL().selecionaLoja())
    End Sub

    ''' <summary>
    ''' Looks up public and non-public instance methods by name. It rethrows the inner exception so
    ''' callers see the method's own exception type and message rather than
    ''' TargetInvocationException.
    ''' </summary>
    Private Function Chamar(metodo As String, ParamArray args As Object()) As Object
        Try
            Return GetType(frmPrincipal).GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(form, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    <Fact>
    Public Sub ChaveDeAcessoEDigitoConferemComGerarChave()
        ' The check digit is computed over a fixed 43-digit key. The expected value is 5.
        Assert.Equal(5, form.calculaDV("4117041042272400018765001000000510100001023"))
        Dim data = New Date(2024, 3, 15)
        ' The expected 43 digits contain the call's inputs. March 2024 appears as 2403, the number
        ' 7 is padded to 000000007, series "1" becomes 001, and "00014168" is the last eight
        ' digits.
        Dim chave = form.geraChave("00014168", 7, "1", empresa, data, 1)
        Assert.Equal("4124031122233300018165001000000007100014168", chave)
        Dim conferencia As frmConferenciaXml = FormatterServices.GetUninitializedObject(GetType(frmConferenciaXml))
        ' The conference form's generator must agree with geraChave. It returns the same 43 digits
        ' with the check digit, here 2, appended.
        Assert.Equal(chave & "2", conferencia.gerarChave(7, data, "1"))
    End Sub

    ''' <summary>
    ''' Each row gives the ICMS CST, the PIS/COFINS CST and the exact inner XML expected under
    ''' imposto. The figures trace as (100 − 10) × 80% = 72.00, then 72 × 18% = 12.96, and the
    ''' PIS/COFINS base is 100 − 12.96 = 87.04.
    ''' </summary>
    <Theory>
    <InlineData("00", "01", "<ICMS><ICMS00><orig>0</orig><CST>00</CST><modBC>0</modBC><vBC>72.00</vBC><pICMS>18.00</pICMS><vICMS>12.96</vICMS></ICMS00></ICMS>" &
        "<PIS><PISAliq><CST>01</CST><vBC>87.04</vBC><pPIS>1.65</pPIS><vPIS>1.44</vPIS></PISAliq></PIS>" &
        "<COFINS><COFINSAliq><CST>01</CST><vBC>87.04</vBC><pCOFINS>7.60</pCOFINS><vCOFINS>6.62</vCOFINS></COFINSAliq></COFINS>")>
    <InlineData("70", "04", "<ICMS><ICMS70><orig>0</orig><CST>70</CST><modBC>0</modBC><pRedBC>20.00</pRedBC><vBC>72.00</vBC><pICMS>18.00</pICMS><vICMS>12.96</vICMS>" &
        "<modBCST>4</modBCST><vBCST>0.00</vBCST><pICMSST>0.00</pICMSST><vICMSST>0.00</vICMSST></ICMS70></ICMS><PIS><PISNT><CST>04</CST></PISNT></PIS><COFINS><COFINSNT><CST>04</CST></COFINSNT></COFINS>")>
    <InlineData("101", "07", "<ICMS><ICMSSN101><orig>0</orig><CSOSN>101</CSOSN><pCredSN>2.50</pCredSN><vCredICMSSN>2.50</vCredICMSSN></ICMSSN101></ICMS>")>
    <InlineData("40", "04", "<ICMS><ICMS40><orig>0</orig><CST>40</CST></ICMS40></ICMS><PIS><PISNT><CST>04</CST></PISNT></PIS><COFINS><COFINSNT><CST>04</CST></COFINSNT></COFINS>")>
    <InlineData("102", "07", "<ICMS><ICMSSN102><orig>0</orig><CSOSN>102</CSOSN></ICMSSN102></ICMS>")>
    Public Sub ImpostosDoItemConformeCst(cst As String, cstPisCofins As String, esperado As String)
        ' Only the CSOSN 101 row uses this rate, giving 100 × 2.5% = 2.50 for vCredICMSSN.
        empresa.aliqCalcCredSn = 2.5D
        Dim item As New itemType With {.precototal = 100, .prod = New produtoType With {.cstTributacao = cst, .aliqIcms = 18, .baseIcms = 80,
            .cstTributacaoPis = cstPisCofins, .Pis = 1.65D, .basePis = 100, .cstTributacaoCofins = cstPisCofins, .cofins = 7.6D, .baseCofins = 100}}
        Dim imposto As New TNFeInfNFeDetImposto With {.ICMS = New TNFeInfNFeDetImpostoICMS}
        Dim pis As New TNFeInfNFeDetImpostoPIS, cofins As New TNFeInfNFeDetImpostoCOFINS
        Chamar("escreve_icms", item, imposto.ICMS, 10D, 0D)
        ' The arrays are kept so the third argument can be read back after Invoke. Reflection
        ' copies ByRef results into the argument array, and the ICMS group passed as the fourth
        ' argument is what lowers the PIS/COFINS base.
        Dim argsPis As Object() = {item, pis, 0D, imposto.ICMS}, argsCofins As Object() = {item, cofins, 0D, imposto.ICMS}
        Chamar("escreve_pis", argsPis)
        Chamar("escreve_cofins", argsCofins)
        ' Groups are attached only when the writer filled them. For the "07" rows the expected XML
        ' has no PIS or COFINS element at all.
        If pis.Item IsNot Nothing Then imposto.PIS = pis
        If cofins.Item IsNot Nothing Then imposto.COFINS = cofins
        Dim arquivo = IO.Path.GetTempFileName()
        ' A minimal note with a single item is enough, because only the imposto element is
        ' inspected.
        form.Serializar(New TNFe With {.infNFe = New TNFeInfNFe With {.det = {New TNFeInfNFeDet With {.nItem = "1", .imposto = imposto}}}}, arquivo)
        Dim doc As New XmlDocument
        doc.Load(arquivo)
        ' The serializer repeats the NF-e default namespace on the child elements. Stripping it
        ' lets the expected strings stay namespace-free.
        Assert.Equal(esperado, doc.GetElementsByTagName("imposto")(0).InnerXml.Replace(" xmlns=""http://www.portalfiscal.inf.br/nfe""", ""))
        ' For CST 01 the ByRef value is 87.04 × 1.65% = 1.436, rounded to 1.44. The non-taxed CSTs
        ' leave it at 0.
        Assert.Equal(If(cstPisCofins = "01", 1.44D, 0D), argsPis(2))
    End Sub

    <Fact>
    Public Sub CstDeIcmsInvalidoInterrompeOItem()
        ' "99" is not among the CSTs the writer accepts.
        Dim item As New itemType With {.precototal = 10, .prod = New produtoType With {.cstTributacao = "99"}}
        ' Assert.Throws requires the exact type, which works only because Chamar unwraps the
        ' reflection exception.
        Dim ex = Assert.Throws(Of Exception)(Sub() Chamar("escreve_icms", item, New TNFeInfNFeDetImpostoICMS, 0D, 0D))
        Assert.Equal("Erro ao escrever icms. Detalhes: CST tributação inválido", ex.Message)
    End Sub

    <Fact>
    Public Sub QrCodeVersao2OnlineEContingencia()
        Dim bll As New NFCeBLL(empresa)
        Dim config = New ConfigBLL().retornaConfig()
        Dim online As New NFCeType With {.chave = "41240311222333000181650010000000071000141682", .tpAmbNfce = 2}
        ' With no XML the string is the key, 2, the environment, 1 and a final 40-hex-digit field.
        Assert.Equal("http://sefaz.test/qrcode?p=41240311222333000181650010000000071000141682|2|2|1|EF4DCE55C0A887D9D302BBEDBB5983C09E8B3E05",
                     bll.retornaSringQrCode(online, "http://sefaz.test/qrcode", config))
        ' The two keys differ only in the digit at position 35 and in the check digit. The XML
        ' supplies dhEmi, vNF and DigestValue for the longer format.
        Dim offline As New NFCeType With {.chave = "41240311222333000181650010000000079000141688", .tpAmbNfce = 2,
            .xml = Text.Encoding.UTF8.GetBytes("<NFe><dhEmi>2024-03-15T10:20:30-03:00</dhEmi><vNF>20.50</vNF><DigestValue>q1w2e3r4t5y6u7i8o9p0a1s2d3f=</DigestValue></NFe>")}
        ' The day 15 comes from dhEmi and 20.50 from vNF, followed by a hexadecimal field derived
        ' from DigestValue. That makes eight pipe-separated parts in all.
        Assert.Equal("http://sefaz.test/qrcode?p=41240311222333000181650010000000079000141688|2|2|15|20.50|713177326533723474357936753769386f397030613173326433663d|1|6BA47B1A5035092AC553F76E1D1A3882CA7A2FB1",
                     bll.retornaSringQrCode(offline, "http://sefaz.test/qrcode", config))
    End Sub

    <Fact>
    Public Sub EmContingenciaEmiteAssinadaETpEmis9EAvancaNumeracao()
        ' The database and the in-memory company are both switched to contingency, because
        ' transmitirNFCe receives the empresa object.
        Banco.Sql("UPDATE empresa SET emcontingencia = 'S', dataentradacontingencia = NOW() - INTERVAL 1 HOUR")
        empresa.emContingencia = "S"
        Dim pfx = IO.Path.Combine(IO.Path.GetTempPath(), "nfe-teste.pfx")
        ' A self-signed certificate whose CN ends in the company CNPJ is exported with an empty
        ' password. The -legacy flag makes OpenSSL 3 write the PKCS#12 file with older algorithms.
        Banco.Shell("cd /tmp && openssl req -x509 -newkey rsa:2048 -nodes -days 30 -subj '/CN=PADARIA PAO QUENTE LTDA:11222333000181' -keyout nfe-teste.key -out nfe-teste.crt 2>/dev/null && " &
                    "openssl pkcs12 -export -legacy -passout pass: -inkey nfe-teste.key -in nfe-teste.crt -out " & pfx)
        ' Exportable lets the private key be used for signing.
        Dim certificado As New X509Certificate2(pfx, "", X509KeyStorageFlags.Exportable)
        modulo.GetField("assinar").SetValue(Nothing, New AssinaturaDigital With {.ocertificadoGlobal = certificado})
        modulo.GetField("WSNFCe").SetValue(Nothing, Activator.CreateInstance(GetType(frmPrincipal).Assembly.GetType("NFCeTaltatix.WebServicesNFCe")))
        Dim nfBLL As New NFCeBLL(empresa)
        ' The uninitialized form has no nfBLL, so it gets the same instance the test reads the
        ' note back from.
        GetType(frmPrincipal).GetField("nfBLL", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, nfBLL)
        ' The folders are created before transmitting, since the emitted XML is written to
        ' nota.arquivo.
        Chamar("criaDiretorios")

        Chamar("transmitirNFCe", nfBLL.selecionar(filtroId.nfcId, 1), empresa, False)

        Dim nota = nfBLL.selecionar(filtroId.nfcId, 1)
        Assert.Equal("Emitida em contingência, aguardando envio", nota.informacoes)
        ' In contingency the note has no protocol, takes number 1 and series 1, and has 9 at key
        ' position 35.
        Assert.Equal({"S", "", "1", "1", "9"}, {nota.emContingencia, nota.protocolo, nota.numNfce.ToString, nota.serieNfce.ToString, Mid(nota.chave, 35, 1)})
        Assert.Equal(Mid(nota.chave, 44, 1), form.calculaDV(nota.chave).ToString)
        ' Regenerating the key from number, date and series must reproduce the stored one, check
        ' digit included.
        Assert.Equal(nota.chave, New frmConferenciaXml(frmConferenciaXml.layout.gerarChave).gerarChave(nota.numNfce, nota.data, "1"))
        ' PreserveWhitespace keeps the signed bytes intact so the signature check does not fail on
        ' reformatting.
        Dim doc As New XmlDocument With {.PreserveWhitespace = True}
        doc.Load(nota.arquivo)
        Assert.Equal({"infNFe", "infNFeSupl", "Signature"}, doc.DocumentElement.ChildNodes.Cast(Of XmlNode).Select(Function(n) n.LocalName))
        Dim assinatura As New SignedXml(doc)
        assinatura.LoadXml(doc.GetElementsByTagName("Signature")(0))
        ' Passing True checks only the signature value, not the certificate chain, which a
        ' self-signed certificate would not pass.
        Assert.True(assinatura.CheckSignature(certificado, True))
        Assert.NotEmpty(doc.GetElementsByTagName("dhCont")(0).InnerText)
        ' Eight fields match the XML-based QR Code format shown in
        ' QrCodeVersao2OnlineEContingencia.
        Assert.Equal(8, doc.GetElementsByTagName("qrCode")(0).InnerText.Split("|"c).Length)
        ' The company's next number advances to 2, and the sale records fiscal number 1.
        Assert.Equal("2 1", Banco.Sql("SELECT e.numnfce, v.numfiscal FROM empresa e, venda v WHERE v.idudata = 1").Replace(vbTab, " "))
    End Sub
End Class

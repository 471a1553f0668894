Imports System.Net.Mail

''' <summary>
''' DANFE em PDF e na impressora "PDF" (cups-pdf), e envio de e-mail ao substituto do SMTP.
''' </summary>
Public Class DanfeTests
    Private Const CHAVE As String = "41261211222333000181650010000000011000000011"
    Private ReadOnly empresa As empresaType
    Private ReadOnly config As configType

    Public Sub New()
        Banco.Recriar()
        ResolvedorFontes.Instalar()
        empresa = New empresaBLL().selecionaempresa(1)
        config = New ConfigBLL().retornaConfig()
    End Sub

    Private Function danfe(id As Integer) As String
        Dim nota = New NFCeBLL(empresa).selecionar(, id)
        Assert.True(New impressoraBLL(empresa).imprimirDANF(nota, empresa, config, "http://www.fazenda.pr.gov.br/nfce/consulta", "http://www.fazenda.pr.gov.br/nfce/qrcode", True))
        Return texto(BLL.funcoes.DiretorioAplicativo() & "/NFCE/PDF/" & nota.chave & ".PDF")
    End Function

    ''' <summary>
    ''' O texto do PDF (pdftotext), com os espaços e quebras de linha reduzidos a um espaço.
    ''' </summary>
    Private Function texto(pdf As String) As String
        Banco.Shell("pdftotext -raw '" & pdf & "' /tmp/danfe.txt")
        Return Text.RegularExpressions.Regex.Replace(IO.File.ReadAllText("/tmp/danfe.txt"), "\s+", " ")
    End Function

    <Fact>
    Public Sub DanfeEmPdfMostraEmitenteItensTotaisPagamentoChaveEProtocolo()
        Banco.Sql("UPDATE nfce SET numnfce = 1, serienfce = 1, chave = '" & CHAVE & "', protocolo = '141260000000001', statusenvio = 'S' WHERE idnfce = 1")
        Dim texto = danfe(1)
        For Each esperado In {"PADARIA PAO QUENTE LTDA", "CNPJ: 11.222.333/0001-81", "1 PAO FRANCES KG", "1,5 UN x 10,00 = 15,00", "2 REFRIGERANTE LATA",
                              "Valor a Pagar R$ 20,50", "DINHEIRO 20,50", "http://www.fazenda.pr.gov.br/nfce/consulta", "4126 1211 2223 3300 0181 6500 1000 0000 0110 0000 0011",
                              "NFC-e nº 000000001 Série 001", "Protocolo de autorização: 141260000000001", "CONSUMIDOR NÃO IDENTIFICADO"}
            Assert.Contains(esperado, texto)
        Next
        Assert.DoesNotContain("CONTINGÊNCIA", texto)
    End Sub

    <Fact>
    Public Sub DanfeDaLojaAuxiliarEmContingenciaTrazAvisoSemProtocolo()
        Banco.Sql("UPDATE nfce SET numnfce = 2, serienfce = 2, chave = '" & CHAVE.Replace("11222333000181", "11444777000161") & "', emcontingencia = 'S', emissaoaux = 'S', cnpjauxiliar = '11444777000161' WHERE idnfce = 2")
        Dim texto = danfe(2)
        Assert.Contains("PAO QUENTE FILIAL", texto)
        Assert.Contains("CNPJ: 11.444.777/0001-61", texto)
        Assert.Contains("EMITIDA EM CONTINGÊNCIA", texto)
        Assert.DoesNotContain("Protocolo de autorização", texto)
    End Sub

    <Fact>
    Public Sub CancelamentoSaiNaImpressoraComProtocoloEMotivo()
        Banco.Sql("UPDATE nfce SET numnfce = 3, serienfce = 1, chave = '" & CHAVE & "', protocolo = '141260000000003', statuscancelamento = 'S', protocolocancelamento = '141260000000099' WHERE idnfce = 3")
        Dim pasta = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "/PDF"
        Dim antes = If(IO.Directory.Exists(pasta), IO.Directory.GetFiles(pasta), {})
        Call New impressoraBLL(empresa).imprimirCancelamentoDANF(New NFCeBLL(empresa).selecionar(, 3), empresa, config)
        Dim cancelamento = ""
        For i = 1 To 60
            Threading.Thread.Sleep(500)
            cancelamento = If(IO.Directory.Exists(pasta), IO.Directory.GetFiles(pasta).Except(antes).Select(Function(a) texto(a)).FirstOrDefault(Function(t) t.Contains(CHAVE)), Nothing)
            If cancelamento IsNot Nothing Then Exit For
        Next
        For Each esperado In {"CANCELADA", "Protocolo de cancelamento: 141260000000099", "Motivo: Cliente desistiu da entrega", "1 PAO FRANCES KG", CHAVE}
            Assert.Contains(esperado, cancelamento)
        Next
    End Sub

    <Fact>
    Public Sub ImpressoraInexistenteDaFalso()
        config.impressora = "NAO_EXISTE"
        Dim nota = New NFCeBLL(empresa).selecionar(, 1)
        Assert.False(New impressoraBLL(empresa).imprimirDANF(nota, empresa, config, "", "http://qr", False))
        Assert.Throws(Of Exception)(Sub() Call New impressoraBLL(empresa).imprimirCancelamentoDANF(nota, empresa, config))
    End Sub

    <Fact>
    Public Sub EnvioXmlMandaOsXmlsAutorizadosUmaVezAoSubstitutoSmtp()
        Dim caixa = IO.Path.Combine(IO.Path.GetTempPath(), "smtp-testes-" & Guid.NewGuid().ToString("N"))
        Dim smtp = Process.Start(New ProcessStartInfo("mono", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "smtp.exe") & " 2526 " & caixa) With {.UseShellExecute = False})
        Try
            For i = 1 To 50
                Try
                    Using New Net.Sockets.TcpClient("127.0.0.1", 2526)
                    End Using
                    Exit For
                Catch ex As Exception
                    Threading.Thread.Sleep(200)
                End Try
            Next
            Banco.Sql("UPDATE config SET envioxmlnfce = 'S', smtpporta = 2526; UPDATE nfce SET chave = '" & CHAVE & "', protocolo = '141260000000001', xml = '<nfeProc>nota 1</nfeProc>' WHERE idnfce = 1")
            Call New NFCeBLL(empresa).envioXML(empresa)
            Call New NFCeBLL(empresa).envioXML(empresa)
            Dim eml = IO.File.ReadAllText(IO.Directory.GetFiles(caixa).Single())
            Assert.Contains("contador@escritorio.test", eml)
            Assert.Contains("name=" & CHAVE & ".xml", eml)
            Assert.Contains(Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("<nfeProc>nota 1</nfeProc>")), eml)
            Assert.Equal("S", Banco.Sql("SELECT xmlenviado FROM nfce WHERE idnfce = 1"))
            Assert.False(New EmailBll().Enviar(New MailAddressCollection From {"a@b.test"}, "x", "x", New List(Of Attachment), False, "nao-e-endereco"))
        Finally
            smtp.Kill()
        End Try
    End Sub
End Class

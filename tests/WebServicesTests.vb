Imports System.IO

''' <summary>
''' Sobe a SEFAZ substituta (stubs/sefaz) na porta 8091 do tests.dll.config, com estado novo e lote
''' processado em 300 ms, e seleciona o certificado da empresa semeada (scripts/certificado.sh).
''' </summary>
Public Class SefazSubstituta
    Implements IDisposable
    ''' <summary>
    ''' The stub runs as a separate mono process for the whole fixture and is killed in Dispose.
    ''' </summary>
    Public ReadOnly Processo As Process
    Public ReadOnly Assinatura As New AssinaturaDigital

    Public Sub New()
        ' The order matters: first the certificate script, then a fresh database, then the stub,
        ' and finally certificate selection, which reads company 1 from the recreated database.
        Banco.Shell("bash scripts/certificado.sh")
        Banco.Recriar()
        ' Each fixture gets its own uniquely named state file, so stub state does not carry over
        ' between runs.
        Dim estado = Path.Combine(Path.GetTempPath(), "sefaz-testes-" & Guid.NewGuid().ToString() & ".xml")
        Processo = Process.Start(New ProcessStartInfo("mono", Banco.Raiz & "/stubs/sefaz/bin/Debug/net48/sefaz.exe 8091 " & estado & " 300") With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        ' Reading one line blocks until the stub prints its first output, which serves as a
        ' readiness signal before any test calls it.
        Processo.StandardOutput.ReadLine()
        ' If the seeded company's certificate cannot be selected, the fixture fails at
        ' construction, so no test in the class runs.
        Assert.True(Assinatura.SelecionarCertificado(New empresaBLL().selecionaempresa(1)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Processo.Kill()
    End Sub
End Class

''' <summary>
''' As URLs dos serviços por UF (GetUrlServico) e as recusas do Assinar do programa.
''' </summary>
Public Class WebServicesTests
    Implements IClassFixture(Of SefazSubstituta)
    Private ReadOnly assinar As AssinaturaDigital
    Private ReadOnly ws As New WebServicesNFCe With {.ambiente = "2"}

    ''' <summary>
    ''' xUnit builds one SefazSubstituta for the class and passes it to every test instance, so all
    ''' tests share the certificate selected once.
    ''' </summary>
    Public Sub New(sefaz As SefazSubstituta)
        assinar = sefaz.Assinatura
        ws.certificado = assinar.ocertificadoGlobal
    End Sub

    <Fact>
    Public Sub UrlDaUfOuDoSvrs()
        ' The calls pass the environment as an enum value, as the string "1" and as the integer 1.
        ' UF 41 is checked against its own hosts, while UF 42 is only checked for the svrs prefix.
        Assert.Equal("https://homologacao.nfce.sefa.pr.gov.br/nfce/NFeAutorizacao4", ws.GetUrlServico("41", WebService.ServerEnvironment.Homologacao, WebService.version.v400, WebService.service.Autorizacao))
        Assert.Equal("http://www.fazenda.pr.gov.br/nfce/qrcode", ws.GetUrlServico("41", "1", WebService.version.v400, WebService.service.ConsultaQrCode))
        Assert.StartsWith("https://nfce.svrs.rs.gov.br/", ws.GetUrlServico("42", 1, WebService.version.v400, WebService.service.StatusServico))
    End Sub

    <Fact>
    Public Sub AssinarRecusaTagAusenteERepetida()
        Dim arq = Path.GetTempFileName()
        File.WriteAllText(arq, "<inutNFe><infInut Id=""ID1"" /></inutNFe>")
        ' With no infNFe element, Assinar returns False and sets vResultado to 4, and the file is
        ' left byte for byte as written.
        Assert.False(assinar.Assinar(arq, "infNFe"))
        Assert.Equal(4, assinar.vResultado)
        Assert.Equal("<inutNFe><infInut Id=""ID1"" /></inutNFe>", File.ReadAllText(arq))
        ' Two infNFe elements give vResultado 5, and the file still contains NFe2, so the second
        ' element stays in place.
        File.WriteAllText(arq, "<enviNFe><NFe><infNFe Id=""NFe1"" /></NFe><NFe><infNFe Id=""NFe2"" /></NFe></enviNFe>")
        Assert.False(assinar.Assinar(arq, "infNFe"))
        Assert.Equal(5, assinar.vResultado)
        Assert.Contains("NFe2", File.ReadAllText(arq))
    End Sub
End Class

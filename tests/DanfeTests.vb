Imports System.Net.Mail

''' <summary>
''' DANFE em PDF e na impressora "PDF" (cups-pdf), e envio de e-mail ao substituto do SMTP.
''' </summary>
Public Class DanfeTests
    ''' <summary>
    ''' A 44-digit access key containing the main store CNPJ 11222333000181; tests swap that CNPJ
    ''' out or use the key as the XML attachment name.
    ''' </summary>
    Private Const CHAVE As String = "41261211222333000181650010000000011000000011"
    Private ReadOnly empresa As empresaType
    Private ReadOnly config As configType

    Public Sub New()
        Banco.Recriar()
        ' Runs before any DANFE is rendered in this class.
        ResolvedorFontes.Instalar()
        empresa = New empresaBLL().selecionaempresa(1)
        ' config is read once per test after the rebuild, so a test can change it in memory
        ' without touching the table.
        config = New ConfigBLL().retornaConfig()
    End Sub

    Private Function danfe(id As Integer) As String
        ' Reads note id, then renders its DANFE; the text comes from NFCE/PDF/<chave>.PDF under
        ' the application folder, so the file name follows the chave column.
        Dim nota = New NFCeBLL(empresa).selecionar(, id)
        Assert.True(New impressoraBLL(empresa).imprimirDANF(nota, empresa, config, "http://www.fazenda.pr.gov.br/nfce/consulta", "http://www.fazenda.pr.gov.br/nfce/qrcode", True))
        Return Impressos.Texto(BLL.funcoes.DiretorioAplicativo() & "/NFCE/PDF/" & nota.chave & ".PDF")
    End Function

    <Fact>
    Public Sub DanfeDaLojaAuxiliarEmContingenciaTrazAvisoSemProtocolo()
        ' Turns note 2 into a branch note in contingency: the key carries the branch CNPJ and
        ' there is no protocol.
        Banco.Sql("UPDATE nfce SET numnfce = 2, serienfce = 2, chave = '" & CHAVE.Replace("11222333000181", "11444777000161") & "', emcontingencia = 'S', emissaoaux = 'S', cnpjauxiliar = '11444777000161' WHERE idnfce = 2")
        Dim texto = danfe(2)
        Assert.Contains("PAO QUENTE FILIAL", texto)
        ' The CNPJ is printed with its mask, 11444777000161 becoming 11.444.777/0001-61.
        Assert.Contains("CNPJ: 11.444.777/0001-61", texto)
        Assert.Contains("EMITIDA EM CONTINGÊNCIA", texto)
        Assert.DoesNotContain("Protocolo de autorização", texto)
    End Sub

    <Fact>
    Public Sub ImpressoraInexistenteDaFalso()
        ' A missing printer queue makes the DANFE print return False, while the cancellation print
        ' lets the exception escape.
        config.impressora = "NAO_EXISTE"
        Dim nota = New NFCeBLL(empresa).selecionar(, 1)
        Assert.False(New impressoraBLL(empresa).imprimirDANF(nota, empresa, config, "", "http://qr", False))
        Assert.Throws(Of Exception)(Sub() Call New impressoraBLL(empresa).imprimirCancelamentoDANF(nota, empresa, config))
    End Sub

    <Fact>
    Public Sub EnvioXmlMandaOsXmlsAutorizadosUmaVezAoSubstitutoSmtp()
        ' Using stops the stub process at the end even when an assert fails.
        Using smtp As New SmtpSubstituto
            Banco.Sql("UPDATE config SET envioxmlnfce = 'S'; UPDATE nfce SET chave = '" & CHAVE & "', protocolo = '141260000000001', xml = '<nfeProc>nota 1</nfeProc>' WHERE idnfce = 1")
            ' envioXML runs twice but one message arrives, because the first run sets xmlenviado
            ' to 'S' and the second skips the note.
            Call New NFCeBLL(empresa).envioXML(empresa)
            Call New NFCeBLL(empresa).envioXML(empresa)
            Dim eml = smtp.Mensagens.Single()
            Assert.Contains("contador@escritorio.test", eml)
            Assert.Contains("name=" & CHAVE & ".xml", eml)
            ' The XML is attached in Base64, so the test looks for the Base64 of its UTF-8 bytes.
            Assert.Contains(Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("<nfeProc>nota 1</nfeProc>")), eml)
            Assert.Equal("S", Banco.Sql("SELECT xmlenviado FROM nfce WHERE idnfce = 1"))
            ' An unparseable sender address makes Enviar return False rather than throw.
            Assert.False(New EmailBll().Enviar(New MailAddressCollection From {"a@b.test"}, "x", "x", New List(Of Attachment), False, "nao-e-endereco"))
        End Using
    End Sub
End Class

''' <summary>
''' O texto dos PDFs do programa e da fila "PDF" (cups-pdf, que os grava em ~/PDF).
''' </summary>
Public Module Impressos
    ''' <summary>
    ''' O texto do PDF (pdftotext), com os espaços e quebras de linha reduzidos a um espaço.
    ''' </summary>
    Public Function Texto(pdf As String) As String
        ' -raw keeps text in content-stream order; the regex then folds every whitespace run into
        ' one space, so asserts can match phrases split across lines.
        Banco.Shell("pdftotext -raw '" & pdf & "' /tmp/danfe.txt")
        Return Text.RegularExpressions.Regex.Replace(IO.File.ReadAllText("/tmp/danfe.txt"), "\s+", " ")
    End Function

    ''' <summary>Espera até 30 s o texto de um PDF impresso desde a hora dada que contenha o trecho.</summary>
    Public Function Impresso(desde As Date, trecho As String) As String
        ' Polls every 500 ms for up to 60 rounds (30 s); files written from one second before
        ' desde are read, and "" is returned on timeout.
        Dim pasta = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "/PDF"
        For i = 1 To 60
            Threading.Thread.Sleep(500)
            Dim achado = If(IO.Directory.Exists(pasta), IO.Directory.GetFiles(pasta).Where(Function(a) IO.File.GetLastWriteTime(a) >= desde.AddSeconds(-1)).Select(Function(a) Texto(a)).FirstOrDefault(Function(t) t.Contains(trecho)), Nothing)
            If achado IsNot Nothing Then Return achado
        Next
        Return ""
    End Function
End Module

''' <summary>
''' Sobe o substituto do SMTP (stubs/smtp) na porta 2526, a do config dos testes, gravando numa pasta nova.
''' </summary>
Public Class SmtpSubstituto
    Implements IDisposable
    ''' <summary>
    ''' A new GUID folder for each instance keeps files from earlier runs out of Mensagens.
    ''' </summary>
    Private ReadOnly caixa As String = IO.Path.Combine(IO.Path.GetTempPath(), "smtp-testes-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly processo As Process

    Public Sub New()
        ' Starts smtp.exe from the test output folder with port 2526 and the folder; the stub
        ' creates the folder itself.
        processo = Process.Start(New ProcessStartInfo("mono", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "smtp.exe") & " 2526 " & caixa) With {.UseShellExecute = False})
        ' Runs after the test's database rebuild, so the rebuilt config points at the stub's port.
        Banco.Sql("UPDATE config SET smtpporta = 2526")
        ' Waits up to 50 × 200 ms = 10 s for the port to accept a connection; if it never does,
        ' the loop just ends and the test goes on.
        For i = 1 To 50
            Try
                Using New Net.Sockets.TcpClient("127.0.0.1", 2526)
                End Using
                Exit For
            Catch ex As Exception
                Threading.Thread.Sleep(200)
            End Try
        Next
    End Sub

    Public Function Mensagens() As IEnumerable(Of String)
        ' Empty until the first message creates the folder; file contents are read only when the
        ' result is enumerated.
        Return If(IO.Directory.Exists(caixa), IO.Directory.GetFiles(caixa).Select(Function(a) IO.File.ReadAllText(a)), {})
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only the process is stopped; the mail folder stays in the temp directory.
        processo.Kill()
    End Sub
End Class

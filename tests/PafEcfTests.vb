Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' TimerPafEcf_Tick do frmPrincipal contra a SEFAZ substituta, nos ramos do código de processamento
''' guardado para a redução Z e o estoque mensal semeados (nenhum, "0", "1", "2") e no ambiente "2".
''' </summary>
Public Class PafEcfTests
    Implements IClassFixture(Of SefazSubstituta), IDisposable
    Private ReadOnly pasta As String = utilitarios.funcoes.DiretorioAplicativo()
    Private form As frmPrincipal

    Public Sub New(sefaz As SefazSubstituta)
        Banco.Recriar()
    End Sub

    ''' <summary>Carrega os globais como src/Application.vb e cria o frmPrincipal.</summary>
    Private Function Programa(tpAmb As String) As frmPrincipal
        Banco.Sql("UPDATE config SET tpambnfce = '" & tpAmb & "'")
        Telas.CarregarGlobais()
        form = New frmPrincipal
        Return form
    End Function

    ''' <summary>
    ''' Esconde o ícone da bandeja (e o balão de showMessage) enquanto a tela existe: sob o Mono o
    ''' finalizador de um NotifyIcon visível derruba o fim do domínio dos testes.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If form Is Nothing Then Return
        CType(GetType(frmPrincipal).GetField("_NotifyIcon1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), NotifyIcon).Visible = False
        form.Dispose()
    End Sub

    ''' <summary>Roda um tick e devolve a grade PafECF como "tipo código descrição" por linha.</summary>
    Private Function Tick(form As frmPrincipal) As String()
        Assert.Empty(Telas.Clicar(form, "TimerPafEcf_Tick").Where(Function(m) m.StartsWith("Erro")))
        Dim grade = CType(form.Controls.Find("DataGridPafECF", True).Single(), DataGridView)
        Return grade.Rows.Cast(Of DataGridViewRow).Select(Function(r) $"{r.Cells(2).Value} {r.Cells(4).Value} {r.Cells(5).Value}").ToArray()
    End Function

    Private Function Respostas() As String
        Return Banco.Sql("SELECT idecfimprimir, idestoquemensal, situacaoprocessamentocodigo, recibo <> '' FROM respostablocox ORDER BY idrespostablocox").Replace(vbTab, " ").Replace(vbLf, "|")
    End Function

    <Fact>
    Public Sub SemRespostaEnviaAssinadoEZipadoDepoisConsultaAteProcessadoEPara()
        Programa("1")
        Assert.Equal({"Reduçao Z 0 Recebido", "Estoque 0 Recebido"}, Tick(form))
        Assert.Equal("1 0 0 1|0 1 0 1", Respostas())
        Dim rz = Banco.Sql("SELECT arquivo FROM ecfimprimir")
        Assert.Contains("<Signature", File.ReadAllText(rz))
        Using zip As New ZipArchive(File.OpenRead(Path.ChangeExtension(rz, "zip")))
            Assert.Equal(File.ReadAllText(rz), New StreamReader(zip.Entries.Single().Open()).ReadToEnd())
        End Using

        Dim grade = Tick(form)
        Assert.Equal({"Reduçao Z 1 Processado", "Estoque 1 Processado", "ReduçãoZ 1 Arquivo assinado.", "Estoque 1 Arquivo assinado."}, grade)
        Assert.Equal("1 0 1 1|0 1 1 1", Respostas())
        Assert.Equal(grade, Tick(form))
        Assert.Equal("1 0 1 1|0 1 1 1", Respostas())
    End Sub

    <Fact>
    Public Sub RejeitadoReenviaEArquivoAusentePula()
        Call New RespostaBlocoXBLL().InserirRespostaBlocoX(New RespostaBlocoX With {.IdEcfImprimir = 1, .Recibo = "R-ANTIGO", .Tipo = "Reduçao Z", .SituacaoProcessamentoCodigo = "2"})
        File.Delete(Banco.Sql("SELECT arquivo FROM estoquemensal"))
        Assert.Equal({"Reduçao Z 0 Recebido"}, Tick(Programa("1")))
        Assert.Equal("1 0 0 1", Respostas())
        Assert.Equal("0", Banco.Sql("SELECT COUNT(*) FROM respostablocox WHERE recibo = 'R-ANTIGO'"))
    End Sub

    <Fact>
    Public Sub NoAmbiente2SoAssina()
        Programa("2")
        Dim grade = Tick(form)
        Assert.Equal({"ReduçãoZ 1 Arquivo assinado.", "Estoque 1 Arquivo assinado."}, grade)
        Assert.Equal("1 0  0|0 1  0", Respostas())
        Assert.Equal("00000 000", Banco.Sql("SELECT e.reciboenviosefaz, m.reciboenviosefaz FROM ecfimprimir e, estoquemensal m").Replace(vbTab, " "))
        Assert.Contains("<Signature", File.ReadAllText(Banco.Sql("SELECT arquivo FROM ecfimprimir")))
        Assert.Equal(grade, Tick(form))
    End Sub

    <Fact>
    Public Sub NoAmbiente2ArquivoAusenteNaoFicaAssinado()
        Programa("2")
        File.Delete(Banco.Sql("SELECT arquivo FROM ecfimprimir"))
        File.Delete(Banco.Sql("SELECT arquivo FROM estoquemensal"))
        Assert.Empty(Tick(form))
        Assert.Equal("", Banco.Sql("SELECT CONCAT(e.reciboenviosefaz, m.reciboenviosefaz) FROM ecfimprimir e, estoquemensal m"))
    End Sub
End Class

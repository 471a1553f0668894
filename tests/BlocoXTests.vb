''' <summary>
''' Regras em que TimerPafEcf_Tick se apoia (o que volta para assinar/enviar/consultar) e a
''' verificação do ECF de VerificaECF.
''' </summary>
Public Class BlocoXTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts from a freshly rebuilt
    ''' database and config or respostablocox changes never carry over.
    ''' </summary>
    Public Sub New()
        Banco.Recriar()
    End Sub

    ''' <summary>
    ''' Grava a resposta como o programa grava a que acabou de receber do serviço.
    ''' </summary>
    Private Function Responder(r As RespostaBlocoX) As RespostaBlocoX
        ' Looks up the stored answer for the same reduction or stock record and copies its id into
        ' r, so the save updates that row; an id of 0 (nothing found) makes a new row.
        Dim bll As New RespostaBlocoXBLL
        r.IdRespostaBlocoX = bll.RetornarRegistroRespostaBlocoX(r).IdRespostaBlocoX
        Assert.True(bll.SalvarRespostaBlocoX(r))
        Return r
    End Function

    <Fact>
    Public Sub ReducaoZFicaPendenteAteORetornoProcessado()
        Dim bll As New ECFImprimirBLL
        ' The seeded reduction is listed for signing only once the environment is '1'.
        Banco.Sql("UPDATE config SET tpambnfce = '1'")
        ' No answer stored yet, so the listed reduction carries IdRespostaBlocoX 0.
        Assert.Equal(0L, bll.RetornarECFImprimirParaAssinar().Single().IdRespostaBlocoX)
        Dim id = Responder(New RespostaBlocoX With {.IdEcfImprimir = 1, .Recibo = "R1", .SituacaoProcessamentoCodigo = "0"}).IdRespostaBlocoX
        ' After an answer with code "0" the reduction is still listed, now with the id of that
        ' answer.
        Assert.Equal(id, bll.RetornarECFImprimirParaAssinar().Single().IdRespostaBlocoX)
        ' Code "2" also keeps it pending; only code "1" below takes it out of the list.
        Responder(New RespostaBlocoX With {.IdEcfImprimir = 1, .Recibo = "R1", .SituacaoProcessamentoCodigo = "2"})
        Assert.Single(bll.RetornarECFImprimirParaAssinar())
        Responder(New RespostaBlocoX With {.IdEcfImprimir = 1, .Recibo = "R1", .SituacaoProcessamentoCodigo = "1"})
        Assert.Empty(bll.RetornarECFImprimirParaAssinar())
        ' Three answers ended in one row because Responder reused the found id each time.
        Assert.Equal("1", Banco.Sql("SELECT COUNT(*) FROM respostablocox"))
    End Sub

    <Fact>
    Public Sub EstoqueAssinadoNoAmbiente2NaoVoltaAteOAmbiente1()
        Dim bll As New EstoqueMensalBLL
        Dim estoque = bll.RetornarEstoqueMensalParaAssinar().Single()
        estoque.ReciboEnvioSefaz = "000"
        ' A receipt saved while the seeded environment is 2 removes the stock from the list.
        bll.SalvarEstoqueMensalAssinado(estoque)
        Assert.Empty(bll.RetornarEstoqueMensalParaAssinar())
        ' In environment 1 that receipt no longer counts and the stock comes back until an answer
        ' with code "1" is stored.
        Banco.Sql("UPDATE config SET tpambnfce = '1'")
        Assert.Single(bll.RetornarEstoqueMensalParaAssinar())
        Responder(New RespostaBlocoX With {.IdEstoqueMensal = estoque.IdEstoqueMensal, .SituacaoProcessamentoCodigo = "1"})
        Assert.Empty(bll.RetornarEstoqueMensalParaAssinar())
    End Sub

    <Fact>
    Public Sub RespostaPeloIdDaRespostaDaReducaoOuDoEstoque()
        Dim bll As New RespostaBlocoXBLL
        Dim ecf = Responder(New RespostaBlocoX With {.IdEcfImprimir = 1, .Recibo = "RZ"})
        Responder(New RespostaBlocoX With {.IdEstoqueMensal = 1, .Recibo = "EM"})
        ' With only the stock id set, the stock answer is found.
        Assert.Equal("EM", bll.RetornarRegistroRespostaBlocoX(New RespostaBlocoX With {.IdEstoqueMensal = 1}).Recibo)
        ' When reduction and stock ids are both set, the reduction answer wins.
        Assert.Equal("RZ", bll.RetornarRegistroRespostaBlocoX(New RespostaBlocoX With {.IdEcfImprimir = 1, .IdEstoqueMensal = 1}).Recibo)
        ' An explicit answer id also wins over the stock id.
        Assert.Equal("RZ", bll.RetornarRegistroRespostaBlocoX(New RespostaBlocoX With {.IdRespostaBlocoX = ecf.IdRespostaBlocoX, .IdEstoqueMensal = 1}).Recibo)
        ' An unknown reduction gives an empty answer with id 0 rather than Nothing or an
        ' exception.
        Assert.Equal(0L, bll.RetornarRegistroRespostaBlocoX(New RespostaBlocoX With {.IdEcfImprimir = 9}).IdRespostaBlocoX)
    End Sub

    <Fact>
    Public Sub FormasDoProgramaQueFaltamNoECF()
        ' ecf.txt in the application folder drives the GENERICA printer: port, power state and the
        ' semicolon-separated payment forms the device reports.
        IO.File.WriteAllText(IO.Path.Combine(utilitarios.funcoes.DiretorioAplicativo(), "ecf.txt"), "porta=COM1" & vbLf & "ligada=S" & vbLf & "formas=Dinheiro; Cartão Crédito")
        Dim ecf = New empresaBLL().selecionaempresa(1).ecf
        ecf.marca = "GENERICA"
        Dim bll As New EcfBLL(ecf)
        Assert.True(bll.abreComunicacao_configInicialEcf(ecf))
        Assert.True(bll.VerificaImpressoraLigada(ecf))
        ecf.listFormasPgto = bll.obterFormasPgtoECF(ecf)
        ' The result lists the program's forms that the device list lacks; here only CARTAO
        ' DEBITO.
        Assert.Equal({"CARTAO DEBITO"}, bll.verificaFormasNaoCadastradasNoECF(New formaPgtoBLL().selecionaFormas(), ecf).Select(Function(f) f.descricao))
    End Sub

    <Fact>
    Public Sub ECFDesligadoOuNaoConfigurado()
        Dim ecf = New empresaBLL().selecionaempresa(1).ecf
        Dim bll As New EcfBLL(ecf)
        ' With the seeded brand the printer is not configured, so opening fails.
        Assert.False(bll.abreComunicacao_configInicialEcf(ecf))
        ecf.marca = "GENERICA"
        IO.File.WriteAllText(IO.Path.Combine(utilitarios.funcoes.DiretorioAplicativo(), "ecf.txt"), "porta=COM1" & vbLf & "ligada=N")
        ' With ligada=N opening still succeeds, but the printer reports off and reading its
        ' payment forms throws.
        Assert.True(bll.abreComunicacao_configInicialEcf(ecf))
        Assert.False(bll.VerificaImpressoraLigada(ecf))
        Assert.Throws(Of Exception)(Function() bll.obterFormasPgtoECF(ecf))
    End Sub
End Class

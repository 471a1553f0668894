''' <summary>
''' Regras da camada de dados em que os trabalhos do programa se apoiam.
''' </summary>
Public Class DadosTests
    Public Sub New()
        Banco.Recriar()
    End Sub

    <Fact>
    Public Sub ListasSeparamPendentesEnviadasECanceladas()
        Dim bll As New NFCeBLL(New empresaBLL().selecionaempresa(1))
        Dim empresa = New empresaBLL().selecionaempresa(1)
        ' The seed has three notes, ids 1 to 3, all pending at first.
        Assert.Equal({1L, 2L, 3L}, bll.selecionarNFCPendenteEnvio(empresa).Select(Function(n) n.idNfce))
        ' A protocol with statusenvio 'S' takes notes 1 and 2 out of the pending list; note 2 is
        ' also flagged cancelled.
        Banco.Sql("UPDATE nfce SET protocolo = '141000000000001', statusenvio = 'S' WHERE idnfce = 1; " &
                  "UPDATE nfce SET protocolo = '141000000000002', statusenvio = 'S', statuscancelamento = 'S' WHERE idnfce = 2")
        Assert.Equal({3L}, bll.selecionarNFCPendenteEnvio(empresa).Select(Function(n) n.idNfce))
        ' The range runs from today 00:00 to tomorrow 00:00; both sent notes are listed, the
        ' cancelled one included.
        Dim enviadas = bll.nfceEnviadas(Today, Today.AddDays(1))
        Assert.Equal({1L, 2L}, enviadas.Select(Function(n) n.idNfce))
        ' The sale linked to note 1 carries 20.50.
        Assert.Equal(20.5D, CDec(enviadas(0).venda.valor))
        Assert.Equal(2, bll.nfceCanceladas(Today, Today.AddDays(1)).Single().idnfce)
        ' Note 2 already has statuscancelamento 'S', so no note waits for cancellation.
        Assert.Empty(bll.selecionarNFCPendenteCancelamento(empresa))
        Dim pendentes = bll.nfcePendentes(Today, Today.AddDays(1), 1)
        ' Only note 3 is still pending, reported with tipo "E".
        Assert.Equal("E", pendentes.Single().tipo)
    End Sub
End Class

Public Class DadosRegrasTests
    Public Sub New()
        Banco.Recriar()
    End Sub

    <Fact>
    Public Sub LojaAuxiliarGravaNosCamposDaLoja2ouDaLoja3()
        Dim bll As New lojaBLL
        ' Number 3 writes into the fields ending in 3; the CNPJ seeded in the plain auxiliary
        ' fields stays unchanged.
        Assert.True(bll.gravarLojaAuxiliar(3, New lojaType With {.NomeAux = "LOJA TRES", .CNPJAUX = "11555999000120", .UFAux = "SC"}))
        Dim loja = bll.selecionaLoja()
        Assert.Equal({"LOJA TRES", "11555999000120", "SC"}, {loja.NomeAux3, loja.CNPJAUX3, loja.UFAux3})
        Assert.Equal("11444777000161", loja.CNPJAUX)
    End Sub

    <Fact>
    Public Sub SerieListaAsMaquinasQueAUsam()
        ' Adds machine 2 on series 1 and machine 3 on series 5; with seeded machine 1 also on
        ' series 1, series 1 lists machines 1 and 2.
        Banco.Sql("INSERT INTO empresa (nromaquina, serienfce) VALUES (2, 1), (3, 5)")
        Assert.Equal({1, 2}, New empresaBLL().selecionarEmpresasSerieNfce(1))
    End Sub

    <Fact>
    Public Sub FaixaInutilizadaContaParaOsNumerosDela()
        Dim bll As New NFCeBLL(New empresaBLL().selecionaempresa(1))
        bll.insereInutilizacao(New NFCEInutilizacao With {.nroInicio = 10, .nroFinal = 20, .protocolo = "141", .cnpj = "11222333000181"})
        ' The range 10 to 20 includes its end: 20 counts as inutilised, 21 does not.
        Assert.True(bll.inutilizadas(20))
        Assert.False(bll.inutilizadas(21))
        Assert.Equal(10, bll.inutilizacoes("11222333000181").Single().nroInicio)
        ' The list is filtered by CNPJ, so another CNPJ finds nothing.
        Assert.Empty(bll.inutilizacoes("11444777000161"))
    End Sub

    <Fact>
    Public Sub ConciliacaoTemContingenciaEErrosMasNaoAguardandoEnvio()
        Dim empresa = New empresaBLL().selecionaempresa(1)
        Dim bll As New NFCeBLL(empresa)
        ' Note 1 goes into contingency and note 2 gets statusenvio 'N'.
        Banco.Sql("UPDATE nfce SET emcontingencia = 'S' WHERE idnfce = 1; UPDATE nfce SET statusenvio = 'N' WHERE idnfce = 2")
        ' Without the flag, only the contingency note and the one marked 'N' need reconciling;
        ' with True, note 3, still awaiting send, is added.
        Assert.Equal({1L, 2L}, bll.selecionarNFCPendenteConciliacao(empresa, False).Select(Function(n) n.idNfce))
        Assert.Equal({1L, 2L, 3L}, bll.selecionarNFCPendenteConciliacao(empresa, True).Select(Function(n) n.idNfce))
        ' Neither note 1 nor note 2 counts as pending send; only note 3 does.
        Assert.Equal({3L}, bll.selecionarNFCPendenteEnvio(empresa).Select(Function(n) n.idNfce))
    End Sub
End Class

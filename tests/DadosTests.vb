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
        Assert.Equal({1L, 2L, 3L}, bll.selecionarNFCPendenteEnvio(empresa).Select(Function(n) n.idNfce))
        Banco.Sql("UPDATE nfce SET protocolo = '141000000000001', statusenvio = 'S' WHERE idnfce = 1; " &
                  "UPDATE nfce SET protocolo = '141000000000002', statusenvio = 'S', statuscancelamento = 'S' WHERE idnfce = 2")
        Assert.Equal({3L}, bll.selecionarNFCPendenteEnvio(empresa).Select(Function(n) n.idNfce))
        Dim enviadas = bll.nfceEnviadas(Today, Today.AddDays(1))
        Assert.Equal({1L, 2L}, enviadas.Select(Function(n) n.idNfce))
        Assert.Equal(20.5D, CDec(enviadas(0).venda.valor))
        Assert.Equal(2, bll.nfceCanceladas(Today, Today.AddDays(1)).Single().idnfce)
        Assert.Empty(bll.selecionarNFCPendenteCancelamento(empresa))
        Dim pendentes = bll.nfcePendentes(Today, Today.AddDays(1), 1)
        Assert.Equal("E", pendentes.Single().tipo)
    End Sub
End Class

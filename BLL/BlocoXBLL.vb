''' <summary>
''' Respostas do serviço do Bloco X, uma por arquivo (redução Z ou estoque mensal).
''' </summary>
Public Class RespostaBlocoXBLL

    ''' <summary>
    ''' A resposta gravada com o IdRespostaBlocoX dado; sem ele, a do IdEcfImprimir e, sem este, a do
    ''' IdEstoqueMensal. Sem resposta gravada devolve uma vazia, com Id 0.
    ''' </summary>
    Public Function RetornarRegistroRespostaBlocoX(r As RespostaBlocoX) As RespostaBlocoX
        Dim coluna As String
        Dim id As Long
        If r.IdRespostaBlocoX > 0 Then
            coluna = "idrespostablocox" : id = r.IdRespostaBlocoX
        ElseIf r.IdEcfImprimir > 0 Then
            coluna = "idecfimprimir" : id = r.IdEcfImprimir
        ElseIf r.IdEstoqueMensal > 0 Then
            coluna = "idestoquemensal" : id = r.IdEstoqueMensal
        Else
            Return New RespostaBlocoX
        End If
        Return If(Listar(Of RespostaBlocoX)("SELECT * FROM respostablocox WHERE " & coluna & " = @id ORDER BY idrespostablocox DESC LIMIT 1", "@id", id).FirstOrDefault(),
                  New RespostaBlocoX)
    End Function

    ''' <summary>
    ''' Atualiza a resposta pelo IdRespostaBlocoX; com Id 0 insere uma nova.
    ''' </summary>
    Public Function SalvarRespostaBlocoX(r As RespostaBlocoX) As Boolean
        Try
            If r.IdRespostaBlocoX = 0 Then
                InserirRespostaBlocoX(r)
                Return True
            End If
            Return Executar("UPDATE respostablocox SET idecfimprimir = @ecf, idestoquemensal = @est, recibo = @rec, tipo = @tipo, " &
                            "datareferencia = @data, situacaoprocessamentocodigo = @cod, situacaoprocessamentodescricao = @desc, " &
                            "mensagem = @msg WHERE idrespostablocox = @id", Parametros(r)) > 0
        Catch ex As Exception
            Throw New Exception("Erro ao salvar resposta do Bloco X. Detalhes: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Insere a resposta e guarda nela o Id novo.
    ''' </summary>
    Public Sub InserirRespostaBlocoX(r As RespostaBlocoX)
        Using con = Conexao()
            con.Open()
            Dim cmd = Comando(con, "INSERT INTO respostablocox (idecfimprimir, idestoquemensal, recibo, tipo, datareferencia, " &
                              "situacaoprocessamentocodigo, situacaoprocessamentodescricao, mensagem) VALUES (@ecf, @est, @rec, @tipo, @data, @cod, @desc, @msg)",
                              Parametros(r))
            cmd.ExecuteNonQuery()
            r.IdRespostaBlocoX = cmd.LastInsertedId
        End Using
    End Sub

    Private Function Parametros(r As RespostaBlocoX) As Object()
        Return {"@ecf", r.IdEcfImprimir, "@est", r.IdEstoqueMensal, "@rec", r.Recibo, "@tipo", r.Tipo, "@data", r.DataReferencia,
                "@cod", r.SituacaoProcessamentoCodigo, "@desc", r.SituacaoProcessamentoDescricao, "@msg", r.Mensagem, "@id", r.IdRespostaBlocoX}
    End Function

End Class

''' <summary>
''' Reduções Z do Bloco X. Um arquivo fica pendente até sua resposta ter o código "1" (processado);
''' no ambiente "2" só se assina, e o arquivo já assinado (recibo "00000") deixa de ser pendente.
''' </summary>
Public Class ECFImprimirBLL

    Public Function RetornarECFImprimirParaAssinar() As List(Of ECFImprimirType)
        Return Listar(Of ECFImprimirType)("SELECT e.*, COALESCE(r.idrespostablocox, 0) AS idrespostablocox FROM ecfimprimir e " &
                                          "LEFT JOIN respostablocox r ON r.idecfimprimir = e.idecfimprimir " &
                                          "WHERE COALESCE(r.situacaoprocessamentocodigo, '') <> '1' " &
                                          "AND NOT (e.reciboenviosefaz = @assinado AND (SELECT tpambnfce FROM config WHERE id = 1) = '2') " &
                                          "ORDER BY e.idecfimprimir", "@assinado", "00000")
    End Function

    Public Sub SalvarECFImprimirAssinado(e As ECFImprimirType)
        Executar("UPDATE ecfimprimir SET reciboenviosefaz = @rec, enviosefaz = @envio WHERE idecfimprimir = @id",
                 "@rec", e.ReciboEnvioSefaz, "@envio", e.EnvioSefaz, "@id", e.IDECFIMPRIMIR)
    End Sub

End Class

''' <summary>
''' Estoques mensais do Bloco X, pendentes como as reduções Z (no ambiente "2", assinado é recibo "000").
''' </summary>
Public Class EstoqueMensalBLL

    Public Function RetornarEstoqueMensalParaAssinar() As List(Of EstoqueMensalType)
        Return Listar(Of EstoqueMensalType)("SELECT e.* FROM estoquemensal e " &
                                            "LEFT JOIN respostablocox r ON r.idestoquemensal = e.idestoquemensal " &
                                            "WHERE COALESCE(r.situacaoprocessamentocodigo, '') <> '1' " &
                                            "AND NOT (e.reciboenviosefaz = @assinado AND (SELECT tpambnfce FROM config WHERE id = 1) = '2') " &
                                            "ORDER BY e.idestoquemensal", "@assinado", "000")
    End Function

    Public Sub SalvarEstoqueMensalAssinado(e As EstoqueMensalType)
        Executar("UPDATE estoquemensal SET reciboenviosefaz = @rec WHERE idestoquemensal = @id",
                 "@rec", e.ReciboEnvioSefaz, "@id", e.IdEstoqueMensal)
    End Sub

End Class

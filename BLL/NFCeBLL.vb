''' <summary>
''' Acesso às NFC-e da tabela nfce: listas de pendentes, enviadas, canceladas e em contingência,
''' inutilizações, exportação, conferência e relatório de xmls.
''' </summary>
Partial Public Class NFCeBLL
    ''' <summary>
    ''' Machine whose nromaquina ConsultaNFceApi writes into the notes it inserts and uses to limit
    ''' the notes it updates; the listing methods ignore it and take their own empresa argument
    ''' instead.
    ''' </summary>
    Private empresa As empresaType

    Public Sub New(empresa As empresaType)
        Me.empresa = empresa
    End Sub

    ''' <summary>
    ''' Notas da consulta, cada uma com a venda ou entrega que a originou; sem uma nem outra, a
    ''' venda leva só o valor gravado na nota.
    ''' </summary>
    Private Function notas(condicao As String, ParamArray parametros As Object()) As List(Of NFCeType)
        ' lista and valores are filled in step, so valores(i) is always the raw valor column of
        ' lista(i); the fallback at the end of the loop below depends on the two indexes staying
        ' aligned.
        Dim lista As New List(Of NFCeType)
        Dim valores As New List(Of Decimal)
        Using con = Conexao()
            con.Open()
            ' condicao is joined into the SQL text as written, so callers pass values only through
            ' parametros as name/value pairs and refer to them by name; rows come back in
            ' ascending idnfce.
            Using r = Comando(con, "SELECT * FROM nfce WHERE " & condicao & " ORDER BY idnfce", parametros).ExecuteReader()
                While r.Read()
                    lista.Add(Preencher(Of NFCeType)(r))
                    ' The stored valor is read here, while the row is still open, because it is
                    ' needed later only for notes that have neither a sale nor a delivery.
                    valores.Add(r.GetDecimal(r.GetOrdinal("valor")))
                End While
            End Using
        End Using
        ' The origin is picked by precedence: idudata first, then identrega, so a note carrying
        ' both gets the sale. Each note runs its own lookup queries, after the reader and
        ' connection above are closed.
        For i = 0 To lista.Count - 1
            If lista(i).idudata > 0 Then
                ' apenasCabecalho False makes selecionaVenda also load items and payments; if no
                ' venda row exists it still returns an empty PreVendaType with idudata 0, never
                ' Nothing.
                lista(i).venda = New VendaBLL().selecionaVenda(caixaType.filtroPesquisa.FILTRAR_UDATA, lista(i).idudata, False)
            ElseIf lista(i).identrega > 0 Then
                ' The entregaType returned is stored in venda, the same field sales use, so
                ' callers see deliveries and sales through one property.
                lista(i).venda = New EntregaBLL().selecionaEntrega(lista(i).identrega, entregaType.filtroPesquisaIDS.ID, False)
            Else
                ' A note with idudata 0 and identrega 0 and a stored valor of 12.50 gets a bare
                ' PreVendaType whose valor is 12.50, so n.venda.valor is always readable, as
                ' nfceCanceladas relies on.
                lista(i).venda = New PreVendaType With {.valor = valores(i)}
            End If
        Next
        Return lista
    End Function

    ''' <summary>
    ''' Uma nota pelo id ou pela chave; sem nota, devolve uma com idNfce 0.
    ''' </summary>
    Public Function selecionar(Optional filtro As filtroId = filtroId.nfcId, Optional id As Long = 0, Optional chave As String = "") As NFCeType
        ' Any filtro other than chave searches by id; with every default, selecionar() queries
        ' idnfce = 0.
        Dim lista = If(filtro = filtroId.chave, notas("chave = @chave", "@chave", chave), notas("idnfce = @id", "@id", id))
        Return If(lista.FirstOrDefault(), New NFCeType)
    End Function

    ''' <summary>
    ''' Every column is overwritten from the object, so fields left unset on nfce are written as
    ''' they are; a Nothing informacoes is stored as an empty string. The result is True only when
    ''' Executar's count is above zero.
    ''' </summary>
    Public Function atualizarNfce(nfce As NFCeType) As Boolean
        Return Executar("UPDATE nfce SET numnfce = @num, serienfce = @serie, chave = @chave, protocolo = @prot, recibo = @recibo, data = @data, " &
                        "statusenvio = @envio, statuscancelamento = @canc, protocolocancelamento = @protcanc, motivocancelamento = @motivo, " &
                        "informacoes = @info, xmsg = @xmsg, impresso = @imp, arquivo = @arq, xml = @xml, xmlcancelado = @xmlcanc, " &
                        "emissaoaux = @aux, cnpjauxiliar = @cnpjaux, emcontingencia = @cont, tpambnfce = @amb, docnfce = @doc, " &
                        "tipopgto = @tipopgto, idudata = @idudata, identrega = @identrega WHERE idnfce = @id",
                        "@num", nfce.numNfce, "@serie", nfce.serieNfce, "@chave", nfce.chave, "@prot", nfce.protocolo, "@recibo", nfce.recibo,
                        "@data", nfce.data, "@envio", nfce.statusEnvio, "@canc", nfce.statusCancelamento, "@protcanc", nfce.protocoloCancelamento,
                        "@motivo", nfce.motivoCancelamento, "@info", If(nfce.informacoes, ""), "@xmsg", nfce.Xmsg, "@imp", nfce.impresso,
                        "@arq", nfce.arquivo, "@xml", nfce.xml, "@xmlcanc", nfce.xmlCancelado, "@aux", nfce.emissaoAux,
                        "@cnpjaux", nfce.cnpjAuxiliar, "@cont", nfce.emContingencia, "@amb", nfce.tpAmbNfce, "@doc", nfce.docNfce,
                        "@tipopgto", nfce.tipopgto, "@idudata", nfce.idudata, "@identrega", nfce.identrega, "@id", nfce.idNfce) > 0
    End Function

    ''' <summary>
    ''' Notas da máquina aguardando envio ('' ou 'X'), fora de contingência e sem protocolo.
    ''' </summary>
    Public Function selecionarNFCPendenteEnvio(empresa As empresaType) As List(Of NFCeType)
        ' Cancelled notes and notes in contingency are left out even when statusenvio is '' or
        ' 'X'.
        Return notas("nromaquina = @maq AND protocolo = '' AND statuscancelamento <> 'S' AND emcontingencia <> 'S' AND statusenvio IN ('', 'X')",
                     "@maq", empresa.nromaquina)
    End Function

    ''' <summary>
    ''' Notas da máquina com impressão requisitada (impresso 'R'), já autorizadas ou emitidas em
    ''' contingência.
    ''' </summary>
    Public Function selecionarReqImpressao(empresa As empresaType) As List(Of NFCeType)
        ' A note with impresso 'R' but no protocol and emcontingencia other than 'S' is not
        ' returned until it is authorized.
        Return notas("nromaquina = @maq AND impresso = 'R' AND (protocolo <> '' OR emcontingencia = 'S')", "@maq", empresa.nromaquina)
    End Function

    ''' <summary>
    ''' Notas autorizadas da máquina com cancelamento requisitado (statusCancelamento 'X').
    ''' </summary>
    Public Function selecionarNFCPendenteCancelamento(empresa As empresaType) As List(Of NFCeType)
        ' The protocolo <> '' condition keeps a cancellation request on a note that was never
        ' authorized out of this list.
        Return notas("nromaquina = @maq AND statuscancelamento = 'X' AND protocolo <> ''", "@maq", empresa.nromaquina)
    End Function

    ''' <summary>
    ''' Notas da máquina sem protocolo e não canceladas emitidas em contingência ou com erro de
    ''' envio; com todas, qualquer nota sem protocolo.
    ''' </summary>
    Public Function selecionarNFCPendenteConciliacao(empresa As empresaType, todas As Boolean) As List(Of NFCeType)
        ' With todas False, a note with statusenvio 'X' and emcontingencia 'N' is not returned;
        ' with todas True it is, since only the protocol and cancellation checks remain.
        Return notas("nromaquina = @maq AND protocolo = '' AND statuscancelamento <> 'S'" &
                     If(todas, "", " AND (emcontingencia = 'S' OR statusenvio = 'N')"), "@maq", empresa.nromaquina)
    End Function

    ''' <summary>
    ''' Notas sem protocolo da máquina no período, fora as emitidas em contingência, com a venda
    ''' ou entrega de cada uma.
    ''' </summary>
    Public Function nfcePendentes(dataInicio As Date, dataFinal As Date, nromaquina As Integer) As List(Of Object)
        ' Rows become anonymous objects rather than NFCeType, so consumers read them by property
        ' name at run time.
        Dim lista As New List(Of Object)
        Using con = Conexao()
            con.Open()
            ' The bounds are passed as given, unlike retornaConferenciaNfce, so the times on
            ' dataInicio and dataFinal decide how much of the first and last day is covered.
            Using r = Comando(con, "SELECT n.*, v.tipo, v.cartao FROM nfce n LEFT JOIN venda v ON v.idudata = n.idudata " &
                                   "WHERE n.nromaquina = @maq AND n.protocolo = '' AND n.statuscancelamento <> 'S' AND n.emcontingencia <> 'S' " &
                                   "AND n.data BETWEEN @ini AND @fim ORDER BY n.idnfce", "@maq", nromaquina, "@ini", dataInicio, "@fim", dataFinal).ExecuteReader()
                While r.Read()
                    ' Here identrega wins when it is above zero, the opposite precedence from
                    ' notas; such rows get tipo "E" and an empty cartao, since the sale columns
                    ' come from the LEFT JOIN.
                    Dim entrega = CLng(r("identrega")) > 0
                    lista.Add(New With {.idnfce = r("idnfce"), .id = If(entrega, r("identrega"), r("idudata")),
                                        .udata_entrega = If(entrega, "ENTREGA", "UDATA"), .tipo = If(entrega, "E", r("tipo").ToString),
                                        .cartao = If(entrega, "", r("cartao").ToString), .data = r("data"), .valor = r("valor"),
                                        .informacoes = r("informacoes").ToString, .cnpjAuxiliar = r("cnpjauxiliar").ToString})
                End While
            End Using
        End Using
        Return lista
    End Function

    ''' <summary>
    ''' Notas autorizadas (com protocolo) no período, da série dada ou de todas.
    ''' </summary>
    Public Function nfceEnviadas(dataInicio As Date, dataFinal As Date, Optional serie As String = "") As List(Of NFCeType)
        ' An empty serie matches every series: @serie = '' is true for all rows, so the series
        ' comparison no longer filters.
        Return notas("protocolo <> '' AND data BETWEEN @ini AND @fim AND (@serie = '' OR serienfce = @serie)",
                     "@ini", dataInicio, "@fim", dataFinal, "@serie", serie)
    End Function

    Public Function nfceCanceladas(dataInicio As Date, dataFinal As Date) As List(Of Object)
        ' valor comes from n.venda, which notas fills from the sale, the delivery or, failing
        ' both, the note's own stored valor.
        Return notas("statuscancelamento = 'S' AND data BETWEEN @ini AND @fim", "@ini", dataInicio, "@fim", dataFinal).
            Select(Function(n) CObj(New With {n.idNfce, n.numNfce, n.serieNfce, n.chave, n.protocoloCancelamento, n.data,
                                              .valor = n.venda.valor, n.motivoCancelamento})).ToList()
    End Function

    Public Function inutilizacoes(cnpj As String) As List(Of NFCEInutilizacao)
        ' Only ranges registered for the given cnpj are returned, in insertion order.
        Return Listar(Of NFCEInutilizacao)("SELECT * FROM nfce_inutilizacao WHERE cnpj = @cnpj ORDER BY idnfceinutilizacao", "@cnpj", cnpj)
    End Function

    Public Function insereInutilizacao(inut As NFCEInutilizacao) As Boolean
        ' The date is set by the database clock through NOW(), not by the caller.
        Return Executar("INSERT INTO nfce_inutilizacao (nroinicio, nrofinal, justificativa, protocolo, cnpj, data) VALUES (@ini, @fim, @just, @prot, @cnpj, NOW())",
                        "@ini", inut.nroInicio, "@fim", inut.nroFinal, "@just", inut.justificativa, "@prot", inut.protocolo, "@cnpj", inut.cnpj) > 0
    End Function

    ''' <summary>
    ''' Se o número está numa faixa inutilizada.
    ''' </summary>
    Public Function inutilizadas(numero As Integer) As Boolean
        ' Ranges of every cnpj are checked and both ends are inclusive: numero 15 against a range
        ' 10 to 20 gives True, as does 20.
        Return Listar(Of NFCEInutilizacao)("SELECT * FROM nfce_inutilizacao WHERE @num BETWEEN nroinicio AND nrofinal", "@num", numero).Count > 0
    End Function

    Public Function RemoverNFCe(nfce As NFCeType) As Boolean
        Return Executar("DELETE FROM nfce WHERE idnfce = @id", "@id", nfce.idNfce) > 0
    End Function

    Public Sub insereLogContingencia(tipo As String, nromaquina As Integer, motivo As String)
        Executar("INSERT INTO log_contingencia (tipo, nromaquina, motivo, data) VALUES (@tipo, @maq, @motivo, NOW())",
                 "@tipo", tipo, "@maq", nromaquina, "@motivo", motivo)
    End Sub

    Public Function selecionaNroseries() As List(Of String)
        ' DISTINCT yields one entry per series, each turned into a String for display.
        Return Listar(Of NFCeType)("SELECT DISTINCT serienfce FROM nfce ORDER BY serienfce").Select(Function(n) n.serieNfce.ToString).ToList()
    End Function

    ''' <summary>
    ''' Notas da série emitidas entre os dois dias, inclusive.
    ''' </summary>
    Public Function retornaConferenciaNfce(dataInicio As Date, dataFinal As Date, serie As String) As List(Of NFCeType)
        ' The end is moved to the start of the day after dataFinal and compared with <, so a final
        ' day given as 15:30 still covers every time on that day.
        Return notas("serienfce = @serie AND data >= @ini AND data < @fim", "@serie", serie, "@ini", dataInicio.Date, "@fim", dataFinal.Date.AddDays(1))
    End Function

    ''' <summary>
    ''' Notas autorizadas no período para exportar, da série dada ou de "Todos".
    ''' </summary>
    Public Function selecionaNfceExportXML(dataInicio As Date, dataFinal As Date, serie As String) As List(Of NFCeType)
        Return notas("protocolo <> '' AND data BETWEEN @ini AND @fim AND (@serie = 'Todos' OR serienfce = @serie)",
                     "@ini", dataInicio, "@fim", dataFinal, "@serie", serie)
    End Function

    Public Sub LimpaRelatorioNFCE()
        ' Clears the whole report table; InsereRelatorioNFCE is then called once per row to
        ' rebuild it.
        Executar("DELETE FROM relatorio_nfce")
    End Sub

    Public Sub InsereRelatorioNFCE(linha As Object)
        ' linha is read by late binding, so any object with properties data, chave, serie, coo,
        ' valor, idnfce, idudata, statusenvio and statuscancelamento works; a missing one fails at
        ' run time.
        Executar("INSERT INTO relatorio_nfce (data, chave, serie, coo, valor, idnfce, idudata, statusenvio, statuscancelamento) " &
                 "VALUES (@data, @chave, @serie, @coo, @valor, @idnfce, @idudata, @envio, @canc)",
                 "@data", linha.data, "@chave", linha.chave, "@serie", linha.serie, "@coo", linha.coo, "@valor", linha.valor,
                 "@idnfce", linha.idnfce, "@idudata", linha.idudata, "@envio", linha.statusenvio, "@canc", linha.statuscancelamento)
    End Sub

    ''' <summary>
    ''' Regrava a venda de uma nota a partir do seu xml: valor, itens e pagamentos; a nota sem
    ''' venda ganha uma. Uma nota que não está no banco só é incluída com insereXml.
    ''' </summary>
    Public Function CorrigeVendaNFCe(itens As List(Of itemType), nfce As NFCeType, pagamentos As List(Of pgtoCupom), empresa As empresaType, insereXml As Boolean) As Boolean
        ' One valor, converted from nfce.venda itself, is written to the new note, the new sale
        ' and the sale or delivery header below.
        Dim valor As Decimal = CDec(nfce.venda)
        Dim nota = selecionar(filtroId.chave, 0, nfce.chave)
        ' With no note under this chave and insereXml False, nothing is written and False is
        ' returned; that is the only False result.
        If nota.idNfce = 0 Then
            If Not insereXml Then Return False
            Executar("INSERT INTO nfce (nromaquina, numnfce, serienfce, chave, protocolo, recibo, data, valor, statusenvio, informacoes, arquivo, xml) " &
                     "VALUES (@maq, @num, @serie, @chave, @prot, @recibo, @data, @valor, 'S', '', @arq, @xml)",
                     "@maq", empresa.nromaquina, "@num", nfce.numNfce, "@serie", nfce.serieNfce, "@chave", nfce.chave, "@prot", nfce.protocolo,
                     "@recibo", nfce.recibo, "@data", nfce.data, "@valor", valor, "@arq", nfce.arquivo, "@xml", nfce.xml)
            ' The note is read again so nota carries the idNfce the database just assigned.
            nota = selecionar(filtroId.chave, 0, nfce.chave)
        End If
        ' A note linked to neither a sale nor a delivery gets a new venda row pointing back at it
        ' by idnfce.
        If nota.idudata = 0 And nota.identrega = 0 Then
            Using con = Conexao()
                con.Open()
                Comando(con, "INSERT INTO venda (idnfce, nromaquina, data, valor) VALUES (@id, @maq, @data, @valor)",
                        "@id", nota.idNfce, "@maq", empresa.nromaquina, "@data", nfce.data, "@valor", valor).ExecuteNonQuery()
                ' LAST_INSERT_ID is per connection in MySQL, which is why the INSERT and this
                ' SELECT share the same open connection.
                nota.idudata = CLng(Comando(con, "SELECT LAST_INSERT_ID()").ExecuteScalar())
            End Using
            ' Link in the other direction, so later lookups through notas find this sale by
            ' idudata.
            Executar("UPDATE nfce SET idudata = @idudata WHERE idnfce = @id", "@idudata", nota.idudata, "@id", nota.idNfce)
        End If
        ' Sales and deliveries keep their items and payments in the same venda_item and venda_pgto
        ' tables, told apart by the key column, as carregaItens expects.
        Dim coluna = If(nota.idudata > 0, "idudata", "identrega")
        Dim idVenda = If(nota.idudata > 0, nota.idudata, nota.identrega)
        Executar("UPDATE " & If(nota.idudata > 0, "venda", "entrega") & " SET valor = @valor WHERE " & coluna & " = @id", "@valor", valor, "@id", idVenda)
        ' Existing items and payments are deleted before reinsertion, so running the correction
        ' twice replaces rows instead of duplicating them.
        Executar("DELETE FROM venda_item WHERE " & coluna & " = @id", "@id", idVenda)
        Executar("DELETE FROM venda_pgto WHERE " & coluna & " = @id", "@id", idVenda)
        ' Items with an empty product code are skipped; valor is written to both valor and
        ' precototal.
        For Each item In itens.Where(Function(i) i.prod.codigo <> "")
            Executar("INSERT INTO venda_item (" & coluna & ", codigo, qtd, valorreal, valor, precototal) VALUES (@id, @cod, @qtd, @unit, @valor, @valor)",
                     "@id", idVenda, "@cod", item.prod.codigo, "@qtd", item.qtd, "@unit", item.valorreal, "@valor", item.valor)
        Next
        For Each pgto In pagamentos
            Executar("INSERT INTO venda_pgto (" & coluna & ", nome, valor) VALUES (@id, @nome, @valor)", "@id", idVenda, "@nome", pgto.nome, "@valor", pgto.valor)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Reserva o próximo número da série: devolve o número atual da máquina que usa a série e o
    ''' avança.
    ''' </summary>
    Public Function PegarNumnfce(serie As Integer) As Integer
        ' The returned number is the value before the increment: a stored numnfce of 120 returns
        ' 120 and leaves 121.
        Using con = Conexao()
            con.Open()
            Dim numero = CInt(Comando(con, "SELECT numnfce FROM empresa WHERE serienfce = @serie LIMIT 1", "@serie", serie).ExecuteScalar())
            ' The SELECT reads one empresa row for the series, but this UPDATE advances every row
            ' that has it.
            Comando(con, "UPDATE empresa SET numnfce = numnfce + 1 WHERE serienfce = @serie", "@serie", serie).ExecuteNonQuery()
            Return numero
        End Using
    End Function

    ''' <summary>
    ''' Only the number and key are rewritten; the other fields stay as stored.
    ''' </summary>
    Public Function CorrigeEmContingencia(nfce As NFCeType) As Boolean
        Return Executar("UPDATE nfce SET numnfce = @num, chave = @chave WHERE idnfce = @id", "@num", nfce.numNfce, "@chave", nfce.chave, "@id", nfce.idNfce) > 0
    End Function

    ''' <summary>
    ''' Grava como autorizada a nota conferida na SEFAZ: atualiza a nota do mesmo número e série
    ''' ou inclui uma, com o valor (venda), data, protocolo e chave informados.
    ''' </summary>
    Public Function ConsultaNFceApi(nfce As NFCeType, gravar As Boolean) As Boolean
        ' The match is on number and series alone, across machines, while the UPDATE below also
        ' requires this machine's number, so a match from another machine updates no row and
        ' returns False.
        Dim existente = notas("numnfce = @num AND serienfce = @serie", "@num", nfce.numNfce, "@serie", nfce.serieNfce).FirstOrDefault()
        ' With gravar False this is only an existence check and nothing is written.
        If Not gravar Then Return existente IsNot Nothing
        ' One parameter array serves both statements; valor converts nfce.venda the same way
        ' CorrigeVendaNFCe does.
        Dim parametros As Object() = {"@num", nfce.numNfce, "@serie", nfce.serieNfce, "@chave", nfce.chave, "@prot", nfce.protocolo, "@recibo", nfce.recibo,
                          "@data", nfce.data, "@valor", CDec(nfce.venda), "@maq", empresa.nromaquina}
        If existente Is Nothing Then
            Return Executar("INSERT INTO nfce (nromaquina, numnfce, serienfce, chave, protocolo, recibo, data, valor, statusenvio, informacoes) " &
                            "VALUES (@maq, @num, @serie, @chave, @prot, @recibo, @data, @valor, 'S', 'Conferida na SEFAZ')", parametros) > 0
        End If
        ' statusenvio is forced to 'S' and informacoes replaced, so a note confirmed here leaves
        ' selecionarNFCPendenteEnvio, which wants '' or 'X'.
        Return Executar("UPDATE nfce SET chave = @chave, protocolo = @prot, recibo = @recibo, data = @data, valor = @valor, statusenvio = 'S', " &
                        "informacoes = 'Conferida na SEFAZ' WHERE numnfce = @num AND serienfce = @serie AND nromaquina = @maq", parametros) > 0
    End Function

End Class

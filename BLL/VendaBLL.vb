Public Class VendaBLL

    ''' <summary>
    ''' Venda pelo id (FILTRAR_UDATA, idudata) ou pelo id da NFC-e ligada a ela
    ''' (FILTRAR_PRE_VENDA_IDS), com itens e pagamentos; sem venda, devolve uma com idudata 0.
    ''' apenasCabecalho deixa de fora itens e pagamentos.
    ''' </summary>
    Public Function selecionaVenda(filtro As caixaType.filtroPesquisa, id As Long, apenasCabecalho As Boolean) As PreVendaType
        Dim coluna = If(filtro = caixaType.filtroPesquisa.FILTRAR_PRE_VENDA_IDS, "idnfce", "idudata")
        Dim venda = Listar(Of PreVendaType)("SELECT * FROM venda WHERE " & coluna & " = @id", "@id", id).FirstOrDefault()
        If venda Is Nothing Then Return New PreVendaType
        If Not apenasCabecalho Then carregaItens(venda, "idudata", venda.idudata)
        Return venda
    End Function

    Friend Shared Sub carregaItens(venda As PreVendaType, coluna As String, id As Long)
        Using con = Conexao()
            con.Open()
            Using r = Comando(con, "SELECT i.*, p.* FROM venda_item i JOIN produto p ON p.codigo = i.codigo WHERE i." & coluna & " = @id ORDER BY i.id", "@id", id).ExecuteReader()
                While r.Read()
                    Dim item = Preencher(Of itemType)(r)
                    item.prod = Preencher(Of produtoType)(r)
                    venda.itens.Add(item)
                End While
            End Using
        End Using
        venda.pagamentos = Listar(Of pgtoCupom)("SELECT nome, valor FROM venda_pgto WHERE " & coluna & " = @id ORDER BY id", "@id", id)
    End Sub

    ''' <summary>
    ''' Liga a venda (ou a entrega, quando idudata é 0) ao documento fiscal emitido.
    ''' </summary>
    Public Function inserefiscal(idudata As Long, numero As Integer, serie As Integer, tipo As String, faturado As Boolean, identrega As Long) As Boolean
        Dim tabela = If(idudata > 0, "venda WHERE idudata = @id", "entrega WHERE identrega = @id")
        Return Executar("UPDATE " & tabela.Replace(" WHERE", " SET numfiscal = @num, seriefiscal = @serie, tipofiscal = @tipo, faturado = @fat WHERE"),
                        "@num", numero, "@serie", serie, "@tipo", tipo, "@fat", If(faturado, "S", "N"), "@id", If(idudata > 0, idudata, identrega)) > 0
    End Function

End Class

Public Class EntregaBLL

    ''' <summary>
    ''' Entrega pelo id (ID, identrega) ou pelo id da NFC-e ligada a ela (ID_RET), com itens e
    ''' pagamentos; sem entrega, devolve uma com identrega 0.
    ''' </summary>
    Public Function selecionaEntrega(id As Long, filtro As entregaType.filtroPesquisaIDS, apenasCabecalho As Boolean) As entregaType
        Dim coluna = If(filtro = entregaType.filtroPesquisaIDS.ID_RET, "idnfce", "identrega")
        Dim entrega = Listar(Of entregaType)("SELECT * FROM entrega WHERE " & coluna & " = @id", "@id", id).FirstOrDefault()
        If entrega Is Nothing Then Return New entregaType
        If Not apenasCabecalho Then VendaBLL.carregaItens(entrega, "identrega", entrega.identrega)
        Return entrega
    End Function

End Class

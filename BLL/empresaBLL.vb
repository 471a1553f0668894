''' <summary>
''' Reads and updates the database rows behind a machine's company settings, the general
''' configuration, the auxiliary stores, the payment forms and the CNPJ-exchange records. Each class
''' is a thin wrapper around SQL text. Every method opens and closes its own connection through
''' Conexao, Comando, Listar or Executar, passing parameters as alternating name and value pairs, so
''' no state is kept between calls. The config and loja tables are read and written as a single row
''' with id 1. Update methods report success as at least one affected row, and AlteraSerieNumNFCe
''' also changes the empresaType it receives.
''' </summary>
Public Class empresaBLL

    ''' <summary>
    ''' Empresa da máquina dada, com o ECF configurado para ela.
    ''' </summary>
    Public Function selecionaempresa(nromaquina As Integer) As empresaType
        Using con = Conexao()
            con.Open()
            ' The row is selected by machine number; if several rows match, only the first one
            ' read is used.
            Using r = Comando(con, "SELECT * FROM empresa WHERE nromaquina = @maq", "@maq", nromaquina).ExecuteReader()
                ' A machine without a row raises an exception instead of returning Nothing, so a
                ' normal return always carries a filled object.
                If Not r.Read() Then Throw New Exception("Empresa não cadastrada para a máquina " & nromaquina)
                ' Preencher copies only the columns whose names match empresaType properties; the
                ' ecf_ columns match no property, so they are copied by hand below.
                Dim empresa = Preencher(Of empresaType)(r)
                ' A NULL brand leaves marca as Nothing, which ecfType treats as no ECF.
                empresa.ecf.marca = If(r.IsDBNull(r.GetOrdinal("ecf_marca")), Nothing, r("ecf_marca").ToString)
                ' A NULL port becomes an empty string, because DBNull converts to "" with
                ' ToString.
                empresa.ecf.porta = r("ecf_porta").ToString
                Return empresa
            End Using
        End Using
    End Function

    Public Function atualizar(empresa As empresaType) As Boolean
        ' Writes back the NFC-e switch, the three series/number pairs, the certificates and the
        ' contingency state for the machine's row, and returns False when no row has that
        ' nromaquina. An unset contingency date (Date.MinValue) is sent as Nothing, which Comando
        ' turns into SQL NULL.
        Return Executar("UPDATE empresa SET nfce = @nfce, serienfce = @serie, numnfce = @num, serienfceaux = @serieaux, " &
                        "numnfceaux = @numaux, serienfceaux3 = @serieaux3, numnfceaux3 = @numaux3, certificado = @cert, " &
                        "certificadoaux = @certaux, certificadoaux3 = @certaux3, emcontingencia = @cont, " &
                        "dataentradacontingencia = @datacont, macaddressnfcetaltatix = @mac WHERE nromaquina = @maq",
                        "@nfce", empresa.NFCE, "@serie", empresa.serieNFCe, "@num", empresa.numNFCe,
                        "@serieaux", empresa.serieNFCeAux, "@numaux", empresa.numNfceAux, "@serieaux3", empresa.serieNFCeAux3,
                        "@numaux3", empresa.numnfceaux3, "@cert", empresa.certificado, "@certaux", empresa.certificadoAux,
                        "@certaux3", empresa.certificadoaux3, "@cont", empresa.emContingencia,
                        "@datacont", If(empresa.dataEntradaContingencia = Date.MinValue, Nothing, CType(empresa.dataEntradaContingencia, Object)),
                        "@mac", empresa.macAddressNfceTaltatix, "@maq", empresa.nromaquina) > 0
    End Function

    ''' <summary>
    ''' Números das máquinas que usam a série de NFC-e dada.
    ''' </summary>
    Public Function selecionarEmpresasSerieNfce(serie As Integer) As List(Of Integer)
        ' When no machine uses the series, the list comes back empty.
        Dim maquinas As New List(Of Integer)
        Using con = Conexao()
            con.Open()
            Using r = Comando(con, "SELECT nromaquina FROM empresa WHERE serienfce = @serie", "@serie", serie).ExecuteReader()
                While r.Read()
                    ' Column 0 is nromaquina, the only selected column.
                    maquinas.Add(r.GetInt32(0))
                End While
            End Using
        End Using
        Return maquinas
    End Function

End Class

Public Class ConfigBLL

    Public Function retornaConfig() As configType
        ' First throws when the config row with id 1 is missing, unlike selecionaLoja, which
        ' returns Nothing.
        Return Listar(Of configType)("SELECT * FROM config WHERE id = 1").First()
    End Function

    Public Function atualizarConfig_InfNFCe_SAT(config As configType) As Boolean
        ' Saves only the token/CSC pairs of the three stores, the environment, the query wait and
        ' the two flags; the printer and SMTP fields of configType are left untouched.
        Return Executar("UPDATE config SET cidtokennfce = @tk, cscnfce = @csc, cidtokennfceaux = @tkaux, cscnfceaux = @cscaux, " &
                        "cidtokennfceaux3 = @tkaux3, cscnfceaux3 = @cscaux3, tpambnfce = @amb, tempesperacnsultnfce = @espera, " &
                        "envioxmlnfce = @envio, naoimprimircfe = @naoimp WHERE id = 1",
                        "@tk", config.cIdTokenNFCe, "@csc", config.CSCNFce, "@tkaux", config.cIdTokenNFCeAux, "@cscaux", config.CSCNFceAux,
                        "@tkaux3", config.cIdTokenNFCeAux3, "@cscaux3", config.CSCNFceAux3, "@amb", config.tpAmbNFCe,
                        "@espera", config.tempEsperaCnsultNfce, "@envio", config.EnvioXmlNFCE, "@naoimp", config.naoImprimirCfe) > 0
    End Function

    ''' <summary>
    ''' Trocas de CNPJ com o anexo do contador; feito "N" é troca pendente.
    ''' </summary>
    Public Function RetornaTrocasCNPJ() As List(Of Object)
        Dim lista As New List(Of Object)
        Using con = Conexao()
            con.Open()
            ' Rows come in id order, and an empty table gives an empty list.
            Using r = Comando(con, "SELECT * FROM troca_cnpj ORDER BY id").ExecuteReader()
                While r.Read()
                    ' Items are anonymous objects, so callers reach their fields by late binding.
                    ' A NULL arquivo becomes an empty byte array, and NULL cnpj, feito or caminho
                    ' become empty strings.
                    lista.Add(New With {.id = r("id"), .data = r("data"), .serie = r("serie"), .numnfce = r("numnfce"), .cnpj = r("cnpj").ToString,
                                        .feito = r("feito").ToString, .arquivo = If(r.IsDBNull(r.GetOrdinal("arquivo")), New Byte() {}, r("arquivo")),
                                        .caminho = r("caminho").ToString})
                End While
            End Using
        End Using
        Return lista
    End Function

    ''' <summary>
    ''' Grava a nova série e número da máquina depois da troca de CNPJ e conclui a troca pendente
    ''' com o documento do contador.
    ''' </summary>
    Public Function AlteraSerieNumNFCe(serie As Integer, numero As Integer, arquivo As Byte(), caminho As String, empresa As empresaType) As Boolean
        ' The series and number are written first, on their own connection, and this statement's
        ' row count is not checked.
        Executar("UPDATE empresa SET serienfce = @serie, numnfce = @num WHERE nromaquina = @maq", "@serie", serie, "@num", numero, "@maq", empresa.nromaquina)
        ' The passed object is updated to match, so callers holding it see the new numbering
        ' without reloading.
        empresa.serieNFCe = serie
        empresa.numNFCe = numero
        ' Closes only this machine's exchanges still marked 'N'. The result is False when none was
        ' pending, even though the empresa row has already changed.
        Return Executar("UPDATE troca_cnpj SET serie = @serie, numnfce = @num, arquivo = @arq, caminho = @caminho, feito = 'S' " &
                        "WHERE feito = 'N' AND nromaquina = @maq", "@serie", serie, "@num", numero, "@arq", arquivo, "@caminho", caminho,
                        "@maq", empresa.nromaquina) > 0
    End Function

    ''' <summary>
    ''' Cria, se ainda não existe, a tabela do relatório de xmls.
    ''' </summary>
    Public Sub CriarTableNFCE()
        ' IF NOT EXISTS makes repeated calls harmless; an existing table keeps its columns as they
        ' are.
        Executar("CREATE TABLE IF NOT EXISTS relatorio_nfce (id BIGINT AUTO_INCREMENT PRIMARY KEY, data VARCHAR(10) NOT NULL, " &
                 "chave VARCHAR(60) NOT NULL, serie INT NOT NULL, coo INT NOT NULL, valor DECIMAL(12,2) NOT NULL, idnfce BIGINT NOT NULL, " &
                 "idudata BIGINT NOT NULL, statusenvio CHAR(1) NOT NULL, statuscancelamento CHAR(1) NOT NULL)")
    End Sub

End Class

Public Class lojaBLL

    Public Function selecionaLoja() As lojaType
        ' FirstOrDefault gives Nothing when the loja row with id 1 is missing.
        Return Listar(Of lojaType)("SELECT * FROM loja WHERE id = 1").FirstOrDefault()
    End Function

    ''' <summary>
    ''' Grava os dados da loja nos campos Aux (loja 2) ou Aux3 (loja 3).
    ''' </summary>
    Public Function gravarLojaAuxiliar(numeroLoja As Integer, loja As lojaType) As Boolean
        ' Any store number other than 2, such as 3 or 1, targets the aux3 columns.
        Dim sufixo = If(numeroLoja = 2, "aux", "aux3")
        Dim campos = {"nome", "cnpj", "ie", "fone", "cep", "endereco", "numero", "bairro", "cidade", "codmunic", "uf"}
        Dim valores = {loja.NomeAux, loja.CNPJAUX, loja.IEAux, loja.FoneAux, loja.CEPAUX, loja.EnderecoAux, loja.NumeroAux,
                       loja.BairroAux, loja.CidadeAux, loja.CodMunicAux, loja.UFAux}
        ' Column names get the suffix while parameter names don't; for store 3 this yields
        ' "nomeaux3 = @nome, cnpjaux3 = @cnpj, …".
        Dim sql = "UPDATE loja SET " & String.Join(", ", campos.Select(Function(c) c & sufixo & " = @" & c)) & " WHERE id = 1"
        ' Flattens to the alternating name/value array that Comando expects, pairing each column
        ' with the value at the same index: {"@nome", NomeAux, "@cnpj", CNPJAUX, …}.
        Dim parametros = campos.SelectMany(Function(c, i) New Object() {"@" & c, valores(i)}).ToArray()
        Return Executar(sql, parametros) > 0
    End Function

End Class

Public Class formaPgtoBLL

    Public Function selecionaFormas() As List(Of formaPgtoType)
        ' impressoraBLL looks payment descriptions up in this list by tPag.
        Return Listar(Of formaPgtoType)("SELECT * FROM formapgto ORDER BY idformapgto")
    End Function

End Class

Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' As janelas de ferramentas pelo próprio código: configuração e lojas auxiliares, exportação,
''' conferência, relatório de xmls e troca de CNPJ. As mensagens que elas mostram são lidas e
''' fechadas por um timer do teste (as caixas de entrada recebem as respostas dadas e OK).
''' </summary>
Public Class FerramentasTests
    Implements IClassFixture(Of SefazSubstituta)
    Private ReadOnly empresa As empresaType
    ''' <summary>
    ''' A new temp folder for each test holds the files it writes and exports.
    ''' </summary>
    Private ReadOnly pasta As String = Path.Combine(Path.GetTempPath(), "ferramentas-" & Guid.NewGuid().ToString())
    ''' <summary>
    ''' Today as dd/MM/yyyy, the text the forms' date boxes take.
    ''' </summary>
    Private ReadOnly hoje As String = Now.ToString("dd/MM/yyyy")

    ''' <summary>
    ''' The SefazSubstituta fixture is created once and shared by every test in the class; the
    ''' constructor only requests it.
    ''' </summary>
    Public Sub New(sefaz As SefazSubstituta)
        Banco.Recriar()
        Directory.CreateDirectory(pasta)
        ' Forms see this same company object, so changing empresa.estado in a test changes what
        ' the configuration form checks.
        empresa = Telas.CarregarGlobais()
    End Sub

    Private Shared Function Chave(numero As Integer) As String
        ' Fixed 25-character prefix, number padded to 9 digits and a fixed 10-character tail, 44
        ' characters in all; Chave(7) is the prefix, then 000000007, then 1000000000.
        Return "4126121122233300018165001" & numero.ToString("D9") & "1000000000"
    End Function

    ''' <summary>Um nfeProc como a SEFAZ devolve, com um item por par CST/valor.</summary>
    Private Function NotaXml(chave As String, numero As Integer, valor As String, ParamArray itens As String()) As String
        ' Each item is "CST:value"; "60:5.50" gives an item with CST 60 and unit and total price
        ' 5.50, numbered from 1 with a product code equal to its number.
        Dim det = String.Join("", itens.Select(Function(it, i) $"<det nItem=""{i + 1}""><prod><cProd>{i + 1}</cProd><qCom>1.0000</qCom><vUnCom>{it.Split(":"c)(1)}</vUnCom><vProd>{it.Split(":"c)(1)}</vProd></prod>" &
                                                  $"<imposto><ICMS><ICMS00><CST>{it.Split(":"c)(0)}</CST></ICMS00></ICMS><PIS><PISNT><CST>07</CST></PISNT></PIS><COFINS><COFINSNT><CST>07</CST></COFINSNT></COFINS></imposto></det>"))
        ' vNF and the single payment both carry valor; the protocol ends with numero padded to
        ' four digits, e.g. 1 gives ...0001.
        Return $"<nfeProc versao=""4.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""><NFe><infNFe versao=""4.00"" Id=""NFe{chave}""><ide><mod>65</mod><serie>1</serie><nNF>{numero}</nNF>" &
               $"<dhEmi>{Today:yyyy-MM-dd}T08:00:00-03:00</dhEmi></ide>{det}<total><ICMSTot><vNF>{valor}</vNF></ICMSTot></total><pag><detPag><tPag>01</tPag><vPag>{valor}</vPag></detPag></pag></infNFe></NFe>" &
               $"<protNFe versao=""4.00""><infProt><cStat>100</cStat><nProt>24126000000{numero:D4}</nProt></infProt></protNFe></nfeProc>"
    End Function

    <Fact>
    Public Sub ConfiguracaoMostraOsValoresERecusaContingenciaEmSPAntesDaSenhaEASenha()
        Dim tela As New frmConfiguracao
        ' Clicar calls the handlers directly, so Load is run by hand before reading the fields.
        Clicar(tela, "frmConfiguracao_Load")
        ' Values as seeded: series 1, next number 1, token 000001, homologation and normal
        ' emission.
        Assert.Equal({"1", "1", "000001", "Homologação", "Normal"}, {Campo(tela, "txtSerie").Text, Campo(tela, "txtNroNFce").Text, Campo(tela, "txtIdToken").Text,
                                                                   Campo(tela, "cmbAmbiente").Text, Campo(tela, "cmbEmissao").Text})
        Campo(tela, "cmbEmissao").Text = "Contingência"
        empresa.estado = "SP"
        ' In SP the state check stops the save before any password prompt, so the answer 123 is
        ' never asked for.
        Assert.Equal({"UF não permitida emissão em Contingência!"}, Clicar(tela, "BtnSalvar_Click", {"123"}))
        empresa.estado = "PR"
        ' In PR the restricted password is asked for and 123 is rejected.
        Assert.Equal({"Senha Super Restrita", "Senha inválida"}, Clicar(tela, "BtnSalvar_Click", {"123"}))
        ' Neither refusal put the company in contingency or logged it; mysql -N separates columns
        ' by tabs, hence the Replace.
        Assert.Equal("N 0", Banco.Sql("SELECT emcontingencia, (SELECT COUNT(*) FROM log_contingencia) FROM empresa").Replace(vbTab, " "))
    End Sub

    <Fact>
    Public Sub CadastroDeLojaMostraALoja2EGravaALoja3SemPontuacao()
        ' Store 2's form loads the seeded auxiliary CNPJ, while store 3 starts empty.
        Assert.Equal("11444777000161", Campo(New frmCadLoja(2), "TxtCnpj").Text)
        Dim tela As New frmCadLoja(3)
        Assert.Equal("", Campo(tela, "TxtCnpj").Text)
        Campo(tela, "txtNomeFantasia").Text = "PAO QUENTE AGUA VERDE"
        Campo(tela, "TxtCnpj").Text = "11.444.777/0002-42"
        Campo(tela, "txtCep").Text = "80240-000"
        Assert.Equal({"Loja salva com sucesso."}, Clicar(tela, "btnGravar_Click"))
        ' Saving store 3 strips the masks from CNPJ and CEP and leaves store 2's cnpjaux as it
        ' was.
        Assert.Equal("PAO QUENTE AGUA VERDE 11444777000242 80240000 11444777000161",
                     Banco.Sql("SELECT nomeaux3, cnpjaux3, cepaux3, cnpjaux FROM loja").Replace(vbTab, " "))
    End Sub

    <Fact>
    Public Sub ExportaPorDiaEPorMesDoCnpjComCanceladasAparteEZipAoLado()
        ' Every note gets number = id, series 1, a protocol, key CHAVE<id> and an XML; note 3 is
        ' also cancelled with a cancellation XML.
        Banco.Sql("UPDATE nfce SET numnfce = idnfce, serienfce = 1, protocolo = CONCAT('P', idnfce), chave = CONCAT('CHAVE', idnfce), xml = CONCAT('<nota', idnfce, '/>'); " &
                  "UPDATE nfce SET statuscancelamento = 'S', xmlcancelado = '<canc/>' WHERE idnfce = 3")
        Dim tela As New frmExportar
        Clicar(tela, "frmExportar_Load")
        ' Reading Handle creates the window handle before the worker handler runs against the
        ' form.
        Dim handle = tela.Handle
        ' Today 00:00:00 to 23:59:59 (86399 s), all series; DoWork runs on the test thread with
        ' this object as its argument.
        Dim argumento = New With {.path = pasta, .dataInicial = Today, .dataFinal = Today.AddSeconds(86399), .serie = "Todos"}
        Dim exportar = Function() Clicar(tela, "BackgroundWorker1_DoWork", args:={Nothing, New System.ComponentModel.DoWorkEventArgs(argumento)})
        Campo(tela, "separaporpasta").Checked = True
        ' First run separates by folder, second by CNPJ; both write under the same folder, so the
        ' final listing holds both layouts.
        Assert.Equal({"Xmls exportados com sucesso", "Deseja encaminhar Xmls por email?"}, exportar())
        Campo(tela, "separaporpasta").Checked = False
        Campo(tela, "separaCnpj").Checked = True
        Assert.Equal({"Xmls exportados com sucesso", "Deseja encaminhar Xmls por email?"}, exportar())
        ' Day and month are not zero-padded, and both ends of the range appear in the name.
        Dim nome = $"xmls_{Today.Day}-{Today.Month}-{Today.Year}_{Today.Day}-{Today.Month}-{Today.Year}"
        ' By day the layout is name/series/d-M-yyyy/; by CNPJ it is name/cnpj/M-yyyy/.
        Dim dia = $"{nome}/1/{Today.Day}-{Today.Month}-{Today.Year}/", mes = $"{nome}/11222333000181/{Today.Month}-{Today.Year}/"
        ' Note 3 goes to canceladas with its own XML and a CANC- copy of the cancellation; the zip
        ' sorts first because "." precedes "/" in ordinal order.
        Assert.Equal({$"{dia}CHAVE1.xml", $"{dia}CHAVE2.xml", $"{dia}canceladas/CANC-CHAVE3.xml", $"{dia}canceladas/CHAVE3.xml",
                      $"{mes}CHAVE1.xml", $"{mes}CHAVE2.xml", $"{mes}canceladas/CANC-CHAVE3.xml", $"{mes}canceladas/CHAVE3.xml"}.Prepend($"{nome}.zip"),
                     Directory.GetFiles(pasta, "*", SearchOption.AllDirectories).Select(Function(f) f.Substring(pasta.Length + 1)).OrderBy(Function(f) f, StringComparer.Ordinal))
        Using zip = IO.Compression.ZipFile.OpenRead(Path.Combine(pasta, nome & ".zip"))
            ' One zip remains, holding the 8 XML files found on disk.
            Assert.Equal(8, zip.Entries.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ConferirListaOsNumerosAusentesComARespostaDaSefazECorrigirOsInutiliza()
        ' Série diferente da padrão (1) e período de dois meses: a nota 1 é do mês anterior.
        Banco.Sql("UPDATE nfce SET numnfce = idnfce, serienfce = 2, statusenvio = IF(idnfce = 2, 'N', 'S'); UPDATE nfce SET numnfce = 5 WHERE idnfce = 3; " &
                  "UPDATE nfce SET data = data - INTERVAL 1 MONTH WHERE idnfce = 1")
        ' The correction writes inutilisation XMLs into this folder, so it must exist first.
        Directory.CreateDirectory(DiretorioAplicativo() & "/NFCE/INUTILIZACAO")
        Dim tela As New frmConferenciaXml(frmConferenciaXml.layout.numeroAusente)
        Clicar(tela, "frmConferenciaXml_Load")
        Campo(tela, "txtDataInicial").Text = Today.AddMonths(-1).ToString("dd/MM/yyyy")
        Campo(tela, "txtDataFinal").Text = hoje
        Campo(tela, "cmbNroSerie").Text = "2"
        ' Checking the numbers shows no message.
        Assert.Empty(Clicar(tela, "btnConferir_Click"))
        Dim linhas = CType(Campo(tela, "dgvNfceFaltante"), DataGridView).Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).
            Select(Function(r) String.Join(" ", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))).ToList()
        Dim rejeicao = "Rejeição: NF-e não consta na base de dados da SEFAZ"
        ' Number 2 exists but is unsent, so its row carries id 2; the absent numbers 3 and 4 carry
        ' 0; 1 and 5 are not listed; the SEFAZ fixture answers each key as not found.
        Assert.Equal({$"2 False 2 {tela.gerarChave(2, Today, "2")} {rejeicao}", $"0 False 3 {tela.gerarChave(3, Today, "2")} {rejeicao}",
                      $"0 False 4 {tela.gerarChave(4, Today, "2")} {rejeicao}"}, linhas)
        ' Each listed number is inutilised as its own one-number range, giving 2-2, 3-3 and 4-4.
        Assert.Equal({"Inutilizações Completadas!"}, Clicar(tela, "btnCorrigir_Click"))
        Assert.Equal("2 2,3 3,4 4", Banco.Sql("SELECT GROUP_CONCAT(CONCAT(nroinicio, ' ', nrofinal)) FROM nfce_inutilizacao WHERE protocolo <> ''"))
        ' The file is named NFCE_INUT-<series>-<number>.XML and keeps series 2 from the combo.
        Assert.Contains("<serie>2</serie>", File.ReadAllText(DiretorioAplicativo() & "/NFCE/INUTILIZACAO/NFCE_INUT-2-2.XML"))
    End Sub

    <Fact>
    Public Sub CorrigirWebApiGravaALinhaMarcadaComValorDataEProtocoloDigitados()
        Banco.Sql("UPDATE nfce SET serienfce = 1")
        Dim tela As New frmConferenciaXml(frmConferenciaXml.layout.numeroAusente)
        Clicar(tela, "frmConferenciaXml_Load")
        Campo(tela, "cmbNroSerie").Text = "1"
        Dim grade = CType(Campo(tela, "dgvNfceFaltante"), DataGridView)
        ' Row 7 is checked and row 8 is not; only checked rows are corrected.
        grade.Rows.Add(0, True, 7, "41261211222333000181650010000000071000141824", "x")
        grade.Rows.Add(0, False, 8, "41261211222333000181650010000000081000162089", "x")
        ' The input boxes get, in order, the value with a comma decimal, today's date and the
        ' protocol.
        Assert.Equal({"Valor da Venda Nº 7 :", "Data da Venda Nº 7 :", "Protocolo Nº 7 :", "Foram corrigidos 1 Arquivos Nfce!"},
                     Clicar(tela, "btnCorrigirWebApi_Click", {"12,34", hoje, "241260000000444"}))
        ' 12,34 is stored as 12.34, with the typed key and protocol and status S.
        Assert.Equal($"41261211222333000181650010000000071000141824 241260000000444 {Today:yyyy-MM-dd} 00:00:00 12.34 S",
                     Banco.Sql("SELECT chave, protocolo, data, valor, statusenvio FROM nfce WHERE numnfce = 7 AND serienfce = 1").Replace(vbTab, " "))
        ' Unchecked row 8 was not inserted.
        Assert.Equal("0", Banco.Sql("SELECT COUNT(*) FROM nfce WHERE numnfce = 8"))
    End Sub

    <Fact>
    Public Sub ContadorConfereAPastaComOBancoEListaAsDiferencas()
        ' Notes 1 and 2 get the keys of a.xml and b.xml; note 3 is cancelled.
        Banco.Sql($"UPDATE nfce SET protocolo = 'P', numnfce = idnfce, serienfce = 1; UPDATE nfce SET chave = '{Chave(1)}' WHERE idnfce = 1; UPDATE nfce SET chave = '{Chave(2)}' WHERE idnfce = 2; UPDATE nfce SET statuscancelamento = 'S' WHERE idnfce = 3")
        File.WriteAllText(Path.Combine(pasta, "a.xml"), NotaXml(Chave(1), 1, "20.50"))
        File.WriteAllText(Path.Combine(pasta, "b.xml"), NotaXml(Chave(2), 2, "30.00"))
        ' Number 99 has no row in the database.
        File.WriteAllText(Path.Combine(pasta, "c.xml"), NotaXml(Chave(99), 99, "5.00"))
        ' An empty non-XML file counts as an invalid file.
        File.WriteAllText(Path.Combine(pasta, "d.txt"), "")
        Dim tela As New frmConferenciaXml(frmConferenciaXml.layout.Validador)
        Clicar(tela, "frmConferenciaXml_Load")
        Campo(tela, "txtCaminho").Text = pasta
        Campo(tela, "txtDataInicioValidador").Text = hoje
        Campo(tela, "txtDataFinalValidador").Text = hoje
        Assert.Empty(Clicar(tela, "BtnValidar_Click"))
        ' Folder: 4 files, 3 valid, 1 invalid, 20.50 + 30.00 + 5.00 = 55,50. Database: 3 notes,
        ' subtotal 67,50, cancelled 16,00, total 67,50 - 16,00 = 51,50.
        Assert.Equal({"4", "3", "1", "55,50", "3", "67,50", "16,00", "51,50"}, {"lblQtdeArquivo", "lblvalidoArquivo", "lblInvalidoArquivo", "lblTotalArquivo", "lblQtdeArquivoBd",
                     "lblsubTotBd", "lblCancelamentoBD", "lbltotBD"}.Select(Function(l) Campo(tela, l).Text))
        ' Note 1 matches and has no row; the other three differences are sorted by their text.
        Assert.Equal({"Arquivo Xml inválido", "Nota ausente no Banco Taltatix", "Valores não conferem Valor XMl:30,00 Valor BD:31,00"},
                     CType(Campo(tela, "dgvNfceAusenteBD"), DataGridView).Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(3).Value)).OrderBy(Function(t) t))
    End Sub

    <Fact>
    Public Sub RelatorioXmlGravaPdfComLinhasSomasPorCstETotalERegistraAsLinhas()
        Banco.Sql($"UPDATE nfce SET chave = '{Chave(1)}', statusenvio = 'S' WHERE idnfce = 1")
        File.WriteAllText(Path.Combine(pasta, Chave(1) & ".xml"), NotaXml(Chave(1), 1, "20.50", "00:15.00", "60:5.50"))
        ' Note 2 has no database row with this key and is cancelled by the CANC- event file.
        File.WriteAllText(Path.Combine(pasta, Chave(2) & ".xml"), NotaXml(Chave(2), 2, "31.00", "00:25.00", "40:6.00"))
        File.WriteAllText(Path.Combine(pasta, "CANC-" & Chave(2) & ".xml"), $"<procEventoNFe><evento><infEvento><chNFe>{Chave(2)}</chNFe><tpEvento>110111</tpEvento></infEvento></evento></procEventoNFe>")
        ' On Linux "C:/taltatix" is a path relative to the working directory, hence the
        ' GetFullPath when reading the report.
        Directory.CreateDirectory("C:/taltatix")
        Dim tela As New frmrelatorioXML
        Campo(tela, "txtCaminho").Text = pasta
        ' Depois de gravar, o código abre o PDF com Process.Start; aqui não há visualizador de PDF.
        Assert.Throws(Of System.ComponentModel.Win32Exception)(Sub() Clicar(tela, "btnGerar_Click"))
        Dim texto = Banco.Shell("pdftotext -layout '" & Path.GetFullPath("C:/taltatix/Relatorio.PDF") & "' -")
        ' Spaces in the layout vary with column widths, so the row is matched with " +".
        Assert.Matches(Chave(1) & " +1 +1 +20.50 +1 +1 +S +N", texto)
        ' CST 00 sums both notes, 15,00 + 25,00 = 40,00 over 2 items; CST 60 only note 1.
        Assert.Contains("CST0 - R$ 40,00 - Qtd: 2", texto)
        Assert.Contains("CST60 - R$ 5,50 - Qtd: 1", texto)
        ' 51,5 = 20,50 + 31,00, the cancelled note included.
        Assert.Matches("TOTAL-+ +51,5", texto)
        ' The row number is the note number; note 2 has no matching note, so its idnfce is 0.
        Assert.Equal("1 20.50 1 S,2 31.00 0", Banco.Sql("SELECT GROUP_CONCAT(CONCAT(coo, ' ', valor, ' ', idnfce, ' ', statusenvio) ORDER BY coo) FROM relatorio_nfce"))
    End Sub

    <Fact>
    Public Sub CorrigirXmlVendasRegravaAVendaDaNotaEIncluiANotaQueFalta()
        ' Sale 1 is zeroed so the rewrite from the XML shows.
        Banco.Sql($"UPDATE nfce SET chave = '{Chave(1)}' WHERE idnfce = 1; UPDATE venda SET valor = 0 WHERE idudata = 1")
        ' Código de produto com letra e dois pagamentos.
        File.WriteAllText(Path.Combine(pasta, "a.xml"), NotaXml(Chave(1), 1, "20.50", "00:15.00", "60:5.50").Replace("<cProd>2</cProd>", "<cProd>A2</cProd>").
                          Replace("<detPag><tPag>01</tPag><vPag>20.50</vPag></detPag>", "<detPag><tPag>01</tPag><vPag>10.50</vPag></detPag><detPag><tPag>03</tPag><vPag>10.00</vPag></detPag>"))
        File.WriteAllText(Path.Combine(pasta, "b.xml"), NotaXml(Chave(9), 9, "7.00", "40:7.00"))
        Dim tela As New frmrelatorioXML
        Campo(tela, "txtCaminho").Text = pasta
        Campo(tela, "chkInsereXML").Checked = True
        ' DoWork gets the BackgroundWorker as sender and a Nothing argument.
        Clicar(tela, "backXML_DoWork", args:={Campo(tela, "backXML"), New System.ComponentModel.DoWorkEventArgs(Nothing)})
        ' Sale 1 gets back 20.50, its items by product code and its payments by tPag.
        Assert.Equal("20.50 1:15.00,A2:5.50 01:10.50,03:10.00", Banco.Sql("SELECT v.valor, (SELECT GROUP_CONCAT(CONCAT(codigo, ':', valor)) FROM venda_item WHERE idudata = 1), " &
                                                           "(SELECT GROUP_CONCAT(CONCAT(nome, ':', valor)) FROM venda_pgto WHERE idudata = 1) FROM venda v WHERE v.idudata = 1").Replace(vbTab, " "))
        ' Number 9 had no note, so one is inserted with a sale of the same value and status S.
        Assert.Equal("9 7.00 S 7.00", Banco.Sql("SELECT n.numnfce, n.valor, n.statusenvio, v.valor FROM nfce n JOIN venda v ON v.idudata = n.idudata WHERE n.chave = '" & Chave(9) & "'").Replace(vbTab, " "))
        ' Um erro do trabalho não termina em "Concluido!".
        Assert.Equal({"Erro ao corrigir XMLs. Detalhes: xml mal formado"},
                     Clicar(tela, "backXML_RunWorkerCompleted", args:={Nothing, New System.ComponentModel.RunWorkerCompletedEventArgs(Nothing, New Xml.XmlException("xml mal formado"), False)}))
    End Sub

    <Fact>
    Public Sub CorrigirEmContingenciaDaChaveANotaSemChaveComONumeroSeguinte()
        ' Note 2 goes into contingency with no key set, and the company's next number is 8.
        Banco.Sql("UPDATE nfce SET emcontingencia = 'S', serienfce = 1 WHERE idnfce = 2; UPDATE empresa SET numnfce = 8")
        Dim tela As New frmrelatorioXML
        Campo(tela, "chkemContingencia").Checked = True
        Clicar(tela, "backXML_DoWork", args:={Campo(tela, "backXML"), New System.ComponentModel.DoWorkEventArgs(Nothing)})
        Dim nota = New NFCeBLL(empresa).selecionar(filtroId.nfcId, 2)
        ' Number 8 fills key positions 26-34 as 000000008, position 35 is 9, and the company
        ' counter moves on to 9.
        Assert.Equal({"8", "000000008", "9"}, {nota.numNfce.ToString, Mid(nota.chave, 26, 9), Mid(nota.chave, 35, 1)})
        ' The last key digit equals what calculaDV computes over the key.
        Assert.Equal(Right(nota.chave, 1), New frmConferenciaXml(frmConferenciaXml.layout.gerarChave).calculaDV(nota.chave).ToString)
        Assert.Equal("9", Banco.Sql("SELECT numnfce FROM empresa"))
    End Sub

    <Fact>
    Public Sub TrocaDeCnpjRecusaCamposFaltandoEGravaSerieNumeroEDocumento()
        Banco.Sql("INSERT INTO troca_cnpj (nromaquina, data, cnpj, feito) VALUES (1, NOW(), '11222333000181', 'N')")
        Dim documento = Path.Combine(pasta, "declaracao.txt")
        File.WriteAllText(documento, "Novo CNPJ")
        Dim tela As New FrmTrocaCNPJ(empresa)
        Campo(tela, "txtSerie").Text = "3"
        ' With only the series filled the save is refused.
        Assert.Equal({"Favor preencher os campos corretamente e Anexar o arquivo!"}, Clicar(tela, "btnSalvar_Click"))
        Campo(tela, "txtNumero").Text = "um"
        Campo(tela, "lblArquivo").Text = documento
        ' A non-numeric number is refused even with the file attached.
        Assert.Equal({"Favor preencher os campos corretamente e Anexar o arquivo!"}, Clicar(tela, "btnSalvar_Click"))
        Campo(tela, "txtNumero").Text = "1"
        ' All fields valid: no message and the shared Feito flag is set.
        Assert.Empty(Clicar(tela, "btnSalvar_Click"))
        Assert.True(FrmTrocaCNPJ.Feito)
        ' Row 2 holds series 3, number 1, feito S and the file's text; the company now uses series
        ' 3 and number 1.
        Assert.Equal("3 1 S Novo CNPJ 3 1", Banco.Sql("SELECT t.serie, t.numnfce, t.feito, t.arquivo, e.serienfce, e.numnfce FROM troca_cnpj t, empresa e WHERE t.id = 2").Replace(vbTab, " "))
        Dim anexos As New FrmAnexos
        Clicar(anexos, "FrmAnexos_Load")
        Dim grade = CType(Campo(anexos, "DgvAnexos"), DataGridView)
        ' Cells 1, 2 and 4 of each grid row, one row per CNPJ-change record.
        Assert.Equal({"1 1 S", "3 1 S"}, grade.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).
                     Select(Function(r) $"{r.Cells(1).Value} {r.Cells(2).Value} {r.Cells(4).Value}"))
        ' Os dois anexos .txt abertos em seguida ficam cada um no seu arquivo (sem visualizador aqui, Process.Start falha depois de gravar).
        Dim antes = Directory.GetFiles(Path.GetTempPath(), "*.txt")
        For Each linha In {0, 1}
            grade.Rows(linha).Selected = True
            Try
                Clicar(anexos, "btnVisualizar_Click")
            Catch ex As System.ComponentModel.Win32Exception
            End Try
        Next
        ' Each opened attachment left its own new .txt in the temp folder with its own content.
        Assert.Equal({"Declaracao do contador: troca de CNPJ concluida.", "Novo CNPJ"},
                     Directory.GetFiles(Path.GetTempPath(), "*.txt").Except(antes).Select(Function(f) File.ReadAllText(f)).OrderBy(Function(t) t))
    End Sub
End Class

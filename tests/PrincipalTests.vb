Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' A janela principal pelo seu próprio código: o início (globais do banco semeado), o Load, os
''' ticks do envio automático contra a SEFAZ substituta, a contingência conciliada, as listas das
''' abas e os botões das abas pelos seus manipuladores (a bandeja, que pede gerenciador de janelas, fica de fora).
''' </summary>
Public Class PrincipalTests
    Implements IClassFixture(Of SefazSubstituta), IDisposable
    ''' <summary>
    ''' Shared across every instance of the class, while xUnit builds one instance per test. Tests
    ''' therefore number from 1, 11, 21 and so on, and the stub SEFAZ, which keeps keys for the
    ''' whole class, never sees a duplicate.
    ''' </summary>
    Private Shared proximoNumero As Integer = 1
    Private ReadOnly form As frmPrincipal
    Private ReadOnly pasta As String = utilitarios.funcoes.DiretorioAplicativo()

    Public Sub New(sefaz As SefazSubstituta)
        Banco.Recriar()
        ' A SEFAZ substituta guarda as chaves da classe inteira: cada teste numera a partir de outro número.
        Banco.Sql("UPDATE empresa SET numnfce = " & proximoNumero & "; UPDATE config SET tempesperacnsultnfce = 1")
        proximoNumero += 10
        ' The globals are loaded before the form is created, because the form's code reads them.
        Telas.CarregarGlobais()
        form = New frmPrincipal
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' fecha is set before Close.
        form.fecha = True
        form.Close()
        Dim contingencia As Thread = Campo("threadContingencia")
        ' The contingency thread started by Load is aborted so it does not outlive the test.
        If contingencia IsNot Nothing Then contingencia.Abort()
    End Sub

    ''' <summary>Roda um método do form; uma mensagem que ele mostre falha o teste.</summary>
    Private Sub Chamar(metodo As String, ParamArray args As Object())
        ' Telas.Clicar returns the messages the method showed. An empty list means none appeared.
        Assert.Empty(Telas.Clicar(form, metodo, args:=args))
    End Sub

    ''' <summary>Campo privado ou controle (Friend WithEvents) do form.</summary>
    Private Function Campo(nome As String) As Object
        Dim t = GetType(frmPrincipal)
        ' Plain private members are found as fields, while Friend WithEvents controls are found as
        ' properties. GetValue is late-bound on whichever member was found.
        Dim membro As Object = If(CType(t.GetField(nome, BindingFlags.NonPublic Or BindingFlags.Instance), MemberInfo), t.GetProperty(nome, BindingFlags.NonPublic Or BindingFlags.Instance))
        Return membro.GetValue(form)
    End Function

    Private Function Coluna(grade As String, indice As Integer) As IEnumerable(Of String)
        ' Returns the cell values of one column as strings, in row order.
        Return CType(Campo(grade), DataGridView).Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(indice).Value.ToString)
    End Function

    Private Function Modulo(nome As String) As Object
        Return GetType(frmPrincipal).Assembly.GetType("NFCeTaltatix.ModuleNFCe").GetField(nome).GetValue(Nothing)
    End Function

    Private Sub Tick()
        ' Each call is one pass of the automatic sending timer, with no sender and empty event
        ' args.
        Chamar("timerEnvio_Tick", Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>Clica no botão contando, em segundos desde o clique, cada batida de um timer da janela.</summary>
    Private Function ClicarMedindo(metodo As String, batidas As List(Of Double)) As List(Of String)
        ' A WinForms Timer fires only while the message loop is pumping. The recorded seconds show
        ' whether the window kept processing messages during the click; a beat at 0.4 s, for
        ' example, means it was responsive early on.
        Dim inicio = Now, relogio As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler relogio.Tick, Sub() batidas.Add((Now - inicio).TotalSeconds)
        relogio.Start()
        Try
            Return Telas.Clicar(form, metodo)
        Finally
            ' The timer is stopped even if the click throws, so it cannot keep adding to the list.
            relogio.Stop()
        End Try
    End Function

    ''' <summary>Lista a aba e clica na linha da nota, como o usuário antes de um botão da aba.</summary>
    Private Sub Selecionar(carrega As String, grade As String, coluna As Integer, valor As String)
        Chamar(carrega)
        Dim g As DataGridView = Campo(grade)
        ' Single fails unless exactly one row matches. Setting CurrentCell on that row is how the
        ' tab's buttons find the selected note.
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells(coluna).Value.ToString = valor).Cells(1)
    End Sub

    <Fact>
    Public Sub InicioCarregaOsGlobaisELoadMostraEmissaoCnpjsEIniciaEnvio()
        ' All three values come from the seeded database through Telas.CarregarGlobais.
        Assert.Equal({"11222333000181", "2", "11444777000161"}, {Modulo("empresaGlobal").cnpj, Modulo("configGlobal").tpAmbNFCe.ToString, Modulo("lojaglobal").CNPJAUX})
        Assert.Contains("11222333000181", Modulo("assinar").ocertificadoGlobal.Subject)
        Assert.NotNull(Modulo("WSNFCe"))
        ' Changed only in memory, before Load runs on Show.
        Modulo("configGlobal").EnvioXmlNFCE = "S"
        form.Show()
        Assert.Equal("Emissão normal", Campo("lblTipoemissao").Text)
        Assert.Equal({"11222333000181", "11444777000161"}, CType(Campo("cbxCnpj"), ComboBox).Items.Cast(Of String))
        ' After Load the contingency thread is running, te exists, and both timers are enabled.
        Assert.True(CType(Campo("threadContingencia"), Thread).IsAlive)
        Assert.NotNull(Campo("te"))
        Assert.True(Campo("timerEnvio").Enabled And Campo("TimerPafEcf").Enabled)
    End Sub

    <Fact>
    Public Sub TicksTransmitemAsPendentesImprimemOPedidoECancelamAPedida()
        ' The number read before the first tick is the one the first note is expected to receive.
        Dim primeiro = Banco.Sql("SELECT numnfce FROM empresa")
        Tick()
        ' The first tick sends and prints note 1.
        Assert.Equal("S S", Banco.Sql("SELECT statusenvio, impresso FROM nfce WHERE idnfce = 1").Replace(vbTab, " "))
        ' Consulta do recibo antes de o lote ficar pronto (105, sem infProt): a nota sai pela consulta da chave.
        Modulo("configGlobal").tempEsperaCnsultNfce = 0
        Tick()
        ' The second tick authorizes note 2, giving it a 15-character protocol.
        Assert.Equal("S 15", Banco.Sql("SELECT statusenvio, LENGTH(protocolo) FROM nfce WHERE idnfce = 2").Replace(vbTab, " "))
        ' The third tick is expected to have cancelled note 3, which is checked at the end.
        Tick()
        Dim nota = New NFCeBLL(Modulo("empresaGlobal")).selecionar(filtroId.nfcId, 1)
        ' The note keeps the pre-tick number and is a normal emission, with 1 at key position 35.
        Assert.Equal({primeiro, "1"}, {nota.numNfce.ToString, Mid(nota.chave, 35, 1)})
        Assert.Equal(44, nota.chave.Length)
        Assert.NotEmpty(nota.protocolo)
        Assert.Contains("<protNFe", Text.Encoding.UTF8.GetString(nota.xml))
        ' The authorization file's name includes the note number.
        Assert.True(IO.File.Exists(pasta & "/nfce/envio/concretizadas/PROT-1-001-" & primeiro & ".XML"))
        Assert.Equal("S", Banco.Sql("SELECT statuscancelamento FROM nfce WHERE idnfce = 3 AND protocolocancelamento <> ''"))
    End Sub

    <Fact>
    Public Sub EmitidaEmContingenciaEEnviadaPelaConciliacaoAoSairDela()
        ' Only the database is switched here. The tick must still emit note 1 in contingency.
        Banco.Sql("UPDATE empresa SET emcontingencia = 'S', dataentradacontingencia = NOW()")
        Tick()
        ' Emitted with 9 at key position 35 and no protocol yet.
        Assert.Equal("S 9", Banco.Sql("SELECT emcontingencia, SUBSTRING(chave, 35, 1) FROM nfce WHERE idnfce = 1 AND protocolo = ''").Replace(vbTab, " "))
        Banco.Sql("UPDATE empresa SET emcontingencia = 'N'")
        ' Contingency is left both in the database and in the global that conciliation reads.
        Modulo("empresaGlobal").emContingencia = "N"
        ' Conciliation runs on its own thread, as in the form, while the test polls for up to 100
        ' × 200 ms = 20 s for a protocol.
        Dim conciliacao As New Thread(AddressOf form.conciliaContingencia)
        conciliacao.Start()
        For i = 1 To 100
            If Banco.Sql("SELECT protocolo FROM nfce WHERE idnfce = 1") <> "" Then Exit For
            Thread.Sleep(200)
        Next
        ' Clearing emExecucao after the protocol appears is what the test relies on to let the
        ' thread finish within 10 s.
        GetType(frmPrincipal).GetField("emExecucao", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, False)
        Assert.True(conciliacao.Join(10000))
        ' The note is now sent and keeps its contingency key, with 9 still at position 35.
        Assert.Equal("S 9", Banco.Sql("SELECT statusenvio, SUBSTRING(chave, 35, 1) FROM nfce WHERE idnfce = 1 AND protocolo <> ''").Replace(vbTab, " "))
    End Sub

    <Fact>
    Public Sub ConsultarStatusServicoMostraOMotivoDaSefaz()
        Assert.Equal({"Retorno: Serviço em Operação"}, Telas.Clicar(form, "btnConsultar_Click"))
    End Sub

    <Fact>
    Public Sub CancelarNFceRecusaSenhaEMotivoCurtoECancelaANotaSelecionada()
        Tick()
        Selecionar("carregaNFCeTransmitidas", "dgvNfceTransmitidas", 0, "1")
        ' The answers feed the prompts in order, and a wrong password stops at the first prompt.
        Assert.Equal({"Senha Restrita", "Senha inválida"}, Telas.Clicar(form, "btnCancelarNFCe_Click", {"1234"}))
        ' The password is the day plus 20 followed by the month plus 11. On 15 March that gives
        ' "35" & "14" = "3514".
        Dim senha = (20 + Now.Day).ToString & (11 + Now.Month).ToString
        ' An empty reason ends the prompt without cancelling, so the extra answer is never used.
        Assert.Equal({"Senha Restrita", "Motivo do cancelamento?"}, Telas.Clicar(form, "btnCancelarNFCe_Click", {senha, "", "Cliente desistiu da compra"}))
        Assert.Equal("", Banco.Sql("SELECT statuscancelamento FROM nfce WHERE idnfce = 1"))
        ' "curto" has fewer than 15 characters. The warning appears, and the next answer becomes
        ' the reason.
        Dim vistas = Telas.Clicar(form, "btnCancelarNFCe_Click", {senha, "curto", "Cliente desistiu da compra"})
        Assert.Contains("O motivo é obrigatório e deve ter no mínimo 15 caracteres", vistas)
        Assert.Equal("NFCe Cancelado com sucesso!", vistas.Last())
        Assert.Equal("S 15 Cliente desistiu da compra", Banco.Sql("SELECT statuscancelamento, LENGTH(protocolocancelamento), motivocancelamento FROM nfce WHERE idnfce = 1").Replace(vbTab, " "))
        ' Once cancelled, the note no longer appears among the transmitted notes.
        Assert.Empty(Coluna("dgvNfceTransmitidas", 0))
    End Sub

    <Fact>
    Public Sub InutilizarGravaAFaixaComProtocoloERecusaFinalMenor()
        Dim cnpjs As ComboBox = Campo("cbxCnpj")
        cnpjs.Items.Add(Modulo("empresaGlobal").cnpj)
        cnpjs.SelectedIndex = 0
        Dim inutilizar = Function(inicio As String, final As String)
                             Campo("txtNroInicio").Text = inicio
                             Campo("txtNroFinal").Text = final
                             ' The click is awaited until threadContingencia stops. Only the last
                             ' message shown is returned.
                             Return Telas.Clicar(form, "btnInutilizar_Click", {"Numeracao nao utilizada"}, ate:=Function() Not CType(Campo("threadContingencia"), Thread).IsAlive).Last()
                         End Function
        Assert.Equal("Inutilização homologada com sucesso.", inutilizar("50", "60"))
        ' The range is stored with a 15-character protocol.
        Assert.Equal("50 60 15", Banco.Sql("SELECT nroinicio, nrofinal, LENGTH(protocolo) FROM nfce_inutilizacao").Replace(vbTab, " "))
        ' A final number below the initial one is rejected with this message.
        Assert.Equal("Nro final deve ser maior ou igual ao inicial", inutilizar("60", "50"))
    End Sub

    <Fact>
    Public Sub ReimprimirDanfImprimeANotaSelecionada()
        ' Marking every note as printed keeps the tick from printing, so the only printout after
        ' desde is the reprint.
        Banco.Sql("UPDATE nfce SET impresso = 'S'")
        Tick()
        Selecionar("carregaNFCeTransmitidas", "dgvNfceTransmitidas", 0, "1")
        Dim desde = Now
        Chamar("btnReimprimir_Click", Nothing, EventArgs.Empty)
        Assert.Contains("Protocolo de autorização: " & Banco.Sql("SELECT protocolo FROM nfce WHERE idnfce = 1"), Impressos.Impresso(desde, "Protocolo de autorização"))
    End Sub

    <Fact>
    Public Sub ReimprimirCancelamentoImprimeACanceladaSelecionada()
        Dim chave = "41261211222333000181650010000000031000000031"
        ' Note 3 gets a fixed key and cancellation protocol so the cancelled tab lists it and the
        ' printout can be found by key.
        Banco.Sql("UPDATE nfce SET numnfce = 3, serienfce = 1, chave = '" & chave & "', protocolo = '141260000000003', statuscancelamento = 'S', protocolocancelamento = '141260000000099' WHERE idnfce = 3")
        Selecionar("carregaNFCeCanceladas", "dgvCanceladas", 0, "3")
        Dim desde = Now
        Chamar("btnreimpcan_Click", Nothing, EventArgs.Empty)
        Dim impresso = Impressos.Impresso(desde, chave)
        ' The reason checked here comes from the seeded data, not from this test.
        For Each esperado In {"CANCELADA", "Protocolo de cancelamento: 141260000000099", "Motivo: Cliente desistiu da entrega", "1 PAO FRANCES KG"}
            Assert.Contains(esperado, impresso)
        Next
    End Sub

    <Fact>
    Public Sub EnviarNFCeEmailRecusaEnderecoSemArrobaEMandaODanfeEmPdf()
        Tick()
        Selecionar("carregaNFCeTransmitidas", "dgvNfceTransmitidas", 0, "1")
        Using smtp As New SmtpSubstituto
            ' An address without an at-sign is refused after the email prompt.
            Assert.Equal({"Digite o Email", "Favor inserir um email valido!"}, Telas.Clicar(form, "Button1_Click", {"cliente.loja.test"}))
            Assert.Equal({"Digite o Email", "Email Enviado com Sucesso!"}, Telas.Clicar(form, "Button1_Click", {"cliente@loja.test"}))
            Dim chave = Banco.Sql("SELECT chave FROM nfce WHERE idnfce = 1")
            ' The stub SMTP server captured exactly one message, carrying the DANFE as a PDF named
            ' by the key.
            Assert.Contains("name=" & chave & ".PDF", smtp.Mensagens().Single())
            Dim danfe = Impressos.Texto(pasta & "/NFCE/PDF/" & chave & ".PDF")
            For Each esperado In {"PADARIA PAO QUENTE LTDA", "CNPJ: 11.222.333/0001-81", "1 PAO FRANCES KG", "1,5 UN x 10,00 = 15,00", "2 REFRIGERANTE LATA", "Valor a Pagar R$ 20,50",
                                  "DINHEIRO 20,50", "Protocolo de autorização: " & Banco.Sql("SELECT protocolo FROM nfce WHERE idnfce = 1"), "CONSUMIDOR NÃO IDENTIFICADO"}
                Assert.Contains(esperado, danfe)
            Next
            ' A normal emission carries no contingency notice.
            Assert.DoesNotContain("CONTINGÊNCIA", danfe)
        End Using
    End Sub

    <Fact>
    Public Sub PendentesEnviaAsMarcadasERemoveAsListadas()
        Chamar("carregaNfcePendentes")
        ' Column 0 is the send checkbox of the first pending row.
        CType(Campo("dgvNfcePendentes"), DataGridView).Rows(0).Cells(0).Value = True
        Dim batidas As New List(Of Double)
        Assert.Equal({"Total Selecionado para envio: 1" & vbNewLine & " Total Enviado: 1" & vbNewLine & " Total Erro: 0"}, ClicarMedindo("btnEnviarNFce_Click", batidas))
        ' A espera de 10 s antes do envio não trava a janela.
        Assert.Contains(batidas, Function(s) s < 5)
        Assert.Equal("1", Banco.Sql("SELECT idnfce FROM nfce WHERE protocolo <> ''"))
        ' The two notes still listed as pending are removed, leaving only note 1.
        Assert.Equal({"2 NFCe's Removidas com Sucesso!"}, Telas.Clicar(form, "btnRemover_Click"))
        Assert.Equal("1", Banco.Sql("SELECT GROUP_CONCAT(idnfce) FROM nfce"))
    End Sub

    <Fact>
    Public Sub CorrigirRetransmiteAMarcadaDaContingenciaSemTravarAJanela()
        ' Marking note 2 as failed puts it in the contingency tab, where column 1 is the checkbox.
        Banco.Sql("UPDATE nfce SET statusenvio = 'N' WHERE idnfce = 2")
        Chamar("carregaEmContigencias")
        CType(Campo("dgvContingencia"), DataGridView).Rows(0).Cells(1).Value = True
        Dim batidas As New List(Of Double)
        Assert.Equal({"Operação concluida com sucesso."}, ClicarMedindo("btnCorrigir_Click", batidas))
        ' A timer beat within 3 s shows the window stayed responsive during the resend.
        Assert.Contains(batidas, Function(s) s < 3)
        Assert.Equal("S 15", Banco.Sql("SELECT statusenvio, LENGTH(protocolo) FROM nfce WHERE idnfce = 2").Replace(vbTab, " "))
    End Sub

    <Fact>
    Public Sub AbasListamTransmitidasPendentesCanceladasEContingencia()
        ' Note 1 is set up as transmitted, note 3 as cancelled and note 2 as failed, so each tab
        ' lists exactly one note.
        Banco.Sql("UPDATE nfce SET numnfce = idnfce, serienfce = 1, protocolo = '141' WHERE idnfce IN (1, 3); " &
                  "UPDATE nfce SET statuscancelamento = 'S' WHERE idnfce = 3; UPDATE nfce SET statusenvio = 'N' WHERE idnfce = 2")
        Chamar("carregaNFCeTransmitidas")
        Chamar("carregaNfcePendentes")
        Chamar("carregaNFCeCanceladas")
        Chamar("carregaEmContigencias")
        Assert.Equal({"1"}, Coluna("dgvNfceTransmitidas", 0))
        Assert.Equal({"2"}, Coluna("dgvNfcePendentes", 1))
        Assert.Equal({"3"}, Coluna("dgvCanceladas", 0))
        Assert.Equal({"2"}, Coluna("dgvContingencia", 0))
        ' A failed send appears in the contingency tab as "Erro envio".
        Assert.Equal({"Erro envio"}, Coluna("dgvContingencia", 2))
    End Sub
End Class

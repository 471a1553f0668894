Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' A janela principal pelo seu próprio código: o início (globais do banco semeado), o Load, os
''' ticks do envio automático contra a SEFAZ substituta, a contingência conciliada e as listas das
''' abas. Os caminhos com MsgBox/InputBox (e a bandeja, que pede gerenciador de janelas) ficam de fora.
''' </summary>
Public Class PrincipalTests
    Implements IClassFixture(Of SefazSubstituta), IDisposable
    Private Shared proximoNumero As Integer = 1
    Private ReadOnly form As frmPrincipal
    Private ReadOnly pasta As String = utilitarios.funcoes.DiretorioAplicativo()

    Public Sub New(sefaz As SefazSubstituta)
        Banco.Recriar()
        ' A SEFAZ substituta guarda as chaves da classe inteira: cada teste numera a partir de outro número.
        Banco.Sql("UPDATE empresa SET numnfce = " & proximoNumero & "; UPDATE config SET tempesperacnsultnfce = 1")
        proximoNumero += 10
        Telas.CarregarGlobais()
        form = New frmPrincipal
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.fecha = True
        form.Close()
        Dim contingencia As Thread = Campo("threadContingencia")
        If contingencia IsNot Nothing Then contingencia.Abort()
    End Sub

    ''' <summary>Roda um método do form; uma mensagem que ele mostre falha o teste.</summary>
    Private Sub Chamar(metodo As String, ParamArray args As Object())
        Assert.Empty(Telas.Clicar(form, metodo, args:=args))
    End Sub

    ''' <summary>Campo privado ou controle (Friend WithEvents) do form.</summary>
    Private Function Campo(nome As String) As Object
        Dim t = GetType(frmPrincipal)
        Dim membro As Object = If(CType(t.GetField(nome, BindingFlags.NonPublic Or BindingFlags.Instance), MemberInfo), t.GetProperty(nome, BindingFlags.NonPublic Or BindingFlags.Instance))
        Return membro.GetValue(form)
    End Function

    Private Function Coluna(grade As String, indice As Integer) As IEnumerable(Of String)
        Return CType(Campo(grade), DataGridView).Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(indice).Value.ToString)
    End Function

    Private Function Modulo(nome As String) As Object
        Return GetType(frmPrincipal).Assembly.GetType("NFCeTaltatix.ModuleNFCe").GetField(nome).GetValue(Nothing)
    End Function

    Private Sub Tick()
        Chamar("timerEnvio_Tick", Nothing, EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub InicioCarregaOsGlobaisELoadMostraEmissaoCnpjsEIniciaEnvio()
        Assert.Equal({"11222333000181", "2", "11444777000161"}, {Modulo("empresaGlobal").cnpj, Modulo("configGlobal").tpAmbNFCe.ToString, Modulo("lojaglobal").CNPJAUX})
        Assert.Contains("11222333000181", Modulo("assinar").ocertificadoGlobal.Subject)
        Assert.NotNull(Modulo("WSNFCe"))
        Modulo("configGlobal").EnvioXmlNFCE = "S"
        form.Show()
        Assert.Equal("Emissão normal", Campo("lblTipoemissao").Text)
        Assert.Equal({"11222333000181", "11444777000161"}, CType(Campo("cbxCnpj"), ComboBox).Items.Cast(Of String))
        Assert.True(CType(Campo("threadContingencia"), Thread).IsAlive)
        Assert.NotNull(Campo("te"))
        Assert.True(Campo("timerEnvio").Enabled And Campo("TimerPafEcf").Enabled)
    End Sub

    <Fact>
    Public Sub TicksTransmitemAsPendentesImprimemOPedidoECancelamAPedida()
        Dim primeiro = Banco.Sql("SELECT numnfce FROM empresa")
        Tick()
        Assert.Equal("S S", Banco.Sql("SELECT statusenvio, impresso FROM nfce WHERE idnfce = 1").Replace(vbTab, " "))
        Tick()
        Tick()
        Dim nota = New NFCeBLL(Modulo("empresaGlobal")).selecionar(filtroId.nfcId, 1)
        Assert.Equal({primeiro, "1"}, {nota.numNfce.ToString, Mid(nota.chave, 35, 1)})
        Assert.Equal(44, nota.chave.Length)
        Assert.NotEmpty(nota.protocolo)
        Assert.Contains("<protNFe", Text.Encoding.UTF8.GetString(nota.xml))
        Assert.True(IO.File.Exists(pasta & "/nfce/envio/concretizadas/PROT-1-001-" & primeiro & ".XML"))
        Assert.Equal("S", Banco.Sql("SELECT statuscancelamento FROM nfce WHERE idnfce = 3 AND protocolocancelamento <> ''"))
    End Sub

    <Fact>
    Public Sub EmitidaEmContingenciaEEnviadaPelaConciliacaoAoSairDela()
        Banco.Sql("UPDATE empresa SET emcontingencia = 'S', dataentradacontingencia = NOW()")
        Tick()
        Assert.Equal("S 9", Banco.Sql("SELECT emcontingencia, SUBSTRING(chave, 35, 1) FROM nfce WHERE idnfce = 1 AND protocolo = ''").Replace(vbTab, " "))
        Banco.Sql("UPDATE empresa SET emcontingencia = 'N'")
        Modulo("empresaGlobal").emContingencia = "N"
        Dim conciliacao As New Thread(AddressOf form.conciliaContingencia)
        conciliacao.Start()
        For i = 1 To 100
            If Banco.Sql("SELECT protocolo FROM nfce WHERE idnfce = 1") <> "" Then Exit For
            Thread.Sleep(200)
        Next
        GetType(frmPrincipal).GetField("emExecucao", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, False)
        Assert.True(conciliacao.Join(10000))
        Assert.Equal("S 9", Banco.Sql("SELECT statusenvio, SUBSTRING(chave, 35, 1) FROM nfce WHERE idnfce = 1 AND protocolo <> ''").Replace(vbTab, " "))
    End Sub

    <Fact>
    Public Sub AbasListamTransmitidasPendentesCanceladasEContingencia()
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
        Assert.Equal({"Erro envio"}, Coluna("dgvContingencia", 2))
    End Sub
End Class

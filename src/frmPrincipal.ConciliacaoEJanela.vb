Imports System.IO
Imports System.Threading
Imports System.Xml
Imports BLL
Imports System.Net
Imports Types
Imports Types.NFe

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on threadContingencia, which frmPrincipal_Load starts, and loops while emExecucao is
    ''' True. On each pass outside contingency it resends the saved XML of each pending note in an
    ''' enviNFe batch and passes the reply to consultaNFCe. It waits 5 s between notes and 60 s
    ''' between passes. A pass that hits a send exception stops early and goes straight to the 60 s
    ''' wait.
    ''' </summary>
    Public Sub conciliaContingencia()
        ' indSinc starts at 0, which selects the asynchronous path with receipt polling further
        ' down. It is set to 1 only when the company state is AM, and it is declared outside the
        ' loop, so it keeps its value across notes and passes.
        Dim indSinc As Integer
        Dim nfces As New List(Of NFCeType)
        Dim xNfce As String = ""
        Dim xmlAux As New XmlDocument

        Dim retornoDocument As New XmlDocument
        Dim houveExceptionRetorno As Boolean = False
        Do While emExecucao
            ' In contingency nothing is resent; the Else branch only sleeps 60 s and checks again,
            ' so conciliation resumes by itself once emContingencia stops being "S".
            If empresaGlobal.emContingencia <> "S" Then

                Try
                    ' Notes already marked "N" are filtered out here, and the failure branches
                    ' below set "N". A note with a missing file or a failed conciliation therefore
                    ' drops out of every later pass.
                    nfces = nfBLL.selecionarNFCPendenteConciliacao(empresaGlobal, False).Where(Function(x) x.statusEnvio <> "N").ToList()

                    If nfces.Count > 0 Then
                        For Each nfce As NFCeType In nfces
                            Dim assinarUsar As AssinaturaDigital
                            Try

                                ' The note is reloaded by id, so the rest of the loop works on the
                                ' stored record rather than on the entry returned by the pending
                                ' query.
                                nfce = nfBLL.selecionar(, nfce.idNfce)
                                ' Notes issued under the auxiliary CNPJ use a second certificate.
                                ' It is created on first use and kept in assinarAux, so later
                                ' notes and consultaStatusServico reuse it instead of selecting it
                                ' again.
                                If nfce.emissaoAux.Equals("S") Then
                                    If IsNothing(assinarAux) Then

                                        assinarAux = New AssinaturaDigital()

                                        assinarAux.SelecionarCertificado(empresaGlobal, True, False)
                                    End If
                                    assinarUsar = assinarAux

                                Else
                                    assinarUsar = assinar
                                End If

                                If File.Exists(nfce.arquivo) Then
                                    ' The "P" mark is written before the send. The filter above
                                    ' does not exclude "P", so a note left in this state after an
                                    ' aborted pass is picked up again on the next one.
                                    nfce.statusEnvio = "P"
                                    nfBLL.atualizarNfce(nfce)

                                    'Recupera o conteudo do xml da Nota Fiscal e monta Nota Fiscal

                                    xmlAux = New XmlDocument()
                                    xmlAux.Load(nfce.arquivo)

                                    ' Only AM switches to synchronous mode, where the
                                    ' authorization reply itself is handed to consultaNFCe.
                                    If empresaGlobal.estado = "AM" Then
                                        indSinc = 1
                                    End If

                                    ' The batch id is "0" followed by the current short date and
                                    ' long time with "/" and ":" removed, so its digits depend on
                                    ' the machine's locale formats. Only the exact declaration
                                    ' string shown is stripped from the saved XML; any other form
                                    ' of declaration would stay embedded inside enviNFe.
                                    xNfce = "<enviNFe versao=""4.00"" xmlns=""http://www.portalfiscal.inf.br/nfe"">" +
                                            "<idLote>0" & Replace(FormatDateTime(Date.Now, DateFormat.ShortDate), "/", "") & Replace(FormatDateTime(Date.Now, DateFormat.LongTime), ":", "") & "</idLote>" +
                                            "<indSinc>" & indSinc & "</indSinc>" &
                                            xmlAux.OuterXml.Replace("<?xml version=""1.0"" encoding=""utf-8""?>", "") +
                                            "</enviNFe>"

                                    ' The batch is reparsed because Autorizacao takes a document.
                                    ' Malformed XML throws here, and the per-note Catch then marks
                                    ' the note "N".
                                    xmlAux = New XmlDocument()
                                    xmlAux.LoadXml(xNfce)


                                    Try

                                        log("Envia xml ws")
                                        ' The certificate and environment are shared on WSNFCe and
                                        ' are set for every note, because consecutive notes can
                                        ' need different certificates and environments.
                                        WSNFCe.certificado = assinarUsar.ocertificadoGlobal
                                        WSNFCe.ambiente = nfce.tpAmbNfce

                                        retornoDocument = WSNFCe.Autorizacao(xmlAux)
                                        houveExceptionRetorno = False
                                    Catch ex2 As WebException
                                        log("webexception ao enviar xml ws")

                                        If Not IsNothing(ex2.Response) Then
                                            Using response As WebResponse = ex2.Response

                                                Using data As Stream = response.GetResponseStream()

                                                    Using reader = New StreamReader(data)
                                                        Dim text As String = reader.ReadToEnd()
                                                        nfce.informacoes = "O servidor retornou uma exception. Detalhes: " & text
                                                    End Using

                                                End Using

                                            End Using
                                        End If

                                        nfce.informacoes &= "Erro ao comunicar-se com o ws. Detalhes: " & ex2.Message
                                        nfBLL.atualizarNfce(nfce)
                                        houveExceptionRetorno = True
                                    Catch ex As Exception
                                        ' Any other send failure replaces informacoes and also
                                        ' stops this pass through houveExceptionRetorno.
                                        nfce.informacoes = "Erro ao comunicar-se com o WS. Detalhes: " & ex.Message
                                        nfBLL.atualizarNfce(nfce)
                                        houveExceptionRetorno = True
                                    End Try

                                    If Not houveExceptionRetorno Then

                                        ' The reply is kept on disk under nfce\envio\recibo, named
                                        ' from the id, series and number. Notes issued with the
                                        ' auxiliary certificate get an extra "-AUX" suffix so
                                        ' their file is told apart.
                                        retornoDocument.Save(utilitarios.funcoes.DiretorioAplicativo & "\nfce\envio\recibo\" & "retEnv-" & nfce.idNfce.ToString & "-" & BLL.funcoes.completa(nfce.serieNfce, "0"c, 3, "L") & "-" & nfce.numNfce & IIf(nfce.emissaoAux.Equals("S"), "-AUX", "") & ".XML")

                                        If indSinc = 0 Then
                                            log("leitura retorno xml")
                                            ' Only cStat "103" leads to storing nRec and polling
                                            ' with mode 0 and the sent batch. Any other reply
                                            ' throws with xMotivo. If xMotivo is absent, Item(0)
                                            ' is Nothing, and the resulting exception also reaches
                                            ' the per-note Catch, which marks the note "N".
                                            If retornoDocument.GetElementsByTagName("cStat").Count > 0 AndAlso retornoDocument.GetElementsByTagName("cStat").Item(0).InnerText = "103" Then
                                                nfce.recibo = retornoDocument.GetElementsByTagName("nRec").Item(0).InnerText
                                                nfBLL.atualizarNfce(nfce)
                                                consultaNFCe(nfce, 0, xmlAux)
                                            Else
                                                Throw New Exception("Erro ao trasmitir Nfce. Motivo: " & retornoDocument.GetElementsByTagName("xMotivo").Item(0).InnerText)
                                            End If

                                            ''Depois de enviar a Nfe entra em processamento no servidor. Logo a seguir será enviado a consulta do recibo
                                            ''para obtenção do protocolo de liberação para uso da Nfe                           

                                        Else
                                            ' In synchronous mode the authorization reply, not the
                                            ' sent batch, is passed to consultaNFCe.
                                            consultaNFCe(nfce, indSinc, retornoDocument)
                                        End If


                                    Else
                                        Exit For
                                    End If

                                Else
                                    ' A missing file is recorded with its path, and the "N" status
                                    ' removes the note from later passes.
                                    nfce.statusEnvio = "N"
                                    nfce.informacoes = "Arquivo não encontrado: " & nfce.arquivo
                                    nfBLL.atualizarNfce(nfce)
                                End If

                            Catch ex As Exception
                                ' A failure on one note is contained here, so the loop moves on to
                                ' the next note instead of aborting the pass.
                                nfce.statusEnvio = "N"
                                nfce.informacoes = "Erro ao realizar conciliação da Nfce. Detalhes: " & ex.Message
                                nfBLL.atualizarNfce(nfce)
                            End Try

                            ' Checking emExecucao between notes lets shutdown leave the loop
                            ' without working through the rest of the list.
                            If emExecucao Then
                                Thread.Sleep(5000)
                            Else
                                Exit Do
                            End If
                        Next

                    End If

                    If emExecucao Then
                        Thread.Sleep(60000)
                    Else
                        Exit Do
                    End If

                Catch ex As Exception
                    ' Failures outside the per-note Try, such as in the pending query, are only
                    ' logged, and the loop tries again after 60 s.
                    log("Erro na conciliação da contingência. Detalhes: " & ex.Message)
                    If emExecucao Then Thread.Sleep(60000)
                End Try
            Else
                Thread.Sleep(60000)
            End If
        Loop

        Thread.CurrentThread.Abort()
    End Sub
    ''' <summary>
    ''' This runs only when an ECF brand is configured. There are two blocking stages: open
    ''' communication, then confirm the printer is on. Each stage repeats until it succeeds or the
    ''' user refuses to retry and accepts issuing by PED. After the printer is confirmed, the
    ''' payment forms on the ECF are compared with the registered ones.
    ''' </summary>
    Public Sub VerificaECF()
        Dim ecfBLL As New BLL.EcfBLL(empresaGlobal.ecf)
        Dim verif As Boolean
        ' In VB, comparing a String with Nothing treats Nothing as "", so an empty brand also
        ' skips every check.
        If ecfGlobal.marca <> Nothing Then
            verif = False
            While verif = False
                If ecfBLL.abreComunicacao_configInicialEcf(ecfGlobal) = False Then
                    ' Answering No to both prompts leaves verif False, so the communication
                    ' attempt simply repeats.
                    If MsgBox("ECF(Impressora Fiscal) Desligada, Tentar Novamente", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        If MsgBox("Deseja Emitir Documento Fiscal Por PED ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            verif = True
                        End If
                    End If
                Else
                    verif = True
                End If
            End While


            ' The second stage always runs, even when the user chose PED in the first stage.
            verif = False
            While verif = False
                If ecfBLL.VerificaImpressoraLigada(ecfGlobal) = False Then
                    If MsgBox("ECF(Impressora Fiscal) Desligada, Tentar Novamente", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        If MsgBox("Deseja Emitir Documento Fiscal Por PED ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            verif = True
                        End If
                    End If
                Else
                    verif = True
                    Try
                        Dim formasBLL As New formaPgtoBLL
                        ' The forms are read from the ECF into ecfGlobal before the comparison,
                        ' because verificaFormasNaoCadastradasNoECF receives ecfGlobal.
                        ecfGlobal.listFormasPgto = ecfBLL.obterFormasPgtoECF(ecfGlobal)

                        Dim formas As List(Of formaPgtoType) = formasBLL.selecionaFormas()
                        Dim informacaoFormasNaoCadastradas As List(Of formaPgtoType) = ecfBLL.verificaFormasNaoCadastradasNoECF(formas, ecfGlobal)

                        If Not IsNothing(informacaoFormasNaoCadastradas) AndAlso informacaoFormasNaoCadastradas.Count > 0 Then
                            Dim msgRetorno As String = ""
                            msgRetorno &= "As formas abaixo não existem no ECF: " & vbCrLf
                            For Each informacaoFormas As formaPgtoType In informacaoFormasNaoCadastradas
                                msgRetorno &= informacaoFormas.descricao & vbCrLf
                            Next
                            msgRetorno &= "Utilize o menu Fiscal --> Adicionar Formas De Pagamento Para Cadastra-las "
                            MsgBox("Aviso: " & msgRetorno)
                        End If
                    Catch ex As Exception
                        MsgBox("Erro ao executar Mapa Fiscal. Detalhes: " & ex.Message)
                    End Try
                End If
            End While
        End If
    End Sub
    ''' <summary>
    ''' This sends a consStatServ request with the configured environment and state code, using the
    ''' main or the auxiliary certificate, and shows xMotivo. emOperacao is only ever set to True
    ''' here, never back to False.
    ''' </summary>
    Private Sub consultaStatusServico(Optional emissaoCNPJAux As Boolean = False)
        Try
            Dim xNfce As String = ""
            Dim docElemento As New XmlDocument()
            Dim retornoDocument As New XmlDocument
            Dim assinarUsar As AssinaturaDigital
            If emissaoCNPJAux Then
                If IsNothing(assinarAux) Then

                    assinarAux = New AssinaturaDigital()

                    assinarAux.SelecionarCertificado(empresaGlobal, True, False)
                End If
                assinarUsar = assinarAux

            Else
                assinarUsar = assinar
            End If

            xNfce = "<consStatServ xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00"">" +
                        "<tpAmb>" & configGlobal.tpAmbNFCe & "</tpAmb>" +
     "<cUF>" & CODUF(empresaGlobal.estado) & "</cUF>" +
     "<xServ>STATUS</xServ>" +
 "</consStatServ>"
            docElemento.LoadXml(xNfce)
            WSNFCe.certificado = assinarUsar.ocertificadoGlobal
            WSNFCe.ambiente = configGlobal.tpAmbNFCe
            retornoDocument = WSNFCe.StatusServico(docElemento)

            If retornoDocument.GetElementsByTagName("xMotivo").Count > 0 Then
                MsgBox("Retorno: " & retornoDocument.GetElementsByTagName("xMotivo")(0).InnerText, MsgBoxStyle.Information)
                ' The text of cStat is converted to a number to compare with 107, so non-numeric
                ' text throws into the Catch. A reply with xMotivo but no cStat also ends there.
                If retornoDocument.GetElementsByTagName("cStat")(0).InnerText = 107 Then
                    emOperacao = True
                End If
            Else
                MsgBox("Não foi possivel obter o retorno do web service.")
            End If
        Catch ex As Exception
            MsgBox("Erro ao consultar status serviço. Detalhes: " & ex.Message)
        End Try

    End Sub
    Private Sub btnConsultar_Click(sender As Object, e As EventArgs) Handles btnConsultar.Click
        consultaStatusServico()
    End Sub
    Private Sub SairToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SairToolStripMenuItem.Click
        ' End stops the process at once, including the conciliation and e-mail threads, without
        ' raising the form closing events.
        If (MsgBox("Tem certeza que deseja encerrar a aplicação.", MsgBoxStyle.YesNo)) = vbYes Then
            End
        End If
    End Sub

    Private Sub ConfiguraçãoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConfiguraçãoToolStripMenuItem.Click
        Dim frm As New frmConfiguracao
        frm.ShowDialog()
        ' The header is redrawn after the dialog so it follows whatever emContingencia holds now.
        mostraTipoEmissao()
    End Sub

    ''' <summary>
    ''' Mostra no alto da janela se a emissão é normal ou em contingência, e desde quando.
    ''' </summary>
    Private Sub mostraTipoEmissao()
        ' Each text has its own fixed label position, because the longer contingency text needs to
        ' start further left.
        If empresaGlobal.emContingencia = "S" Then
            lblTipoemissao.Text = "Emissão em contingência, data contingência: " & empresaGlobal.dataEntradaContingencia
            lblTipoemissao.ForeColor = Color.Red
            lblTipoemissao.Location = New Point(185, 7)
        Else
            lblTipoemissao.Text = "Emissão normal"
            lblTipoemissao.ForeColor = Color.Black
            lblTipoemissao.Location = New Point(356, 9)
        End If

    End Sub

    ''' <summary>
    ''' Junta o que nada mais inicia: pastas, tipo de emissão, CNPJs da inutilização, a
    ''' troca de CNPJ pendente (antes de qualquer envio), a thread de conciliação da contingência,
    ''' os timers de envio e do PAF-ECF, o envio de xmls por e-mail e o ECF.
    ''' </summary>
    Private Sub frmPrincipal_Load(sender As Object, e As EventArgs) Handles Me.Load
        criaDiretorios()
        mostraTipoEmissao()
        cbxCnpj.Items.Add(empresaGlobal.cnpj)
        ' Blank auxiliary CNPJs are skipped, so index 0, selected just below, is always the main
        ' company CNPJ.
        For Each cnpjAux In {lojaglobal.CNPJAUX, lojaglobal.CNPJAUX3}.Where(Function(c) c.Trim.Length > 0)
            cbxCnpj.Items.Add(cnpjAux)
        Next
        cbxCnpj.SelectedIndex = 0
        If configBLL.RetornaTrocasCNPJ().Exists(Function(t) t.feito = "N") Then
            Dim frm As New FrmTrocaCNPJ(empresaGlobal)
            frm.ShowDialog()
            ' Feito is read on the FrmTrocaCNPJ type, not on the frm instance, so the dialog must
            ' set it there for atualizaInfo to run.
            If FrmTrocaCNPJ.Feito Then
                atualizaInfo()
            End If
        End If
        threadContingencia = New Thread(AddressOf conciliaContingencia)
        threadContingencia.Start()
        timerEnvio.Enabled = True
        TimerPafEcf.Enabled = True
        If configGlobal.EnvioXmlNFCE = "S" Then
            te = New Thread(AddressOf envioXMl)
            te.Start()
        End If
        ' VerificaECF comes last and can block on dialogs, so the threads and timers are already
        ' running by then.
        VerificaECF()
    End Sub

    Private Sub btnCancelarNFCe_Click(sender As Object, e As EventArgs) Handles btnCancelarNFCe.Click
        Dim motivo As String = ""
        Dim entBll As New BLL.EntregaBLL
        ' Automatic sending is paused during the cancellation. The Finally below turns it back on
        ' even when the user gives up through Exit Sub.
        timerEnvio.Enabled = False
        Try
            If Not IsNothing(dgvNfceTransmitidas.CurrentRow) AndAlso IsNumeric(dgvNfceTransmitidas.CurrentRow.Cells(0).Value) Then
                If utilitarios.funcoes.InputBox("Senha Restrita", "*") = (20 + Now.Day).ToString & (11 + Now.Month).ToString Then
                    While True
                        motivo = utilitarios.funcoes.InputBox("Motivo do cancelamento?")
                        ' Cancelling the prompt gives "" and gives up the cancellation.
                        If motivo = "" Then Exit Sub
                        ' Whitespace does not count toward the 15-character minimum, and the
                        ' prompt repeats until a valid reason or an empty answer is given.
                        If motivo.Trim.Length < 15 Then
                            MsgBox("O motivo é obrigatório e deve ter no mínimo 15 caracteres")
                        Else
                            Exit While
                        End If
                    End While
                    Dim nfce As NFCeType

                    Try
                        nfce = nfBLL.selecionar(, CInt(dgvNfceTransmitidas.CurrentRow.Cells(0).Value))
                        ' The "X" status and the reason are saved before the service call. If that
                        ' save fails, the service is never contacted.
                        nfce.statusCancelamento = "X"
                        nfce.motivoCancelamento = motivo

                        If nfBLL.atualizarNfce(nfce) Then

                            cancelamentoNFCe(nfce, empresaGlobal)

                            ' Success is judged only by statusCancelamento being "S" after
                            ' cancelamentoNFCe returns; any other value shows the message stored
                            ' in informacoes.
                            If nfce.statusCancelamento = "S" Then
                                MsgBox("NFCe Cancelado com sucesso!")
                                TabControl1.SelectedIndex = 0
                                carregaNFCeTransmitidas()
                            Else
                                MsgBox("Retorno NFCe. Detalhes: " & nfce.informacoes)
                            End If
                        Else
                            MsgBox("Não foi possivel atualizar o registro Nfce, operação cancelada.")
                        End If

                    Catch ex As Exception
                        MsgBox("Erro ao cancelar NFCe. Detalhes: " & ex.Message)
                    End Try
                Else
                    MsgBox("Senha inválida")
                End If
            End If
        Catch ex As Exception
            ' Errors outside the inner Try are rethrown with only their message, and the original
            ' stack trace is lost.
            Throw New Exception("Erro ao cancelar NFce. Detalhes: " & ex.Message)
        Finally
            timerEnvio.Enabled = True
        End Try
    End Sub

    Private Sub btnPesquisar_Click(sender As Object, e As EventArgs) Handles btnPesquisar.Click

        ' The selected tab decides which list is reloaded, and tabs past index 2 do nothing.
        If TabControl1.SelectedIndex = 0 Then
            carregaNFCeTransmitidas()
        ElseIf TabControl1.SelectedIndex = 1 Then
            carregaNfcePendentes()
        ElseIf TabControl1.SelectedIndex = 2 Then
            carregaNFCeCanceladas()
        End If


    End Sub
    Private Sub carregaNFCeTransmitidas()
        ' Empty date fields default to today. The range covers whole days, from 00:00 on the first
        ' date to 23:59 on the last, and is passed to the BLL as text.
        If txtDataInicio.Text.Trim.Length = 0 Then
            txtDataInicio.Text = FormatDateTime(Now, DateFormat.ShortDate)
        End If
        If txtDataFinal.Text.Trim.Length = 0 Then
            txtDataFinal.Text = FormatDateTime(Now, DateFormat.ShortDate)
        End If

        If IsDate(txtDataInicio.Text) And IsDate(txtDataFinal.Text) Then
            If CDate(txtDataFinal.Text) >= CDate(txtDataInicio.Text) Then
                Dim nfces As List(Of NFCeType) = nfBLL.nfceEnviadas(txtDataInicio.Text & " 00:00", txtDataFinal.Text & " 23:59")
                dgvNfceTransmitidas.Rows.Clear()
                For Each nfce In nfces
                    ' Notes whose cancellation is "S" are left out, so cancelled notes appear only
                    ' in the cancelled tab.
                    If nfce.statusCancelamento <> "S" Then
                        dgvNfceTransmitidas.Rows.Add(nfce.idNfce, nfce.numNfce, nfce.serieNfce,
                                                     nfce.data, FormatNumber(nfce.venda.valor, 2), nfce.chave, nfce.protocolo)
                    End If
                Next
            Else
                MsgBox("Data final tem que ser maior que data inicial")
                Exit Sub
            End If
        Else
            ' When both dates are invalid, only the start date is reported and focused.
            If Not IsDate(txtDataInicio.Text) Then
                MsgBox("Data inicio inválida")
                txtDataInicio.Focus()
            Else
                MsgBox("Data final inválida")
                txtDataFinal.Focus()
            End If
        End If

    End Sub
    Private Sub carregaNFCeCanceladas()
        If txtDataInicio.Text.Trim.Length = 0 Then
            txtDataInicio.Text = FormatDateTime(Now, DateFormat.ShortDate)
        End If
        If txtDataFinal.Text.Trim.Length = 0 Then
            txtDataFinal.Text = FormatDateTime(Now, DateFormat.ShortDate)
        End If

        If IsDate(txtDataInicio.Text) And IsDate(txtDataFinal.Text) Then
            ' The validation matches carregaNFCeTransmitidas. No status filter is applied here,
            ' because nfceCanceladas already returns only cancelled notes.
            If CDate(txtDataFinal.Text) >= CDate(txtDataInicio.Text) Then
                Dim nfces = nfBLL.nfceCanceladas(txtDataInicio.Text & " 00:00", txtDataFinal.Text & " 23:59")
                dgvCanceladas.Rows.Clear()
                For Each nfce In nfces
                    dgvCanceladas.Rows.Add(nfce.numnfce, nfce.serienfce,
                    nfce.chave, nfce.protocoloCancelamento, nfce.data, nfce.valor, nfce.motivocancelamento)
                Next
            Else
                MsgBox("Data final tem que ser maior que data inicial")
                Exit Sub
            End If
        Else
            If Not IsDate(txtDataInicio.Text) Then
                MsgBox("Data inicio inválida")
                txtDataInicio.Focus()
            Else
                MsgBox("Data final inválida")
                txtDataFinal.Focus()
            End If
        End If
    End Sub
    Private Sub frmPrincipal_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Minimizing hides the window, and clicking the tray icon shows it again in normal state.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
        End If
    End Sub
    Private Sub NotifyIcon1_Click(sender As Object, e As EventArgs) Handles NotifyIcon1.Click
        MyBase.Show()
        Me.WindowState = FormWindowState.Normal
    End Sub
    Private Sub tbNfceTransmitidas_Click(sender As Object, e As EventArgs) Handles tbNfceTransmitidas.Click

        carregaNFCeTransmitidas()

    End Sub
    Private Sub btnReimprimir_Click(sender As Object, e As EventArgs) Handles btnReimprimir.Click

        Try
            If Not IsNothing(dgvNfceTransmitidas.CurrentRow) AndAlso IsNumeric(dgvNfceTransmitidas.CurrentRow.Cells(0).Value) Then
                Dim nfce As NFCeType
                nfce = nfBLL.selecionar(, CInt(dgvNfceTransmitidas.CurrentRow.Cells(0).Value))
                ' Reprinting goes through impressaoDANF in printer mode. A successful reprint
                ' therefore updates the note again and calls inserefiscal again.
                impressaoDANF(nfce, False)
            End If
        Catch ex As Exception
            MsgBox("Erro ao imprimir DANF. Detalhes: " & ex.Message)
        End Try

    End Sub
    Private Sub tbNfcePendentes_Click(sender As Object, e As EventArgs) Handles tbNfcePendentes.Click
        carregaNfcePendentes()


    End Sub

    ''' <summary>
    ''' This key-press filter for date fields accepts digits, "/", backspace (8) and code 127, and
    ''' swallows every other key. After 2 or 5 trimmed characters, typing a digit first appends "/".
    ''' For example, with "12" typed, pressing 3 gives "12/3". The TextBox clamps SelectionStart to
    ''' the text length, so the digit lands after the slash.
    ''' </summary>
    Sub mascaraData(ByRef strText As TextBox, ByRef e As KeyPressEventArgs)

        If Not ((Asc(e.KeyChar) >= 47 And Asc(e.KeyChar) <= 57) Or Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 127) Then

            e.Handled = True

        Else

            ' Typing "/", backspace or 127 at these lengths adds no slash, so the user can type
            ' the separator or delete without it doubling.
            If (strText.Text.Trim.Length = 2) AndAlso (Not (Asc(e.KeyChar) = 47) And Not (Asc(e.KeyChar) = 8) And Not (Asc(e.KeyChar) = 127)) Then

                strText.Text += "/"

                strText.SelectionStart = 4

            End If

            If (strText.Text.Trim.Length = 5) AndAlso (Not (Asc(e.KeyChar) = 47) And Not (Asc(e.KeyChar) = 8) And Not (Asc(e.KeyChar) = 127)) Then

                strText.Text += "/"

                strText.SelectionStart = 7

            End If

        End If

    End Sub


End Class

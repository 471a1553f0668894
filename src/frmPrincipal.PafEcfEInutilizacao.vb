' Runs the main form's Bloco X and NFC-e chores. A timer tick signs, sends or re-queries pending
' Z-reduction and monthly stock files. Button handlers reprint a cancelled note, email a note's
' PDF, remove pending notes and open dialogs. A routine voids ranges of NFC-e numbers by building,
' signing and sending XML in batches. The code shares empresaGlobal, configGlobal, nfBLL, the
' assinar signer and the emInutilizacao flag. inutilizacaoxml only does work while emInutilizacao
' is True, and it ends its own thread when done.
Imports System.Xml
Imports BLL
Imports System.Net.Mail
Imports System.Threading

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

#Region "Assinatura PAF-ECF Estoque Mensal"
    ''' <summary>
    ''' Runs two passes per tick: Z-reduction records first, then monthly stock. The stored Bloco X
    ''' response for each record decides whether to resend the file, sign it locally, or query its
    ''' status by receipt.
    ''' </summary>
    Private Sub TimerPafEcf_Tick(sender As Object, e As EventArgs) Handles TimerPafEcf.Tick
        ' Disabling the timer first keeps a slow pass from being re-entered by the next tick. The
        ' Finally turns it back on after an error or an early Exit Sub.
        TimerPafEcf.Enabled = False

        Try
            Dim bllEcfI As New BLL.ECFImprimirBLL
            Dim oLista As New List(Of Types.ECFImprimirType)
            oLista = bllEcfI.RetornarECFImprimirParaAssinar() 'Retorna as reduções Z pendentes de assinatura

            If oLista.Count > 0 Then
                For Each ecfimprimir As Types.ECFImprimirType In oLista

                    Dim oRespostaBlocoX As New Types.RespostaBlocoX
                    Dim bllResp As New BLL.RespostaBlocoXBLL
                    Dim apagaArquivoReducaoZAno As Boolean = False
                    Dim consultarSituacao As Boolean = False

                    oRespostaBlocoX.IdEcfImprimir = ecfimprimir.IDECFIMPRIMIR
                    ' The lookup is keyed only by IdEcfImprimir. An IdRespostaBlocoX of 0 or less
                    ' means no response is stored, and that case goes to the resend path.
                    oRespostaBlocoX = bllResp.RetornarRegistroRespostaBlocoX(oRespostaBlocoX)

                    If oRespostaBlocoX.IdRespostaBlocoX > 0 Then
                        ' Code "0" only triggers a status query. Code "1" leaves both flags False.
                        ' Either way apagaArquivoReducaoZAno stays False, so the record is also
                        ' signed locally in the Else branch below.
                        If oRespostaBlocoX.SituacaoProcessamentoCodigo = "0" Then
                            consultarSituacao = True
                        ElseIf oRespostaBlocoX.SituacaoProcessamentoCodigo = "1" Then
                            apagaArquivoReducaoZAno = False
                            consultarSituacao = False
                        ElseIf oRespostaBlocoX.SituacaoProcessamentoCodigo = "2" And ecfimprimir.EnvioSefaz = "X" Then
                            apagaArquivoReducaoZAno = True
                        ElseIf ecfimprimir.EnvioSefaz = "" Or ecfimprimir.EnvioSefaz = "X" Then
                            apagaArquivoReducaoZAno = True
                        End If
                    Else
                        apagaArquivoReducaoZAno = True
                    End If

                    ' A record marked "C" whose code is not "0" is reprocessed from its stored
                    ' receipt. Exit Sub then leaves the whole tick, so later records and the stock
                    ' pass wait for the next tick.
                    If ecfimprimir.EnvioSefaz = "C" And oRespostaBlocoX.SituacaoProcessamentoCodigo <> "0" Then
                        reprocessarArquivo(oRespostaBlocoX.Recibo, ecfimprimir.IDECFIMPRIMIR, empresaGlobal.ie, oRespostaBlocoX.Tipo)
                        Exit Sub
                    End If
                    ' When no resend is wanted, or the environment is "2", the file is only signed
                    ' locally. Once signed, it is saved with receipt "00000" and listed as signed
                    ' without being sent.
                    If apagaArquivoReducaoZAno And configGlobal.tpAmbNFCe <> "2" Then

                        ' Sending needs a non-blank path to an existing file. Otherwise nothing is
                        ' signed or saved, and the record stays pending for a later tick.
                        If ecfimprimir.Arquivo.Trim.Length > 0 Then
                            If System.IO.File.Exists(ecfimprimir.Arquivo) Then
                                If AssinarArquivoPafEcfReducaoZ(ecfimprimir, empresaGlobal) Then
                                    If EnviarArquivoPafEcfReducaoZ(ecfimprimir) Then
                                        ' Saving happens only when both signing and sending
                                        ' succeed, so a failed send is retried on a later tick.
                                        bllEcfI.SalvarECFImprimirAssinado(ecfimprimir)
                                    End If
                                End If
                            End If
                        End If
                    Else
                        If AssinarArquivoPafEcfReducaoZ(ecfimprimir, empresaGlobal) Then
                            ecfimprimir.ReciboEnvioSefaz = "00000"
                            bllEcfI.SalvarECFImprimirAssinado(ecfimprimir)
                            DataGridPafECF.Rows.Add(New Object() {ecfimprimir.IdRespostaBlocoX, "0000", "ReduçãoZ", ecfimprimir.DataMovimentoReducaoZ, "1", "Arquivo assinado."})
                            showMessage("Arquivo ReducaoZ assinado.")
                        End If
                    End If

                    If consultarSituacao Then
                        ' The query uses the receipt from the stored response. The record is saved
                        ' again only when the query reports success.
                        If ConsultarArquivoECFReducaoZ(oRespostaBlocoX.Recibo, ecfimprimir.IDECFIMPRIMIR, empresaGlobal) Then
                            bllEcfI.SalvarECFImprimirAssinado(ecfimprimir)
                        End If
                    End If
                Next
            End If

            ' This repeats the decision for monthly stock, keyed by IdEstoqueMensal. Unlike the Z
            ' pass, EnvioSefaz is ignored, there is no "C" reprocessing, and any code other than
            ' "0" or "1" resends.
            Dim bllE As New BLL.EstoqueMensalBLL
            Dim oreg As New List(Of Types.EstoqueMensalType)
            oreg = bllE.RetornarEstoqueMensalParaAssinar() 'Retorna os estoques para assinar

            If oreg.Count > 0 Then
                For Each estoqueM As Types.EstoqueMensalType In oreg

                    Dim oRespostaBlocoX As New Types.RespostaBlocoX
                    Dim bllResp As New BLL.RespostaBlocoXBLL
                    Dim apagaArquivoEstoque As Boolean = False
                    Dim consultarSituacao As Boolean = False

                    oRespostaBlocoX.IdEstoqueMensal = estoqueM.IdEstoqueMensal
                    oRespostaBlocoX = bllResp.RetornarRegistroRespostaBlocoX(oRespostaBlocoX)

                    If oRespostaBlocoX.IdRespostaBlocoX > 0 Then
                        If oRespostaBlocoX.SituacaoProcessamentoCodigo = "0" Then
                            consultarSituacao = True
                        ElseIf oRespostaBlocoX.SituacaoProcessamentoCodigo = "1" Then
                            apagaArquivoEstoque = False
                            consultarSituacao = False
                        ElseIf oRespostaBlocoX.SituacaoProcessamentoCodigo = "2" Then
                            apagaArquivoEstoque = True
                        Else
                            apagaArquivoEstoque = True 'caso retorne algo diferente de 0,1 ou 2, é para apagar e enviar novamente
                        End If
                    Else
                        apagaArquivoEstoque = True
                    End If

                    If apagaArquivoEstoque And configGlobal.tpAmbNFCe <> 2 Then

                        If estoqueM.Arquivo.Trim.Length > 0 Then
                            If System.IO.File.Exists(estoqueM.Arquivo) Then
                                If AssinarArquivoPafEcfEstoqueMensal(estoqueM, empresaGlobal) Then
                                    If EnviarArquivoPafEcfEstoqueMensal(estoqueM) Then
                                        bllE.SalvarEstoqueMensalAssinado(estoqueM)
                                    End If
                                End If
                            End If
                        End If
                    Else

                        If AssinarArquivoPafEcfEstoqueMensal(estoqueM, empresaGlobal) Then
                            ' Locally signed stock records get receipt "000", while Z reductions
                            ' get "00000". Their grid row shows the period as Mes/Ano, for example
                            ' "3/2024".
                            estoqueM.ReciboEnvioSefaz = "000"
                            bllE.SalvarEstoqueMensalAssinado(estoqueM)
                            DataGridPafECF.Rows.Add(New Object() {estoqueM.IdEstoqueMensal, "0000", "Estoque", estoqueM.Mes & "/" & estoqueM.Ano, "1", "Arquivo assinado."})
                            showMessage("Arquivo Estoque assinado.")
                        End If
                    End If

                    If consultarSituacao Then
                        If ConsultarArquivoEstoqueMensal(oRespostaBlocoX.Recibo, estoqueM.IdEstoqueMensal) Then
                            bllE.SalvarEstoqueMensalAssinado(estoqueM)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any exception stops the current pass at the failing record. Records after it are
            ' picked up on a later tick.
            MsgBox("Erro: " & ex.Message)
        Finally
            TimerPafEcf.Enabled = True
        End Try
    End Sub
#End Region

#Region "botoes"
    Private Sub ArquivoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ArquivoToolStripMenuItem.Click

    End Sub

    Private Sub btnreimpcan_Click(sender As Object, e As EventArgs) Handles btnreimpcan.Click
        Dim impressoraBll As New BLL.impressoraBLL(empresaGlobal)
        Dim nota As New Types.NFe.NFCeType
        Try
            ' This needs a selected row with a numeric note number in column 0. Otherwise the
            ' click does nothing. The note is found by its key in column 2.
            If Not IsNothing(dgvCanceladas.CurrentRow) AndAlso IsNumeric(dgvCanceladas.CurrentRow.Cells(0).Value) Then
                ' The note is looked up by its access key from column 2, with id 0. The same
                ' NFCeType is passed on together with the global company and config for the
                ' cancellation print.
                nota = nfBLL.selecionar(Types.NFe.filtroId.chave, 0, dgvCanceladas.CurrentRow.Cells(2).Value)
                impressoraBll.imprimirCancelamentoDANF(nota, empresaGlobal, configGlobal)
            End If
        Catch ex As Exception
            MsgBox("Erro ao imprimir DANF. Detalhes: " & ex.Message)
        End Try
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim email As New BLL.EmailBll
        Dim destinatarios As New System.Net.Mail.MailAddressCollection
        Dim Mensagem, Assunto As String
        Dim email1 As String
        Dim anexo As Attachment
        Dim anexos As New List(Of Attachment)
        Try
            Dim nota As Types.NFe.NFCeType
            email1 = ""
            ' Column 0 holds the note id used for the lookup. Without a selected row holding a
            ' numeric id, the click does nothing.
            If Not IsNothing(dgvNfceTransmitidas.CurrentRow) AndAlso IsNumeric(dgvNfceTransmitidas.CurrentRow.Cells(0).Value) Then
                nota = nfBLL.selecionar(, dgvNfceTransmitidas.CurrentRow.Cells(0).Value, "")
                email1 = utilitarios.funcoes.InputBox("Digite o Email", "", "", False, "")

                ' The address only has to be non-empty and contain "@". Any other input shows a
                ' warning and sends nothing.
                If email1.Length > 0 And email1.Contains("@") Then
                    destinatarios.Add(email1)
                    Mensagem = "Segue em anexo emissao PDF da NFCe - " & nota.numNfce & ", emitida no dia (" & nota.data.ToShortDateString & ") pelo estabelecimento ."
                    Assunto = "CUPOM FISCAL NFCE -" & nota.numNfce
                    ' The PDF is attached only when impressaoDANF reports success. The email is
                    ' still sent if it fails, just with no attachment.
                    If impressaoDANF(nota, True) = True Then

                        ' The attachment is read from NFCE\PDF under the application directory,
                        ' named by the note key, for example "<chave>.PDF".
                        anexo = New Attachment(BLL.funcoes.DiretorioAplicativo() & "\NFCE\PDF\" & nota.chave & ".PDF")
                        anexos.Add(anexo)
                    End If
                    If email.Enviar(destinatarios, Mensagem, Assunto, anexos, False, "") = True Then
                        MsgBox("Email Enviado com Sucesso!", vbInformation)
                    Else
                        MsgBox("Email não enviado!", vbExclamation)
                    End If
                Else
                    MsgBox("Favor inserir um email valido!", vbExclamation)
                End If
            End If
        Catch ex As Exception
            MsgBox("Erro ao imprimir DANF. Detalhes: " & ex.Message)
        End Try
    End Sub
    Private Sub cbrelatorioXML_Click(sender As Object, e As EventArgs) Handles cbrelatorioXML.Click
        Dim frm As New frmrelatorioXML
        frm.ShowDialog()
    End Sub

    Private Sub AnexosTrocaCNPJToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AnexosTrocaCNPJToolStripMenuItem.Click
        Dim frm As New FrmAnexos
        frm.ShowDialog()
    End Sub

    Private Sub btnRemover_Click(sender As Object, e As EventArgs) Handles btnRemover.Click
        Dim quantidade = 0
        ' This walks every row of the pending grid, not only the selected one. Each note is looked
        ' up by the id in column 1.
        For Each row As DataGridViewRow In dgvNfcePendentes.Rows
            Dim objNfpendente As New Types.NFe.NFCeType
            objNfpendente = nfBLL.selecionar(, row.Cells(1).Value, "")
            If nfBLL.RemoverNFCe(objNfpendente) Then
                quantidade += 1
            End If
        Next
        If quantidade > 0 Then
            MsgBox(quantidade & " NFCe's Removidas com Sucesso!", vbInformation)
        End If
        ' The grid is reloaded even when nothing was removed, so it reflects whatever RemoverNFCe
        ' left in place.
        carregaNfcePendentes()
    End Sub
#End Region

#Region "metodos"
    Public Sub showMessage(ByVal msg As String)
        NotifyIcon1.Visible = True
        NotifyIcon1.Icon = System.Drawing.SystemIcons.Application
        NotifyIcon1.BalloonTipIcon = ToolTipIcon.Info
        NotifyIcon1.BalloonTipTitle = "BlocoX"
        NotifyIcon1.BalloonTipText = msg
        ' The balloon is asked to stay for 50000 ms. The form is then hidden from the taskbar,
        ' leaving the tray icon visible.
        NotifyIcon1.ShowBalloonTip(50000)
        Me.ShowInTaskbar = False
    End Sub
    ''' <summary>
    ''' Voids the typed number range in batches, sending one signed inutNFe request per batch. Each
    ''' accepted batch is stored with its protocol before the next one is built.
    ''' </summary>
    Private Sub inutilizacaoxml()

        While emInutilizacao
            Try
                If IsNumeric(txtNroInicio.Text) AndAlso IsNumeric(txtNroFinal.Text) Then
                    If CInt(txtNroFinal.Text) >= CInt(txtNroInicio.Text) Then
                        Dim inut As New Types.NFe.NFCEInutilizacao
                        Dim txtxml As String
                        Dim arq As String
                        Dim doc As New XmlDocument
                        Dim retorno As New XmlDocument
                        inut.nroInicio = CInt(txtNroInicio.Text)
                        ' Both ends start at the first number. The first "+= 9999" below therefore
                        ' makes the first batch 10000 numbers long, and later batches hold 9999
                        ' numbers.
                        inut.nroFinal = CInt(txtNroInicio.Text)
                        Dim justificativa As String = InputBox("Informe a justificativa da inutilização." & vbNewLine & "A justificativa deve ter no minimo 15 caracteres.")
                        ' The length check uses the trimmed text, but the untrimmed text is what
                        ' gets stored and sent.
                        If justificativa.Trim.Length >= 15 Then
                            inut.justificativa = justificativa
                            ' For a CNPJ other than the company's, the auxiliary store data is
                            ' loaded. A second signer is created and given a certificate on first
                            ' use, then reused as assinar.
                            If Not cnpjInutilizacaoSelecionado = empresaGlobal.cnpj Then
                                atualizaLojAaux(cnpjInutilizacaoSelecionado)
                                If IsNothing(assinarAux) Then
                                    assinarAux = New AssinaturaDigital
                                    assinarAux.SelecionarCertificado(empresaGlobal, True, False)
                                End If
                                assinar = assinarAux
                            End If
                            ' For 1 to 25000, the batches are 1–10000, 10001–19999 and
                            ' 20000–25000. On the next pass the end is capped at 25000, which
                            ' equals nroInicio-1, so the loop exits. For 5 to 5, the single batch
                            ' is 5–5.
                            For i As Integer = CInt(txtNroInicio.Text) To CInt(txtNroFinal.Text)
                                inut.nroFinal += 9999
                                If inut.nroFinal > CInt(txtNroFinal.Text) Then
                                    inut.nroFinal = CInt(txtNroFinal.Text)
                                    If inut.nroInicio - 1 = inut.nroFinal Then
                                        Exit For
                                    End If
                                End If
                                ' The Id joins "ID", the state code, a two-digit year, the CNPJ,
                                ' "65", a 3-digit series and 9-digit start and end numbers.
                                ' Right() over leading zeros pads the values, so series 1 becomes
                                ' "001" and number 15 becomes "000000015".
                                txtxml = "<?xml version=""1.0"" encoding=""UTF-8"" ?>" &
                        " <inutNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00"">" &
                        " <infInut Id=""ID" & CODUF(empresaGlobal.estado) & Format(Now, "yy") & IIf(cnpjInutilizacaoSelecionado = empresaGlobal.cnpj, empresaGlobal.cnpj, lojaglobal.CNPJAUX) & "65" & Microsoft.VisualBasic.Right(New String("0", 3) & IIf(cnpjInutilizacaoSelecionado = empresaGlobal.cnpj, empresaGlobal.serieNFCe, empresaGlobal.serieNFCeAux), 3) &
                        Microsoft.VisualBasic.Right(New String("0", 9) & inut.nroInicio, 9) & Microsoft.VisualBasic.Right(New String("0", 9) & inut.nroFinal, 9) & """>" & "<tpAmb>" & configGlobal.tpAmbNFCe & "</tpAmb>" &
                        "<xServ>INUTILIZAR</xServ><cUF>" & CODUF(empresaGlobal.estado) & "</cUF>" & "<ano>" &
                        Format(Now(), "yy") & "</ano> " & "<CNPJ>" & IIf(cnpjInutilizacaoSelecionado = empresaGlobal.cnpj, empresaGlobal.cnpj, lojaglobal.CNPJAUX) & "</CNPJ>" &
                        "<mod>65</mod>" & "<serie>" & IIf(cnpjInutilizacaoSelecionado = empresaGlobal.cnpj, empresaGlobal.serieNFCe, empresaGlobal.serieNFCeAux) & "</serie>" & "<nNFIni>" & inut.nroInicio & "</nNFIni>" & "<nNFFin>" & inut.nroFinal & "</nNFFin>" & "<xJust>" & System.Security.SecurityElement.Escape(inut.justificativa) & "</xJust>" & "</infInut>" & "</inutNFe>"
                                ' The justification is escaped, so a "<" or "&" in it stays text.
                                doc.LoadXml(txtxml)

                                'gravar xml para assinar
                                arq = utilitarios.funcoes.DiretorioAplicativo() & "\NFCE\INUTILIZACAO\NFCE_INUT-" & inut.nroInicio & "-" & inut.nroFinal & ".XML"
                                doc.Save(arq)
                                ' Only the infInut element is signed. The document is reloaded
                                ' from the file so the request carries the signature.
                                If assinar.Assinar(arq, "infInut") = False Then
                                    Throw New Exception("Erro ao assinar xml de inutilização")
                                Else
                                    doc.Load(arq)
                                End If

                                'Enviar inutilização para sefaz
                                WSNFCe.certificado = assinar.ocertificadoGlobal
                                WSNFCe.ambiente = configGlobal.tpAmbNFCe
                                retorno = WSNFCe.Inutilizacao(doc)

                                'verifica retorno
                                If retorno.GetElementsByTagName("cStat").Item(0).InnerText = "102" Then
                                    inut.protocolo = retorno.GetElementsByTagName("nProt").Item(0).InnerText
                                    inut.cnpj = cnpjInutilizacaoSelecionado
                                    ' Each batch is recorded as soon as it is accepted. If a later
                                    ' batch fails, the earlier ones stay voided and stored.
                                    If Not nfBLL.insereInutilizacao(inut) Then
                                        Throw New Exception("Inutilização homologada, porem ocorreu um erro ao registra-la no banco de dados")
                                    End If
                                Else
                                    Throw New Exception("Retorno erro WS. Detalhes: " & retorno.GetElementsByTagName("xMotivo").Item(0).InnerText)
                                End If
                                ' The next batch starts just after the one that was accepted.
                                inut.nroInicio = inut.nroFinal + 1
                            Next
                            MsgBox("Inutilização homologada com sucesso.", vbInformation + vbOKOnly)
                        Else
                            MsgBox("Justificativa inválida, a justificativa deve conter no minimo 15 caracteres. ", MsgBoxStyle.Exclamation)
                        End If
                    Else
                        MsgBox("Nro final deve ser maior ou igual ao inicial", vbExclamation)
                    End If
                Else
                    ' Only non-numeric input reaches this branch, so the condition always holds
                    ' here.
                    If Not IsNumeric(txtNroInicio.Text) Or Not IsNumeric(txtNroFinal.Text) Then
                        MsgBox("Nro inicial ou final inválidos, verifique.", vbExclamation)
                    End If
                End If
            Catch ex As Exception
                MsgBox("Erro ao realizar inutilização. Detalhes: " & ex.Message, vbCritical)
            Finally
                ' Clearing the flag and aborting the running thread means the loop body runs at
                ' most once per call.
                emInutilizacao = False
                'aborta a thread
                Thread.CurrentThread.Abort()
            End Try
        End While
    End Sub

#End Region

#Region "events"
    Private Sub frmPrincipal_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged

    End Sub
#End Region
End Class

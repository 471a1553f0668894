' Builds the COFINS tax group for an invoice item, writes fiscal objects to XML files, and runs
' this form's NFC-e tabs: manual sending of pending receipts, listing and retransmitting receipts
' in contingency, number voiding, and the grids behind them. The sending handlers pause timerEnvio
' and disable the form, read ids from checkbox grids, load each receipt through nfBLL, and wait
' with esperarSemTravar. They then call transmitirNFCe and read the receipt's statusEnvio
' afterwards. Form fields such as empresaGlobal, nfBLL, assinarAux and timerEnvio are shared by
' these handlers. The grid loaders are re-run after each action and on tab or CNPJ changes.
Imports System.Threading
Imports System.Text
Imports Types.NFe
Imports System.IO
Imports BLL.funcoes
Imports System.Xml.Serialization
Imports BLL

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills objcofins.Item according to the product's COFINS CST and adds the tax value to total
    ''' for CST 01 only. Any CST other than 01, 04, 06 or 99 leaves objcofins.Item untouched and
    ''' still returns True. Any failure is rethrown with a Portuguese prefix, keeping only the inner
    ''' message.
    ''' </summary>
    Private Function escreve_cofins(ByVal i As Types.itemType, ByVal objcofins As Types.NFe.nfe.TNFeInfNFeDetImpostoCOFINS, ByRef total As Decimal, ByRef Icms As Types.NFe.nfe.TNFeInfNFeDetImpostoICMS) As Boolean

        Try
            ' The ICMS value is read late-bound from whatever ICMS variant Icms.Item holds, and it
            ' is 0 when that variant has no vICMS property.
            Dim valorICMS As Decimal = CDec(If(Icms.Item.GetType().GetProperty("vICMS") <> Nothing, Icms.Item.vICMS.ToString.Replace(".", ","), 0))

            Select Case i.prod.cstTributacaoCofins
                Case "01"
                    Dim objCofinsAliq As New Types.NFe.nfe.TNFeInfNFeDetImpostoCOFINSCOFINSAliq
                    objCofinsAliq.CST = Types.NFe.nfe.TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST.Item01
                    ' The base is the item total scaled by the product's base percentage, minus
                    ' the ICMS. For example, a total of 100, a base of 100 and ICMS of 18 give 100
                    ' * 100 / 100 - 18 = 82.00.
                    objCofinsAliq.vBC = BLL.funcoes.mformatNum(i.precototal * i.prod.baseCofins / 100 - valorICMS, 2)
                    objCofinsAliq.pCOFINS = BLL.funcoes.mformatNum(i.prod.cofins, 2)

                    ' The value is worked from vBC, with the ICMS deduction. For example,
                    ' 82.00 * 7.6 / 100 gives 6.23.
                    objCofinsAliq.vCOFINS = BLL.funcoes.mformatNum((i.precototal * i.prod.baseCofins / 100 - valorICMS) * i.prod.cofins / 100, 2)
                    ' The running total adds vCOFINS as written, rounded the same way.
                    total += Decimal.Parse(objCofinsAliq.vCOFINS, Globalization.CultureInfo.InvariantCulture)
                    objcofins.Item = objCofinsAliq

                ' CST 04 and 06 only set the code in the non-taxed group; no base, rate or value
                ' is written and total is unchanged.
                Case "04"
                    Dim objCofinsNT As New Types.NFe.nfe.TNFeInfNFeDetImpostoCOFINSCOFINSNT
                    objCofinsNT.CST = Types.NFe.nfe.TNFeInfNFeDetImpostoCOFINSCOFINSNTCST.Item04
                    objcofins.Item = objCofinsNT

                Case "06"
                    Dim objCofinsNT As New Types.NFe.nfe.TNFeInfNFeDetImpostoCOFINSCOFINSNT
                    objCofinsNT.CST = Types.NFe.nfe.TNFeInfNFeDetImpostoCOFINSCOFINSNTCST.Item06
                    objcofins.Item = objCofinsNT

                Case "99"
                    Dim objCofinsOutr As New Types.NFe.nfe.TNFeInfNFeDetImpostoCOFINSCOFINSOutr
                    objCofinsOutr.CST = Types.NFe.nfe.TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST.Item99
                    ' For CST 99 the base and rate are written as zero, but a value is still
                    ' computed without the ICMS deduction, and that value is not added to total.
                    objCofinsOutr.vBC = "0.00"
                    objCofinsOutr.pCOFINS = "0.00"
                    objCofinsOutr.vCOFINS = BLL.funcoes.mformatNum(i.precototal * i.prod.baseCofins / 100 * i.prod.cofins / 100, 2)
                    objcofins.Item = objCofinsOutr
            End Select

            Return True
        Catch ex As Exception
            Throw New Exception("Erro ao escrever Cofins. Detalhes: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Finds the first name in obj's enum type that contains value, as returned by Enum.GetNames,
    ''' and replaces obj with that member; for example "04" would match a name like "Item04". A
    ''' short value such as "0" can match an unintended earlier name. When nothing matches, obj
    ''' keeps its value and the result is False.
    ''' </summary>
    Private Function retornaObjEnum(ByRef obj As Object, value As String) As Boolean
        Dim possiveis = [Enum].GetNames(obj.GetType()).Where(Function(variavel)
                                                                 Return variavel.Contains(value)
                                                             End Function).ToList()
        If possiveis.Count > 0 Then
            obj = [Enum].Parse(obj.GetType, possiveis.First())
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Writes objeto as XML at caminho, replacing any existing file. Errors, including the inner
    ''' rethrow, reach the caller as a new exception carrying only the original message.
    ''' </summary>
    Public Function Serializar(ByVal objeto As Object, ByVal caminho As String) As Boolean
        Dim XmlSerialiser As System.Xml.Serialization.XmlSerializer
        Dim fstr As System.IO.FileStream
        Dim strWriter As System.IO.StreamWriter

        XmlSerialiser = New System.Xml.Serialization.XmlSerializer(objeto.GetType())
        Dim xmlns As New XmlSerializerNamespaces()
        ' The portal namespace is mapped to an empty prefix, so the root carries it as the default
        ' xmlns and no extra prefixes or xsi/xsd declarations are emitted.
        xmlns.Add(String.Empty, "http://www.portalfiscal.inf.br/nfe")

        Try
            If File.Exists(caminho) Then File.Delete(caminho)

            Try
                fstr = New System.IO.FileStream(caminho, IO.FileMode.Create)
                ' Encoding.UTF8 makes the StreamWriter emit a UTF-8 byte-order mark at the start
                ' of the file.
                strWriter = New System.IO.StreamWriter(fstr, System.Text.Encoding.UTF8)

                XmlSerialiser.Serialize(strWriter, objeto, xmlns)

                Return True
            Catch ex As Exception
                Throw
            Finally
                ' The writer is closed before the stream so its buffered text is flushed to the
                ' file; either may still be Nothing if opening the file failed.
                If strWriter IsNot Nothing Then strWriter.Close()
                If fstr IsNot Nothing Then fstr.Close()
            End Try
        Catch ex As Exception
            Throw New Exception("Erro ao serializar/salvar arquivo xml. Detalhes: " & ex.Message)
        End Try

    End Function


    Private Sub btnEnviarNFce_Click(sender As Object, e As EventArgs) Handles btnEnviarNFce.Click
        Try
            Dim total, enviada, total_erro As Integer

            ' Automatic sending is paused during manual sending, and the window takes no clicks
            ' while it runs. The Finally block turns both back on even after an error.
            timerEnvio.Enabled = False
            Me.Enabled = False


            ' Column 0 is the selection checkbox and column 1 the receipt id.
            For Each row As DataGridViewRow In dgvNfcePendentes.Rows
                If CBool(row.Cells(0).Value) Then
                    total += 1
                    'enviar nota
                    Try
                        Dim nota As NFCeType = nfBLL.selecionar(Types.NFe.filtroId.nfcId, CInt(row.Cells(1).Value), "")

                        ' Every selected receipt waits 10 seconds first, so sending 6 receipts
                        ' takes at least a minute; the window keeps painting meanwhile.
                        esperarSemTravar(10000)
                        transmitirNFCe(nota, empresaGlobal, False)

                        ' The loop stops at the first receipt that does not end with status "S",
                        ' and the summary still shows. For example, if the third of five selected
                        ' receipts fails, the totals read 3 selected, 2 sent, 0 errors, and the
                        ' last two are never tried. An exception, by contrast, only adds to
                        ' total_erro and the loop goes on.
                        If nota.statusEnvio = "S" Then
                            enviada += 1
                        Else
                            MsgBox("NFCe ID " & nota.idNfce & " Pendente com Erro! Favor corrigir e enviar Novamente.", MsgBoxStyle.Exclamation)
                            Exit For
                        End If

                    Catch ex As Exception
                        total_erro += 1
                    End Try

                End If
            Next

            MsgBox("Total Selecionado para envio: " & total & vbNewLine & " Total Enviado: " & enviada & vbNewLine & " Total Erro: " & total_erro)

            ' The pending list is reloaded so that sent receipts drop out of the grid.
            carregaNfcePendentes()

        Catch ex As Exception
            MsgBox("Erro ao enviar NFCe. Detalhes: " & ex.Message)
        Finally
            Me.Enabled = True
            timerEnvio.Enabled = True
        End Try

    End Sub



    ''' <summary>
    ''' Waits the given time on the UI thread while still handling the window's messages.
    ''' </summary>
    Private Sub esperarSemTravar(milissegundos As Integer)
        Dim espera = Stopwatch.StartNew()
        ' The actual wait can overrun by up to one 50 ms sleep plus the time spent handling
        ' messages. Since the callers disable the form, DoEvents repaints it but does not act on
        ' clicks.
        While espera.ElapsedMilliseconds < milissegundos
            Application.DoEvents()
            Thread.Sleep(50)
        End While
    End Sub

    Private Sub btnInutilizar_Click(sender As Object, e As EventArgs) Handles btnInutilizar.Click
        ' The CNPJ and the in-progress flag are stored in form fields before the thread starts. A
        ' missing combo selection throws here, and this handler does not catch it.
        cnpjInutilizacaoSelecionado = cbxCnpj.SelectedItem.ToString
        emInutilizacao = True
        threadContingencia = New Threading.Thread(AddressOf inutilizacaoxml)
        threadContingencia.Start()
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Tab positions 3 and 4 are the voiding and contingency tabs; their grids are reloaded
        ' each time they are shown.
        If TabControl1.SelectedIndex = 3 Then
            carregaInutilizacoes()
        ElseIf TabControl1.SelectedIndex = 4 Then
            carregaEmContigencias()
        End If

    End Sub

    Private Sub carregaEmContigencias()

        Try
            Me.dgvContingencia.Rows.Clear()

            '' Lista as pendentes

            For Each nota As NFCeType In nfBLL.selecionarNFCPendenteConciliacao(empresaGlobal, False)
                ' Column 1 starts at 0, an unchecked selection box. Status "N" shows as a sending
                ' error, "P" as processing, and anything else as awaiting sending.
                Me.dgvContingencia.Rows.Add(New Object() {nota.idNfce, 0, _
                                        IIf(nota.statusEnvio = "N", "Erro envio", IIf(nota.statusEnvio = "P", "Em processamento", "Aguardando Envio")), _
                                        nota.numNfce, nota.serieNfce, nota.data, nota.venda.valor, nota.chave, nota.informacoes})
            Next

            '' Marca / Desmarca todos
            ckSelecionaTodos.Checked = False
            ' If the box was checked, clearing it raises CheckedChanged, which also unchecks every
            ' row and resets the text.
            ckSelecionaTodos.Text = "Selecionar Todos"

        Catch ex As Exception
            MsgBox("Erro ao carregar Nfces em contigencia. Detalhes: " & ex.Message)
        End Try
    End Sub


    Private Sub carregaInutilizacoes()
        Try
            Me.dgvInutilizacoes.Rows.Clear()
            For Each item As NFCEInutilizacao In nfBLL.inutilizacoes(cbxCnpj.SelectedItem.ToString)
                Me.dgvInutilizacoes.Rows.Add(New Object() {item.idNfceInutilizacao, item.nroInicio, item.nroFinal, item.protocolo, item.data})
                ' The grid is scrolled to its last row after each row is added, so the newest
                ' voiding stays in view.
                dgvInutilizacoes.FirstDisplayedScrollingRowIndex = dgvInutilizacoes.Rows.GetLastRow(DataGridViewElementStates.None)
                ' Desmarcando o DataGridView (sem célula atual enquanto a aba não foi mostrada)
                If dgvInutilizacoes.CurrentCell IsNot Nothing Then
                    dgvInutilizacoes.CurrentCell.Selected = False
                    dgvInutilizacoes.CurrentRow.Selected = False
                End If
            Next
        Catch ex As Exception
            MsgBox("Erro ao carregar inutilizações. Detalhes: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


    Private Sub btnAtualizarLista_Click(sender As Object, e As EventArgs) Handles btnAtualizarLista.Click
        carregaEmContigencias()
    End Sub

    Private Sub btnRequisitaEnvioContingencia_Click(sender As Object, e As EventArgs)
        For Each row As DataGridViewRow In Me.dgvContingencia.Rows
            If CBool(row.Cells(1).Value) = True Then
                Dim nota As NFCeType = nfBLL.selecionar(filtroId.nfcId, CInt(row.Cells(0).Value), "")
                ' Only receipts with a valid id, sending status "N", no protocol and no
                ' cancellation are marked with status "X"; other checked rows are skipped.
                If nota.idNfce > 0 And nota.statusEnvio = "N" And nota.protocolo.Trim.Length = 0 And nota.statusCancelamento <> "S" Then
                    nota.statusEnvio = "X"
                    nfBLL.atualizarNfce(nota)
                End If
            End If
        Next
        carregaEmContigencias()
        MsgBox("Requisição realizada com sucesso.", MsgBoxStyle.Information)
    End Sub

    Private Sub ckSelecionaTodos_CheckedChanged(sender As Object, e As EventArgs) Handles ckSelecionaTodos.CheckedChanged
        If ckSelecionaTodos.Checked Then
            For Each r As DataGridViewRow In dgvContingencia.Rows
                ' The 1/0 values written here are what CBool reads back in the sending and
                ' retransmission loops.
                r.Cells(1).Value = 1 'marca que está selecionado
            Next
            ckSelecionaTodos.Text = "Desselecionar Todos"
        Else
            For Each r As DataGridViewRow In dgvContingencia.Rows
                r.Cells(1).Value = 0 'marca que não está selecionado
            Next
            ckSelecionaTodos.Text = "Selecionar Todos"
        End If
    End Sub

    Private Sub btnCorrigirContingencia_Click(sender As Object, e As EventArgs)
        corrigirContingencia()
    End Sub

    Private Sub corrigirContingencia()
        Try
            ' Counts the checked rows; cell values of 1/0 or True/False convert to Boolean
            ' late-bound, and an empty cell counts as unchecked.
            Dim iSelecionadas = Me.dgvContingencia.Rows.Cast(Of DataGridViewRow)().Where(Function(i) i.Cells(1).Value).Select(Function(i) 1).ToList

            If iSelecionadas.Count > 0 Then
                For Each row As DataGridViewRow In Me.dgvContingencia.Rows

                Next
                carregaEmContigencias()

                MsgBox("Correção realizada com sucesso", MsgBoxStyle.Information)
            Else
                MsgBox("Nenhum registro selecionado", MsgBoxStyle.Exclamation)
            End If
        Catch ex As Exception
            MsgBox("Erro ao realizar correção de Nfces. Detalhes: " & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

#Region "Mensagem de log"
    Private Sub log(ByVal msg As String)
        If habilitaLog = False Then
            Exit Sub
        End If
        Console.WriteLine(msg)
        ' The log file is opened in append mode for each message and closed by Using, so every
        ' line is flushed as soon as it is written.
        Using fs As New StreamWriter(BLL.funcoes.DiretorioAplicativo() & "\logNfce.txt", True)
            fs.WriteLine(FormatDateTime(Now, DateFormat.GeneralDate) & vbTab & msg)
        End Using

    End Sub
#End Region

    Private Sub ExportarXmlsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportarXmlsToolStripMenuItem.Click
        Dim frm = New frmExportar
        frm.ShowDialog()
    End Sub


    Private Sub btnCorrigir_Click(sender As Object, e As EventArgs) Handles btnCorrigir.Click

        Dim vbll As New BLL.VendaBLL
        Dim ebll As New BLL.EntregaBLL
        Try
            ' Automatic sending is paused, and the window takes no clicks, while the receipts are
            ' retransmitted.
            timerEnvio.Enabled = False
            Me.Enabled = False
            For Each row As DataGridViewRow In Me.dgvContingencia.Rows
                If CBool(row.Cells(1).Value) = True Then
                    Dim nota As NFCeType = nfBLL.selecionar(filtroId.nfcId, CInt(row.Cells(0).Value), "")
                    ' The same eligibility rule as the send request applies: a valid id, status
                    ' "N", no protocol and no cancellation.
                    If nota.idNfce > 0 And
                        nota.statusEnvio = "N" And
                        nota.protocolo.Trim.Length = 0 And
                        nota.statusCancelamento <> "S" Then

                        Dim recuperarDadosVenda As Object

                        ' The source record is taken from the sale when idudata is set, otherwise
                        ' from the delivery. A row with neither throws, ends the whole loop and
                        ' shows the error message.
                        If nota.idudata > 0 Then
                            recuperarDadosVenda = vbll.selecionaVenda(Types.caixaType.filtroPesquisa.idudata, nota.idudata, False)
                        ElseIf nota.identrega > 0 Then
                            recuperarDadosVenda = ebll.selecionaEntrega(nota.identrega, Types.entregaType.filtroPesquisaIDS.identrega, False)
                        Else
                            Throw New Exception("Identrega e idudata nao informados")
                        End If

                        ' CNPJs are compared as digits only. When the record's CNPJ differs from
                        ' the company's, a second signer is created once in assinarAux and reused
                        ' by later rows and later clicks.
                        If recuperarDadosVenda.cnpj.trim <> "" And soNro(recuperarDadosVenda.cnpj) <> soNro(empresaGlobal.cnpj) Then
                            If IsNothing(assinarAux) Then
                                assinarAux = New AssinaturaDigital
                                assinarAux.SelecionarCertificado(empresaGlobal, True, False)
                            End If
                        End If


                        ' Each retransmission waits 5 seconds first; the window keeps painting
                        ' meanwhile.
                        esperarSemTravar(5000)
                        transmitirNFCe(nota, empresaGlobal, False)
                        If nota.statusEnvio = "N" Then
                            If nota.informacoes.Contains("Duplicidade") Then
                            End If

                        End If
                    End If
                End If
            Next

            ' This message is shown even when some retransmissions end with status "N" again.
            MsgBox("Operação concluida com sucesso.", MsgBoxStyle.Information)
            carregaEmContigencias()

        Catch ex As Exception
            MsgBox("Erro ao reassinar documentos. Detalhes: " & ex.Message, MsgBoxStyle.Critical)
        Finally
            Me.Enabled = True
            timerEnvio.Enabled = True
        End Try
    End Sub


    Private Sub envioXMl()

        nfBLL.envioXML(empresaGlobal)
        ' The thread that runs this method aborts itself once envioXML returns.
        Thread.CurrentThread.Abort()
    End Sub

    Private Sub GerarChaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GerarChaveToolStripMenuItem.Click
        ' Each of these three menu items opens the same dialog modally, in the layout named by its
        ' argument.
        Dim frm = New frmConferenciaXml(frmConferenciaXml.layout.gerarChave)
        frm.ShowDialog()
    End Sub

    Private Sub NúmeroAusenteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NúmeroAusenteToolStripMenuItem.Click
        Dim frm = New frmConferenciaXml(frmConferenciaXml.layout.numeroAusente)
        frm.ShowDialog()
    End Sub

    Private Sub ContadorNFCEToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ContadorNFCEToolStripMenuItem.Click
        Dim frm = New frmConferenciaXml(frmConferenciaXml.layout.Validador)
        frm.ShowDialog()
    End Sub


    Private Sub ckSelecionarTodos_CheckedChanged(sender As Object, e As EventArgs) Handles ckSelecionarTodosPendentes.CheckedChanged
        Dim val = 0
        If ckSelecionarTodosPendentes.Checked Then
            val = 1
        Else
            val = 0
        End If
        ' Writes 1 or 0 into the selection column of the pending grid; this is the column
        ' btnEnviarNFce_Click reads.
        For Each row As DataGridViewRow In Me.dgvNfcePendentes.Rows
            row.Cells(0).Value = val
        Next
    End Sub

    Private Sub cbxCnpj_TextChanged(sender As Object, e As EventArgs) Handles cbxCnpj.TextChanged
        ' Each change in the CNPJ text reloads the voiding grid for the CNPJ now selected.
        carregaInutilizacoes()
    End Sub
End Class

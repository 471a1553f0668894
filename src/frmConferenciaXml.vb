' Finds and corrects gaps in a store's NFC-e numbering and checks invoice XML files against the
' database; the constructor's layout argument decides which of three panels the form shows. The
' gap check turns each missing number into an access key (gerarChave, geraChave, calculaDV) and
' asks the tax web service about its status (ConsultaNFCe), filling dgvNfceFaltante. That grid
' then drives two corrections: voiding the numbers the service does not know (btnCorrigir,
' inutilizacaoxml), or sending ticked rows with typed-in data through the business layer. The
' validator compares a folder of sent XMLs, and an optional folder of cancelled ones, with the
' invoices sent in a date range. Everything relies on the globals empresaGlobal, configGlobal and
' lojaglobal.
Imports Types.NFe
Imports System.IO
Imports System.Globalization
Public Class frmConferenciaXml

    ''' <summary>
    ''' Selects the screen the constructor sets up: key generation, missing-number check, or XML
    ''' validator.
    ''' </summary>
    Enum layout
        gerarChave
        numeroAusente
        Validador
    End Enum


    Public Sub New(ByVal tipo As layout)

        ' Esta chamada é exigida pelo designer.
        InitializeComponent()
        ' Only the chosen panel is made visible and the form is resized to fit it; the other two
        ' panels stay as the designer left them.
        If tipo = layout.gerarChave Then
            Me.Size = New Size(744, 181)
            Me.pnlGeraChave.Visible = True
        ElseIf tipo = layout.numeroAusente Then
            Me.Size = New Size(760, 678)
            Me.pnlNumAusente.Location = New Point(9, 12)
            Me.pnlNumAusente.Visible = True

        ElseIf tipo = layout.Validador Then
            Me.Size = New Size(745, 655)
            Me.pnlContador.Location = New Point(9, 11)
            Me.pnlContador.Visible = True
        End If
    End Sub

    Private Sub frmConferenciaXml_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim bllNfce As New BLL.NFCeBLL(empresaGlobal)
        Me.cmbNroSerie.Items.Clear()
        Me.cmbSerieXml.Items.Clear()
        Me.cmbSerieValidador.Items.Clear()
        Me.cmbSerieValidador.Items.Add("Todos")
        btnCorrigirWebApi.Visible = True
        For Each s As String In bllNfce.selecionaNroseries
            Me.cmbNroSerie.Items.Add(s)
            Me.cmbSerieXml.Items.Add(s)
            Me.cmbSerieValidador.Items.Add(s)
        Next
        Me.cmbSerieValidador.SelectedIndex = 0
        Me.limpaLabelValidador()
    End Sub

    Private Sub btnConferir_Click(sender As Object, e As EventArgs) Handles btnConferir.Click
        Dim maiorNro = 0
        Dim menorNro = 0
        Dim contador = 0

        Try

            Me.dgvNfceFaltante.Rows.Clear()
            Me.txtQtde.Text = "NFCE ausente: 0"

            ' Empty text and text that IsDate rejects both stop here, so the BLL query below only
            ' ever gets parseable dates and a non-empty series.
            If Me.txtDataInicial.Text = "" Or Not IsDate(Me.txtDataInicial.Text) Then
                MsgBox("Data inicial inválida.")
                Exit Sub
            ElseIf Me.txtDataFinal.Text = "" Or Not IsDate(Me.txtDataFinal.Text) Then
                MsgBox("Data final inválida.")
                Exit Sub
            ElseIf Me.cmbNroSerie.Text = "" Then
                MsgBox("Número de série inválido.")
                Exit Sub
            End If


            Dim bllNfce As New BLL.NFCeBLL(empresaGlobal)
            Dim nfceBd As New List(Of NFCeType)


            nfceBd = bllNfce.retornaConferenciaNfce(Me.txtDataInicial.Text, Me.txtDataFinal.Text, Me.cmbNroSerie.Text.Trim)


            If nfceBd.Count > 0 Then

                For Each n As NFCeType In nfceBd

                    ' The first record seeds both bounds; later records can only widen them. For
                    ' numbers 12, 15 and 10 the bounds go 12/12, then 12/15, then 10/15, giving
                    ' the range 10 to 15.
                    If maiorNro = 0 And menorNro = 0 Then

                        maiorNro = n.numNfce
                        menorNro = n.numNfce

                    ElseIf n.numNfce > maiorNro Then
                        maiorNro = n.numNfce
                    ElseIf n.numNfce < menorNro Then
                        menorNro = n.numNfce
                    End If

                Next

                ' Every number in the range is tested, including those missing from the database
                ' entirely. With records 10 (sent), 11 (not sent) and 13 (sent), the numbers 11
                ' and 12 are candidates.
                For i As Integer = menorNro To maiorNro

                    ' A number counts as missing when no record with it has statusEnvio "S" and
                    ' the BLL does not report it as already voided.
                    If nfceBd.Exists(Function(x) x.numNfce = i And x.statusEnvio = "S") = False And bllNfce.inutilizadas(i) = False Then

                        Dim nfceComChave As List(Of NFCeType) = nfceBd.Where(Function(x) x.numNfce = i).ToList


                        ' The key uses the date of the record with this number, or of the nearest
                        ' lower number, so yyMM and the year factor follow the month it was issued in.
                        Dim chave As String = gerarChave(i, nfceBd.Where(Function(x) x.numNfce <= i).OrderBy(Function(x) x.numNfce).Last.data, Me.cmbNroSerie.Text)
                        ' gerarChave returns Nothing after showing its own message, so the number
                        ' is skipped and is not counted.
                        If IsNothing(chave) Then Continue For


                        Dim xmlretorno As New Xml.XmlDocument
                        ' The status text shown in the grid is the first xMotivo of the web
                        ' service reply; a reply without that element raises an exception, and the
                        ' Catch below then ends the whole check.
                        xmlretorno = ConsultaNFCe(chave)

                        If nfceComChave.Count > 0 Then

                            ' Columns are id, tick box (starts unticked), number, key and the
                            ' service's reason. Numbers with no database record get id 0 instead
                            ' of a real id.
                            Me.dgvNfceFaltante.Rows.Add(nfceComChave.First.idNfce, False, nfceComChave.First.numNfce, chave, xmlretorno.GetElementsByTagName("xMotivo").Item(0).InnerText)
                        Else
                            Me.dgvNfceFaltante.Rows.Add(0, False, i, chave, xmlretorno.GetElementsByTagName("xMotivo").Item(0).InnerText)
                        End If
                        contador += 1
                    End If

                Next
                Me.txtQtde.Text = "NFCE ausente: " & contador
            Else
                MsgBox("Período sem movimento.")
            End If

        Catch ex As Exception
            MsgBox("Não foi possível realizar conferência. Detalhes: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the full key for one number. The random-code part is the year multiplied by the
    ''' number, left-padded with "0" to eight characters. Emission type is 9 when the company is
    ''' flagged in contingency ("S"), otherwise 1. The 43 characters from geraChave plus the check
    ''' digit give the key. On any error it shows a message and returns Nothing, which callers must
    ''' handle.
    ''' </summary>
    Public Function gerarChave(numNfce As Integer, data As Date, serie As String) As String
        Try

            Dim chNFce As String = ""
            Dim cnf As String = ""
            Dim nDv As Integer = 0


            cnf = BLL.funcoes.completa((data.Year * numNfce), "0", 8, "L")

            chNFce = geraChave(cnf, numNfce, serie, empresaGlobal, data, IIf(empresaGlobal.emContingencia.Equals("S"), 9, 1))
            nDv = calculaDV(chNFce)
            chNFce = chNFce & nDv

            Return chNFce

        Catch ex As Exception
            MsgBox("Não foi possível gerar chave NFCE")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Concatenates the key fields in order: state code, yyMM of the date, CNPJ padded to 14, model
    ''' "65", series padded to 3, number padded to 9, emission type, then cnfRandom. With dadosAux
    ''' True, the state and CNPJ come from lojaglobal's auxiliary fields (CNPJ reduced to digits)
    ''' instead of the company. For example, series "1" becomes "001" and number 150 becomes
    ''' "000000150".
    ''' </summary>
    Function geraChave(cnfRandom As String, numNfce As Integer, serieNfce As String, empresa As Types.empresaType, data As Date, tpemis As Integer, Optional dadosAux As Boolean = False) As String
        Dim gerado As String = ""
        Dim mes_ano As String = ""

        mes_ano = Format(data, "yyMM")

        If dadosAux = True Then
            gerado = CODUF(lojaglobal.UFAux) & mes_ano & BLL.funcoes.completa(BLL.funcoes.soNro(lojaglobal.CNPJAUX), "0", 14, "L") &
             "65" & BLL.funcoes.completa(serieNfce, "0", 3, "L") & BLL.funcoes.completa(numNfce, "0", 9, "L") & tpemis & cnfRandom
        Else
            gerado = CODUF(empresa.estado) & mes_ano & BLL.funcoes.completa(empresa.cnpj, "0", 14, "L") &
             "65" & BLL.funcoes.completa(serieNfce, "0", 3, "L") & BLL.funcoes.completa(numNfce, "0", 9, "L") & tpemis & cnfRandom
        End If
        Return gerado
    End Function

    ''' <summary>
    ''' Modulo 11 check digit over the first 43 characters. The weights run 4, 3, 2 and then cycle 9
    ''' down to 2, since weight 1 is never used and resets to 9. The loop stops when x reaches 44,
    ''' so a shorter key makes Mid return an empty string and CInt fail.
    ''' </summary>
    Function calculaDV(numchave As String) As Integer
        Dim peso As Integer = 4
        Dim S As Integer
        Dim x As Integer = 1
        Dim DV As Integer

        Do
            If peso = 1 Then peso = 9
            S += CInt(Mid(numchave, x, 1)) * peso
            peso -= 1
            x += 1
        Loop Until x = 44

        ' Remainders 0 and 1 both give digit 0, otherwise the digit is 11 minus the remainder. For
        ' S = 105 the remainder is 6 and the digit is 5; for S = 100 the remainder is 1 and the
        ' digit is 0.
        If S Mod 11 = 0 Or S Mod 11 = 1 Then
            DV = 0
        Else
            DV = 11 - S Mod 11
        End If

        Return DV
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.txtChave.Text = ""

        Try


            If Me.txtDataEmissao.Text = "" Then
                MsgBox("Data emissão inválida.")
                Exit Sub
            ElseIf Me.txtNumNfce.Text = "" Then
                MsgBox("Número Inválido")
                Exit Sub
            ElseIf Me.cmbSerieXml.Text = "" Then
                MsgBox("Número de série inválido")
                Exit Sub
            End If

            ' The number and date text are converted implicitly to Integer and Date, so text that
            ' is not numeric or not a date throws and is reported by the Catch.
            Me.txtChave.Text = gerarChave(Me.txtNumNfce.Text, Me.txtDataEmissao.Text, Me.cmbSerieXml.Text)

        Catch ex As Exception
            MsgBox("Não foi possível gerar chave. Detalhes: " & ex.Message)
        End Try

    End Sub



    Private Sub BtnValidar_Click(sender As Object, e As EventArgs) Handles BtnValidar.Click
        Dim bllNfce As New BLL.NFCeBLL(empresaGlobal)
        limpaLabelValidador()
        Try


            If Me.txtCaminho.Text.Length = 0 Then
                MsgBox("Caminho inválido")
                Exit Sub

            ElseIf Me.txtDataInicioValidador.Text.Length = 0 Then
                MsgBox("Data Inicial inválida")
                Exit Sub
            ElseIf Me.txtDataFinalValidador.Text.Length = 0 Then
                MsgBox("Data Final inválida")
                Exit Sub
            End If


            Dim nfcebd As New List(Of NFCeType)
            ' The start is cut to midnight and the end is pushed to 23:59:59, so invoices from any
            ' hour of both boundary days fall inside the range.
            Dim DataInicio As Date = CDate(Me.txtDataInicioValidador.Text).ToShortDateString
            Dim DataFinal As Date = CDate(CDate(Me.txtDataFinalValidador.Text).ToShortDateString & " 23:59:59")


            Dim arquivos As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(Me.txtCaminho.Text)
            nfcebd = bllNfce.nfceEnviadas(DataInicio, DataFinal, IIf(cmbSerieValidador.Text = "Todos", "", cmbSerieValidador.Text.Trim))

            Dim Xml As New Xml.XmlDocument
            Dim validos As Integer = 0
            Dim invalidos As Integer = 0
            ' The database cancelled total is taken from the query result before any file is read.
            Dim TotCanceladosBD As Decimal = nfcebd.Where(Function(n) n.statusCancelamento = "S").Sum(Function(n) CDec(n.venda.valor))
            Dim TotCancelados As Decimal = 0
            Dim chaveXml As String = ""
            Dim TotNota As Decimal = 0


            For Each arquivo As String In arquivos
                If Path.GetExtension(arquivo).ToUpper = ".XML" Then

                    Xml.Load(arquivo)
                    chaveXml = ""

                    ' When the document's first node has no children (as with an XML declaration),
                    ' the key is read from the Id of the first child of the next node. Otherwise
                    ' it is read three levels down. Removing "NFe" from the Id leaves just the key
                    ' digits.
                    If IsNothing(Xml.FirstChild.FirstChild) Then

                        chaveXml = Xml.FirstChild.NextSibling.FirstChild.Attributes.GetNamedItem("Id").Value.Replace("NFe", "")

                    Else
                        chaveXml = Xml.FirstChild.FirstChild.FirstChild.Attributes.GetNamedItem("Id").Value.Replace("NFe", "")
                    End If

                    Dim dataxml As Date = Xml.GetElementsByTagName("dhEmi").Item(0).InnerText

                    ' Files with number zero, or with dhEmi outside the range, are listed as
                    ' invalid. Files in range but of another series are neither counted nor
                    ' listed.
                    If Xml.GetElementsByTagName("nNF").Item(0).InnerText > 0 And ((dataxml >= DataInicio) And (dataxml <= DataFinal)) Then

                        Dim valor As String = Xml.GetElementsByTagName("vNF").Item(0).InnerText
                        Dim serie As String = Xml.GetElementsByTagName("serie").Item(0).InnerText

                        If cmbSerieValidador.Text = "Todos" OrElse serie = cmbSerieValidador.Text Then
                            ' vNF uses a dot as the decimal separator, so it is parsed with the
                            ' invariant culture whatever the machine's locale.
                            TotNota += Convert.ToDouble(valor, CultureInfo.InvariantCulture)
                            validos += 1
                            ' Matching is by key alone. A file whose key is absent from the query
                            ' is listed as missing in the database, and a key that is present gets
                            ' its value compared in the loop below.
                            If Not nfcebd.Exists(Function(x) x.chave = chaveXml) Then
                                dgvNfceAusenteBD.Rows.Add(Xml.GetElementsByTagName("nNF").Item(0).InnerText, Xml.GetElementsByTagName("serie").Item(0).InnerText, Path.GetFileName(arquivo).Replace(".xml", ""), "Nota ausente no Banco Taltatix")
                            End If


                            For Each n As NFCeType In nfcebd

                                If n.chave = chaveXml Then
                                    If CDec(n.venda.valor) <> Convert.ToDouble(valor, CultureInfo.InvariantCulture) Then
                                        dgvNfceAusenteBD.Rows.Add(Xml.GetElementsByTagName("nNF").Item(0).InnerText, Xml.GetElementsByTagName("serie").Item(0).InnerText, chaveXml, "Valores não conferem Valor XMl:" & FormatNumber(Convert.ToDouble(valor, CultureInfo.InvariantCulture), 2) & " Valor BD:" & FormatNumber(n.venda.valor, 2))
                                    End If

                                End If
                            Next
                        End If


                    Else
                        dgvNfceAusenteBD.Rows.Add(Xml.GetElementsByTagName("nNF").Item(0).InnerText, Xml.GetElementsByTagName("serie").Item(0).InnerText, Path.GetFileName(arquivo).Replace(".xml", ""), "Data inválida\Não enviado")
                        invalidos += 1
                    End If

                Else
                    ' Any non-XML file in the folder is counted as invalid, with blank number and
                    ' series.
                    dgvNfceAusenteBD.Rows.Add("", "", Path.GetFileName(arquivo).Replace(".xml", ""), "Arquivo Xml inválido")
                    invalidos += 1
                End If

            Next


            'Lista arquivos cancelados


            If Me.txtCaminhoCanceladas.Text <> "" Then

                Dim arquivosCanceladas As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(Me.txtCaminhoCanceladas.Text)
                For Each arquivo In arquivosCanceladas
                    ' As in the sent folder, the extension test ignores case. Names containing
                    ' "CANC-" are skipped.
                    If Path.GetExtension(arquivo).ToUpper = ".XML" AndAlso Not arquivo.ToUpper.Contains("CANC-") Then
                        Xml.Load(arquivo)
                        Dim datacanc As Date = Xml.GetElementsByTagName("dhEmi").Item(0).InnerText

                        ' Only files with status 100 and an issue date in range count. Their value
                        ' goes to TotCancelados and they are also counted as valid files.
                        If Xml.GetElementsByTagName("cStat").Item(0).InnerText = "100" And ((datacanc >= DataInicio) And (datacanc <= DataFinal)) Then

                            Dim valor As String = Xml.GetElementsByTagName("vNF").Item(0).InnerText
                            Dim serie As String = Xml.GetElementsByTagName("serie").Item(0).InnerText


                            If cmbSerieValidador.Text = "Todos" OrElse serie = cmbSerieValidador.Text Then
                                TotCancelados += Convert.ToDouble(valor, CultureInfo.InvariantCulture)
                                validos += 1

                            End If

                        End If

                    End If
                Next

            Else
                TotCancelados = 0
            End If


            ' On the database side, the subtotal includes cancelled invoices, and the total
            ' subtracts TotCanceladosBD.
            Dim subTotalBd As Decimal = nfcebd.Sum(Function(n) CDec(n.venda.valor))

            lblQtdeArquivoBd.Text = nfcebd.Count
            lblqtdeValidoBd.Text = nfcebd.Count
            lblsubTotBd.Text = FormatNumber(subTotalBd, 2)
            lblCancelamentoBD.Text = FormatNumber(TotCanceladosBD, 2)
            lbltotBD.Text = FormatNumber(subTotalBd - TotCanceladosBD, 2)
            lblQtdeArquivo.Text = validos + invalidos
            lblvalidoArquivo.Text = validos
            lblInvalidoArquivo.Text = invalidos
            ' On the file side, the sent-folder sum is shown as the net total and cancelled files
            ' are added back for the subtotal, mirroring the database columns.
            lblSubtotalArquivo.Text = FormatNumber(TotNota + TotCancelados, 2)
            lblCancelamentoArquivo.Text = FormatNumber(TotCancelados, 2)
            lblTotalArquivo.Text = FormatNumber(TotNota, 2)


        Catch ex As Exception

            MsgBox("Não foi possível validar xml. Detalhes: " & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Resets only the file-side labels and the discrepancy grid; the database-side labels keep
    ''' their previous values until the next successful run.
    ''' </summary>
    Sub limpaLabelValidador()


        lblQtdeArquivo.Text = 0
        lblvalidoArquivo.Text = 0
        lblInvalidoArquivo.Text = 0
        lblSubtotalArquivo.Text = 0.0
        lblCancelamentoArquivo.Text = 0.0
        lblTotalArquivo.Text = 0.0
        dgvNfceAusenteBD.Rows.Clear()



    End Sub

    Private Sub btnSelecionarPasta_Click(sender As Object, e As EventArgs) Handles btnSelecionarPasta.Click
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.txtCaminho.Text = (Me.FolderBrowserDialog1.SelectedPath)
        End If
    End Sub

    Private Sub btnCorrigir_Click(sender As Object, e As EventArgs) Handles btnCorrigir.Click
        Dim bllNfce As New BLL.NFCeBLL(empresaGlobal)
        Try


            ' Voids each row whose Recibo cell holds exactly this rejection text, using the number
            ' in the third cell. inutilizacaoxml shows its own errors, so the loop goes on and the
            ' final message appears even if some voids failed.
            For Each item As DataGridViewRow In Me.dgvNfceFaltante.Rows

                If item.Cells("Recibo").Value = "Rejeição: NF-e não consta na base de dados da SEFAZ" Then
                    inutilizacaoxml(item.Cells(2).Value)
                End If
            Next

            MsgBox("Inutilizações Completadas!", MsgBoxStyle.Information)

        Catch ex As Exception
            MsgBox("Não foi possivel aplicar correção. Detalhes: " & ex.Message)
        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If FolderBrowserDialog2.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.txtCaminhoCanceladas.Text = (Me.FolderBrowserDialog2.SelectedPath)
        End If
    End Sub

    Private Sub Label9_Click(sender As Object, e As EventArgs) Handles Label9.Click

    End Sub

    Private Sub Label26_Click(sender As Object, e As EventArgs) Handles Label26.Click

    End Sub

    Private Sub txtCaminho_TextChanged(sender As Object, e As EventArgs) Handles txtCaminho.TextChanged

    End Sub

    Private Sub btnCorrigirWebApi_Click(sender As Object, e As EventArgs) Handles btnCorrigirWebApi.Click
        Dim bllNfce As New BLL.NFCeBLL(empresaGlobal)
        Dim contador As Integer = 0
        Try
            For Each item As DataGridViewRow In Me.dgvNfceFaltante.Rows
                ' Only ticked rows whose Chave value compares greater than zero are sent.
                If item.Cells(1).Value = True And item.Cells("Chave").Value > 0 Then
                    Dim nota As New NFCeType
                    Dim chave = item.Cells("Chave").Value

                    nota.numNfce = item.Cells("Número").Value
                    ' Value, date and protocol are typed in for each note. An empty answer ends
                    ' the handler before the count message, and notes already sent stay sent.
                    nota.venda = InputBox("Valor da Venda Nº " & nota.numNfce & " :")
                    If nota.venda.ToString.Length = 0 Then Exit Sub
                    nota.data = InputBox("Data da Venda Nº " & nota.numNfce & " :")
                    If nota.data.ToString.Length = 0 Then Exit Sub
                    nota.protocolo = InputBox("Protocolo Nº " & nota.numNfce & " :")
                    If nota.protocolo.ToString.Length = 0 Then Exit Sub
                    nota.serieNfce = cmbNroSerie.Text
                    ' The typed protocol is also stored as the receipt; the key comes from the
                    ' grid and the series from the check's series combo.
                    nota.recibo = nota.protocolo
                    nota.chave = chave

                    bllNfce.ConsultaNFceApi(nota, True)

                    contador += 1
                End If
            Next

            MsgBox("Foram corrigidos " & contador & " Arquivos Nfce!", MsgBoxStyle.Information)
        Catch ex As Exception
            MsgBox("Não foi possivel aplicar correção. Detalhes: " & ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Builds a version 4.00 status query with the configured environment and the given key, and
    ''' returns the service's reply document unchanged.
    ''' </summary>
    Function ConsultaNFCe(chave As String) As Xml.XmlDocument
        Dim xmlConsulta As String = ""
        Dim xml As New Xml.XmlDocument

        xmlConsulta = "<consSitNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00"">" & _
                     "<tpAmb>" & configGlobal.tpAmbNFCe & "</tpAmb>" & _
                    "<xServ>CONSULTAR</xServ>" & _
                    "<chNFe>" & chave & "</chNFe>" & _
                    "</consSitNFe>"

        xml.LoadXml(xmlConsulta)

        Return WSNFCe.ConsultaProtocolo(xml)

    End Function

    Private Sub inutilizacaoxml(nro As Integer)
        ' cnpjAux starts equal to empresaGlobal.cnpj, so every IIf below takes its first branch:
        ' the company CNPJ and the series chosen in cmbNroSerie.
        Dim cnpjAux = empresaGlobal.cnpj
        Dim inutD As New Types.NFe.NFCEInutilizacao
        Dim bll As New BLL.NFCeBLL(empresaGlobal)
        Dim xml As String

        Try


            If IsNumeric(nro) Then
                Dim xmlinut As New Xml.XmlDocument
                Dim xmlRetInut As New Xml.XmlDocument
                inutD.nroInicio = nro
                inutD.nroFinal = nro


                Dim justificativa As String = "Numeraçao nao utilizada devido falha de WebService"

                If justificativa.Trim.Length >= 15 Then
                    inutD.justificativa = justificativa
                    ' The loop body runs once. Adding 9999 and then capping at nro leaves the
                    ' range as nro to nro, so the check below it is never met.
                    For i As Integer = nro To nro
                        inutD.nroFinal += 9999

                        If inutD.nroFinal > nro Then
                            inutD.nroFinal = nro

                            If inutD.nroInicio - 1 = inutD.nroFinal Then
                                Exit For
                            End If

                        End If

                        ' Id is "ID" + UF code + two-digit current year + CNPJ + 65 + series (3) +
                        ' first number (9) + last number (9). The year comes from Now, not from
                        ' the invoice date, and the series is the one chosen in the check.
                        xml = "<?xml version=""1.0"" encoding=""UTF-8"" ?> " & _
                        "<inutNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""> " & _
                        "<infInut Id=""ID" & CODUF(empresaGlobal.estado) & Format(Now, "yy") &
                        IIf(cnpjAux = empresaGlobal.cnpj, empresaGlobal.cnpj, lojaglobal.CNPJAUX) & "65" & Microsoft.VisualBasic.Right(
                        New String("0", 3) & IIf(cnpjAux = empresaGlobal.cnpj, cmbNroSerie.Text.Trim, empresaGlobal.serieNFCeAux), 3) &
                        Microsoft.VisualBasic.Right(New String("0", 9) & inutD.nroInicio, 9) & Microsoft.VisualBasic.Right(New String("0", 9) & inutD.nroFinal, 9) &
                        """>" & "<tpAmb>" & configGlobal.tpAmbNFCe & "</tpAmb>" & "<xServ>INUTILIZAR</xServ>" _
                            & "<cUF>" & CODUF(empresaGlobal.estado) & "</cUF>" & "<ano>" & Format(Now, "yy") & "</ano> " &
                            "<CNPJ>" & IIf(cnpjAux = empresaGlobal.cnpj, empresaGlobal.cnpj, lojaglobal.CNPJAUX) & "</CNPJ>" &
                        "<mod>65</mod>" & "<serie>" & IIf(cnpjAux = empresaGlobal.cnpj, cmbNroSerie.Text.Trim, empresaGlobal.serieNFCeAux) & "</serie>" _
                        & "<nNFIni>" & inutD.nroInicio & "</nNFIni>" & "<nNFFin>" & inutD.nroFinal & "</nNFFin>" &
                        "<xJust>" & inutD.justificativa & "</xJust>" & "</infInut>" & "</inutNFe>"

                        xmlinut.LoadXml(xml)

                        Dim PathXmlInut As String = Global.BLL.funcoes.DiretorioAplicativo() & "\NFCE\INUTILIZACAO\" & "NFCE_INUT-" & inutD.nroInicio & "-" & inutD.nroFinal & ".XML"
                        ' The request is written to NFCE\INUTILIZACAO under the application
                        ' folder. assinar.Assinar signs the infInut element in that file, and the
                        ' signed version is loaded back before sending.
                        xmlinut.Save(PathXmlInut)

                        If assinar.Assinar(PathXmlInut, "infInut") Then
                            xmlinut.Load(PathXmlInut)
                        Else
                            Throw New Exception("Erro ao assinar xml de inutilização")
                        End If

                        ' The certificate used for signing and the configured environment are set
                        ' on WSNFCe before the call.
                        WSNFCe.certificado = assinar.ocertificadoGlobal
                        WSNFCe.ambiente = CInt(configGlobal.tpAmbNFCe)
                        xmlRetInut = WSNFCe.Inutilizacao(xmlinut)


                        ' Status 102 means the void was accepted. Only then are the protocol and
                        ' CNPJ recorded in the database; any other status throws with the
                        ' service's reason.
                        If xmlRetInut.GetElementsByTagName("cStat").Item(0).InnerText = "102" Then
                            inutD.protocolo = xmlRetInut.GetElementsByTagName("nProt").Item(0).InnerText
                            inutD.cnpj = cnpjAux

                            If bll.insereInutilizacao(inutD) Then

                            Else
                                Throw New Exception("Inutilização homologada, porem ocorreu um erro ao registra-la no banco de dados")
                            End If
                        Else
                            Throw New Exception("Retorno erro WS. Detalhes: " & xmlRetInut.GetElementsByTagName("xMotivo").Item(0).InnerText)
                        End If

                        ' Advances the start past the voided range; the loop runs only once, so
                        ' this value is not used again.
                        inutD.nroInicio = inutD.nroFinal + 1

                    Next
                Else
                    MsgBox("Justificativa inválida, a justificativa deve conter no minimo 15 caracteres. ", MsgBoxStyle.Exclamation)
                End If

            End If

        Catch ex As Exception
            MsgBox("Erro ao realizar inutilização. Detalhes: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
End Class

' Exports NFC-e XML files for a date range, and optionally one series, into a folder tree under a
' folder the user picks, zips that tree, and can email the zip. Load fills the series combo from
' the shared bllnfce instance. The button checks the folder and dates, disables the form and
' passes an anonymous argument object to BackgroundWorker1. DoWork queries the records, writes or
' copies one XML per record, steps the progress bar once per record and builds the zip.
' RunWorkerCompleted re-enables the form. One checkbox picks a series/day layout, and otherwise
' the tree is grouped by series or CNPJ and month.
Imports BLL
Imports Types.NFe
Imports utilitarios.funcoes
Imports System.IO
Imports System.IO.Compression
Imports Ionic
Imports System.Net.Mail

Public Class frmExportar
    ''' <summary>
    ''' Created in Load and then used from the BackgroundWorker thread by DoWork, so Load must run
    ''' before any export starts.
    ''' </summary>
    Private bllnfce As NFCeBLL
    Private Sub frmExportar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        bllnfce = New NFCeBLL(ModuleNFCe.empresaGlobal)
        cmbNroSerie.Items.Clear()
        cmbNroSerie.Items.Add("Todos")
        For Each item In bllnfce.selecionaNroseries
            cmbNroSerie.Items.Add(item)
        Next
    End Sub

    Private Sub btnPath_Click(sender As Object, e As EventArgs) Handles btnPath.Click
        FolderBrowserDialog1.ShowNewFolderButton = True
        ' Passing Me makes the dialog modal to this form. The chosen folder only reaches the
        ' export through txtPath, which the user can also type into directly.
        If FolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
            txtPath.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub btnGerarArquivos_Click(sender As Object, e As EventArgs) Handles btnGerarArquivos.Click
        Try
            ' The folder must already exist. Only the dated subfolders below it are created during
            ' the export.
            If txtPath.Text.Trim.Length > 0 AndAlso Directory.Exists(txtPath.Text) Then
                ' Both texts must parse as dates and the final date may not be earlier than the
                ' initial one. Equal dates are allowed and export a single day.
                If IsDate(txtDataInicial.Text) AndAlso IsDate(txtDataFinal.Text) AndAlso CDate(txtDataFinal.Text) >= CDate(txtDataInicial.Text) Then

                    ' The whole form stays disabled while the worker runs and is only enabled
                    ' again in RunWorkerCompleted. This blocks a second RunWorkerAsync call, which
                    ' would throw while the worker is busy.
                    Me.Enabled = False
                    ' e.Argument is typed Object, so DoWork reads path, dataInicial, dataFinal and
                    ' serie by late binding. Renaming any of them here fails only at run time,
                    ' inside DoWork's Try.
                    BackgroundWorker1.RunWorkerAsync(New With {.path = txtPath.Text,
                                                     .dataInicial = CDate(txtDataInicial.Text),
                                                     .dataFinal = CDate(txtDataFinal.Text & " 23:59:59"),
                                                     .serie = cmbNroSerie.Text})

                Else
                    MsgBox("Data inicial ou final inválida, verifique", vbExclamation)
                End If

            Else
                MsgBox("Diretório inválido", vbExclamation)
            End If

        Catch ex As Exception
            MsgBox("Erro ao gerar arquivos. Detalhes: " & ex.Message, vbCritical)
        End Try
       

    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ' PerformStep advances by the bar's Step property, so the 100 passed to ReportProgress is
        ' ignored. DoWork sets Maximum to the record count, so the bar fills after the last
        ' ReportProgress call as long as Step is 1.
        progressBar.PerformStep()
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' This runs on the UI thread once DoWork returns. Both DoWork branches catch their own
        ' exceptions, so it is reached after a failed export as well.
        Me.Enabled = True
        
    End Sub

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim path As String = ""
        ' The checkbox is read once, before the loop, so every record in one run uses the same
        ' folder rule.
        Dim separaporcnpj As Boolean = Me.separaCnpj.Checked
        Dim nomepasta = ""
        ' When checked, files go under series then day (D-M-Y). Otherwise they go under series or
        ' CNPJ, then month (M-Y).
        If separaporpasta.Checked Then
            Try
                ' Both branches run the same query with the same three arguments and differ only
                ' in the folder layout.
                Dim lista As List(Of NFCeType) = bllnfce.selecionaNfceExportXML(e.Argument.dataInicial, e.Argument.dataFinal, e.Argument.serie)
                If lista.Count > 0 Then
                    ' DoWork runs off the UI thread, so the bar is reset and its Maximum set through
                    ' Invoke. One step per record fills the bar exactly after the last record.
                    Me.Invoke(Sub(x)
                                  progressBar.Value = 0
                                  progressBar.Maximum = x
                              End Sub, lista.Count)
                    ' Day, month and year are written without zero padding. A range from day 5 of
                    ' month 3 to day 9 of month 3 gives a folder named like
                    ' xmls_5-3-<year>_9-3-<year>. The zip at 142 reuses the same pattern.
                    path = String.Format("{0}\xmls_{1}-{2}-{3}_{4}-{5}-{6}", e.Argument.path,
                                         e.Argument.dataInicial.Day,
                                         e.Argument.dataInicial.Month,
                                         e.Argument.dataInicial.Year,
                                         e.Argument.dataFinal.Day,
                                         e.Argument.dataFinal.Month,
                                         e.Argument.dataFinal.Year)
                    ' An existing folder is reused and never emptied. Files from an earlier export
                    ' of the same range that this run does not rewrite stay in it.
                    If Not Directory.Exists(path) Then
                        Directory.CreateDirectory(path)
                    End If

                    For Each item As NFCeType In lista
                        If Not Directory.Exists(String.Format("{0}\{1}", path, item.serieNfce)) Then
                            Directory.CreateDirectory(String.Format("{0}\{1}", path, item.serieNfce))
                        End If

                        ' Day folder named Day-Month-Year from the record's date, unpadded, so day
                        ' 7 of month 4 becomes 7-4-<year>.
                        If Not Directory.Exists(String.Format("{0}\{1}\{2}-{3}-{4}", path, item.serieNfce, item.data.Day, item.data.Month, item.data.Year)) Then
                            Directory.CreateDirectory(String.Format("{0}\{1}\{2}-{3}-{4}", path, item.serieNfce, item.data.Day, item.data.Month, item.data.Year))
                        End If

                        ' A record counts as cancelled if its status is "S" or if it carries
                        ' cancellation XML bytes. Either one routes its files into the canceladas
                        ' subfolder.
                        If item.statusCancelamento = "S" Or (Not IsNothing(item.xmlCancelado) AndAlso item.xmlCancelado.Length > 0) Then
                            If Not Directory.Exists(String.Format("{0}\{1}\{2}-{3}-{4}\canceladas", path, item.serieNfce, item.data.Day, item.data.Month, item.data.Year)) Then
                                Directory.CreateDirectory(String.Format("{0}\{1}\{2}-{3}-{4}\canceladas", path, item.serieNfce, item.data.Day, item.data.Month, item.data.Year))
                            End If
                            ' XML sources are tried in order: stored bytes, then a PROT- file
                            ' named after the file name in item.arquivo, then a PROT- file named
                            ' from the record's idNfce, series and number. If none
                            ' exists, no XML is written for this record, but progress still
                            ' advances.
                            If Not IsNothing(item.xml) AndAlso item.xml.Length > 0 Then
                                ' Output files are named after item.chave. Two records with the
                                ' same key in one folder overwrite each other, because
                                ' WriteAllBytes and File.Copy with True both replace existing
                                ' files.
                                File.WriteAllBytes(String.Format("{0}\{1}\{2}-{3}-{4}\canceladas\{5}.xml", path, item.serieNfce, item.data.Day, item.data.Month, item.data.Year, item.chave), item.xml)

                            ElseIf item.arquivo.Trim.Length > 0 AndAlso File.Exists(DiretorioAplicativo() & String.Format("\nfce\envio\concretizadas\PROT-{0}", Mid(item.arquivo, item.arquivo.LastIndexOf("\") + 2))) Then
                                File.Copy(DiretorioAplicativo() & String.Format("\nfce\envio\concretizadas\PROT-{0}", Mid(item.arquivo, item.arquivo.LastIndexOf("\") + 2)), String.Format("{0}\{1}\{2}-{3}-{4}\canceladas\{5}.xml", path, item.serieNfce, item.data.Day, item.data.Month, item.data.Year, item.chave), True)

                            ElseIf File.Exists(DiretorioAplicativo() & String.Format("\nfce\envio\concretizadas\PROT-{0}-{1}-{2}.XML", item.idNfce.ToString, completa(item.serieNfce, "0", 3, "L"), item.numNfce)) Then
                                File.Copy(DiretorioAplicativo() & String.Format("\nfce\envio\concretizadas\PROT-{0}-{1}-{2}.XML", item.idNfce.ToString, completa(item.serieNfce, "0", 3, "L"), item.numNfce), String.Format("{0}\{1}\{2}-{3}-{4}\canceladas\{5}.xml", path, item.serieNfce, item.data.Day, item.data.Month, item.data.Year, item.chave), True)
                            End If

                            ' The cancellation event is written as CANC-<chave>.xml next to the
                            ' note itself, taken from the stored bytes or otherwise from the
                            ' application's cancellation folder.
                            If Not IsNothing(item.xmlCancelado) AndAlso item.xmlCancelado.Length > 0 Then
                                File.WriteAllBytes(String.Format("{0}\{1}\{2}-{3}-{4}\canceladas\CANC-{5}.xml", path, item.serieNfce, item.data.Day, item.data.Month, item.data.Year, item.chave), item.xmlCancelado)
                            Else
                                ' Strings.Right over "000" & series keeps the last three
                                ' characters. Series 1 becomes "001" and series 12345 becomes
                                ' "345". The number is then appended, so series 1 and number 57
                                ' look for CANC-NFCE-00157.XML.
                                If File.Exists(DiretorioAplicativo() & String.Format("\NFCE\CANCELAMENTO\CANC-NFCE-{0}.XML", Strings.Right(New String("0", 3) & item.serieNfce.ToString, 3) & item.numNfce)) Then
                                    File.Copy(DiretorioAplicativo() & String.Format("\NFCE\CANCELAMENTO\CANC-NFCE-{0}.XML", Strings.Right(New String("0", 3) & item.serieNfce.ToString, 3) & item.numNfce), String.Format("{0}\{1}\{2}-{3}-{4}\canceladas\CANC-{5}.xml", path, item.serieNfce, item.data.Day, item.data.Month, item.data.Year, item.chave), True)
                                End If

                            End If

                        Else
                            ' Non-cancelled records use the same three-source order, written
                            ' directly into the day folder.
                            If Not IsNothing(item.xml) AndAlso item.xml.Length > 0 Then
                                File.WriteAllBytes(String.Format("{0}\{1}\{2}-{3}-{4}\{5}.xml", path, item.serieNfce, item.data.Day, item.data.Month, item.data.Year, item.chave), item.xml)

                            ElseIf item.arquivo.Trim.Length > 0 AndAlso File.Exists(DiretorioAplicativo() & String.Format("\nfce\envio\concretizadas\PROT-{0}", Mid(item.arquivo, item.arquivo.LastIndexOf("\") + 2))) Then
                                File.Copy(DiretorioAplicativo() & String.Format("\nfce\envio\concretizadas\PROT-{0}", Mid(item.arquivo, item.arquivo.LastIndexOf("\") + 2)), String.Format("{0}\{1}\{2}-{3}-{4}\{5}.xml", path, item.serieNfce, item.data.Day, item.data.Month, item.data.Year, item.chave), True)

                            ElseIf File.Exists(DiretorioAplicativo() & String.Format("\nfce\envio\concretizadas\PROT-{0}-{1}-{2}.XML", item.idNfce.ToString, completa(item.serieNfce, "0", 3, "L"), item.numNfce)) Then
                                File.Copy(DiretorioAplicativo() & String.Format("\nfce\envio\concretizadas\PROT-{0}-{1}-{2}.XML", item.idNfce.ToString, completa(item.serieNfce, "0", 3, "L"), item.numNfce), String.Format("{0}\{1}\{2}-{3}-{4}\{5}.xml", path, item.serieNfce, item.data.Day, item.data.Month, item.data.Year, item.chave), True)
                            End If


                        End If

                        ' Called once per record, including records for which no XML source was
                        ' found, so the bar still reaches Maximum.
                        BackgroundWorker1.ReportProgress(100)

                    Next
                    ' Built from the same range as the export folder, so exporting the same range
                    ' again targets the same zip file.
                    Dim zip = String.Format("xmls_{0}-{1}-{2}_{3}-{4}-{5}.zip", e.Argument.dataInicial.Day, e.Argument.dataInicial.Month, e.Argument.dataInicial.Year, e.Argument.dataFinal.Day, e.Argument.dataFinal.Month, e.Argument.dataFinal.Year)
                    Dim pathz As String = String.Format("{0}\{1}", e.Argument.path, zip)
                    ' The zip goes into the chosen folder beside the export folder, not inside it,
                    ' so it never contains itself. A zip left by an earlier export of the same
                    ' range is replaced.
                    If File.Exists(pathz) Then File.Delete(pathz)
                    ' Zips everything under the export folder, including leftovers from earlier
                    ' runs of the same range.
                    ZipFile.CreateFromDirectory(path, pathz)
                    MsgBox("Xmls exportados com sucesso", vbInformation)
                    ' These message boxes and the InputBox are shown from inside DoWork, so the
                    ' form stays disabled until the user answers them.
                    If MsgBox("Deseja encaminhar Xmls por email?", vbYesNo) = MsgBoxResult.Yes Then
                        ' InputBox returns an empty string when cancelled, and the check below
                        ' treats that the same as a blank entry.
                        Dim email = InputBox("Informe o endereço de email.", "", "", False, "")
                        If email.Trim.Length > 0 Then
                            Dim ebll As New EmailBll
                            Dim emailcol As New MailAddressCollection
                            ' MailAddressCollection.Add parses the string and accepts several
                            ' comma-separated addresses. An unparsable entry throws, which is
                            ' reported by the catch at 170 as an export error even though the zip
                            ' already exists.
                            emailcol.Add(email)
                            ' Using disposes the attachment after Enviar returns, which releases
                            ' the stream held on the zip file.
                            Using att As New Attachment(pathz)
                                Dim atts As New List(Of Attachment) From {att}
                                ' The subject gives the range in the short date format, so the
                                ' final date shows without its 23:59:59 time.
                                ebll.Enviar(emailcol, "Segue os arquivos em anexo.", "Arquivos xmls NFC-e periodo " & FormatDateTime(e.Argument.dataInicial, DateFormat.ShortDate) & " - " & FormatDateTime(e.Argument.dataFinal, DateFormat.ShortDate), atts, False, "")

                            End Using
                            MsgBox("Email enviado com sucesso.", vbInformation)
                        End If

                    End If
                Else
                    ' An empty result creates no folder and no zip.
                    MsgBox("Não foram encontrados registros nesse periodo", vbExclamation)
                End If

            Catch ex As Exception
                ' Any failure stops the loop where it happened. Folders and files already written
                ' stay on disk, and no zip is built unless the failure came after 148.
                MsgBox("Erro ao exportar arquivos. Detalhes: " & ex.Message, vbCritical)
            End Try
        Else
            Try
                ' Same flow as the other branch, but grouped by month and, when chosen, by CNPJ
                ' instead of series.
                Dim lista As List(Of NFCeType) = bllnfce.selecionaNfceExportXML(e.Argument.dataInicial, e.Argument.dataFinal, e.Argument.serie)
                If lista.Count > 0 Then
                    Me.Invoke(Sub(x)
                                  progressBar.Value = 0
                                  progressBar.Maximum = x
                              End Sub, lista.Count)
                    path = String.Format("{0}\xmls_{1}-{2}-{3}_{4}-{5}-{6}", e.Argument.path,
                                         e.Argument.dataInicial.Day,
                                         e.Argument.dataInicial.Month,
                                         e.Argument.dataInicial.Year,
                                         e.Argument.dataFinal.Day,
                                         e.Argument.dataFinal.Month,
                                         e.Argument.dataFinal.Year)
                    If Not Directory.Exists(path) Then
                        Directory.CreateDirectory(path)
                    End If

                    For Each item As NFCeType In lista
                        ' With CNPJ grouping, each record's cnpjAuxiliar names its folder. A blank
                        ' value falls back to the CNPJ of empresaGlobal, so those records share
                        ' the company's folder.
                        If separaporcnpj Then
                            nomepasta = item.cnpjAuxiliar
                            If nomepasta.Trim = "" Then
                                nomepasta = empresaGlobal.cnpj
                            End If
                        Else
                            ' Without CNPJ grouping the series is the top folder, as in the other
                            ' branch.
                            nomepasta = item.serieNfce
                        End If
                        If Not Directory.Exists(String.Format("{0}\{1}", path, nomepasta)) Then
                            Directory.CreateDirectory(String.Format("{0}\{1}", path, nomepasta))
                        End If

                        ' Month folder named Month-Year, unpadded, so month 3 becomes 3-<year> and
                        ' holds every day of that month.
                        If Not Directory.Exists(String.Format("{0}\{1}\{2}-{3}", path, nomepasta, item.data.Month, item.data.Year)) Then
                            Directory.CreateDirectory(String.Format("{0}\{1}\{2}-{3}", path, nomepasta, item.data.Month, item.data.Year))
                        End If

                        ' Same cancellation test as at 97, with canceladas placed under the month
                        ' folder.
                        If item.statusCancelamento = "S" Or (Not IsNothing(item.xmlCancelado) AndAlso item.xmlCancelado.Length > 0) Then
                            If Not Directory.Exists(String.Format("{0}\{1}\{2}-{3}\canceladas", path, nomepasta, item.data.Month, item.data.Year)) Then
                                Directory.CreateDirectory(String.Format("{0}\{1}\{2}-{3}\canceladas", path, nomepasta, item.data.Month, item.data.Year))
                            End If
                            If Not IsNothing(item.xml) AndAlso item.xml.Length > 0 Then
                                File.WriteAllBytes(String.Format("{0}\{1}\{2}-{3}\canceladas\{4}.xml", path, nomepasta, item.data.Month, item.data.Year, item.chave), item.xml)

                            ElseIf item.arquivo.Trim.Length > 0 AndAlso File.Exists(DiretorioAplicativo() & String.Format("\nfce\envio\concretizadas\PROT-{0}", Mid(item.arquivo, item.arquivo.LastIndexOf("\") + 2))) Then
                                File.Copy(DiretorioAplicativo() & String.Format("\nfce\envio\concretizadas\PROT-{0}", Mid(item.arquivo, item.arquivo.LastIndexOf("\") + 2)), String.Format("{0}\{1}\{2}-{3}\canceladas\{4}.xml", path, nomepasta, item.data.Month, item.data.Year, item.chave), True)

                            ElseIf File.Exists(DiretorioAplicativo() & String.Format("\nfce\envio\concretizadas\PROT-{0}-{1}-{2}.XML", item.idNfce.ToString, completa(item.serieNfce, "0", 3, "L"), item.numNfce)) Then
                                File.Copy(DiretorioAplicativo() & String.Format("\nfce\envio\concretizadas\PROT-{0}-{1}-{2}.XML", item.idNfce.ToString, completa(item.serieNfce, "0", 3, "L"), item.numNfce), String.Format("{0}\{1}\{2}-{3}\canceladas\{4}.xml", path, nomepasta, item.data.Month, item.data.Year, item.chave), True)
                            End If

                            If Not IsNothing(item.xmlCancelado) AndAlso item.xmlCancelado.Length > 0 Then
                                File.WriteAllBytes(String.Format("{0}\{1}\{2}-{3}\canceladas\CANC-{4}.xml", path, nomepasta, item.data.Month, item.data.Year, item.chave), item.xmlCancelado)
                            Else
                                ' Same three-digit series plus number lookup as at 119.
                                If File.Exists(DiretorioAplicativo() & String.Format("\NFCE\CANCELAMENTO\CANC-NFCE-{0}.XML", Strings.Right(New String("0", 3) & item.serieNfce.ToString, 3) & item.numNfce)) Then
                                    File.Copy(DiretorioAplicativo() & String.Format("\NFCE\CANCELAMENTO\CANC-NFCE-{0}.XML", Strings.Right(New String("0", 3) & item.serieNfce.ToString, 3) & item.numNfce), String.Format("{0}\{1}\{2}-{3}\canceladas\CANC-{4}.xml", path, nomepasta, item.data.Month, item.data.Year, item.chave), True)
                                End If

                            End If

                        Else
                            ' Same source order as the other branch: stored bytes, then the PROT-
                            ' file named from arquivo, then the PROT- file named from idNfce,
                            ' series and number.
                            If Not IsNothing(item.xml) AndAlso item.xml.Length > 0 Then
                                File.WriteAllBytes(String.Format("{0}\{1}\{2}-{3}\{4}.xml", path, nomepasta, item.data.Month, item.data.Year, item.chave), item.xml)

                            ElseIf item.arquivo.Trim.Length > 0 AndAlso File.Exists(DiretorioAplicativo() & String.Format("\nfce\envio\concretizadas\PROT-{0}", Mid(item.arquivo, item.arquivo.LastIndexOf("\") + 2))) Then
                                File.Copy(DiretorioAplicativo() & String.Format("\nfce\envio\concretizadas\PROT-{0}", Mid(item.arquivo, item.arquivo.LastIndexOf("\") + 2)), String.Format("{0}\{1}\{2}-{3}\{4}.xml", path, nomepasta, item.data.Month, item.data.Year, item.chave), True)

                            ElseIf File.Exists(DiretorioAplicativo() & String.Format("\nfce\envio\concretizadas\PROT-{0}-{1}-{2}.XML", item.idNfce.ToString, completa(item.serieNfce, "0", 3, "L"), item.numNfce)) Then
                                File.Copy(DiretorioAplicativo() & String.Format("\nfce\envio\concretizadas\PROT-{0}-{1}-{2}.XML", item.idNfce.ToString, completa(item.serieNfce, "0", 3, "L"), item.numNfce), String.Format("{0}\{1}\{2}-{3}\{4}.xml", path, nomepasta, item.data.Month, item.data.Year, item.chave), True)
                            End If
                        End If

                        ' One step per record regardless of outcome, matching the Maximum set at
                        ' 178.
                        BackgroundWorker1.ReportProgress(100)

                    Next
                    Dim zip = String.Format("xmls_{0}-{1}-{2}_{3}-{4}-{5}.zip", e.Argument.dataInicial.Day, e.Argument.dataInicial.Month, e.Argument.dataInicial.Year, e.Argument.dataFinal.Day, e.Argument.dataFinal.Month, e.Argument.dataFinal.Year)
                    Dim pathz As String = String.Format("{0}\{1}", e.Argument.path, zip)
                    ' CreateFromDirectory throws if the target already exists, so any earlier zip
                    ' is deleted first.
                    If File.Exists(pathz) Then File.Delete(pathz)
                    ZipFile.CreateFromDirectory(path, pathz)
                    MsgBox("Xmls exportados com sucesso", vbInformation)
                    If MsgBox("Deseja encaminhar Xmls por email?", vbYesNo) = MsgBoxResult.Yes Then
                        Dim email = InputBox("Informe o endereço de email.", "", "", False, "")
                        ' A blank or cancelled entry skips sending without any message, and the
                        ' export itself has already finished.
                        If email.Trim.Length > 0 Then
                            Dim ebll As New EmailBll
                            Dim emailcol As New MailAddressCollection
                            emailcol.Add(email)
                            Using att As New Attachment(pathz)
                                Dim atts As New List(Of Attachment) From {att}
                                ebll.Enviar(emailcol, "Segue os arquivos em anexo.", "Arquivos xmls NFC-e periodo " & FormatDateTime(e.Argument.dataInicial, DateFormat.ShortDate) & " - " & FormatDateTime(e.Argument.dataFinal, DateFormat.ShortDate), atts, False, "")

                            End Using
                            MsgBox("Email enviado com sucesso.", vbInformation)
                        End If

                    End If
                Else
                    MsgBox("Não foram encontrados registros nesse periodo", vbExclamation)
                End If

            Catch ex As Exception
                ' Same reporting as at 170: partial output stays on disk and RunWorkerCompleted
                ' still re-enables the form.
                MsgBox("Erro ao exportar arquivos. Detalhes: " & ex.Message, vbCritical)
            End Try
        End If


    End Sub

    Private Sub txtPath_TextChanged(sender As Object, e As EventArgs) Handles txtPath.TextChanged

    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub
End Class

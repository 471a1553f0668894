' Edits the NFC-e settings for a main store and two extra stores, which are kept in the shared
' empresaGlobal and configGlobal objects. On load the form copies those objects into its controls
' and looks up the saved main certificate in the current user's personal store. The pick buttons
' fill in certificate subject names, and only the main pick also replaces the certificate
' collection that saving signs with. Saving asks for a restricted password and checks series,
' numbers and wait time. It refuses a main series used by another machine, writes the form back
' into both shared objects, records a change of contingency mode, and persists them through empBLL
' and then configBLL.
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports NFCeTaltatix.ModuleNFCe
Imports utilitarios.funcoes
Public Class frmConfiguracao

    Dim empBLL As New BLL.empresaBLL
    Dim configBLL As New BLL.ConfigBLL
    ''' <summary>
    ''' Starts empty. It is filled either by the load-time lookup of the saved subject name or by a
    ''' main-certificate pick, and Save assigns its first item as the signing certificate.
    ''' </summary>
    Dim scollection As New X509Certificates.X509Certificate2Collection
    Private Sub frmConfiguracao_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' With no saved subject name, scollection stays empty, so Save reports a certificate
        ' problem unless the main certificate is picked again.
        If empresaGlobal.certificado.Trim.Length > 0 Then

            Dim store As New X509Certificates.X509Store
            Dim collectionfiltrada As New X509Certificates.X509Certificate2Collection
            Dim retorno As New X509Certificates.X509Certificate2Collection
            store = New X509Certificates.X509Store("MY", X509Certificates.StoreLocation.CurrentUser)
            store.Open(OpenFlags.OpenExistingOnly)
            retorno = store.Certificates
            ' Narrows the store in three steps: valid at this moment, with the digital-signature
            ' key usage, then the exact saved subject name. Because validOnly is True, each Find
            ' also drops certificates that fail validation.
            collectionfiltrada = retorno.Find(X509FindType.FindByTimeValid, DateTime.Now, True)
            collectionfiltrada = collectionfiltrada.Find(X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, True)
            scollection = collectionfiltrada.Find(X509FindType.FindBySubjectDistinguishedName, empresaGlobal.certificado, True)
            txtCertificado.Text = empresaGlobal.certificado

        End If

        lblrazao.Text = empresaGlobal.nome.ToUpper
        txtSerie.Text = empresaGlobal.serieNFCe
        txtNroNFce.Text = empresaGlobal.numNFCe
        txtIdToken.Text = configGlobal.cIdTokenNFCe
        txtTokenCSC.Text = configGlobal.CSCNFce

        txtCertificadoAux.Text = empresaGlobal.certificadoAux
        txtSerieAux.Text = empresaGlobal.serieNFCeAux
        txtNroNfceAux.Text = empresaGlobal.numNfceAux
        txtIdTokenAux.Text = configGlobal.cIdTokenNFCeAux
        txtTokenCSCAux.Text = configGlobal.CSCNFceAux

        txtCertificadoAux3.Text = empresaGlobal.certificadoaux3
        txtSerieAux3.Text = empresaGlobal.serieNFCeAux3
        txtNroNfceAux3.Text = empresaGlobal.numNFCeaux3
        txtIdTokenAux3.Text = configGlobal.cIdTokenNFCeAux3
        txtTokenCSCAux3.Text = configGlobal.CSCNFceAux3

        ' Stored "1" selects index 0, and any other value selects index 1. Save maps index 0 back
        ' to "1" and everything else to "2".
        cmbAmbiente.SelectedIndex = IIf(configGlobal.tpAmbNFCe = "1", 0, 1)
        cmbTempoEspera.Text = configGlobal.tempEsperaCnsultNfce
        ' Stored "S" shows "Contingência". Save compares the upper-cased text with "CONTINGÊNCIA"
        ' to decide the new flag.
        cmbEmissao.Text = IIf(empresaGlobal.emContingencia = "S", "Contingência", "Normal")
        ckHabilitaNFCe.Checked = IIf(empresaGlobal.NFCE = "S", True, False)
        ckEnvioXml.Checked = IIf(configGlobal.EnvioXmlNFCE = "S", True, False)
        ' This checkbox reads and writes configGlobal.naoImprimirCfe.
        chkEmailNFCe.Checked = IIf(configGlobal.naoImprimirCfe = "S", True, False)

    End Sub

    Private Sub btnSelecionar_Click(sender As Object, e As EventArgs) Handles btnSelecionar.Click

        ' Passes True so that the chosen certificate also replaces scollection, not just the text
        ' box.
        Dim certificado = selecionaNomeCertificado(True)

        If certificado.Trim.Length > 0 Then
            txtCertificado.Text = certificado
        Else
            MsgBox("Nenhum certificado selecionado.", MsgBoxStyle.Exclamation)
        End If

    End Sub

    ''' <summary>
    ''' Opens the current user's personal store, filters it to valid signing certificates and shows
    ''' the picker. Returns the chosen subject DN, or "" when the picker is cancelled. Only a
    ''' certificate picked for the main store (principal) replaces scollection, which Save signs with.
    ''' </summary>
    Private Function selecionaNomeCertificado(Optional principal As Boolean = False) As String

        Dim store As New X509Certificates.X509Store
        Dim collectionfiltrada As New X509Certificates.X509Certificate2Collection
        Dim retorno As New X509Certificates.X509Certificate2Collection
        Dim certificado = ""
        store = New System.Security.Cryptography.X509Certificates.X509Store("MY", System.Security.Cryptography.X509Certificates.StoreLocation.CurrentUser)
        store.Open(System.Security.Cryptography.X509Certificates.OpenFlags.OpenExistingOnly)
        retorno = store.Certificates
        collectionfiltrada = retorno.Find(X509FindType.FindByTimeValid, DateTime.Now, True)
        collectionfiltrada = collectionfiltrada.Find(X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, True)
        ' SingleSelection allows at most one certificate. A cancelled dialog gives an empty
        ' collection, so the function returns "".
        Dim selecionados = X509Certificates.X509Certificate2UI.SelectFromCollection(collectionfiltrada, "Certificados Digitais disponíveis", "Selecione o certificado digital para uso no aplicativo", X509Certificates.X509SelectionFlag.SingleSelection)

        Try

            If selecionados.Count > 0 Then
                certificado = selecionados(0).SubjectName.Name
                ' An auxiliary pick (principal False) returns only the subject name, so no
                ' certificate object is kept for those stores.
                If principal Then scollection = selecionados
            End If

            Return certificado

        Catch ex As Exception

            Throw New System.Exception("Erro ao selecionar certificado. Detalhes: " & ex.Message)

        End Try


    End Function



    Private Sub BtnSalvar_Click(sender As Object, e As EventArgs) Handles btnSalvar.Click
        Dim ocertificado As New X509Certificate2

        ' Contingency for SP is refused before the password prompt and before anything is changed.
        If cmbEmissao.Text = "Contingência" AndAlso empresaGlobal.estado = "SP" Then
            MsgBox("UF não permitida emissão em Contingência!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Try
            ' The password comes from an InputBox whose default text is "*". A cancelled box
            ' yields "", which is passed to the validator like any other input.
            If isvalid_senhaSuperRestrita(InputBox("Senha Super Restrita", "*"), empresaGlobal.cnpj) Then

                If txtCertificado.Text.Trim.Length > 0 Then
                    ' scollection holds the load-time match or the main store's last pick. A failed
                    ' certificate step only shows a message, and the save goes on.
                    If scollection.Count > 0 Then

                        empresaGlobal.certificado = txtCertificado.Text

                        ocertificado = scollection(0)

                        assinar.ocertificadoGlobal = ocertificado

                    Else
                        MsgBox("Problemas ao selecionar Certificado")
                    End If
                Else
                    MsgBox("Nenhum certificado selecionado")
                End If

                ' Blank auxiliary fields become "0" so that the IsNumeric checks below pass and
                ' the later difference checks get a number.
                If txtSerieAux.Text.Trim = "" Then
                    txtSerieAux.Text = "0"
                End If

                If txtNroNfceAux.Text.Trim = "" Then
                    txtNroNfceAux.Text = "0"
                End If

                If txtNroNfceAux3.Text.Trim = "" Then
                    txtNroNfceAux3.Text = "0"
                End If

                If Not IsNumeric(txtSerieAux.Text) Then
                    MsgBox("Serie auxiliar inválida.", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If

                If Not IsNumeric(txtNroNfceAux.Text) Or Not IsNumeric(txtNroNfceAux3.Text) Then
                    MsgBox("Numero NFC-e auxiliar inválido.", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If

                ' AndAlso stops at the first failing IsNumeric, so the implicit text-to-number
                ' comparisons only run on numeric text. The main series must be 0 or more, the
                ' number above 0, the token ID numeric and the CSC not blank.
                If IsNumeric(txtSerie.Text) AndAlso IsNumeric(txtNroNFce.Text) AndAlso txtSerie.Text >= 0 AndAlso txtNroNFce.Text > 0 AndAlso IsNumeric(txtIdToken.Text) AndAlso txtTokenCSC.Text.Trim.Length > 0 Then
                    ' The wait time must be a number from 3 to 20 inclusive: "2" is rejected and
                    ' "20" is accepted.
                    If IsNumeric(cmbTempoEspera.Text) AndAlso (cmbTempoEspera.Text >= 3 AndAlso cmbTempoEspera.Text <= 20) Then

                        ' Checked only when the series is unchanged and a number was already
                        ' stored. For example, stored 100 and typed 103 gives a difference of 3,
                        ' which is refused, while 102 passes. If the series changes, any number is
                        ' accepted.
                        If NFCeTaltatix.ModuleNFCe.empresaGlobal.serieNFCe = txtSerie.Text AndAlso
                            NFCeTaltatix.ModuleNFCe.empresaGlobal.numNFCe > 0 AndAlso
                            Math.Abs(txtNroNFce.Text - NFCeTaltatix.ModuleNFCe.empresaGlobal.numNFCe) > 2 Then

                            MsgBox("O Nro NFC-e avançou/retroagiu mais que o permitido, operação não realizada.", MsgBoxStyle.Exclamation)
                            Exit Sub
                        End If

                        If NFCeTaltatix.ModuleNFCe.empresaGlobal.serieNFCeAux = txtSerieAux.Text AndAlso
                            NFCeTaltatix.ModuleNFCe.empresaGlobal.numNfceAux > 0 AndAlso
                            Math.Abs(txtNroNfceAux.Text - NFCeTaltatix.ModuleNFCe.empresaGlobal.numNfceAux) > 2 Then

                            MsgBox("O Nro NFC-e Aux avançou/retroagiu mais que o permitido, operação não realizada.", MsgBoxStyle.Exclamation)
                            Exit Sub
                        End If

                        ' The same two-step limit for the second extra store, whose blank number
                        ' was also turned into "0" above.
                        If NFCeTaltatix.ModuleNFCe.empresaGlobal.serieNFCeAux3 = txtSerieAux3.Text AndAlso
                            NFCeTaltatix.ModuleNFCe.empresaGlobal.numNFCeaux3 > 0 AndAlso
                            Math.Abs(txtNroNfceAux3.Text - NFCeTaltatix.ModuleNFCe.empresaGlobal.numNFCeaux3) > 2 Then

                            MsgBox("O Nro NFC-e Aux 3 avançou/retroagiu mais que o permitido, operação não realizada.", MsgBoxStyle.Exclamation)
                            Exit Sub
                        End If

                        ' Gets the machines registered with the typed main series and drops this
                        ' machine's own nromaquina. Any machine left means the series is taken,
                        ' and the save stops before anything is written.
                        Dim listaExistente = empBLL.selecionarEmpresasSerieNfce(txtSerie.Text)

                        Dim filtrados = (From s In listaExistente Where s <> NFCeTaltatix.ModuleNFCe.empresaGlobal.nromaquina).ToList()

                        If Not IsNothing(filtrados) AndAlso filtrados.Count > 0 Then
                            MsgBox("O numero de serie: " & txtSerie.Text & " já está sendo utilizado pela maquina: " & filtrados.First & vbNewLine & "Operação encerrada")
                            Exit Sub
                        End If

                        ' From here the shared empresaGlobal is changed in memory first. If a
                        ' later call throws, the catch only shows a message and these in-memory
                        ' values stay changed.
                        NFCeTaltatix.ModuleNFCe.empresaGlobal.NFCE = IIf(ckHabilitaNFCe.Checked, "S", "N")
                        NFCeTaltatix.ModuleNFCe.empresaGlobal.serieNFCe = txtSerie.Text
                        NFCeTaltatix.ModuleNFCe.empresaGlobal.numNFCe = txtNroNFce.Text
                        NFCeTaltatix.ModuleNFCe.empresaGlobal.serieNFCeAux = txtSerieAux.Text
                        NFCeTaltatix.ModuleNFCe.empresaGlobal.numNfceAux = txtNroNfceAux.Text
                        NFCeTaltatix.ModuleNFCe.empresaGlobal.certificadoAux = txtCertificadoAux.Text
                        NFCeTaltatix.ModuleNFCe.empresaGlobal.serieNFCeAux3 = txtSerieAux3.Text
                        NFCeTaltatix.ModuleNFCe.empresaGlobal.numNFCeaux3 = txtNroNfceAux3.Text
                        NFCeTaltatix.ModuleNFCe.empresaGlobal.certificadoaux3 = txtCertificadoAux3.Text

                        ' Records the value of ModuleNFCe.Mac with the company settings on each
                        ' successful save.
                        NFCeTaltatix.ModuleNFCe.empresaGlobal.macAddressNfceTaltatix = NFCeTaltatix.ModuleNFCe.Mac

                        ' Acts only when the mode actually changes. A reason is asked for only
                        ' when going from normal into contingency, and leaving contingency logs
                        ' "N" with an empty reason. The entry date is reset in either direction.
                        If NFCeTaltatix.ModuleNFCe.empresaGlobal.emContingencia <> IIf(cmbEmissao.Text.ToUpper = "CONTINGÊNCIA", "S", "N") Then
                            Dim xmotivo = ""
                            If NFCeTaltatix.ModuleNFCe.empresaGlobal.emContingencia = "N" AndAlso cmbEmissao.Text.ToUpper = "CONTINGÊNCIA" Then
                                xmotivo = InputBox("Qual o motivo da entrada em contingência?")
                            End If
                            Dim ObjNFCeBLL = New BLL.NFCeBLL(NFCeTaltatix.ModuleNFCe.empresaGlobal)
                            ObjNFCeBLL.insereLogContingencia(
                                           IIf(cmbEmissao.Text.ToUpper = "CONTINGÊNCIA", "E", "N"),
                                           NFCeTaltatix.ModuleNFCe.empresaGlobal.nromaquina,
                                           xmotivo
                                       )
                            NFCeTaltatix.ModuleNFCe.empresaGlobal.emContingencia = IIf(cmbEmissao.Text.ToUpper = "CONTINGÊNCIA", "S", "N")
                            NFCeTaltatix.ModuleNFCe.empresaGlobal.dataEntradaContingencia = Now
                        End If

                        ' Persists the company settings before the configuration settings. An
                        ' exception here skips the configuration update entirely.
                        empBLL.atualizar(NFCeTaltatix.ModuleNFCe.empresaGlobal)

                        'atualiza tabela configuracao
                        NFCeTaltatix.configGlobal.naoImprimirCfe = If(chkEmailNFCe.Checked, "S", "N")
                        ' Index 0 is stored as "1" and index 1 as "2", the reverse of the mapping
                        ' used on load.
                        NFCeTaltatix.configGlobal.tpAmbNFCe = IIf(cmbAmbiente.SelectedIndex = 0, "1", "2")
                        NFCeTaltatix.configGlobal.cIdTokenNFCe = txtIdToken.Text
                        NFCeTaltatix.configGlobal.CSCNFce = txtTokenCSC.Text
                        NFCeTaltatix.configGlobal.cIdTokenNFCeAux = txtIdTokenAux.Text
                        NFCeTaltatix.configGlobal.CSCNFceAux = txtTokenCSCAux.Text
                        NFCeTaltatix.configGlobal.cIdTokenNFCeAux3 = txtIdTokenAux3.Text
                        NFCeTaltatix.configGlobal.CSCNFceAux3 = txtTokenCSCAux3.Text
                        NFCeTaltatix.configGlobal.tempEsperaCnsultNfce = cmbTempoEspera.Text
                        NFCeTaltatix.configGlobal.EnvioXmlNFCE = IIf(ckEnvioXml.Checked, "S", "N")
                        ' Stores the token, CSC, environment, wait-time and XML-sending settings
                        ' for all three stores in one call.
                        configBLL.atualizarConfig_InfNFCe_SAT(NFCeTaltatix.configGlobal)
                        ' Writes the new mode and main number to the console and to the log file,
                        ' and does this only after both saves succeed.
                        log("Em Contingencia: " & IIf(cmbEmissao.Text.ToUpper = "CONTINGÊNCIA", "S", "N"))
                        log("Num NFce: " & txtNroNFce.Text)

                        MsgBox("Configuração realizada com sucesso")
                        Me.Close()
                    Else
                        MsgBox("O tempo de espera deve ser de 3 a 20 segundos", MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                Else
                    MsgBox("Informações inválidas, verifique")
                    Exit Sub
                End If
            Else
                MsgBox("Senha inválida")
            End If
        Catch ex As Exception
            MsgBox("Erro ao salvar configuração. Detalhes: " & ex.Message)
        End Try

    End Sub

    Private Sub btnSelecionarAux_Click(sender As Object, e As EventArgs) Handles btnSelecionarAux.Click
        Dim certificado = selecionaNomeCertificado()

        If certificado.Trim.Length > 0 Then
            txtCertificadoAux.Text = certificado
        Else
            MsgBox("Nenhum certificado selecionado.", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub txtNroNFce_LostFocus(sender As Object, e As EventArgs) Handles txtNroNFce.LostFocus

    End Sub

    ''' <summary>
    ''' Appends one line per call to logNfce.txt in the application directory, with the formatted
    ''' current time and the message separated by a tab. Using closes the file after each write.
    ''' </summary>
    Private Sub log(msg As String)
        Console.WriteLine(msg)

        Using arquivo As New System.IO.StreamWriter(BLL.funcoes.DiretorioAplicativo & "\logNfce.txt", True)
            arquivo.WriteLine(FormatDateTime(Now) & vbTab & msg)
        End Using
    End Sub

    Private Sub btnSelCertificaAuxiliar3_Click(sender As Object, e As EventArgs) Handles btnSelCertificaAuxiliar3.Click
        Dim certificado = selecionaNomeCertificado()

        If certificado.Trim.Length > 0 Then
            txtCertificadoAux3.Text = certificado
        Else
            MsgBox("Nenhum certificado selecionado.", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub btnCadLojaAux2_Click(sender As Object, e As EventArgs) Handles btnCadLojaAux2.Click
        cadLojaAuxiliar()
    End Sub

    Private Sub btnCadLojaaux3_Click(sender As Object, e As EventArgs) Handles btnCadLojaaux3.Click
        cadLojaAuxiliar()
    End Sub
    ''' <summary>
    ''' The store number comes from the selected tab, not from the button that was pressed: tab
    ''' index 1 opens store 2 and any other tab opens store 3. The dialog is modal with this form as
    ''' owner.
    ''' </summary>
    Sub cadLojaAuxiliar()
        Dim qualLoja As Integer = 0
        Try

            If TabControl1.SelectedIndex = 1 Then
                qualLoja = 2
            Else
                qualLoja = 3
            End If

            Dim f As New frmCadLoja(qualLoja)
            f.ShowDialog(Me)

        Catch ex As Exception
            MsgBox("Erro:" + ex.Message)
        End Try
    End Sub
End Class

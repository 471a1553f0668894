' A Windows form edits the details of one auxiliary store, chosen by the number given to the
' constructor. Loading fills the text boxes from the record returned by lojaBLL.selecionaLoja,
' reading either the unsuffixed Aux fields or the Aux3 fields. Saving copies the boxes into the
' form's lojaType and passes it, with the same number, to gravarLojaAuxiliar.
Imports Types
Imports BLL

Public Class frmCadLoja
    Dim loja As New lojaType
    Dim numeroLojaAuxiliar As Integer = 0
    Sub New(ByVal numloja As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        numeroLojaAuxiliar = numloja
        carregarloja()
    End Sub

    Private Sub btnGravar_Click(sender As Object, e As EventArgs) Handles btnGravar.Click
        Dim bll As New lojaBLL

        Try

            loja.NomeAux = txtNomeFantasia.Text
            ' Dots, dashes and slashes are removed, so a masked CNPJ such as 12.345.678/0001-90 is
            ' stored as 12345678000190.
            loja.CNPJAUX = TxtCnpj.Text.Trim.Replace(".", "").Replace("-", "").Replace("/", "")
            ' The same stripping turns a CEP such as 01234-567 into 01234567.
            loja.CEPAUX = txtCep.Text.Trim.Replace(".", "").Replace("-", "").Replace("/", "")
            loja.IEAux = txtInsEstadual.Text
            loja.BairroAux = TxtBairro.Text
            loja.UFAux = txtUf.Text
            loja.CidadeAux = txtCidade.Text
            loja.EnderecoAux = txtEndereco.Text
            loja.NumeroAux = txtNumero.Text
            loja.CodMunicAux = txtCodMunic.Text
            loja.FoneAux = txtFone.Text

            ' On False no message is shown and the form stays open; any exception from saving goes
            ' to the Catch below.
            If bll.gravarLojaAuxiliar(numeroLojaAuxiliar, loja) = True Then
                MsgBox("Loja salva com sucesso.")
                Me.Close()
            End If

        Catch ex As Exception
            MsgBox("Erro não foi possivel gravar loja detalhes: " + ex.Message)
        End Try

    End Sub

    Private Sub carregarloja()
        Dim bll As New lojaBLL
        Dim lojaa As New lojaType
        Try

            lojaa = bll.selecionaLoja()

            ' Only 2 selects the unsuffixed fields; any other value, including 3 or 0, loads the
            ' Aux3 set.
            If numeroLojaAuxiliar = 2 Then

                With lojaa

                    txtNomeFantasia.Text = .NomeAux
                    TxtCnpj.Text = .CNPJAUX
                    txtCep.Text = .CEPAUX
                    txtInsEstadual.Text = .IEAux
                    TxtBairro.Text = .BairroAux
                    txtUf.Text = .UFAux
                    txtCidade.Text = .CidadeAux
                    txtEndereco.Text = .EnderecoAux
                    txtNumero.Text = .NumeroAux
                    txtCodMunic.Text = .CodMunicAux
                    txtFone.Text = .FoneAux

                End With

            Else

                With lojaa

                    txtNomeFantasia.Text = .NomeAux3
                    TxtCnpj.Text = .CNPJAUX3
                    txtCep.Text = .CEPAUX3
                    txtInsEstadual.Text = .IEAux3
                    TxtBairro.Text = .BairroAux3
                    txtUf.Text = .UFAux3
                    txtCidade.Text = .CidadeAux3
                    txtEndereco.Text = .EnderecoAux3
                    txtNumero.Text = .NumeroAux3
                    txtCodMunic.Text = .CodMunicAux3
                    txtFone.Text = .FoneAux3

                End With
            End If

        Catch ex As Exception
            ' On failure the boxes keep whatever they already held and the form still opens.
            MsgBox("Não foi possivel carregar loja.")
        End Try
    End Sub

End Class

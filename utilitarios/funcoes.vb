Public Module funcoes

    ''' <summary>
    ''' Pasta do programa, sem a barra final; os chamadores acrescentam "\nfce\...".
    ''' </summary>
    Public Function DiretorioAplicativo() As String
        Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
    End Function

    ''' <summary>
    ''' Pede um texto numa janela. Com caracterSenha o texto digitado fica oculto. Cancelar
    ''' devolve "".
    ''' </summary>
    Public Function InputBox(pergunta As String, Optional caracterSenha As String = "", Optional valorPadrao As String = "", Optional somenteNumeros As Boolean = False, Optional titulo As String = "") As String
        Using frm As New Form, lbl As New Label, txt As New TextBox, ok As New Button, cancela As New Button
            frm.Text = titulo
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.ClientSize = New Size(360, 110)
            frm.MinimizeBox = False
            frm.MaximizeBox = False
            lbl.SetBounds(10, 10, 340, 20)
            lbl.Text = pergunta
            txt.SetBounds(10, 38, 340, 20)
            txt.Text = valorPadrao
            If caracterSenha.Length > 0 Then txt.PasswordChar = caracterSenha(0)
            If somenteNumeros Then AddHandler txt.KeyPress, Sub(s, e) e.Handled = Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar))
            ok.SetBounds(194, 72, 75, 26)
            ok.Text = "OK"
            ok.DialogResult = DialogResult.OK
            cancela.SetBounds(275, 72, 75, 26)
            cancela.Text = "Cancelar"
            cancela.DialogResult = DialogResult.Cancel
            frm.Controls.AddRange(New Control() {lbl, txt, ok, cancela})
            frm.AcceptButton = ok
            frm.CancelButton = cancela
            Return If(frm.ShowDialog() = DialogResult.OK, txt.Text, "")
        End Using
    End Function

    ''' <summary>
    ''' Senha super restrita do fornecedor, derivada do CNPJ da empresa. A regra do fornecedor
    ''' não faz parte deste programa: nenhuma senha é aceita aqui.
    ''' </summary>
    Public Function isvalid_senhaSuperRestrita(senha As String, cnpj As String) As Boolean
        Return False
    End Function

End Module

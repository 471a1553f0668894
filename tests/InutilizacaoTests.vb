Imports System.Windows.Forms

''' <summary>
''' A aba Inutilização no início: cbxCnpj preenchido como no Load lista as faixas gravadas na
''' grade ainda não mostrada (carregaInutilizacoes, sem célula atual).
''' </summary>
Public Class InutilizacaoTests
    <Fact>
    Public Sub InicioListaAsFaixasGravadasComAAbaFechada()
        Banco.Recriar()
        Dim empresa = New empresaBLL().selecionaempresa(1)
        GetType(frmPrincipal).Assembly.GetType("NFCeTaltatix.ModuleNFCe").GetField("empresaGlobal").SetValue(Nothing, empresa)
        Dim bll As New NFCeBLL(empresa)
        bll.insereInutilizacao(New NFCEInutilizacao With {.nroInicio = 50, .nroFinal = 10049, .protocolo = "141", .cnpj = empresa.cnpj})
        bll.insereInutilizacao(New NFCEInutilizacao With {.nroInicio = 10050, .nroFinal = 20048, .protocolo = "142", .cnpj = empresa.cnpj})
        Using form As New frmPrincipal
            Dim cnpjs = CType(form.Controls.Find("cbxCnpj", True).Single(), ComboBox)
            cnpjs.Items.Add(empresa.cnpj)
            Assert.Empty(Telas.Clicar(cnpjs, "set_SelectedIndex", args:={0}))
            Dim grade = CType(form.Controls.Find("dgvInutilizacoes", True).Single(), DataGridView)
            Assert.Equal({"50 10049", "10050 20048"}, grade.Rows.Cast(Of DataGridViewRow).Select(Function(r) $"{r.Cells(1).Value} {r.Cells(2).Value}"))
        End Using
    End Sub
End Class

Option Strict On

Imports System.IO
Imports BLL
Imports Types

Public Class FrmTrocaCNPJ
    Dim empresa As empresaType = New empresaType
    ''' <summary>
    ''' Shared, so once set it stays True for later instances too; the caller reads it after the
    ''' dialog closes.
    ''' </summary>
    Public Shared Property Feito As Boolean = False

    Public Sub New(ByVal emp As empresaType)
        ' Esta chamada é exigida pelo designer.
        InitializeComponent()
        ' Adicione qualquer inicialização depois da chamada InitializeComponent().
        empresa = emp
    End Sub

    Private Sub btnPath_Click(sender As Object, e As EventArgs) Handles btnPath.Click
        OpenFileDialog1.Title = "Selecione o arquivo ou imagem para Anexar:"
        OpenFileDialog1.InitialDirectory = "C:\"
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            lblArquivo.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub btnSalvar_Click(sender As Object, e As EventArgs) Handles btnSalvar.Click
        ' "." is the label's initial text, so it means no file was chosen yet. Series and number
        ' must be whole numbers.
        Dim serie, numero As Integer
        If lblArquivo.Text <> "." And Integer.TryParse(txtSerie.Text, serie) And Integer.TryParse(txtNumero.Text, numero) Then

            Dim configBll As New ConfigBLL
            Dim bytes As Byte() = File.ReadAllBytes(lblArquivo.Text)
            ' The form closes only when saving succeeds; otherwise it stays open for another try.
            If configBll.AlteraSerieNumNFCe(serie,
                                      numero,
                                      bytes,
                                      lblArquivo.Text,
                                      empresa) Then
                Feito = True
                Me.Close()
            End If
        Else
            MsgBox("Favor preencher os campos corretamente e Anexar o arquivo!", MsgBoxStyle.Exclamation)
        End If
    End Sub
End Class

Imports BLL

Public Class FrmAnexos
    Dim config As New ConfigBLL
    Dim list As New List(Of Object)
    Public Sub New()
        ' Chamada necessária para o designer.
        InitializeComponent()
        list = config.RetornaTrocasCNPJ()

    End Sub

    Private Sub FrmAnexos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        For Each anexo In list
            ' Values are late-bound. The order must match the columns: Arquivo holds the file
            ' bytes and Caminho the original path.
            DgvAnexos.Rows.Add(anexo.data, anexo.serie, anexo.numnfce, anexo.cnpj, anexo.feito, anexo.arquivo, anexo.caminho)
        Next
    End Sub

    Private Sub btnVisualizar_Click(sender As Object, e As EventArgs) Handles btnVisualizar.Click
        ' Needs a selected row. Each call writes a file of its own in the temporary folder, so an
        ' attachment still open in the viewer is neither overwritten nor in the way.
        Dim conteudo As Byte() = DgvAnexos.SelectedRows(0).Cells(5).Value
        Dim fullpathAnexo = DgvAnexos.SelectedRows(0).Cells(6).Value.ToString()
        Dim extensao As String = fullpathAnexo.Substring(fullpathAnexo.LastIndexOf("."))
        Dim arquivo As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), $"anexo-{Guid.NewGuid()}{extensao}")
        System.IO.File.WriteAllBytes(arquivo, conteudo)
        Process.Start(arquivo)
    End Sub
End Class

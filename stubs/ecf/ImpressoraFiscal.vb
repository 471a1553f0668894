' Substituto do driver do fabricante da impressora fiscal (ECF): lê o estado do aparelho do arquivo
' ecf.txt na pasta do programa, com as linhas porta=COM1, ligada=S ou N e formas=DINHEIRO;CARTAO CREDITO.
' As funções devolvem 1 quando dão certo e 0 quando não, como as de um driver.
Public Class ImpressoraFiscal
    Private Shared portaAberta As String = ""

    Private Shared Function Estado(chave As String) As String
        Dim arquivo = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ecf.txt")
        If Not IO.File.Exists(arquivo) Then Return ""
        For Each linha In IO.File.ReadAllLines(arquivo)
            Dim p = linha.IndexOf("="c)
            If p > 0 AndAlso linha.Substring(0, p).Trim.ToLower = chave Then Return linha.Substring(p + 1).Trim
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Abre a porta; só existe a porta em que o aparelho está ligado.
    ''' </summary>
    Public Shared Function AbrePorta(porta As String) As Integer
        portaAberta = ""
        If porta = "" OrElse Not String.Equals(porta, Estado("porta"), StringComparison.OrdinalIgnoreCase) Then Return 0
        portaAberta = porta
        Return 1
    End Function

    ''' <summary>
    ''' 1 quando a porta está aberta e o aparelho ligado.
    ''' </summary>
    Public Shared Function VerificaLigada() As Integer
        Return If(portaAberta <> "" AndAlso String.Equals(portaAberta, Estado("porta"), StringComparison.OrdinalIgnoreCase) AndAlso Estado("ligada").ToUpper = "S", 1, 0)
    End Function

    ''' <summary>
    ''' Formas de pagamento programadas no aparelho, separadas por ";" em formas; 0 com o aparelho desligado.
    ''' </summary>
    Public Shared Function LeFormasPagamento(ByRef formas As String) As Integer
        formas = ""
        If VerificaLigada() = 0 Then Return 0
        formas = Estado("formas")
        Return 1
    End Function
End Class

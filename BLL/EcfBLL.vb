Imports DriverECF

''' <summary>
''' Impressora fiscal (ECF), pelo driver do fabricante.
''' </summary>
Public Class EcfBLL
    Private ecf As ecfType

    Public Sub New(ecf As ecfType)
        Me.ecf = ecf
    End Sub

    ''' <summary>
    ''' Abre a comunicação com o ECF na porta configurada; False sem ECF configurado ou sem resposta.
    ''' </summary>
    Public Function abreComunicacao_configInicialEcf(ecf As ecfType) As Boolean
        If ecf Is Nothing OrElse String.IsNullOrEmpty(ecf.marca) Then Return False
        Return ImpressoraFiscal.AbrePorta(ecf.porta) = 1
    End Function

    Public Function VerificaImpressoraLigada(ecf As ecfType) As Boolean
        Return ImpressoraFiscal.VerificaLigada() = 1
    End Function

    ''' <summary>
    ''' Formas de pagamento programadas no ECF.
    ''' </summary>
    Public Function obterFormasPgtoECF(ecf As ecfType) As List(Of formaPgtoType)
        Dim formas As String = ""
        If ImpressoraFiscal.LeFormasPagamento(formas) <> 1 Then Throw New Exception("Erro ao ler as formas de pagamento do ECF. Detalhes: ECF sem resposta")
        Return formas.Split(";"c).Select(Function(f) f.Trim).Where(Function(f) f <> "").Select(Function(f) New formaPgtoType With {.descricao = f}).ToList()
    End Function

    ''' <summary>
    ''' Formas do programa que não estão programadas no ECF (ecf.listFormasPgto), comparando as
    ''' descrições sem acento nem caixa.
    ''' </summary>
    Public Function verificaFormasNaoCadastradasNoECF(formas As List(Of formaPgtoType), ecf As ecfType) As List(Of formaPgtoType)
        Dim noEcf = ecf.listFormasPgto.Select(Function(f) TiraAcento(f.descricao).Trim.ToUpper).ToList()
        Return formas.Where(Function(f) Not noEcf.Contains(TiraAcento(f.descricao).Trim.ToUpper)).ToList()
    End Function

End Class

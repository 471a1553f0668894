''' <summary>
''' Dados da empresa de uma máquina (caixa): identificação, séries e números de NFC-e da loja
''' principal e das lojas auxiliares, certificados e estado de contingência.
''' </summary>
Public Class empresaType
    Public Property nromaquina As Integer
    Public Property nome As String = ""
    Public Property fantasia As String = ""
    Public Property cnpj As String = ""
    Public Property ie As String = ""
    Public Property endereco As String = ""
    Public Property numero As String = ""
    Public Property bairro As String = ""
    Public Property cidade As String = ""
    Public Property codMunicipio As String = ""
    Public Property estado As String = ""
    Public Property cep As String = ""
    Public Property fone As String = ""
    Public Property optante As String = ""
    Public Property aliqCalcCredSn As Decimal
    Public Property porta As String = ""
    Public Property NFCE As String = "N"
    Public Property serieNFCe As Integer
    Public Property numNFCe As Integer
    Public Property serieNFCeAux As Integer
    Public Property numNfceAux As Integer
    Public Property serieNFCeAux3 As Integer
    Public Property numnfceaux3 As Integer
    Public Property certificado As String = ""
    Public Property certificadoAux As String = ""
    Public Property certificadoaux3 As String = ""
    Public Property emContingencia As String = "N"
    Public Property dataEntradaContingencia As Date
    Public Property macAddressNfceTaltatix As String = ""
    Public Property ecf As New ecfType
End Class

''' <summary>
''' Configuração geral: tokens e CSC das lojas, ambiente, espera da consulta, envio de xml por
''' e-mail, impressora e servidor de e-mail.
''' </summary>
Public Class configType
    Public Property cIdTokenNFCe As String = ""
    Public Property CSCNFce As String = ""
    Public Property cIdTokenNFCeAux As String = ""
    Public Property CSCNFceAux As String = ""
    Public Property cIdTokenNFCeAux3 As String = ""
    Public Property CSCNFceAux3 As String = ""
    Public Property tpAmbNFCe As String = "2"
    Public Property tempEsperaCnsultNfce As Integer = 3
    Public Property EnvioXmlNFCE As String = "N"
    Public Property naoImprimirCfe As String = "N"
    Public Property emailEnvioXml As String = ""
    Public Property impressora As String = ""
    Public Property smtpServidor As String = ""
    Public Property smtpPorta As Integer = 25
    Public Property smtpUsuario As String = ""
    Public Property smtpSenha As String = ""
    Public Property smtpSSL As String = "N"
    Public Property emailRemetente As String = ""
End Class

''' <summary>
''' Lojas auxiliares: os campos Aux são da loja 2 e os campos Aux3 da loja 3.
''' </summary>
Public Class lojaType
    Public Property NomeAux As String = ""
    Public Property CNPJAUX As String = ""
    Public Property IEAux As String = ""
    Public Property FoneAux As String = ""
    Public Property CEPAUX As String = ""
    Public Property EnderecoAux As String = ""
    Public Property NumeroAux As String = ""
    Public Property BairroAux As String = ""
    Public Property CidadeAux As String = ""
    Public Property CodMunicAux As String = ""
    Public Property UFAux As String = ""
    Public Property NomeAux3 As String = ""
    Public Property CNPJAUX3 As String = ""
    Public Property IEAux3 As String = ""
    Public Property FoneAux3 As String = ""
    Public Property CEPAUX3 As String = ""
    Public Property EnderecoAux3 As String = ""
    Public Property NumeroAux3 As String = ""
    Public Property BairroAux3 As String = ""
    Public Property CidadeAux3 As String = ""
    Public Property CodMunicAux3 As String = ""
    Public Property UFAux3 As String = ""
End Class

''' <summary>
''' Impressora fiscal (ECF) configurada para a máquina; sem marca não há ECF.
''' </summary>
Public Class ecfType
    Public Property marca As String
    Public Property porta As String = ""
    Public Property listFormasPgto As New List(Of formaPgtoType)
End Class

Public Class formaPgtoType
    Public Property idformapgto As Integer
    Public Property descricao As String = ""
    Public Property tPag As String = ""
End Class

Public Class produtoType
    Public Property codigo As String = ""
    Public Property descricao As String = ""
    Public Property ncm As String = ""
    Public Property cfop As String = ""
    Public Property unidade As String = "UN"
    Public Property origem As String = "0"
    Public Property cstTributacao As String = ""
    Public Property aliqIcms As Decimal
    Public Property baseIcms As Decimal
    Public Property icmsSt As Decimal
    Public Property baseIcmsSt As Decimal
    Public Property iva_mva As Decimal
    Public Property cstTributacaoPis As String = ""
    Public Property Pis As Decimal
    Public Property basePis As Decimal
    Public Property cstTributacaoCofins As String = ""
    Public Property cofins As Decimal
    Public Property baseCofins As Decimal
End Class

Public Class itemType
    Public Property prod As New produtoType
    Public Property qtd As Decimal
    Public Property valorreal As Decimal
    Public Property valor As Decimal
    Public Property precototal As Decimal
    Public Property desconto As Decimal
End Class

''' <summary>
''' Forma de pagamento de um cupom: nome é o código tPag da NFC-e.
''' </summary>
Public Class pgtoCupom
    Public Property nome As String = ""
    Public Property valor As Decimal
End Class

''' <summary>
''' Venda (pré-venda) gravada pelo ponto de venda, com itens e pagamentos.
''' </summary>
Public Class PreVendaType
    Public Property idudata As Long
    Public Property idnfce As Long
    Public Property data As Date
    Public Property valor As Decimal
    Public Property desconto As Decimal
    Public Property tipoPgtoVenda As String = ""
    Public Property cnpj As String = ""
    Public Property cpfCliente As String = ""
    Public Property itens As New List(Of itemType)
    Public Property pagamentos As New List(Of pgtoCupom)
End Class

''' <summary>
''' Entrega (delivery): uma venda com o id da entrega.
''' </summary>
Public Class entregaType
    Inherits PreVendaType
    Public Property identrega As Long

    Public Enum filtroPesquisaIDS
        ID
        identrega
        ID_RET
    End Enum
End Class

Public Class caixaType
    Public Enum filtroPesquisa
        FILTRAR_UDATA
        idudata
        FILTRAR_PRE_VENDA_IDS
    End Enum
End Class

''' <summary>
''' Redução Z gravada pelo ECF, com o arquivo do Bloco X a assinar e enviar.
''' </summary>
Public Class ECFImprimirType
    Public Property IDECFIMPRIMIR As Long
    Public Property Arquivo As String = ""
    Public Property DataMovimentoReducaoZ As String = ""
    Public Property EnvioSefaz As String = ""
    Public Property ReciboEnvioSefaz As String = ""
    Public Property IdRespostaBlocoX As Long
End Class

''' <summary>
''' Estoque mensal do Bloco X, com o arquivo a assinar e enviar.
''' </summary>
Public Class EstoqueMensalType
    Public Property IdEstoqueMensal As Long
    Public Property Arquivo As String = ""
    Public Property Mes As Integer
    Public Property Ano As Integer
    Public Property ReciboEnvioSefaz As String = ""
End Class

''' <summary>
''' Resposta do serviço do Bloco X a um envio, consulta ou reprocessamento.
''' </summary>
Public Class RespostaBlocoX
    Public Property IdRespostaBlocoX As Long
    Public Property IdEcfImprimir As Long
    Public Property IdEstoqueMensal As Long
    Public Property Recibo As String = ""
    Public Property Tipo As String = ""
    Public Property DataReferencia As String = ""
    Public Property SituacaoProcessamentoCodigo As String = ""
    Public Property SituacaoProcessamentoDescricao As String = ""
    Public Property Mensagem As String = ""
End Class

Public Module funcoes
    ''' <summary>
    ''' Troca as letras acentuadas pelas sem acento e o ç por c.
    ''' </summary>
    Public Function TiraAcento(texto As String) As String
        Dim com = "áàâãäéèêëíìîïóòôõöúùûüçÁÀÂÃÄÉÈÊËÍÌÎÏÓÒÔÕÖÚÙÛÜÇ"
        Dim sem = "aaaaaeeeeiiiiooooouuuucAAAAAEEEEIIIIOOOOOUUUUC"
        Dim saida As New System.Text.StringBuilder
        For Each c As Char In If(texto, "")
            Dim p = com.IndexOf(c)
            saida.Append(If(p >= 0, sem(p), c))
        Next
        Return saida.ToString
    End Function
End Module

Namespace NFe
    ''' <summary>
    ''' Uma NFC-e da tabela nfce: a venda ou entrega que a originou, numeração, chave, protocolo,
    ''' situação de envio, cancelamento e impressão, e os xmls.
    ''' </summary>
    Public Class NFCeType
        Public Property idNfce As Long
        Public Property nromaquina As Integer
        Public Property idudata As Long
        Public Property identrega As Long
        Public Property numNfce As Integer
        Public Property serieNfce As Integer
        ''' <summary>
        ''' The DANFE prints this key in 11 groups of 4 characters.
        ''' </summary>
        Public Property chave As String = ""
        Public Property protocolo As String = ""
        Public Property recibo As String = ""
        ''' <summary>
        ''' Defaults to the creation time; the printout shows it as both the emission date and the
        ''' authorization date.
        ''' </summary>
        Public Property data As Date = Now
        Public Property statusEnvio As String = ""
        Public Property statusCancelamento As String = ""
        ''' <summary>
        ''' Printed together with the motivo on the cancellation receipt.
        ''' </summary>
        Public Property protocoloCancelamento As String = ""
        Public Property motivoCancelamento As String = ""
        Public Property informacoes As String = ""
        Public Property Xmsg As String = ""
        Public Property impresso As String = ""
        Public Property arquivo As String = ""
        Public Property xml As Byte()
        Public Property xmlCancelado As Byte()
        ''' <summary>
        ''' "S" makes the printout use an auxiliary store as the issuer, chosen through
        ''' cnpjAuxiliar.
        ''' </summary>
        Public Property emissaoAux As String = "N"
        Public Property cnpjAuxiliar As String = ""
        ''' <summary>
        ''' "S" replaces the authorization protocol on the printout with the contingency notice.
        ''' </summary>
        Public Property emContingencia As String = "N"
        ''' <summary>
        ''' Defaults to 2 (homologation), which adds the no-fiscal-value notice to the printout.
        ''' </summary>
        Public Property tpAmbNfce As Integer = 2
        Public Property docNfce As String = ""
        Public Property tipopgto As String = ""
        Public Property xmlEnviado As String = "N"
        ''' <summary>
        ''' Holds a PreVendaType or an entregaType, and the printing code casts it to PreVendaType.
        ''' </summary>
        Public Property venda As Object
        Public Property empresa As empresaType
    End Class

    Public Class NFCEInutilizacao
        Public Property idNfceInutilizacao As Long
        Public Property nroInicio As Integer
        Public Property nroFinal As Integer
        Public Property justificativa As String = ""
        Public Property protocolo As String = ""
        Public Property cnpj As String = ""
        Public Property data As Date = Now
    End Class

    Public Enum filtroId
        nfcId
        chave
    End Enum
End Namespace

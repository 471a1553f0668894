Public Class WebService
    Public Enum UF
        ''' <summary>
        ''' Values are explicit and skip numbers, such as 17 to 21, so converting an integer that is
        ''' not listed gives an unnamed value rather than an error.
        ''' </summary>
        RO = 11
        AC = 12
        AM = 13
        RR = 14
        PA = 15
        AP = 16
        [TO] = 17
        MA = 21
        PI = 22
        CE = 23
        RN = 24
        PB = 25
        PE = 26
        AL = 27
        SE = 28
        BA = 29
        MG = 31
        ES = 32
        RJ = 33
        SP = 35
        PR = 41
        SC = 42
        RS = 43
        MS = 50
        MT = 51
        GO = 52
        DF = 53
        SVRS = 54
        SVAN = 55
    End Enum

    Public Enum ServerEnvironment
        ''' <summary>
        ''' Numbering starts at 1, so an unset ambiente property holds 0, which matches neither
        ''' member.
        ''' </summary>
        Producao = 1
		Homologacao = 2
	End Enum

	Public Enum service
        ''' <summary>
        ''' Members are numbered implicitly from 0, so an unset servico defaults to Autorizacao.
        ''' </summary>
        Autorizacao
        RetAutorizacao
        RecepcaoEvento
		StatusServico
		Inutilizacao
		ConsultaProtocolo
        ConsultaQrCode
		ConsultaNFCe
	End Enum


	Public Enum version
        ''' <summary>
        ''' v310 is 0, so an unset versao defaults to v310.
        ''' </summary>
        v310
		v400
	End Enum

	Public Property estado As UF
	Public Property ambiente As ServerEnvironment
	Public Property servico As service
	Public Property url As String = ""
	Public Property versao As version

End Class

Public Class NfceNamespace
    ''' <summary>
    ''' Pairs a service and version with a namespace string, which starts empty rather than Nothing.
    ''' </summary>
    Public Property servico As WebService.service
    Public Property versao As WebService.version
    Public Property [Namespace] As String = ""
End Class

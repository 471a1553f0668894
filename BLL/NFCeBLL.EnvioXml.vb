Imports System.Net.Mail

Partial Public Class NFCeBLL

    ''' <summary>
    ''' Com EnvioXmlNFCE = "S", envia num e-mail ao endereço emailEnvioXml os xmls (com protocolo)
    ''' das notas autorizadas da máquina ainda não enviados e as marca como enviadas (xmlenviado).
    ''' Roda numa thread no início: uma falha deixa as notas para o próximo envio.
    ''' </summary>
    Public Sub envioXML(empresa As empresaType)
        Try
            Dim config = New ConfigBLL().retornaConfig()
            If config.EnvioXmlNFCE <> "S" OrElse config.emailEnvioXml = "" Then Return
            Dim pendentes = Listar(Of NFCeType)("SELECT idnfce, chave, xml FROM nfce WHERE nromaquina = @maq AND protocolo <> '' AND xml IS NOT NULL AND xmlenviado <> 'S'",
                                                "@maq", empresa.nromaquina)
            If pendentes.Count = 0 Then Return
            Dim destinatarios As New MailAddressCollection From {config.emailEnvioXml}
            Dim anexos = pendentes.Select(Function(n) New Attachment(New IO.MemoryStream(n.xml), n.chave & ".xml")).ToList()
            If New EmailBll().Enviar(destinatarios, "Segue os arquivos em anexo.", "Xmls NFC-e - " & empresa.nome, anexos, False, "") Then
                For Each n In pendentes
                    Executar("UPDATE nfce SET xmlenviado = 'S' WHERE idnfce = @id", "@id", n.idNfce)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class

Imports System.Threading
Imports Types.NFe
Imports BLL
Imports utilitarios

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

    Public Property fecha As Boolean

    ''' <summary>
    ''' Each tick transmits at most one pending receipt and cancels at most one, but prints every
    ''' receipt whose printing was requested.
    ''' </summary>
    Private Sub timerEnvio_Tick(sender As Object, e As EventArgs) Handles timerEnvio.Tick
        Dim nfce = New NFCeType
        Try
            ' Stops further ticks while this one runs; the Finally block turns the timer back on
            ' even after a failure, so sending resumes on the next interval.
            timerEnvio.Enabled = False
            ' Reloads the company by machine number before querying, so the pending lists use
            ' current company and ECF data.
            empresaGlobal = empresaBLL.selecionaempresa(empresaGlobal.nromaquina)
            ecfGlobal = empresaGlobal.ecf
            'Selecionar  NFCes ou CFes para emitir pendentes
            'Transmitir

            Dim listaNF = nfBLL.selecionarNFCPendenteEnvio(empresaGlobal)
            If listaNF.Count > 0 Then

                nfce = listaNF.First
                ' A receipt that already has a protocol is not transmitted again.
                If nfce.protocolo.Trim.Length = 0 Then
                    transmitirNFCe(nfce, empresaGlobal, False)
                End If

            End If
            ' The transmission is over, so an error below is not recorded on that receipt.
            nfce = New NFCeType

            ' An exception from one print skips the remaining prints and the cancellation for this
            ' tick.
            nfBLL.selecionarReqImpressao(empresaGlobal).ForEach(Sub(x) impressaoDANF(x, False))

            listaNF = nfBLL.selecionarNFCPendenteCancelamento(empresaGlobal)
            If listaNF.Count > 0 Then

                nfce = listaNF.First
                cancelamentoNFCe(nfce, empresaGlobal)

            End If

            atualizaInfo()
        Catch ex As Exception
            ' nfce holds the receipt being transmitted or cancelled, so a failure in either is
            ' recorded on it; during the prints it is empty. Only a receipt with a positive id is
            ' marked "N" with the error message.
            If Not IsNothing(nfce) Then
                If nfce.idNfce > 0 Then
                    nfce.statusEnvio = "N"
                    nfce.informacoes = ex.Message
                    nfBLL.atualizarNfce(nfce)
                End If
            End If

            log("Exception encontrada. Detalhes: " & ex.Message)
            log("NumNfce: " & nfce.numNfce)
        Finally
            timerEnvio.Enabled = True
        End Try
    End Sub

    Private Sub atualizaInfo()
        empresaGlobal = New empresaBLL().selecionaempresa(empresaGlobal.nromaquina)
        configGlobal = New ConfigBLL().retornaConfig
        lojaglobal = New lojaBLL().selecionaLoja
    End Sub
End Class

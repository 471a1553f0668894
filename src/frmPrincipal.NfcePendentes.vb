' Loads pending NFC-e records for a date range into the dgvNfcePendentes grid, and sends
' keystrokes in the two date boxes through mascaraData. carregaNfcePendentes defaults blank dates
' to today and validates them. It then passes a whole-day range and empresaGlobal.nromaquina to
' nfBLL.nfcePendentes and rebuilds the grid from the returned objects.
Imports BLL
Imports Types
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports PdfSharp
Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

    Private Sub carregaNfcePendentes()
        Dim nfcePendentesList As List(Of Object)
        Dim tipoNomeDelivery As String = ""
        If txtDataInicio.Text.Trim.Length = 0 Then
            txtDataInicio.Text = FormatDateTime(Now, DateFormat.ShortDate)
        End If
        If txtDataFinal.Text.Trim.Length = 0 Then
            txtDataFinal.Text = FormatDateTime(Now, DateFormat.ShortDate)
        End If
        If IsDate(txtDataInicio.Text) And IsDate(txtDataFinal.Text) Then
            ' Equal dates are accepted: start and end both today queries today 00:00 through
            ' 23:59.
            If CDate(txtDataFinal.Text) >= CDate(txtDataInicio.Text) Then
                nfcePendentesList = nfBLL.nfcePendentes(CDate(txtDataInicio.Text & " 00:00"), CDate(txtDataFinal.Text & " 23:59"), empresaGlobal.nromaquina)
                ' Clearing first makes each reload replace the rows instead of appending.
                dgvNfcePendentes.Rows.Clear()
                ' tipoNomeDelivery is not reset per row, so an unrecognised tipo repeats the
                ' previous row's label, or is empty on the first row.
                For Each obj In nfcePendentesList
                    If obj.tipo = "E" Then
                        tipoNomeDelivery = "Entrega"
                    ElseIf obj.tipo = "M" Then
                        tipoNomeDelivery = empresaGlobal.porta
                    ElseIf obj.tipo = "B" Then
                        tipoNomeDelivery = "Balcão"
                    End If
                    ' The leading False leaves the first column unchecked.
                    dgvNfcePendentes.Rows.Add(False, obj.idnfce, obj.id,
                                          obj.udata_entrega, tipoNomeDelivery, obj.cartao, obj.data, FormatNumber(obj.valor, 2), obj.informacoes, obj.cnpjAuxiliar)
                Next
            Else
                MsgBox("Data final tem que ser maior que data inicial")
                Exit Sub

            End If
        Else
            ' If both dates are invalid, only the start date is reported.
            If Not IsDate(txtDataInicio.Text) Then
                MsgBox("Data inicio inválida")
                txtDataInicio.Focus()

            Else
                MsgBox("Data final inválida")
                txtDataFinal.Focus()
            End If

        End If


    End Sub

    Private Sub txtDataInicio_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtDataInicio.KeyPress

        mascaraData(txtDataInicio, e)

    End Sub
    Private Sub txtDataFinal_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtDataFinal.KeyPress

        mascaraData(txtDataFinal, e)
    End Sub


End Class

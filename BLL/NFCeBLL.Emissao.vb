Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml

Partial Public Class NFCeBLL

    ''' <summary>
    ''' Conteúdo do QR Code da NFC-e (versão 2) com a url de consulta dada: emissão normal
    ''' "chave|2|tpAmb|idToken|hash"; em contingência (tpEmis 9 na chave) "chave|2|tpAmb|dia da
    ''' emissão|vNF|DigestValue em hexadecimal|idToken|hash", lidos do xml assinado da nota. O hash
    ''' é o SHA-1 (hexadecimal maiúsculo) dos parâmetros seguidos do CSC; token e CSC são os da loja
    ''' auxiliar quando a nota é dela.
    ''' </summary>
    Public Function retornaSringQrCode(nfce As NFCeType, url As String, config As configType) As String
        Try
            Dim aux = nfce.emissaoAux = "S"
            Dim token = CInt(soNro(If(aux, config.cIdTokenNFCeAux, config.cIdTokenNFCe))).ToString
            Dim csc = If(aux, config.CSCNFceAux, config.CSCNFce)
            Dim parametros = nfce.chave & "|2|" & nfce.tpAmbNfce
            ' A posição 35 da chave é o tipo de emissão.
            If Mid(nfce.chave, 35, 1) = "9" Then
                Dim doc As New XmlDocument
                If IO.File.Exists(nfce.arquivo) Then doc.Load(nfce.arquivo) Else doc.LoadXml(Encoding.UTF8.GetString(nfce.xml))
                Dim digVal = BitConverter.ToString(Encoding.UTF8.GetBytes(doc.GetElementsByTagName("DigestValue")(0).InnerText)).Replace("-", "").ToLower
                parametros &= "|" & Mid(doc.GetElementsByTagName("dhEmi")(0).InnerText, 9, 2) & "|" & doc.GetElementsByTagName("vNF")(0).InnerText & "|" & digVal
            End If
            parametros &= "|" & token
            Dim hash = BitConverter.ToString(SHA1.Create().ComputeHash(Encoding.UTF8.GetBytes(parametros & csc))).Replace("-", "")
            Return url & If(url.Contains("?"), "", "?") & If(url.EndsWith("p="), "", "p=") & parametros & "|" & hash
        Catch ex As Exception
            Throw New Exception("Erro ao gerar QR Code da NFC-e. Detalhes: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Conclui a emissão de uma nota: o próximo número da série que a emitiu passa do número da
    ''' nota (numNFCe, ou numNfceAux / numnfceaux3 da loja auxiliar; gravado e refletido em
    ''' nfce.empresa) e a venda ou entrega fica ligada à nota. Repetir não avança de novo.
    ''' </summary>
    Public Sub concluirOperacao(nfce As NFCeType, loja As lojaType)
        Dim emp = New empresaBLL().selecionaempresa(If(nfce.empresa, empresa).nromaquina)
        Dim aux3 = loja.CNPJAUX3 <> "" AndAlso soNro(nfce.cnpjAuxiliar) = loja.CNPJAUX3
        Dim proximo = nfce.numNfce + 1
        For Each e In {emp, nfce.empresa}.Where(Function(x) x IsNot Nothing)
            If nfce.emissaoAux <> "S" Then
                e.numNFCe = Math.Max(e.numNFCe, proximo)
            ElseIf aux3 Then
                e.numnfceaux3 = Math.Max(e.numnfceaux3, proximo)
            Else
                e.numNfceAux = Math.Max(e.numNfceAux, proximo)
            End If
        Next
        Call New empresaBLL().atualizar(emp)
        Dim faturado = nfce.venda IsNot Nothing AndAlso nfce.venda.tipoPgtoVenda = "F"
        Call New VendaBLL().inserefiscal(nfce.idudata, nfce.numNfce, nfce.serieNfce, "NFCE", faturado, If(nfce.idudata = 0, nfce.identrega, 0))
    End Sub

End Class

' Holds module-wide state shared across the NFC-e code: company, configuration, ECF and store
' data, the signing objects and the web service client. atualizaLojAaux makes the third auxiliary
' issuer the active auxiliary one, and CODUF turns a state abbreviation into its numeric code. The
' company, configuration and store globals must be assigned before atualizaLojAaux runs.
Imports Types

Module ModuleNFCe

    Public empresaGlobal As empresaType
    Public configGlobal As configType
    Public ecfGlobal As ecfType
    Public Mac As String = ""

    Public assinar As AssinaturaDigital
    Public assinarAux As AssinaturaDigital
    Public WSNFCe As WebServicesNFCe

    Public lojaglobal As lojaType

    ''' <summary>
    ''' Only a trimmed CNPJ equal to CNPJAUX3 triggers the copy; any other value leaves every
    ''' auxiliary field as it was. Series, number, certificate, token and CSC are copied together
    ''' with the address, so later reads see one consistent issuer.
    ''' </summary>
    Public Sub atualizaLojAaux(ByVal cnpj As String)
        If cnpj.Trim = lojaglobal.CNPJAUX3 Then
            empresaGlobal.serieNFCeAux = empresaGlobal.serieNFCeAux3
            empresaGlobal.numNfceAux = empresaGlobal.numnfceaux3
            empresaGlobal.certificadoAux = empresaGlobal.certificadoaux3

            configGlobal.cIdTokenNFCeAux = configGlobal.cIdTokenNFCeAux3
            configGlobal.CSCNFceAux = configGlobal.CSCNFceAux3

            lojaglobal.CNPJAUX = lojaglobal.CNPJAUX3
            lojaglobal.IEAux = lojaglobal.IEAux3
            lojaglobal.NomeAux = lojaglobal.NomeAux3
            lojaglobal.FoneAux = lojaglobal.FoneAux3
            lojaglobal.CEPAUX = lojaglobal.CEPAUX3
            lojaglobal.EnderecoAux = lojaglobal.EnderecoAux3
            lojaglobal.NumeroAux = lojaglobal.NumeroAux3
            lojaglobal.BairroAux = lojaglobal.BairroAux3
            lojaglobal.CidadeAux = lojaglobal.CidadeAux3
            lojaglobal.CodMunicAux = lojaglobal.CodMunicAux3
            lojaglobal.UFAux = lojaglobal.UFAux3

        End If
    End Sub


    Public Function CODUF(ByVal x As String) As String
        ' ToUpper makes the match case-insensitive, so "sp" yields "35"; an unmatched value is
        ' returned unchanged, in its original casing.
        Select Case x.ToUpper()
            Case "RO" : x = 11
            Case "AC" : x = 12
            Case "AM" : x = 13
            Case "RR" : x = 14
            Case "PA" : x = 15
            Case "AP" : x = 16
            Case "TO" : x = 17
            Case "MA" : x = 21
            Case "PI" : x = 22
            Case "CE" : x = 23
            Case "RN" : x = 24
            Case "PB" : x = 25
            Case "PE" : x = 26
            Case "AL" : x = 27
            Case "SE" : x = 28
            Case "BA" : x = 29
            Case "MG" : x = 31
            Case "ES" : x = 32
            Case "RJ" : x = 33
            Case "SP" : x = 35
            Case "PR" : x = 41
            Case "SC" : x = 42
            Case "RS" : x = 43
            Case "MS" : x = 50
            Case "MT" : x = 51
            Case "GO" : x = 52
            Case "DF" : x = 53
            Case "SVRS" : x = 54
        End Select
        Return x
    End Function


End Module

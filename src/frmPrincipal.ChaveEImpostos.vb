' Builds the access key for an NFC-e (model 65), works out its mod-11 check digit, and fills the
' ICMS and PIS tax groups of each sale item. geraChave joins the key fields, and calculaDV weights
' the first 43 characters of such a key. escreve_icms picks the ICMS group class for the item's
' code, fills it with amounts formatted by mformatNum and stores it in objICMS.Item. escreve_pis
' reads vICMS back from that stored group, so for each item escreve_icms must run first with the
' same ICMS object. Both tax writers either return True or throw an Exception whose message starts
' with a prefix naming the tax.
Imports System.Threading.Thread

Imports BLL
Imports System.Reflection
Imports Types
Imports Types.NFe

Imports Utilitarios


Partial Public Class frmPrincipal
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Joins the key fields in a fixed order: state code from CODUF, the date as yyMM, the CNPJ, the
  ''' literal model 65, the series and the number, then tpemis as text and cnfRandom unchanged. The
  ''' CNPJ, series and number go through completa with '0' and widths 14, 3 and 9. The result
  ''' carries no check digit.
  ''' </summary>
  Public Function geraChave(cnfRandom As String, numNfce As Integer, serieNfce As String, empresa As empresaType, data As Date, tpemis As Integer, Optional dadosAux As Boolean = False) As String
    Dim key As String = ""
    Dim mes_ano As String = ""
    mes_ano = Format(data, "yyMM")
    'dadosAux = true refente a NFC-e offline, chave com os dados da Empresa Matriz (configurado no sistema)
    If dadosAux Then
      ' Only this branch passes the CNPJ through soNro, and its state and CNPJ come from
      ' lojaglobal; empresa.cnpj below goes to completa as stored.
      key = CODUF(lojaglobal.UFAux) &
            mes_ano &
            completa(soNro(lojaglobal.CNPJAUX), "0"c, 14, "L") &
            "65" &
            completa(serieNfce, "0"c, 3, "L") &
            completa(numNfce, "0"c, 9, "L") &
            tpemis & cnfRandom
    Else
      key = CODUF(empresa.estado) &
            mes_ano &
            completa(empresa.cnpj, "0"c, 14, "L") &
            "65" &
            completa(serieNfce, "0"c, 3, "L") &
            completa(numNfce, "0"c, 9, "L") &
            tpemis & cnfRandom
    End If

    Return key
  End Function

  ''' <summary>
  ''' Each character is converted implicitly to a number and multiplied by its weight, and the
  ''' products are summed. Characters past the 43rd are ignored. A sum of 105 leaves remainder 6 and
  ''' gives 5, and a sum of 100 leaves remainder 1 and gives 0.
  ''' </summary>
  Public Function calculaDV(ByVal numchave As String) As Integer

    Dim PESO As Integer
    Dim dv As Integer
    PESO = 4
    Dim cont As Integer = 1

    ' cont runs from 1 to 43. Positions 1 to 3 get weights 4, 3 and 2, and positions 4 to 43 make
    ' five full cycles of 9 down to 2, so the last character gets weight 2.
    Do Until cont = 44
      If PESO = 1 Then
        PESO = 9
      End If
      dv += (Mid(numchave, cont, 1) * PESO)
      PESO = PESO - 1
      cont += 1
    Loop

    ' Remainders 0 and 1 would give 11 or 10, which are not single digits, so both map to 0.
    If dv Mod 11 = 0 Or dv Mod 11 = 1 Then
      dv = 0
    Else
      dv = 11 - (dv Mod 11)
    End If
    Return dv
  End Function


  ''' <summary>
  ''' desconto and voutro change only the normal ICMS base, while the ST base uses precototal alone.
  ''' Each group copies only the fields it declares, so the amounts that its CST does not use are
  ''' dropped.
  ''' </summary>
  Private Function escreve_icms(i As itemType, objICMS As nfe.TNFeInfNFeDetImpostoICMS, desconto As Decimal, voutro As Decimal) As Boolean
    Dim baseCalc, valAliq, aliqIcmsSt, valorICMS, baseCalcST, valorIcmsSt, pRedBC, pRedBCST, percMva, aliqSNIcms As String

    Try

      ' The base and value are filled only when the product has a rate and the trimmed optante
      ' text is not SIMPLES NACIONAL. Otherwise both are 0.00, while valAliq still carries the
      ' rate.
      If i.prod.aliqIcms > 0 And ModuleNFCe.empresaGlobal.optante.Trim <> "SIMPLES NACIONAL" Then

        ' Both are taken from the unrounded product. With precototal 100, desconto 10, voutro 0,
        ' baseIcms 80 and aliqIcms 18, the base is 72.00 and the value is 12.96.
        baseCalc = mformatNum((((i.precototal - desconto) + voutro) * (i.prod.baseIcms / 100)), 2)
        valorICMS = mformatNum(((((i.precototal - desconto) + voutro) * (i.prod.baseIcms / 100)) * i.prod.aliqIcms / 100), 2)

      Else

        baseCalc = "0.00"
        valorICMS = "0.00"

      End If

      valAliq = mformatNum((i.prod.aliqIcms), 2)

      If i.prod.icmsSt > 0 And ModuleNFCe.empresaGlobal.optante.Trim <> "SIMPLES NACIONAL" Then

        ' The ST base has no discount. With precototal 100, baseIcmsSt 140 and icmsSt 18, the base
        ' is 140.00 and the value is 25.20.
        baseCalcST = mformatNum(((i.precototal * i.prod.baseIcmsSt) / 100), 2)
        valorIcmsSt = mformatNum(((((i.precototal * i.prod.baseIcmsSt) / 100) * i.prod.icmsSt) / 100), 2)

      Else

        baseCalcST = "0.00"
        valorIcmsSt = "0.00"

      End If

      aliqIcmsSt = mformatNum((i.prod.icmsSt), 2)

      ' baseIcms is the percent of the price kept in the base, so the reduction is its complement:
      ' 80 gives 20.00. Values of 0, or of 100 and above, give 0.00. pRedBCST below follows the
      ' same rule.
      If (i.prod.baseIcms > 0 And i.prod.baseIcms < 100) Then
        pRedBC = mformatNum(100 - i.prod.baseIcms, 2)
      Else
        pRedBC = "0.00"
      End If

      If (i.prod.baseIcmsSt > 0 And i.prod.baseIcmsSt < 100) Then
        pRedBCST = mformatNum(100 - i.prod.baseIcmsSt, 2)
      Else
        pRedBCST = "0.00"
      End If

      ' percMva holds the MVA and stays Nothing when iva_mva is 0. Every pMVAST assignment
      ' below checks the same condition first.
      If i.prod.iva_mva > 0 Then
        percMva = mformatNum(i.prod.iva_mva, 2)
      End If

      ' aliqSNIcms is never changed after this, so groups 60 and 500 always get a pST of 0.00.
      aliqSNIcms = "0.00"
      Dim aliqCredSN As String = mformatNum(ModuleNFCe.empresaGlobal.aliqCalcCredSn, 2)
      ' The credit is precototal times the company rate over 100, with no discount, so 100 at 1.25
      ' gives 1.25. Only CSOSN 101 uses this credit and its rate.
      Dim vCredICMSSN As String = mformatNum((i.precototal * ModuleNFCe.empresaGlobal.aliqCalcCredSn) / 100, 2)

      ' The trimmed code picks the group. Three-digit codes go to the ICMSSN classes.
      Select Case i.prod.cstTributacao.Trim
        Case "00"
          Dim icms100 As New nfe.TNFeInfNFeDetImpostoICMSICMS00
          retornaObjEnum(icms100.orig, i.prod.origem)
          icms100.CST = nfe.TNFeInfNFeDetImpostoICMSICMS00CST.Item00
          icms100.modBC = nfe.TNFeInfNFeDetImpostoICMSICMS00ModBC.Item0
          icms100.vBC = baseCalc
          icms100.pICMS = valAliq
          icms100.vICMS = valorICMS
          objICMS.Item = icms100
        Case "10"
          Dim icms110 As New nfe.TNFeInfNFeDetImpostoICMSICMS10
          retornaObjEnum(icms110.orig, i.prod.origem)
          icms110.CST = nfe.TNFeInfNFeDetImpostoICMSICMS10CST.Item10
          icms110.modBC = nfe.TNFeInfNFeDetImpostoICMSICMS10ModBC.Item3
          icms110.vBC = baseCalc
          icms110.pICMS = valAliq
          icms110.vICMS = valorICMS
          If i.prod.iva_mva > 0 Then
            icms110.pMVAST = percMva
          End If
          If i.prod.baseIcmsSt < 100 Then
            icms110.pRedBCST = mformatNum(100 - i.prod.baseIcmsSt, 2)
          End If
          icms110.modBCST = nfe.TNFeInfNFeDetImpostoICMSICMS10ModBCST.Item4
          icms110.vBCST = baseCalcST
          icms110.pICMSST = aliqIcmsSt
          icms110.vICMSST = valorIcmsSt
          objICMS.Item = icms110
        Case "20"
          Dim icms120 As New nfe.TNFeInfNFeDetImpostoICMSICMS20
          retornaObjEnum(icms120.orig, i.prod.origem)
          icms120.CST = nfe.TNFeInfNFeDetImpostoICMSICMS20CST.Item20
          icms120.modBC = nfe.TNFeInfNFeDetImpostoICMSICMS20ModBC.Item0
          icms120.vBC = baseCalc
          icms120.pRedBC = pRedBC
          icms120.pICMS = valAliq
          icms120.vICMS = valorICMS
          objICMS.Item = icms120
        Case "30"
          Dim icms130 As New nfe.TNFeInfNFeDetImpostoICMSICMS30
          retornaObjEnum(icms130.orig, i.prod.origem)
          icms130.CST = nfe.TNFeInfNFeDetImpostoICMSICMS30CST.Item30
          icms130.modBCST = nfe.TNFeInfNFeDetImpostoICMSICMS30ModBCST.Item4
          If i.prod.iva_mva > 0 Then
            icms130.pMVAST = percMva
          End If
          icms130.vBCST = baseCalcST
          icms130.pICMSST = aliqIcmsSt
          icms130.vICMSST = valorIcmsSt
          objICMS.Item = icms130
        ' These codes share one group class. Its CST is set from the code text through
        ' retornaObjEnum, not from a fixed enum member, as in the later shared cases.
        Case "40", "41", "50"
          Dim icms140 As New nfe.TNFeInfNFeDetImpostoICMSICMS40
          retornaObjEnum(icms140.orig, i.prod.origem)
          retornaObjEnum(icms140.CST, i.prod.cstTributacao)
          objICMS.Item = icms140
        Case "51"
          Dim icms151 As New nfe.TNFeInfNFeDetImpostoICMSICMS51
          With icms151
            retornaObjEnum(.orig, i.prod.origem)
            .CST = nfe.TNFeInfNFeDetImpostoICMSICMS51CST.Item51
            .modBC = nfe.TNFeInfNFeDetImpostoICMSICMS51ModBC.Item1
            .pRedBC = pRedBC
            .vBC = baseCalc
            .pICMS = valAliq
            .vICMS = valorICMS
          End With
          objICMS.Item = icms151
        Case "60"
          Dim icms160 As New nfe.TNFeInfNFeDetImpostoICMSICMS60
          With icms160
            retornaObjEnum(.orig, i.prod.origem)
            .CST = nfe.TNFeInfNFeDetImpostoICMSICMS60CST.Item60
            .vBCSTRet = "0.00"
            .pST = aliqSNIcms
            .vICMSSTRet = "0.00"
          End With
          objICMS.Item = icms160
        Case "70"
          Dim Icms170 As New nfe.TNFeInfNFeDetImpostoICMSICMS70
          With Icms170
            retornaObjEnum(.orig, i.prod.origem)
            .CST = nfe.TNFeInfNFeDetImpostoICMSICMS70CST.Item70
            .modBC = nfe.TNFeInfNFeDetImpostoICMSICMS70ModBC.Item0
            .pRedBC = pRedBC
            .vBC = baseCalc
            .pICMS = valAliq
            .vICMS = valorICMS
            If i.prod.iva_mva > 0 Then
              .pMVAST = percMva
            End If
            .modBCST = nfe.TNFeInfNFeDetImpostoICMSICMS70ModBCST.Item4
            .vBCST = baseCalcST
            .pICMSST = aliqIcmsSt
            .vICMSST = valorIcmsSt
          End With
          objICMS.Item = Icms170
        Case "90"
          Dim icms190 As New nfe.TNFeInfNFeDetImpostoICMSICMS90
          retornaObjEnum(icms190.orig, i.prod.origem)
          icms190.CST = nfe.TNFeInfNFeDetImpostoICMSICMS90CST.Item90
          objICMS.Item = icms190
        Case "101"
          Dim icms1101 As New nfe.TNFeInfNFeDetImpostoICMSICMSSN101
          With icms1101
            retornaObjEnum(.orig, i.prod.origem)
            .CSOSN = nfe.TNFeInfNFeDetImpostoICMSICMSSN101CSOSN.Item101
            .pCredSN = aliqCredSN
            .vCredICMSSN = vCredICMSSN
          End With
          objICMS.Item = icms1101
        Case "102", "103", "300", "400"
          Dim icms1102 As New nfe.TNFeInfNFeDetImpostoICMSICMSSN102
          retornaObjEnum(icms1102.orig, i.prod.origem)
          retornaObjEnum(icms1102.CSOSN, i.prod.cstTributacao)
          objICMS.Item = icms1102
        Case "201"
          Dim icms1201 As New nfe.TNFeInfNFeDetImpostoICMSICMSSN201
          With icms1201
            retornaObjEnum(.orig, i.prod.origem)
            .CSOSN = nfe.TNFeInfNFeDetImpostoICMSICMSSN201CSOSN.Item201
            .modBCST = nfe.TNFeInfNFeDetImpostoICMSICMSSN201ModBCST.Item5
            If i.prod.iva_mva > 0 Then
              .pMVAST = percMva
            End If
            .pRedBCST = pRedBCST
            .vBCST = baseCalcST
            .pICMSST = aliqIcmsSt
            .vICMSST = valorIcmsSt
            .pCredSN = "0"
            .vCredICMSSN = "0"
          End With
          objICMS.Item = icms1201
        Case "202", "203"
          Dim icms1202 As New nfe.TNFeInfNFeDetImpostoICMSICMSSN202
          With icms1202
            retornaObjEnum(.orig, i.prod.origem)
            retornaObjEnum(.CSOSN, i.prod.cstTributacao)
            .modBCST = nfe.TNFeInfNFeDetImpostoICMSICMSSN202ModBCST.Item5
            If i.prod.iva_mva > 0 Then
              .pMVAST = percMva
            End If
            .pRedBCST = pRedBCST
            .vBCST = baseCalcST
            .pICMSST = aliqIcmsSt
            .vICMSST = valorIcmsSt
          End With
          objICMS.Item = icms1202
        Case "500"
          Dim icms1500 As New nfe.TNFeInfNFeDetImpostoICMSICMSSN500
          With icms1500
            retornaObjEnum(.orig, i.prod.origem)
            .CSOSN = nfe.TNFeInfNFeDetImpostoICMSICMSSN500CSOSN.Item500
            .vBCSTRet = "0.00"
            .vICMSSTRet = "0.00"
            .pST = aliqSNIcms
          End With
          objICMS.Item = icms1500
        Case "900"
          Dim icms1900 As New nfe.TNFeInfNFeDetImpostoICMSICMSSN900
          With icms1900
            retornaObjEnum(.orig, i.prod.origem)
            .CSOSN = nfe.TNFeInfNFeDetImpostoICMSICMSSN900CSOSN.Item900
            .modBC = nfe.TNFeInfNFeDetImpostoICMSICMSSN900ModBC.Item1
            .vBC = baseCalc
            If i.prod.baseIcms < 100 Then
              .pRedBC = pRedBC
            End If
            .pICMS = valAliq
            .vICMS = valorICMS
            If i.prod.iva_mva > 0 Then
              .pMVAST = percMva
            End If
            If i.prod.baseIcmsSt < 100 Then
              .pRedBCST = pRedBCST
            End If
            .vBCST = baseCalcST
            .pICMSST = aliqIcmsSt
            .vICMSST = valorIcmsSt
            .pCredSN = 0
            .vCredICMSSN = 0
          End With
          objICMS.Item = icms1900
        ' An unknown or blank code throws here, and the Catch below wraps it.
        Case Else
          Throw New Exception("CST tributação inválido")
      End Select


      Return True
    Catch ex As Exception
      ' Every failure inside, this CST check included, leaves as a plain Exception whose message
      ' is this prefix plus the inner message.
      Throw New Exception("Erro ao escrever icms. Detalhes: " & ex.Message)
    End Try
  End Function


  ''' <summary>
  ''' Builds the PIS group for item i from cstTributacaoPis and stores it in objpis.Item. Only CST
  ''' 01 works out an amount and adds its vPIS to total, which is passed ByRef so that it adds up
  ''' across items. Icms must already hold the group that escreve_icms wrote for the same item.
  ''' </summary>
  Private Function escreve_pis(i As itemType, objpis As nfe.TNFeInfNFeDetImpostoPIS, ByRef total As Decimal, ByRef Icms As Types.NFe.nfe.TNFeInfNFeDetImpostoICMS) As Boolean
    Dim vICMS As Decimal

    Try

      ' Reflection checks whether the stored group declares vICMS, and groups that do not give 0.
      ' When it is present, it is read late bound, and its dot becomes a comma before the implicit
      ' conversion to Decimal. If Icms.Item is Nothing, GetType throws and the Catch wraps it.
      vICMS = If(Icms.Item.GetType().GetProperty("vICMS") IsNot Nothing, Icms.Item.vICMS.ToString.Replace(".", ","), 0)

      ' A code other than 01, 04, 06 and 99 matches no Case, so objpis.Item stays as it was and
      ' the method still returns True.
      Select Case i.prod.cstTributacaoPis
        Case "01"
          Dim objPisAliq As New nfe.TNFeInfNFeDetImpostoPISPISAliq
          objPisAliq.CST = nfe.TNFeInfNFeDetImpostoPISPISAliqCST.Item01
          ' vBC is reduced by vICMS, and vPIS is worked from that base. With total 100, basePis
          ' 100, Pis 1.65 and vICMS 12.96, vBC is 87.04 and vPIS is 1.44.
          objPisAliq.vBC = mformatNum((((i.precototal * i.prod.basePis) / 100) - vICMS), 2)
          objPisAliq.pPIS = mformatNum(i.prod.Pis, 2)
          objPisAliq.vPIS = mformatNum(((((i.precototal * i.prod.basePis) / 100) - vICMS) * i.prod.Pis / 100), 2)
          ' The total adds vPIS as written, rounded the same way.
          total += Decimal.Parse(objPisAliq.vPIS, Globalization.CultureInfo.InvariantCulture)

          objpis.Item = objPisAliq
        Case "04"
          Dim objPisNT As New nfe.TNFeInfNFeDetImpostoPISPISNT
          objPisNT.CST = nfe.TNFeInfNFeDetImpostoPISPISNTCST.Item04
          objpis.Item = objPisNT
        Case "06"
          Dim objPisNT As New nfe.TNFeInfNFeDetImpostoPISPISNT
          objPisNT.CST = nfe.TNFeInfNFeDetImpostoPISPISNTCST.Item06
          objpis.Item = objPisNT
        Case "99"
          Dim objPisOutr As New nfe.TNFeInfNFeDetImpostoPISPISOutr
          objPisOutr.CST = nfe.TNFeInfNFeDetImpostoPISPISOutrCST.Item99
          objPisOutr.vBC = "0.00"
          objPisOutr.pPIS = "0.00"
          objPisOutr.vPIS = "0.00"
          objpis.Item = objPisOutr
      End Select


      Return True
    Catch ex As Exception
      Throw New Exception("Erro ao escrever Pis. Detalhes: " & ex.Message)
    End Try
  End Function


End Class

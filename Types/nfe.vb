Imports System.Xml.Serialization

Namespace NFe.nfe
    ' Classes do xml da NF-e/NFC-e 4.00 (namespace http://www.portalfiscal.inf.br/nfe) para o
    ' XmlSerializer, só com os grupos e campos que o programa escreve e lê, na ordem do leiaute.
    ' Valores vão como texto já formatado; campo opcional sem valor (Nothing) não é escrito.

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe"), XmlRoot("NFe", [Namespace]:="http://www.portalfiscal.inf.br/nfe", IsNullable:=False)>
    Public Class TNFe
        ''' <summary>
        ''' Serialized as the infNFe child of the NFe root; if left Nothing, the root is written
        ''' empty, because a Nothing reference property produces no element.
        ''' </summary>
        Public Property infNFe As TNFeInfNFe
        ''' <summary>
        ''' Declared after infNFe, so XmlSerializer writes it after the main group. It stays out of
        ''' the document until a caller assigns it, which is what keeps qrCode and urlChave
        ''' optional.
        ''' </summary>
        Public Property infNFeSupl As TNFeInfNFeSupl
    End Class

    ''' <summary>
    ''' Main document group. Each child property below becomes one element, written in declaration
    ''' order, so moving a property here moves its element in the output XML.
    ''' </summary>
    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFe
        Public Property ide As TNFeInfNFeIde
        Public Property emit As TNFeInfNFeEmit
        Public Property dest As TNFeInfNFeDest
        ''' <summary>
        ''' XmlElement on an array flattens it. Each item becomes its own sibling det element
        ''' directly under infNFe, with no wrapping element. Nothing or an empty array writes no det
        ''' at all, and on read every det found is gathered back into the array in document order.
        ''' </summary>
        <XmlElement("det")> Public Property det As TNFeInfNFeDet()
        Public Property total As TNFeInfNFeTotal
        Public Property transp As TNFeInfNFeTransp
        Public Property pag As TNFeInfNFePag
        Public Property infAdic As TNFeInfNFeInfAdic
        ''' <summary>
        ''' Written as an attribute, not an element. When reading a document whose infNFe lacks
        ''' versao, the initializer value "4.00" survives, because the deserializer only overwrites
        ''' properties it finds.
        ''' </summary>
        <XmlAttribute> Public Property versao As String = "4.00"
        ''' <summary>
        ''' Written as the Id attribute of infNFe, typed as xsd:ID. The caller must fill it; Nothing
        ''' simply drops the attribute.
        ''' </summary>
        <XmlAttribute(DataType:="ID")> Public Property Id As String
    End Class

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeIde
        Public Property cUF As String
        Public Property cNF As String
        Public Property natOp As String
        ''' <summary>
        ''' Bracketed because Mod is a Visual Basic operator keyword; the element name stays mod.
        ''' Its default "65" is written unless a caller overwrites it.
        ''' </summary>
        Public Property [mod] As String = "65"
        Public Property serie As String
        Public Property nNF As String
        Public Property dhEmi As String
        ''' <summary>
        ''' tpNF through procEmi start with fixed codes and are written as they are unless changed.
        ''' After deserialization, an element missing from the input leaves these defaults in place
        ''' instead of Nothing.
        ''' </summary>
        Public Property tpNF As String = "1"
        Public Property idDest As String = "1"
        Public Property cMunFG As String
        Public Property tpImp As String = "4"
        Public Property tpEmis As String = "1"
        Public Property cDV As String
        Public Property tpAmb As String
        Public Property finNFe As String = "1"
        Public Property indFinal As String = "1"
        Public Property indPres As String = "1"
        Public Property procEmi As String = "0"
        Public Property verProc As String
        ''' <summary>
        ''' dhCont and xJust have no default, so they stay out of the XML unless a caller assigns
        ''' both or either.
        ''' </summary>
        Public Property dhCont As String
        Public Property xJust As String
    End Class

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeEmit
        ''' <summary>
        ''' Issuer group. Every field here is plain text, so formatting such as digit-only CNPJ or
        ''' CEP is up to whoever fills it.
        ''' </summary>
        Public Property CNPJ As String
        Public Property xNome As String
        Public Property xFant As String
        ''' <summary>
        ''' Nested address group written between xFant and IE; left Nothing, the whole address block
        ''' is omitted.
        ''' </summary>
        Public Property enderEmit As TEnderEmi
        Public Property IE As String
        Public Property CRT As String
    End Class

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TEnderEmi
        Public Property xLgr As String
        Public Property nro As String
        Public Property xBairro As String
        Public Property cMun As String
        Public Property xMun As String
        Public Property UF As String
        Public Property CEP As String
        ''' <summary>
        ''' cPais and xPais default to a fixed country code and name, so callers normally fill only
        ''' the other address fields.
        ''' </summary>
        Public Property cPais As String = "1058"
        Public Property xPais As String = "BRASIL"
        Public Property fone As String
    End Class

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDest
        ''' <summary>
        ''' Both CNPJ and CPF are declared. Only the non-Nothing one is written; if both are set,
        ''' both appear in this order.
        ''' </summary>
        Public Property CNPJ As String
        Public Property CPF As String
        ''' <summary>
        ''' Defaults to "9", so any dest instance writes at least this element even when CNPJ and
        ''' CPF are both Nothing.
        ''' </summary>
        Public Property indIEDest As String = "9"
    End Class

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDet
        Public Property prod As TNFeInfNFeDetProd
        Public Property imposto As TNFeInfNFeDetImposto
        ''' <summary>
        ''' The item number is an attribute of det holding whatever text the caller gives; nothing
        ''' here numbers items automatically.
        ''' </summary>
        <XmlAttribute> Public Property nItem As String
    End Class

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetProd
        Public Property cProd As String
        ''' <summary>
        ''' cEAN and cEANTrib both default to "SEM GTIN", which is written for products without a
        ''' barcode unless replaced.
        ''' </summary>
        Public Property cEAN As String = "SEM GTIN"
        Public Property xProd As String
        Public Property NCM As String
        Public Property CFOP As String
        Public Property uCom As String
        Public Property qCom As String
        Public Property vUnCom As String
        Public Property vProd As String
        Public Property cEANTrib As String = "SEM GTIN"
        Public Property uTrib As String
        Public Property qTrib As String
        Public Property vUnTrib As String
        ''' <summary>
        ''' Optional per-item discount. Nothing omits it, whereas the vDesc total in ICMSTot has no
        ''' default and must be set by the caller.
        ''' </summary>
        Public Property vDesc As String
        ''' <summary>
        ''' indTot defaults to "1" and is written for every item unless changed.
        ''' </summary>
        Public Property indTot As String = "1"
    End Class

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImposto
        ''' <summary>
        ''' ICMS, PIS and COFINS are written in this order. Each wrapper holds a single Item whose
        ''' runtime type picks the child element.
        ''' </summary>
        Public Property ICMS As TNFeInfNFeDetImpostoICMS
        Public Property PIS As TNFeInfNFeDetImpostoPIS
        Public Property COFINS As TNFeInfNFeDetImpostoCOFINS
    End Class

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMS
        ''' <summary>
        ''' Choice element: XmlSerializer picks the child element name from the runtime type of
        ''' Item. For example, an ICMS60 instance is written as ICMS60 and an ICMSSN102 instance as
        ''' ICMSSN102. Nothing writes an empty ICMS, and an object of an unlisted type makes
        ''' serialization throw. On read, the element name decides which class is created.
        ''' </summary>
        <XmlElement("ICMS00", GetType(TNFeInfNFeDetImpostoICMSICMS00)), XmlElement("ICMS10", GetType(TNFeInfNFeDetImpostoICMSICMS10)),
         XmlElement("ICMS20", GetType(TNFeInfNFeDetImpostoICMSICMS20)), XmlElement("ICMS30", GetType(TNFeInfNFeDetImpostoICMSICMS30)),
         XmlElement("ICMS40", GetType(TNFeInfNFeDetImpostoICMSICMS40)), XmlElement("ICMS51", GetType(TNFeInfNFeDetImpostoICMSICMS51)),
         XmlElement("ICMS60", GetType(TNFeInfNFeDetImpostoICMSICMS60)), XmlElement("ICMS70", GetType(TNFeInfNFeDetImpostoICMSICMS70)),
         XmlElement("ICMS90", GetType(TNFeInfNFeDetImpostoICMSICMS90)), XmlElement("ICMSSN101", GetType(TNFeInfNFeDetImpostoICMSICMSSN101)),
         XmlElement("ICMSSN102", GetType(TNFeInfNFeDetImpostoICMSICMSSN102)), XmlElement("ICMSSN201", GetType(TNFeInfNFeDetImpostoICMSICMSSN201)),
         XmlElement("ICMSSN202", GetType(TNFeInfNFeDetImpostoICMSICMSSN202)), XmlElement("ICMSSN500", GetType(TNFeInfNFeDetImpostoICMSICMSSN500)),
         XmlElement("ICMSSN900", GetType(TNFeInfNFeDetImpostoICMSICMSSN900))>
        Public Property Item As Object
    End Class

    ' Origem da mercadoria (0 a 8).
    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Enum Torig
        ''' <summary>
        ''' XmlEnum maps each member to its text code, so Item3 is written as "3". Reading a code
        ''' outside "0" to "8" fails deserialization.
        ''' </summary>
        <XmlEnum("0")> Item0
        <XmlEnum("1")> Item1
        <XmlEnum("2")> Item2
        <XmlEnum("3")> Item3
        <XmlEnum("4")> Item4
        <XmlEnum("5")> Item5
        <XmlEnum("6")> Item6
        <XmlEnum("7")> Item7
        <XmlEnum("8")> Item8
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS00
        ''' <summary>
        ''' orig and CST are non-nullable enums, so they are always written. A freshly created
        ''' ICMS00 already serializes orig as "0" and CST as "00" without any assignment.
        ''' </summary>
        Public Property orig As Torig
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS00CST
        ''' <summary>
        ''' A single-member enum pins modBC to "0" for this group; an input with another value
        ''' cannot be read into it.
        ''' </summary>
        Public Property modBC As TNFeInfNFeDetImpostoICMSICMS00ModBC
        ''' <summary>
        ''' Monetary and rate fields are strings, so the caller supplies the decimal formatting, for
        ''' example "12.50"; Nothing omits the element.
        ''' </summary>
        Public Property vBC As String
        Public Property pICMS As String
        Public Property vICMS As String
    End Class
    Public Enum TNFeInfNFeDetImpostoICMSICMS00CST
        <XmlEnum("00")> Item00
    End Enum
    Public Enum TNFeInfNFeDetImpostoICMSICMS00ModBC
        <XmlEnum("0")> Item0
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS10
        Public Property orig As Torig
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS10CST
        ''' <summary>
        ''' This group fixes modBC to "3" and modBCST to "4" through single-member enums, unlike
        ''' ICMS00, where modBC is "0".
        ''' </summary>
        Public Property modBC As TNFeInfNFeDetImpostoICMSICMS10ModBC
        Public Property vBC As String
        Public Property pICMS As String
        Public Property vICMS As String
        Public Property modBCST As TNFeInfNFeDetImpostoICMSICMS10ModBCST
        Public Property pMVAST As String
        ''' <summary>
        ''' pRedBCST sits between pMVAST and vBCST; leaving it Nothing omits it without disturbing
        ''' the order of the others.
        ''' </summary>
        Public Property pRedBCST As String
        Public Property vBCST As String
        Public Property pICMSST As String
        Public Property vICMSST As String
    End Class
    Public Enum TNFeInfNFeDetImpostoICMSICMS10CST
        <XmlEnum("10")> Item10
    End Enum
    Public Enum TNFeInfNFeDetImpostoICMSICMS10ModBC
        <XmlEnum("3")> Item3
    End Enum
    Public Enum TNFeInfNFeDetImpostoICMSICMS10ModBCST
        <XmlEnum("4")> Item4
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS20
        Public Property orig As Torig
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS20CST
        Public Property modBC As TNFeInfNFeDetImpostoICMSICMS20ModBC
        ''' <summary>
        ''' In this group pRedBC comes before vBC, while ICMSSN900 declares vBC before pRedBC.
        ''' Keeping each declaration order is what keeps each group's element order.
        ''' </summary>
        Public Property pRedBC As String
        Public Property vBC As String
        Public Property pICMS As String
        Public Property vICMS As String
    End Class
    Public Enum TNFeInfNFeDetImpostoICMSICMS20CST
        <XmlEnum("20")> Item20
    End Enum
    Public Enum TNFeInfNFeDetImpostoICMSICMS20ModBC
        <XmlEnum("0")> Item0
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS30
        Public Property orig As Torig
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS30CST
        ''' <summary>
        ''' Only substitution fields are present here: no modBC, vBC or vICMS, so a CST 30 item
        ''' cannot carry its own ICMS amounts.
        ''' </summary>
        Public Property modBCST As TNFeInfNFeDetImpostoICMSICMS30ModBCST
        Public Property pMVAST As String
        Public Property vBCST As String
        Public Property pICMSST As String
        Public Property vICMSST As String
    End Class
    Public Enum TNFeInfNFeDetImpostoICMSICMS30CST
        <XmlEnum("30")> Item30
    End Enum
    Public Enum TNFeInfNFeDetImpostoICMSICMS30ModBCST
        <XmlEnum("4")> Item4
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS40
        Public Property orig As Torig
        ''' <summary>
        ''' One class serves three codes; the caller picks Item40, Item41 or Item50, and the default
        ''' is Item40.
        ''' </summary>
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS40CST
    End Class
    Public Enum TNFeInfNFeDetImpostoICMSICMS40CST
        <XmlEnum("40")> Item40
        <XmlEnum("41")> Item41
        <XmlEnum("50")> Item50
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS51
        Public Property orig As Torig
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS51CST
        ''' <summary>
        ''' modBC is fixed to "1" here, another value from the other groups, so each group's modBC
        ''' enum is its own type and is not interchangeable.
        ''' </summary>
        Public Property modBC As TNFeInfNFeDetImpostoICMSICMS51ModBC
        Public Property pRedBC As String
        Public Property vBC As String
        Public Property pICMS As String
        Public Property vICMS As String
    End Class
    Public Enum TNFeInfNFeDetImpostoICMSICMS51CST
        <XmlEnum("51")> Item51
    End Enum
    Public Enum TNFeInfNFeDetImpostoICMSICMS51ModBC
        <XmlEnum("1")> Item1
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS60
        Public Property orig As Torig
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS60CST
        ''' <summary>
        ''' The three retained-substitution fields are all optional strings; a bare ICMS60 writes
        ''' only orig and CST.
        ''' </summary>
        Public Property vBCSTRet As String
        Public Property pST As String
        Public Property vICMSSTRet As String
    End Class
    Public Enum TNFeInfNFeDetImpostoICMSICMS60CST
        <XmlEnum("60")> Item60
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS70
        Public Property orig As Torig
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS70CST
        ''' <summary>
        ''' Combines reduced own-operation fields with substitution fields. modBC is fixed to "0"
        ''' and modBCST to "4".
        ''' </summary>
        Public Property modBC As TNFeInfNFeDetImpostoICMSICMS70ModBC
        Public Property pRedBC As String
        Public Property vBC As String
        Public Property pICMS As String
        Public Property vICMS As String
        Public Property modBCST As TNFeInfNFeDetImpostoICMSICMS70ModBCST
        Public Property pMVAST As String
        Public Property vBCST As String
        Public Property pICMSST As String
        Public Property vICMSST As String
    End Class
    Public Enum TNFeInfNFeDetImpostoICMSICMS70CST
        <XmlEnum("70")> Item70
    End Enum
    Public Enum TNFeInfNFeDetImpostoICMSICMS70ModBC
        <XmlEnum("0")> Item0
    End Enum
    Public Enum TNFeInfNFeDetImpostoICMSICMS70ModBCST
        <XmlEnum("4")> Item4
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMS90
        Public Property orig As Torig
        ''' <summary>
        ''' Only orig and CST exist, so an ICMS90 item can never carry base or amount values through
        ''' this class.
        ''' </summary>
        Public Property CST As TNFeInfNFeDetImpostoICMSICMS90CST
    End Class
    Public Enum TNFeInfNFeDetImpostoICMSICMS90CST
        <XmlEnum("90")> Item90
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMSSN101
        Public Property orig As Torig
        ''' <summary>
        ''' Groups under ICMSSN use a CSOSN element instead of CST. Its enum default Item101 is
        ''' written even when not assigned.
        ''' </summary>
        Public Property CSOSN As TNFeInfNFeDetImpostoICMSICMSSN101CSOSN
        Public Property pCredSN As String
        Public Property vCredICMSSN As String
    End Class
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN101CSOSN
        <XmlEnum("101")> Item101
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMSSN102
        Public Property orig As Torig
        ''' <summary>
        ''' One class covers CSOSN 102, 103, 300 and 400; each writes only orig and CSOSN.
        ''' </summary>
        Public Property CSOSN As TNFeInfNFeDetImpostoICMSICMSSN102CSOSN
    End Class
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN102CSOSN
        <XmlEnum("102")> Item102
        <XmlEnum("103")> Item103
        <XmlEnum("300")> Item300
        <XmlEnum("400")> Item400
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMSSN201
        Public Property orig As Torig
        Public Property CSOSN As TNFeInfNFeDetImpostoICMSICMSSN201CSOSN
        ''' <summary>
        ''' modBCST is fixed to "5" in both ICMSSN201 and ICMSSN202, where the standard-regime
        ''' groups use "4".
        ''' </summary>
        Public Property modBCST As TNFeInfNFeDetImpostoICMSICMSSN201ModBCST
        Public Property pMVAST As String
        Public Property pRedBCST As String
        Public Property vBCST As String
        Public Property pICMSST As String
        Public Property vICMSST As String
        ''' <summary>
        ''' The credit fields come after the substitution fields, so they are written last in the
        ''' group.
        ''' </summary>
        Public Property pCredSN As String
        Public Property vCredICMSSN As String
    End Class
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN201CSOSN
        <XmlEnum("201")> Item201
    End Enum
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN201ModBCST
        <XmlEnum("5")> Item5
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMSSN202
        Public Property orig As Torig
        ''' <summary>
        ''' Covers CSOSN 202 and 203. It has the same fields as ICMSSN201 minus the two credit
        ''' fields.
        ''' </summary>
        Public Property CSOSN As TNFeInfNFeDetImpostoICMSICMSSN202CSOSN
        Public Property modBCST As TNFeInfNFeDetImpostoICMSICMSSN202ModBCST
        Public Property pMVAST As String
        Public Property pRedBCST As String
        Public Property vBCST As String
        Public Property pICMSST As String
        Public Property vICMSST As String
    End Class
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN202CSOSN
        <XmlEnum("202")> Item202
        <XmlEnum("203")> Item203
    End Enum
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN202ModBCST
        <XmlEnum("5")> Item5
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMSSN500
        Public Property orig As Torig
        Public Property CSOSN As TNFeInfNFeDetImpostoICMSICMSSN500CSOSN
        ''' <summary>
        ''' Same retained-substitution fields and order as ICMS60, under CSOSN 500.
        ''' </summary>
        Public Property vBCSTRet As String
        Public Property pST As String
        Public Property vICMSSTRet As String
    End Class
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN500CSOSN
        <XmlEnum("500")> Item500
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoICMSICMSSN900
        Public Property orig As Torig
        Public Property CSOSN As TNFeInfNFeDetImpostoICMSICMSSN900CSOSN
        ''' <summary>
        ''' modBC is fixed to "1". The group has no modBCST property, so its substitution fields are
        ''' written without a base-mode element.
        ''' </summary>
        Public Property modBC As TNFeInfNFeDetImpostoICMSICMSSN900ModBC
        Public Property vBC As String
        Public Property pRedBC As String
        Public Property pICMS As String
        Public Property vICMS As String
        Public Property pMVAST As String
        Public Property pRedBCST As String
        Public Property vBCST As String
        Public Property pICMSST As String
        Public Property vICMSST As String
        Public Property pCredSN As String
        Public Property vCredICMSSN As String
    End Class
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN900CSOSN
        <XmlEnum("900")> Item900
    End Enum
    Public Enum TNFeInfNFeDetImpostoICMSICMSSN900ModBC
        <XmlEnum("1")> Item1
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoPIS
        ''' <summary>
        ''' Same choice mechanism as ICMS: the runtime type of Item chooses PISAliq, PISNT or
        ''' PISOutr.
        ''' </summary>
        <XmlElement("PISAliq", GetType(TNFeInfNFeDetImpostoPISPISAliq)), XmlElement("PISNT", GetType(TNFeInfNFeDetImpostoPISPISNT)),
         XmlElement("PISOutr", GetType(TNFeInfNFeDetImpostoPISPISOutr))>
        Public Property Item As Object
    End Class

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoPISPISAliq
        Public Property CST As TNFeInfNFeDetImpostoPISPISAliqCST
        Public Property vBC As String
        Public Property pPIS As String
        Public Property vPIS As String
    End Class
    Public Enum TNFeInfNFeDetImpostoPISPISAliqCST
        ''' <summary>
        ''' PISAliq can only carry CST "01".
        ''' </summary>
        <XmlEnum("01")> Item01
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoPISPISNT
        Public Property CST As TNFeInfNFeDetImpostoPISPISNTCST
    End Class
    Public Enum TNFeInfNFeDetImpostoPISPISNTCST
        ''' <summary>
        ''' PISNT takes CST "04" or "06", defaulting to "04", and has no value fields.
        ''' </summary>
        <XmlEnum("04")> Item04
        <XmlEnum("06")> Item06
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoPISPISOutr
        Public Property CST As TNFeInfNFeDetImpostoPISPISOutrCST
        Public Property vBC As String
        Public Property pPIS As String
        Public Property vPIS As String
    End Class
    Public Enum TNFeInfNFeDetImpostoPISPISOutrCST
        ''' <summary>
        ''' PISOutr is fixed to CST "99" and has the same fields as PISAliq.
        ''' </summary>
        <XmlEnum("99")> Item99
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoCOFINS
        ''' <summary>
        ''' Mirrors PIS exactly, with COFINS element names, CST sets and field names.
        ''' </summary>
        <XmlElement("COFINSAliq", GetType(TNFeInfNFeDetImpostoCOFINSCOFINSAliq)), XmlElement("COFINSNT", GetType(TNFeInfNFeDetImpostoCOFINSCOFINSNT)),
         XmlElement("COFINSOutr", GetType(TNFeInfNFeDetImpostoCOFINSCOFINSOutr))>
        Public Property Item As Object
    End Class

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoCOFINSCOFINSAliq
        Public Property CST As TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST
        Public Property vBC As String
        Public Property pCOFINS As String
        Public Property vCOFINS As String
    End Class
    Public Enum TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST
        <XmlEnum("01")> Item01
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoCOFINSCOFINSNT
        Public Property CST As TNFeInfNFeDetImpostoCOFINSCOFINSNTCST
    End Class
    Public Enum TNFeInfNFeDetImpostoCOFINSCOFINSNTCST
        <XmlEnum("04")> Item04
        <XmlEnum("06")> Item06
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeDetImpostoCOFINSCOFINSOutr
        Public Property CST As TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST
        Public Property vBC As String
        Public Property pCOFINS As String
        Public Property vCOFINS As String
    End Class
    Public Enum TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST
        <XmlEnum("99")> Item99
    End Enum

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeTotal
        ''' <summary>
        ''' Only the ICMSTot group is produced under total.
        ''' </summary>
        Public Property ICMSTot As TNFeInfNFeTotalICMSTot
    End Class

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeTotalICMSTot
        Public Property vBC As String
        Public Property vICMS As String
        ''' <summary>
        ''' Most totals default to "0.00". Only vBC, vICMS, vBCST, vST, vProd, vDesc, vPIS, vCOFINS
        ''' and vNF have no default, so they are omitted unless the caller computes and sets them.
        ''' </summary>
        Public Property vICMSDeson As String = "0.00"
        Public Property vFCP As String = "0.00"
        Public Property vBCST As String
        Public Property vST As String
        Public Property vFCPST As String = "0.00"
        Public Property vFCPSTRet As String = "0.00"
        Public Property vProd As String
        Public Property vFrete As String = "0.00"
        Public Property vSeg As String = "0.00"
        Public Property vDesc As String
        Public Property vII As String = "0.00"
        Public Property vIPI As String = "0.00"
        Public Property vIPIDevol As String = "0.00"
        Public Property vPIS As String
        Public Property vCOFINS As String
        Public Property vOutro As String = "0.00"
        ''' <summary>
        ''' Written last in ICMSTot. It is a free string, so nothing here checks it against the
        ''' other totals.
        ''' </summary>
        Public Property vNF As String
    End Class

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeTransp
        ''' <summary>
        ''' The transport group holds only modFrete, defaulting to "9".
        ''' </summary>
        Public Property modFrete As String = "9"
    End Class

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFePag
        ''' <summary>
        ''' Flattened like det: each payment becomes its own detPag element, followed by vTroco,
        ''' which Nothing omits.
        ''' </summary>
        <XmlElement("detPag")> Public Property detPag As TNFeInfNFePagDetPag()
        Public Property vTroco As String
    End Class

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFePagDetPag
        ''' <summary>
        ''' Payment type and amount are both plain text set by the caller.
        ''' </summary>
        Public Property tPag As String
        Public Property vPag As String
    End Class

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeInfAdic
        ''' <summary>
        ''' Free text. XmlSerializer escapes characters such as &amp; and &lt;, so callers should
        ''' not pre-escape them.
        ''' </summary>
        Public Property infCpl As String
    End Class

    <XmlType([Namespace]:="http://www.portalfiscal.inf.br/nfe")>
    Public Class TNFeInfNFeSupl
        ''' <summary>
        ''' The QR code content is stored as text; any &amp; in it is escaped as &amp;amp; on
        ''' writing and restored on reading.
        ''' </summary>
        Public Property qrCode As String
        Public Property urlChave As String
    End Class
End Namespace

Imports System.Xml.Serialization

' Comprobante fiscal digital por Internet, versión 4.0 (http://www.sat.gob.mx/cfd/4), with the
' members this library fills and reads.

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
<XmlRoot([Namespace]:="http://www.sat.gob.mx/cfd/4", IsNullable:=False)>
Public Class Comprobante
    ''' <summary>
    ''' Prefixes added to this collection before serializing are declared on the root Comprobante
    ''' element. Descendant elements in those namespaces then reuse the prefixes instead of
    ''' redeclaring them.
    ''' </summary>
    <XmlNamespaceDeclarations()> Public xmlns As XmlSerializerNamespaces
    ''' <summary>
    ''' Written as xsi:schemaLocation on the root. The initializer pairs the cfd/4 namespace with
    ''' its XSD, so each new instance carries this value unless it is overwritten.
    ''' </summary>
    <XmlAttribute("schemaLocation", [Namespace]:="http://www.w3.org/2001/XMLSchema-instance")>
    Public xsiSchemaLocation As String = "http://www.sat.gob.mx/cfd/4 http://www.sat.gob.mx/sitio_internet/cfd/4/cfdv40.xsd"

    ''' <summary>
    ''' Child elements are written in the order these fields are declared, so moving a field
    ''' reorders the output. A field left Nothing writes no element.
    ''' </summary>
    Public InformacionGlobal As ComprobanteInformacionGlobal
    ''' <summary>
    ''' XmlElement on an array writes each entry as its own CfdiRelacionados element directly under
    ''' Comprobante, with no wrapper around them.
    ''' </summary>
    <XmlElement("CfdiRelacionados")> Public CfdiRelacionados As ComprobanteCfdiRelacionados()
    Public Emisor As ComprobanteEmisor
    Public Receptor As ComprobanteReceptor
    ''' <summary>
    ''' XmlArrayItem produces one Conceptos wrapper element with a Concepto child for each entry.
    ''' Leaving the array Nothing omits the wrapper entirely.
    ''' </summary>
    <XmlArrayItem("Concepto", IsNullable:=False)> Public Conceptos As ComprobanteConcepto()
    Public Impuestos As ComprobanteImpuestos
    ''' <summary>
    ''' Complemento and Addenda hold raw XmlElement nodes. A typed complement such as detallista has
    ''' to be turned into an XmlElement before it can be placed in Any.
    ''' </summary>
    Public Complemento As ComprobanteComplemento
    Public Addenda As ComprobanteAddenda

    ''' <summary>
    ''' Attributes are written before any child element, wherever the field sits. The initializer
    ''' makes every new instance declare version 4.0.
    ''' </summary>
    <XmlAttribute()> Public Version As String = "4.0"
    <XmlAttribute()> Public Serie As String
    <XmlAttribute()> Public Folio As String
    ''' <summary>
    ''' Fecha is a plain String, so the caller supplies the exact text; nothing here formats a date.
    ''' </summary>
    <XmlAttribute()> Public Fecha As String
    <XmlAttribute()> Public Sello As String
    ''' <summary>
    ''' A value-type attribute paired with a Specified flag is written only when that flag is True.
    ''' FormaPago defaults to Item01, so leaving FormaPagoSpecified False is the only way to omit
    ''' it.
    ''' </summary>
    <XmlAttribute()> Public FormaPago As c_FormaPago
    <XmlIgnore()> Public FormaPagoSpecified As Boolean
    <XmlAttribute()> Public NoCertificado As String
    <XmlAttribute()> Public Certificado As String
    <XmlAttribute()> Public CondicionesDePago As String
    ''' <summary>
    ''' SubTotal and Total have no Specified flag, so they are always written, as 0 when unset. The
    ''' text keeps the Decimal's own scale, so 100.5D is written as 100.5 and 100.50D as 100.50.
    ''' </summary>
    <XmlAttribute()> Public SubTotal As Decimal
    <XmlAttribute()> Public Descuento As Decimal
    <XmlIgnore()> Public DescuentoSpecified As Boolean
    ''' <summary>
    ''' Moneda has no Specified flag and MXN is its first member, so a currency that is never
    ''' assigned is still written, as MXN.
    ''' </summary>
    <XmlAttribute()> Public Moneda As c_Moneda
    <XmlAttribute()> Public TipoCambio As Decimal
    <XmlIgnore()> Public TipoCambioSpecified As Boolean
    <XmlAttribute()> Public Total As Decimal
    <XmlAttribute()> Public TipoDeComprobante As c_TipoDeComprobante
    <XmlAttribute()> Public Exportacion As c_Exportacion
    <XmlAttribute()> Public MetodoPago As c_MetodoPago
    <XmlIgnore()> Public MetodoPagoSpecified As Boolean
    ''' <summary>
    ''' A String attribute left Nothing is simply not written, which is how LugarExpedicion and
    ''' Confirmacion become optional without a flag.
    ''' </summary>
    <XmlAttribute()> Public LugarExpedicion As String
    <XmlAttribute()> Public Confirmacion As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteInformacionGlobal
    ''' <summary>
    ''' Once InformacionGlobal is set, Periodicidad and Año are always written because they are
    ''' value types. Meses is free text.
    ''' </summary>
    <XmlAttribute()> Public Periodicidad As c_Periodicidad
    <XmlAttribute()> Public Meses As String
    <XmlAttribute()> Public Año As Short
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteCfdiRelacionados
    ''' <summary>
    ''' Each UUID is written as a repeated CfdiRelacionado child of this element, and the single
    ''' TipoRelacion covers all of them. UUIDs with different relation types therefore need separate
    ''' CfdiRelacionados entries.
    ''' </summary>
    <XmlElement("CfdiRelacionado")> Public CfdiRelacionado As ComprobanteCfdiRelacionadosCfdiRelacionado()
    <XmlAttribute()> Public TipoRelacion As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteCfdiRelacionadosCfdiRelacionado
    <XmlAttribute()> Public UUID As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteEmisor
    <XmlAttribute()> Public Rfc As String
    <XmlAttribute()> Public Nombre As String
    <XmlAttribute()> Public RegimenFiscal As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteReceptor
    <XmlAttribute()> Public Rfc As String
    <XmlAttribute()> Public Nombre As String
    <XmlAttribute()> Public DomicilioFiscalReceptor As String
    <XmlAttribute()> Public ResidenciaFiscal As String
    ''' <summary>
    ''' ResidenciaFiscal is a String but is still gated by its flag. Setting only the string writes
    ''' nothing, and reading the attribute sets the flag to True.
    ''' </summary>
    <XmlIgnore()> Public ResidenciaFiscalSpecified As Boolean
    <XmlAttribute()> Public NumRegIdTrib As String
    <XmlAttribute()> Public RegimenFiscalReceptor As String
    <XmlAttribute()> Public UsoCFDI As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteConcepto
    ''' <summary>
    ''' Children are written in this order: Impuestos, ACuentaTerceros, the repeated
    ''' InformacionAduanera and CuentaPredial, ComplementoConcepto, then the repeated Parte
    ''' elements.
    ''' </summary>
    Public Impuestos As ComprobanteConceptoImpuestos
    Public ACuentaTerceros As ComprobanteConceptoACuentaTerceros
    <XmlElement("InformacionAduanera")> Public InformacionAduanera As ComprobanteConceptoInformacionAduanera()
    <XmlElement("CuentaPredial")> Public CuentaPredial As ComprobanteConceptoCuentaPredial()
    Public ComplementoConcepto As ComprobanteConceptoComplementoConcepto
    <XmlElement("Parte")> Public Parte As ComprobanteConceptoParte()
    <XmlAttribute()> Public ClaveProdServ As String
    <XmlAttribute()> Public NoIdentificacion As String
    ''' <summary>
    ''' Cantidad, ValorUnitario and Importe are always written, and nothing here derives one from
    ''' the others. For 2 × 10.50, the caller assigns Importe 21.00 itself.
    ''' </summary>
    <XmlAttribute()> Public Cantidad As Decimal
    <XmlAttribute()> Public ClaveUnidad As String
    <XmlAttribute()> Public Unidad As String
    <XmlAttribute()> Public Descripcion As String
    <XmlAttribute()> Public ValorUnitario As Decimal
    <XmlAttribute()> Public Importe As Decimal
    <XmlAttribute()> Public Descuento As Decimal
    <XmlIgnore()> Public DescuentoSpecified As Boolean
    ''' <summary>
    ''' ObjetoImp has no Specified flag, so it is written as 01 when unassigned.
    ''' </summary>
    <XmlAttribute()> Public ObjetoImp As c_ObjetoImp
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteConceptoImpuestos
    ''' <summary>
    ''' Traslados and Retenciones each get their own wrapper element, in that order here. This is
    ''' the reverse of the document-level ComprobanteImpuestos.
    ''' </summary>
    <XmlArrayItem("Traslado", IsNullable:=False)> Public Traslados As ComprobanteConceptoImpuestosTraslado()
    <XmlArrayItem("Retencion", IsNullable:=False)> Public Retenciones As ComprobanteConceptoImpuestosRetencion()
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteConceptoImpuestosTraslado
    <XmlAttribute()> Public Base As Decimal
    <XmlAttribute()> Public Impuesto As c_Impuesto
    <XmlAttribute()> Public TipoFactor As c_TipoFactor
    ''' <summary>
    ''' With both flags False, a Traslado carries only Base, Impuesto and TipoFactor, which default
    ''' to 001 and Tasa.
    ''' </summary>
    <XmlAttribute()> Public TasaOCuota As Decimal
    <XmlIgnore()> Public TasaOCuotaSpecified As Boolean
    <XmlAttribute()> Public Importe As Decimal
    <XmlIgnore()> Public ImporteSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteConceptoImpuestosRetencion
    ''' <summary>
    ''' Unlike the concept Traslado, all five Retencion attributes are always written.
    ''' </summary>
    <XmlAttribute()> Public Base As Decimal
    <XmlAttribute()> Public Impuesto As c_Impuesto
    <XmlAttribute()> Public TipoFactor As c_TipoFactor
    <XmlAttribute()> Public TasaOCuota As Decimal
    <XmlAttribute()> Public Importe As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteConceptoACuentaTerceros
    <XmlAttribute()> Public RfcACuentaTerceros As String
    <XmlAttribute()> Public NombreACuentaTerceros As String
    <XmlAttribute()> Public RegimenFiscalACuentaTerceros As String
    <XmlAttribute()> Public DomicilioFiscalACuentaTerceros As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteConceptoInformacionAduanera
    <XmlAttribute()> Public NumeroPedimento As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteConceptoCuentaPredial
    <XmlAttribute()> Public Numero As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteConceptoComplementoConcepto
    <XmlAnyElement()> Public Any As XmlElement()
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteConceptoParte
    <XmlElement("InformacionAduanera")> Public InformacionAduanera As ComprobanteConceptoParteInformacionAduanera()
    <XmlAttribute()> Public ClaveProdServ As String
    <XmlAttribute()> Public NoIdentificacion As String
    <XmlAttribute()> Public Cantidad As Decimal
    <XmlAttribute()> Public Unidad As String
    <XmlAttribute()> Public Descripcion As String
    <XmlAttribute()> Public ValorUnitario As Decimal
    ''' <summary>
    ''' In a Parte, Cantidad is always written, but ValorUnitario and Importe appear only when their
    ''' flags are True.
    ''' </summary>
    <XmlIgnore()> Public ValorUnitarioSpecified As Boolean
    <XmlAttribute()> Public Importe As Decimal
    <XmlIgnore()> Public ImporteSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteConceptoParteInformacionAduanera
    <XmlAttribute()> Public NumeroPedimento As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteImpuestos
    ''' <summary>
    ''' Retenciones is declared first, so at document level its wrapper precedes Traslados.
    ''' </summary>
    <XmlArrayItem("Retencion", IsNullable:=False)> Public Retenciones As ComprobanteImpuestosRetencion()
    <XmlArrayItem("Traslado", IsNullable:=False)> Public Traslados As ComprobanteImpuestosTraslado()
    ''' <summary>
    ''' Each total is written only when its flag is True, so a document with only traslados can
    ''' leave TotalImpuestosRetenidos out.
    ''' </summary>
    <XmlAttribute()> Public TotalImpuestosRetenidos As Decimal
    <XmlIgnore()> Public TotalImpuestosRetenidosSpecified As Boolean
    <XmlAttribute()> Public TotalImpuestosTrasladados As Decimal
    <XmlIgnore()> Public TotalImpuestosTrasladadosSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteImpuestosRetencion
    <XmlAttribute()> Public Impuesto As c_Impuesto
    <XmlAttribute()> Public Importe As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteImpuestosTraslado
    <XmlAttribute()> Public Base As Decimal
    <XmlAttribute()> Public Impuesto As c_Impuesto
    <XmlAttribute()> Public TipoFactor As c_TipoFactor
    <XmlAttribute()> Public TasaOCuota As Decimal
    <XmlIgnore()> Public TasaOCuotaSpecified As Boolean
    <XmlAttribute()> Public Importe As Decimal
    <XmlIgnore()> Public ImporteSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteComplemento
    ''' <summary>
    ''' Each XmlElement in Any is written as-is with its own namespace. When reading, unrecognised
    ''' child elements are collected here.
    ''' </summary>
    <XmlAnyElement()> Public Any As XmlElement()
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/4")>
Public Class ComprobanteAddenda
    <XmlAnyElement()> Public Any As XmlElement()
End Class

' Catálogos del CFDI 4.0 (http://www.sat.gob.mx/sitio_internet/cfd/catalogos), only the codes the
' library assigns.

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")>
Public Enum c_FormaPago
    ''' <summary>
    ''' XmlEnum supplies the text that is written, so Item01 appears as 01 and the member name never
    ''' shows. Only the codes listed here can be written.
    ''' </summary>
    <XmlEnum("01")> Item01
    <XmlEnum("02")> Item02
    <XmlEnum("03")> Item03
    <XmlEnum("04")> Item04
    <XmlEnum("05")> Item05
    <XmlEnum("06")> Item06
    <XmlEnum("08")> Item08
    <XmlEnum("12")> Item12
    <XmlEnum("13")> Item13
    <XmlEnum("14")> Item14
    <XmlEnum("15")> Item15
    <XmlEnum("17")> Item17
    <XmlEnum("23")> Item23
    <XmlEnum("24")> Item24
    <XmlEnum("25")> Item25
    <XmlEnum("26")> Item26
    <XmlEnum("27")> Item27
    <XmlEnum("28")> Item28
    <XmlEnum("29")> Item29
    <XmlEnum("30")> Item30
    <XmlEnum("31")> Item31
    <XmlEnum("99")> Item99
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")>
Public Enum c_Moneda
    ''' <summary>
    ''' Without XmlEnum, each member is written by its own name, so the name must match the catalog
    ''' code exactly.
    ''' </summary>
    MXN
    USD
    EUR
    XXX
    JPY
    COP
    AED
    AFN
    ALL
    AMD
    ANG
    AOA
    ARS
    AUD
    AWG
    AZN
    BAM
    BBD
    BDT
    BGN
    BHD
    BIF
    BMD
    BND
    BOB
    BOV
    BRL
    BSD
    BTN
    BWP
    BYN
    BYR
    BZD
    CAD
    CDF
    CHE
    CHF
    CHW
    CLF
    CLP
    CNY
    COU
    CRC
    CUC
    CUP
    CVE
    CZK
    DJF
    DKK
    DOP
    DZD
    EGP
    ERN
    ETB
    FJD
    FKP
    GBP
    GEL
    GHS
    GIP
    GMD
    GNF
    GTQ
    GYD
    HKD
    HNL
    HRK
    HTG
    HUF
    IDR
    ILS
    INR
    IQD
    IRR
    ISK
    JMD
    JOD
    KES
    KGS
    KHR
    KMF
    KPW
    KRW
    KWD
    KYD
    KZT
    LAK
    LBP
    LKR
    LRD
    LSL
    LYD
    MAD
    MDL
    MGA
    MKD
    MMK
    MNT
    MOP
    MRO
    MRU
    MUR
    MVR
    MWK
    MXV
    MYR
    MZN
    NAD
    NGN
    NIO
    NOK
    NPR
    NZD
    OMR
    PAB
    PEN
    PGK
    PHP
    PKR
    PLN
    PYG
    QAR
    RON
    RSD
    RUB
    RWF
    SAR
    SBD
    SCR
    SDG
    SEK
    SGD
    SHP
    SLE
    SLL
    SOS
    SRD
    SSP
    STD
    STN
    SVC
    SYP
    SZL
    THB
    TJS
    TMT
    TND
    TOP
    ''' <summary>
    ''' The brackets only escape the VB keyword TRY and are not part of the name, so this member
    ''' serializes as TRY.
    ''' </summary>
    [TRY]
    TTD
    TWD
    TZS
    UAH
    UGX
    USN
    UYI
    UYU
    UYW
    UZS
    VED
    VEF
    VES
    VND
    VUV
    WST
    XAF
    XAG
    XAU
    XBA
    XBB
    XBC
    XBD
    XCD
    XDR
    XOF
    XPD
    XPF
    XPT
    XSU
    XTS
    XUA
    YER
    ZAR
    ZMW
    ZWL
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")>
Public Enum c_TipoDeComprobante
    ''' <summary>
    ''' Members are written by name, so the single letters are the attribute text.
    ''' </summary>
    I
    E
    T
    N
    P
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")>
Public Enum c_Exportacion
    <XmlEnum("01")> Item01
    <XmlEnum("02")> Item02
    <XmlEnum("03")> Item03
    <XmlEnum("04")> Item04
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")>
Public Enum c_MetodoPago
    PUE
    PPD
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")>
Public Enum c_Periodicidad
    <XmlEnum("01")> Item01
    <XmlEnum("02")> Item02
    <XmlEnum("03")> Item03
    <XmlEnum("04")> Item04
    <XmlEnum("05")> Item05
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")>
Public Enum c_ObjetoImp
    <XmlEnum("01")> Item01
    <XmlEnum("02")> Item02
    <XmlEnum("03")> Item03
    <XmlEnum("04")> Item04
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")>
Public Enum c_Impuesto
    ''' <summary>
    ''' The leading zeros survive because the text comes from XmlEnum, not from the integer value;
    ''' Item001 is 0.
    ''' </summary>
    <XmlEnum("001")> Item001
    <XmlEnum("002")> Item002
    <XmlEnum("003")> Item003
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")>
Public Enum c_TipoFactor
    ''' <summary>
    ''' Tasa is the first member, so it is the value of any TipoFactor that is never assigned.
    ''' </summary>
    Tasa
    Cuota
    Exento
End Enum

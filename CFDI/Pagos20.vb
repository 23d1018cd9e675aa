Imports System.Xml.Serialization

''' <summary>
''' Payments complement 2.0 (pago20:Pagos), in SAT's schema order. Data are attributes,
''' containers are elements; optional value types are written only when their …Specified flag is
''' True. The catalogs c_FormaPago, c_Moneda, c_ObjetoImp, c_Impuesto and c_TipoFactor are the
''' invoice's own.
''' </summary>
<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/Pagos20")>
<XmlRoot([Namespace]:="http://www.sat.gob.mx/Pagos20", IsNullable:=False)>
Public Class Pagos
    ''' <summary>
    ''' Declared before Pago, and XmlSerializer writes child elements in field order, so Totales
    ''' comes out ahead of the Pago elements; a field with no XML attribute becomes an element named
    ''' after the field.
    ''' </summary>
    Public Totales As PagosTotales
    ''' <summary>
    ''' XmlElement on an array writes each entry as a sibling Pago element with no wrapper around
    ''' them; a Nothing array writes none, and reading gathers every Pago child into this array.
    ''' </summary>
    <XmlElement("Pago")> Public Pago() As PagosPago
    ''' <summary>
    ''' Starts as "2.0", so a freshly built object serializes the Version attribute without the
    ''' caller setting it; a document read back keeps whatever text it carried.
    ''' </summary>
    <XmlAttribute()> Public Version As String = "2.0"
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/Pagos20")>
Public Class PagosTotales
    ''' <summary>
    ''' Each total is written only when its paired ...Specified field is True; e.g.
    ''' TotalRetencionesIVA = 160 with the flag False produces no attribute at all, and reading an
    ''' attribute sets the flag True.
    ''' </summary>
    <XmlAttribute()> Public TotalRetencionesIVA As Decimal
    <XmlIgnore()> Public TotalRetencionesIVASpecified As Boolean
    <XmlAttribute()> Public TotalRetencionesISR As Decimal
    <XmlIgnore()> Public TotalRetencionesISRSpecified As Boolean
    <XmlAttribute()> Public TotalRetencionesIEPS As Decimal
    <XmlIgnore()> Public TotalRetencionesIEPSSpecified As Boolean
    <XmlAttribute()> Public TotalTrasladosBaseIVA16 As Decimal
    <XmlIgnore()> Public TotalTrasladosBaseIVA16Specified As Boolean
    <XmlAttribute()> Public TotalTrasladosImpuestoIVA16 As Decimal
    <XmlIgnore()> Public TotalTrasladosImpuestoIVA16Specified As Boolean
    <XmlAttribute()> Public TotalTrasladosBaseIVA8 As Decimal
    <XmlIgnore()> Public TotalTrasladosBaseIVA8Specified As Boolean
    <XmlAttribute()> Public TotalTrasladosImpuestoIVA8 As Decimal
    <XmlIgnore()> Public TotalTrasladosImpuestoIVA8Specified As Boolean
    <XmlAttribute()> Public TotalTrasladosBaseIVA0 As Decimal
    <XmlIgnore()> Public TotalTrasladosBaseIVA0Specified As Boolean
    <XmlAttribute()> Public TotalTrasladosImpuestoIVA0 As Decimal
    <XmlIgnore()> Public TotalTrasladosImpuestoIVA0Specified As Boolean
    <XmlAttribute()> Public TotalTrasladosBaseIVAExento As Decimal
    <XmlIgnore()> Public TotalTrasladosBaseIVAExentoSpecified As Boolean
    ''' <summary>
    ''' MontoTotalPagos has no Specified partner, so it is always written, as "0" if never set.
    ''' </summary>
    <XmlAttribute()> Public MontoTotalPagos As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/Pagos20")>
Public Class PagosPago
    ''' <summary>
    ''' Also unwrapped: each related document is its own DoctoRelacionado child of Pago, written
    ''' before ImpuestosP because of field order.
    ''' </summary>
    <XmlElement("DoctoRelacionado")> Public DoctoRelacionado() As PagosPagoDoctoRelacionado
    Public ImpuestosP As PagosPagoImpuestosP
    ''' <summary>
    ''' Text given to creaPagos is read as a date, and written in SAT's form 2024-05-31T12:00:00.
    ''' </summary>
    <XmlAttribute(DataType:="dateTime")> Public FechaPago As Date
    <XmlAttribute()> Public FormaDePagoP As c_FormaPago
    <XmlAttribute()> Public MonedaP As c_Moneda
    ''' <summary>
    ''' A Decimal defaults to 0, so leaving TipoCambioPSpecified False drops the rate from the XML
    ''' instead of writing 0.
    ''' </summary>
    <XmlAttribute()> Public TipoCambioP As Decimal
    <XmlIgnore()> Public TipoCambioPSpecified As Boolean
    <XmlAttribute()> Public Monto As Decimal
    ''' <summary>
    ''' String attributes need no flag: a Nothing string is not written, so unset bank and account
    ''' fields vanish from the output.
    ''' </summary>
    <XmlAttribute()> Public NumOperacion As String
    <XmlAttribute()> Public RfcEmisorCtaOrd As String
    <XmlAttribute()> Public NomBancoOrdExt As String
    <XmlAttribute()> Public CtaOrdenante As String
    <XmlAttribute()> Public RfcEmisorCtaBen As String
    <XmlAttribute()> Public CtaBeneficiario As String
    ''' <summary>
    ''' Written as its XmlEnum text, and only when TipoCadPagoSpecified is True.
    ''' </summary>
    <XmlAttribute()> Public TipoCadPago As c_TipoCadenaPago
    <XmlIgnore()> Public TipoCadPagoSpecified As Boolean
    ''' <summary>
    ''' Byte arrays are written as base64 text and decoded back into bytes on reading; Nothing omits
    ''' the attribute.
    ''' </summary>
    <XmlAttribute(DataType:="base64Binary")> Public CertPago() As Byte
    <XmlAttribute()> Public CadPago As String
    <XmlAttribute(DataType:="base64Binary")> Public SelloPago() As Byte
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/Pagos20")>
Public Class PagosPagoDoctoRelacionado
    Public ImpuestosDR As PagosPagoDoctoRelacionadoImpuestosDR
    <XmlAttribute()> Public IdDocumento As String
    <XmlAttribute()> Public Serie As String
    <XmlAttribute()> Public Folio As String
    <XmlAttribute()> Public MonedaDR As c_Moneda
    ''' <summary>
    ''' EquivalenciaDR is optional through its flag, but NumParcialidad, the three amounts and
    ''' ObjetoImpDR are value types with no flag, so they are always written.
    ''' </summary>
    <XmlAttribute()> Public EquivalenciaDR As Decimal
    <XmlIgnore()> Public EquivalenciaDRSpecified As Boolean
    <XmlAttribute()> Public NumParcialidad As Integer
    <XmlAttribute()> Public ImpSaldoAnt As Decimal
    <XmlAttribute()> Public ImpPagado As Decimal
    <XmlAttribute()> Public ImpSaldoInsoluto As Decimal
    <XmlAttribute()> Public ObjetoImpDR As c_ObjetoImp
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/Pagos20")>
Public Class PagosPagoDoctoRelacionadoImpuestosDR
    ''' <summary>
    ''' XmlArrayItem yields a wrapper element named after the field, RetencionesDR, holding one
    ''' RetencionDR per entry; with IsNullable False, Nothing entries are skipped instead of being
    ''' written as nil, and a Nothing array leaves out the wrapper.
    ''' </summary>
    <XmlArrayItem("RetencionDR", IsNullable:=False)> Public RetencionesDR() As PagosPagoDoctoRelacionadoImpuestosDRRetencionDR
    <XmlArrayItem("TrasladoDR", IsNullable:=False)> Public TrasladosDR() As PagosPagoDoctoRelacionadoImpuestosDRTrasladoDR
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/Pagos20")>
Public Class PagosPagoDoctoRelacionadoImpuestosDRRetencionDR
    ''' <summary>
    ''' Every attribute of a withholding line is always written, TasaOCuotaDR included, unlike the
    ''' transfer line below.
    ''' </summary>
    <XmlAttribute()> Public BaseDR As Decimal
    <XmlAttribute()> Public ImpuestoDR As c_Impuesto
    <XmlAttribute()> Public TipoFactorDR As c_TipoFactor
    <XmlAttribute()> Public TasaOCuotaDR As Decimal
    <XmlAttribute()> Public ImporteDR As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/Pagos20")>
Public Class PagosPagoDoctoRelacionadoImpuestosDRTrasladoDR
    <XmlAttribute()> Public BaseDR As Decimal
    <XmlAttribute()> Public ImpuestoDR As c_Impuesto
    <XmlAttribute()> Public TipoFactorDR As c_TipoFactor
    ''' <summary>
    ''' Rate and amount carry flags here, so a transfer with both flags False serializes only
    ''' BaseDR, ImpuestoDR and TipoFactorDR.
    ''' </summary>
    <XmlAttribute()> Public TasaOCuotaDR As Decimal
    <XmlIgnore()> Public TasaOCuotaDRSpecified As Boolean
    <XmlAttribute()> Public ImporteDR As Decimal
    <XmlIgnore()> Public ImporteDRSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/Pagos20")>
Public Class PagosPagoImpuestosP
    ''' <summary>
    ''' The same wrapper pattern at payment level: RetencionesP around RetencionP items, TrasladosP
    ''' around TrasladoP items.
    ''' </summary>
    <XmlArrayItem("RetencionP", IsNullable:=False)> Public RetencionesP() As PagosPagoImpuestosPRetencionP
    <XmlArrayItem("TrasladoP", IsNullable:=False)> Public TrasladosP() As PagosPagoImpuestosPTrasladoP
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/Pagos20")>
Public Class PagosPagoImpuestosPRetencionP
    <XmlAttribute()> Public ImpuestoP As c_Impuesto
    <XmlAttribute()> Public ImporteP As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/Pagos20")>
Public Class PagosPagoImpuestosPTrasladoP
    <XmlAttribute()> Public BaseP As Decimal
    <XmlAttribute()> Public ImpuestoP As c_Impuesto
    <XmlAttribute()> Public TipoFactorP As c_TipoFactor
    <XmlAttribute()> Public TasaOCuotaP As Decimal
    ''' <summary>
    ''' Mirrors TrasladoDR: TasaOCuotaP and ImporteP are written only when their flags are set,
    ''' while BaseP is always written.
    ''' </summary>
    <XmlIgnore()> Public TasaOCuotaPSpecified As Boolean
    <XmlAttribute()> Public ImporteP As Decimal
    <XmlIgnore()> Public ImportePSpecified As Boolean
End Class

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/Pagos")>
Public Enum c_TipoCadenaPago
    ''' <summary>
    ''' Item01 is the only member and has value 0, the field's default; reading any TipoCadPago text
    ''' other than "01" makes XmlSerializer throw.
    ''' </summary>
    <XmlEnum("01")> Item01
End Enum

Imports System.Xml.Serialization

' Complemento de Comercio Exterior, versión 1.1 (http://www.sat.gob.mx/ComercioExterior11), with the
' members this library fills.

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ComercioExterior11")>
<XmlRoot([Namespace]:="http://www.sat.gob.mx/ComercioExterior11", IsNullable:=False)>
Public Class ComercioExterior
    ''' <summary>
    ''' Child elements are written in declared order: Emisor, the repeated Propietario entries,
    ''' Receptor, the repeated Destinatario entries, then a Mercancias wrapper. Any child left as
    ''' Nothing is omitted.
    ''' </summary>
    Public Emisor As ComercioExteriorEmisor
    ''' <summary>
    ''' Because of XmlElement, each Propietario is a sibling directly under ComercioExterior with no
    ''' wrapper.
    ''' </summary>
    <XmlElement("Propietario")> Public Propietario As ComercioExteriorPropietario()
    Public Receptor As ComercioExteriorReceptor
    <XmlElement("Destinatario")> Public Destinatario As ComercioExteriorDestinatario()
    <XmlArrayItem("Mercancia", IsNullable:=False)> Public Mercancias As ComercioExteriorMercancia()

    ''' <summary>
    ''' The initializer writes this on every instance unless the field is set to Nothing.
    ''' </summary>
    <XmlAttribute()> Public Version As String = "1.1"
    <XmlAttribute()> Public MotivoTraslado As c_MotivoTraslado
    <XmlIgnore()> Public MotivoTrasladoSpecified As Boolean
    ''' <summary>
    ''' There is no flag, so this is always written. The only member is Item2, which is also the
    ''' default, so the attribute reads "2".
    ''' </summary>
    <XmlAttribute()> Public TipoOperacion As c_TipoOperacion
    ''' <summary>
    ''' This is written only with its flag, and its only member, A1, is written by name.
    ''' </summary>
    <XmlAttribute()> Public ClaveDePedimento As c_ClavePedimento
    <XmlIgnore()> Public ClaveDePedimentoSpecified As Boolean
    ''' <summary>
    ''' This Integer is written only when CertificadoOrigenSpecified is True. NumCertificadoOrigen
    ''' has no flag of its own.
    ''' </summary>
    <XmlAttribute()> Public CertificadoOrigen As Integer
    <XmlIgnore()> Public CertificadoOrigenSpecified As Boolean
    <XmlAttribute()> Public NumCertificadoOrigen As String
    <XmlAttribute()> Public NumeroExportadorConfiable As String
    ''' <summary>
    ''' c_INCOTERM has no XmlEnum entries, so the member name, such as FOB, is the text. An
    ''' unassigned value is CFR, member 0.
    ''' </summary>
    <XmlAttribute()> Public Incoterm As c_INCOTERM
    <XmlIgnore()> Public IncotermSpecified As Boolean
    <XmlAttribute()> Public Subdivision As Integer
    <XmlIgnore()> Public SubdivisionSpecified As Boolean
    <XmlAttribute()> Public Observaciones As String
    ''' <summary>
    ''' TipoCambioUSD and TotalUSD are each written only with their own flag and keep the Decimal's
    ''' scale, so 20.5D writes "20.5".
    ''' </summary>
    <XmlAttribute()> Public TipoCambioUSD As Decimal
    <XmlIgnore()> Public TipoCambioUSDSpecified As Boolean
    <XmlAttribute()> Public TotalUSD As Decimal
    <XmlIgnore()> Public TotalUSDSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ComercioExterior11")>
Public Class ComercioExteriorEmisor
    Public Domicilio As ComercioExteriorEmisorDomicilio
    <XmlAttribute()> Public Curp As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ComercioExterior11")>
Public Class ComercioExteriorEmisorDomicilio
    <XmlAttribute()> Public Calle As String
    <XmlAttribute()> Public NumeroExterior As String
    <XmlAttribute()> Public NumeroInterior As String
    <XmlAttribute()> Public Colonia As String
    ''' <summary>
    ''' Only Colonia, Localidad and Municipio have flags in this address. They are dropped while
    ''' their flags are False even if they hold text, whereas the other parts are written whenever
    ''' they are not Nothing.
    ''' </summary>
    <XmlIgnore()> Public ColoniaSpecified As Boolean
    <XmlAttribute()> Public Localidad As String
    <XmlIgnore()> Public LocalidadSpecified As Boolean
    <XmlAttribute()> Public Referencia As String
    <XmlAttribute()> Public Municipio As String
    <XmlIgnore()> Public MunicipioSpecified As Boolean
    <XmlAttribute()> Public Estado As String
    <XmlAttribute()> Public Pais As String
    <XmlAttribute()> Public CodigoPostal As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ComercioExterior11")>
Public Class ComercioExteriorPropietario
    <XmlAttribute()> Public NumRegIdTrib As String
    <XmlAttribute()> Public ResidenciaFiscal As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ComercioExterior11")>
Public Class ComercioExteriorReceptor
    Public Domicilio As ComercioExteriorReceptorDomicilio
    <XmlAttribute()> Public NumRegIdTrib As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ComercioExterior11")>
Public Class ComercioExteriorReceptorDomicilio
    ''' <summary>
    ''' There are no flags here, so every part is written when it is not Nothing.
    ''' </summary>
    <XmlAttribute()> Public Calle As String
    <XmlAttribute()> Public NumeroExterior As String
    <XmlAttribute()> Public NumeroInterior As String
    <XmlAttribute()> Public Colonia As String
    <XmlAttribute()> Public Localidad As String
    <XmlAttribute()> Public Referencia As String
    <XmlAttribute()> Public Municipio As String
    <XmlAttribute()> Public Estado As String
    <XmlAttribute()> Public Pais As String
    <XmlAttribute()> Public CodigoPostal As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ComercioExterior11")>
Public Class ComercioExteriorDestinatario
    ''' <summary>
    ''' A recipient may carry several Domicilio elements, each written directly inside Destinatario.
    ''' </summary>
    <XmlElement("Domicilio")> Public Domicilio As ComercioExteriorDestinatarioDomicilio()
    <XmlAttribute()> Public NumRegIdTrib As String
    <XmlAttribute()> Public Nombre As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ComercioExterior11")>
Public Class ComercioExteriorDestinatarioDomicilio
    <XmlAttribute()> Public Calle As String
    <XmlAttribute()> Public NumeroExterior As String
    <XmlAttribute()> Public NumeroInterior As String
    <XmlAttribute()> Public Colonia As String
    <XmlAttribute()> Public Localidad As String
    <XmlAttribute()> Public Referencia As String
    <XmlAttribute()> Public Municipio As String
    <XmlAttribute()> Public Estado As String
    <XmlAttribute()> Public Pais As String
    <XmlAttribute()> Public CodigoPostal As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ComercioExterior11")>
Public Class ComercioExteriorMercancia
    ''' <summary>
    ''' These entries repeat inside each Mercancia without a wrapper.
    ''' </summary>
    <XmlElement("DescripcionesEspecificas")> Public DescripcionesEspecificas As ComercioExteriorMercanciaDescripcionesEspecificas()
    <XmlAttribute()> Public NoIdentificacion As String
    <XmlAttribute()> Public FraccionArancelaria As String
    <XmlIgnore()> Public FraccionArancelariaSpecified As Boolean
    ''' <summary>
    ''' CantidadAduana, UnidadAduana and ValorUnitarioAduana each have a separate flag.
    ''' </summary>
    <XmlAttribute()> Public CantidadAduana As Decimal
    <XmlIgnore()> Public CantidadAduanaSpecified As Boolean
    <XmlAttribute()> Public UnidadAduana As String
    <XmlIgnore()> Public UnidadAduanaSpecified As Boolean
    <XmlAttribute()> Public ValorUnitarioAduana As Decimal
    <XmlIgnore()> Public ValorUnitarioAduanaSpecified As Boolean
    ''' <summary>
    ''' There is no flag, so this is always written, even when it is 0.
    ''' </summary>
    <XmlAttribute()> Public ValorDolares As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ComercioExterior11")>
Public Class ComercioExteriorMercanciaDescripcionesEspecificas
    <XmlAttribute()> Public Marca As String
    <XmlAttribute()> Public Modelo As String
    <XmlAttribute()> Public SubModelo As String
    <XmlAttribute()> Public NumeroSerie As String
End Class

' Catálogos del Comercio Exterior (http://www.sat.gob.mx/sitio_internet/cfd/catalogos/ComExt), only
' the codes the library assigns.

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/ComExt")>
Public Enum c_MotivoTraslado
    ''' <summary>
    ''' XmlEnum turns each member into its two-digit catalog text, Item99 included. Member 0,
    ''' Item01, is the default.
    ''' </summary>
    <XmlEnum("01")> Item01
    <XmlEnum("02")> Item02
    <XmlEnum("03")> Item03
    <XmlEnum("04")> Item04
    <XmlEnum("05")> Item05
    <XmlEnum("99")> Item99
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/ComExt")>
Public Enum c_TipoOperacion
    <XmlEnum("2")> Item2
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/ComExt")>
Public Enum c_ClavePedimento
    A1
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/ComExt")>
Public Enum c_INCOTERM
    CFR
    CIF
    CPT
    CIP
    DAF
    DAP
    DAT
    DES
    DEQ
    DDU
    DDP
    EXW
    FCA
    FAS
    FOB
End Enum

Imports System.Xml.Serialization

' Complemento de notarios públicos 1.0 (http://www.sat.gob.mx/notariospublicos).

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
<XmlRoot([Namespace]:="http://www.sat.gob.mx/notariospublicos", IsNullable:=False)>
Public Class NotariosPublicos
    ''' <summary>
    ''' Serialized as a DescInmuebles wrapper element that holds one DescInmueble child per array
    ''' entry. When the array is Nothing, the wrapper is left out entirely. The XmlElement arrays
    ''' further down write no wrapper; this XmlArrayItem keeps that extra level.
    ''' </summary>
    <XmlArrayItem("DescInmueble", IsNullable:=False)> Public DescInmuebles As NotariosPublicosDescInmueble()
    ''' <summary>
    ''' The Datos fields become child elements in declaration order, so moving one of these lines
    ''' changes element order in the XML. A field left as Nothing produces no element.
    ''' </summary>
    Public DatosOperacion As NotariosPublicosDatosOperacion
    Public DatosNotario As NotariosPublicosDatosNotario
    Public DatosEnajenante As NotariosPublicosDatosEnajenante
    Public DatosAdquiriente As NotariosPublicosDatosAdquiriente
    ''' <summary>
    ''' The initializer runs when the object is constructed, so a new instance writes Version="1.0".
    ''' On reading, the attribute found in the document replaces it.
    ''' </summary>
    <XmlAttribute()> Public Version As String = "1.0"
End Class

''' <summary>
''' AnonymousType=True keeps this class out of the schema as a named type. Only the element and
''' attribute names and the shared namespace matter for the XML.
''' </summary>
<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDescInmueble
    ''' <summary>
    ''' A string attribute left as Nothing is omitted from the output rather than written empty.
    ''' </summary>
    <XmlAttribute()> Public TipoInmueble As String
    <XmlAttribute()> Public Calle As String
    <XmlAttribute()> Public NoExterior As String
    <XmlAttribute()> Public NoInterior As String
    <XmlAttribute()> Public Colonia As String
    <XmlAttribute()> Public Localidad As String
    <XmlAttribute()> Public Referencia As String
    <XmlAttribute()> Public Municipio As String
    ''' <summary>
    ''' Written through the XmlEnum names of NotariosPublicosEntidadFederativa. That enum has no
    ''' member for 0, so an Estado that is never assigned holds 0. That value has no XML name, and
    ''' serializing it throws.
    ''' </summary>
    <XmlAttribute()> Public Estado As NotariosPublicosEntidadFederativa
    <XmlAttribute()> Public Pais As String
    <XmlAttribute()> Public CodigoPostal As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosOperacion
    <XmlAttribute()> Public NumInstrumentoNotarial As String
    ''' <summary>
    ''' DataType "date" writes only the calendar part, in yyyy-MM-dd form. Any time of day on the
    ''' Date value is dropped.
    ''' </summary>
    <XmlAttribute(DataType:="date")> Public FechaInstNotarial As Date
    ''' <summary>
    ''' Decimal attributes are value types with no Specified companion, so all three are always
    ''' written, and an unassigned one appears as "0". The text is produced without regard to the
    ''' current culture, so the decimal separator is always a point.
    ''' </summary>
    <XmlAttribute()> Public MontoOperacion As Decimal
    <XmlAttribute()> Public Subtotal As Decimal
    <XmlAttribute()> Public IVA As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosNotario
    <XmlAttribute()> Public CURP As String
    ''' <summary>
    ''' Always written. An unassigned notary number comes out as "0".
    ''' </summary>
    <XmlAttribute()> Public NumNotaria As Integer
    ''' <summary>
    ''' Same rule as Estado: it must hold one of the values 1 to 32, or serialization throws.
    ''' </summary>
    <XmlAttribute()> Public EntidadFederativa As NotariosPublicosEntidadFederativa
    <XmlAttribute()> Public Adscripcion As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosEnajenante
    ''' <summary>
    ''' Item holds one of two shapes, and the serializer picks the element name from the runtime
    ''' type of Item. A DatosEnajenantesCopSC instance is written as DatosEnajenantesCopSC, and a
    ''' DatosUnEnajenante instance as DatosUnEnajenante. Any other type makes serialization throw.
    ''' On reading, Item receives an instance of whichever class matches the element found.
    ''' </summary>
    <XmlElement("DatosEnajenantesCopSC", GetType(NotariosPublicosDatosEnajenanteDatosEnajenantesCopSC))>
    <XmlElement("DatosUnEnajenante", GetType(NotariosPublicosDatosEnajenanteDatosUnEnajenante))>
    Public Item As Object
    ''' <summary>
    ''' Being an enum attribute, it is always written. Si is member 0, so a new instance writes
    ''' CoproSocConyugalE="Si" unless it is set to No.
    ''' </summary>
    <XmlAttribute()> Public CoproSocConyugalE As NotariosPublicosDatosEnajenanteCoproSocConyugalE
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosEnajenanteDatosEnajenantesCopSC
    ''' <summary>
    ''' XmlElement on an array drops the wrapper, so each entry becomes a sibling
    ''' DatosEnajenanteCopSC element directly inside DatosEnajenantesCopSC.
    ''' </summary>
    <XmlElement("DatosEnajenanteCopSC")> Public DatosEnajenanteCopSC As NotariosPublicosDatosEnajenanteDatosEnajenantesCopSCDatosEnajenanteCopSC()
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosEnajenanteDatosEnajenantesCopSCDatosEnajenanteCopSC
    <XmlAttribute()> Public Nombre As String
    <XmlAttribute()> Public ApellidoPaterno As String
    <XmlAttribute()> Public ApellidoMaterno As String
    <XmlAttribute()> Public RFC As String
    <XmlAttribute()> Public CURP As String
    ''' <summary>
    ''' Always written, like the other Decimal attributes. Nothing here checks the percentages
    ''' across entries.
    ''' </summary>
    <XmlAttribute()> Public Porcentaje As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosEnajenanteDatosUnEnajenante
    <XmlAttribute()> Public Nombre As String
    <XmlAttribute()> Public ApellidoPaterno As String
    <XmlAttribute()> Public ApellidoMaterno As String
    <XmlAttribute()> Public RFC As String
    <XmlAttribute()> Public CURP As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosAdquiriente
    ''' <summary>
    ''' Same choice as in NotariosPublicosDatosEnajenante. The runtime type of Item selects
    ''' DatosAdquirientesCopSC or DatosUnAdquiriente, and any other type throws on serialization.
    ''' </summary>
    <XmlElement("DatosAdquirientesCopSC", GetType(NotariosPublicosDatosAdquirienteDatosAdquirientesCopSC))>
    <XmlElement("DatosUnAdquiriente", GetType(NotariosPublicosDatosAdquirienteDatosUnAdquiriente))>
    Public Item As Object
    ''' <summary>
    ''' Defaults to Si for the same reason as the enajenante flag.
    ''' </summary>
    <XmlAttribute()> Public CoproSocConyugalE As NotariosPublicosDatosAdquirienteCoproSocConyugalE
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosAdquirienteDatosAdquirientesCopSC
    ''' <summary>
    ''' No wrapper level: entries are written as repeated DatosAdquirienteCopSC elements.
    ''' </summary>
    <XmlElement("DatosAdquirienteCopSC")> Public DatosAdquirienteCopSC As NotariosPublicosDatosAdquirienteDatosAdquirientesCopSCDatosAdquirienteCopSC()
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosAdquirienteDatosAdquirientesCopSCDatosAdquirienteCopSC
    <XmlAttribute()> Public Nombre As String
    <XmlAttribute()> Public ApellidoPaterno As String
    <XmlAttribute()> Public ApellidoMaterno As String
    <XmlAttribute()> Public RFC As String
    <XmlAttribute()> Public CURP As String
    ''' <summary>
    ''' Always written, as Porcentaje is in the enajenante entry.
    ''' </summary>
    <XmlAttribute()> Public Porcentaje As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosAdquirienteDatosUnAdquiriente
    <XmlAttribute()> Public Nombre As String
    <XmlAttribute()> Public ApellidoPaterno As String
    <XmlAttribute()> Public ApellidoMaterno As String
    <XmlAttribute()> Public RFC As String
    <XmlAttribute()> Public CURP As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Enum NotariosPublicosDatosEnajenanteCoproSocConyugalE
    ''' <summary>
    ''' Member names are written as text, so Si and No appear verbatim. Si has value 0 and is
    ''' therefore the default.
    ''' </summary>
    Si
    No
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Enum NotariosPublicosDatosAdquirienteCoproSocConyugalE
    Si
    No
End Enum

' The state code list of the complement. creaNotario and NotarioInmueble store CInt of the code
' text, so each member's value is its code: "09" lands on Item09.
<XmlType([Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Enum NotariosPublicosEntidadFederativa
    ''' <summary>
    ''' The attribute maps the two-digit text to the member, so reading "01" gives Item01 with value
    ''' 1. A code outside "01" to "32" fails deserialization.
    ''' </summary>
    <XmlEnum("01")> Item01 = 1
    <XmlEnum("02")> Item02 = 2
    <XmlEnum("03")> Item03 = 3
    <XmlEnum("04")> Item04 = 4
    <XmlEnum("05")> Item05 = 5
    <XmlEnum("06")> Item06 = 6
    <XmlEnum("07")> Item07 = 7
    <XmlEnum("08")> Item08 = 8
    <XmlEnum("09")> Item09 = 9
    <XmlEnum("10")> Item10 = 10
    <XmlEnum("11")> Item11 = 11
    <XmlEnum("12")> Item12 = 12
    <XmlEnum("13")> Item13 = 13
    <XmlEnum("14")> Item14 = 14
    <XmlEnum("15")> Item15 = 15
    <XmlEnum("16")> Item16 = 16
    <XmlEnum("17")> Item17 = 17
    <XmlEnum("18")> Item18 = 18
    <XmlEnum("19")> Item19 = 19
    <XmlEnum("20")> Item20 = 20
    <XmlEnum("21")> Item21 = 21
    <XmlEnum("22")> Item22 = 22
    <XmlEnum("23")> Item23 = 23
    <XmlEnum("24")> Item24 = 24
    <XmlEnum("25")> Item25 = 25
    <XmlEnum("26")> Item26 = 26
    <XmlEnum("27")> Item27 = 27
    <XmlEnum("28")> Item28 = 28
    <XmlEnum("29")> Item29 = 29
    <XmlEnum("30")> Item30 = 30
    <XmlEnum("31")> Item31 = 31
    <XmlEnum("32")> Item32 = 32
End Enum

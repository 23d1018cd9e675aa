Imports System.Xml.Serialization

' Complemento INE 1.1 (http://www.sat.gob.mx/ine).

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ine")>
<XmlRoot([Namespace]:="http://www.sat.gob.mx/ine", IsNullable:=False)>
Public Class INE
    ''' <summary>
    ''' Each array item becomes a sibling Entidad element with no wrapper; a null or empty array
    ''' writes none.
    ''' </summary>
    <XmlElement("Entidad")> Public Entidad As INEEntidad()
    <XmlAttribute()> Public Version As String = "1.1"
    ''' <summary>
    ''' Always written; if never set it serializes as Ordinario, the first member.
    ''' </summary>
    <XmlAttribute()> Public TipoProceso As INETipoProceso
    ''' <summary>
    ''' Written only while TipoComiteSpecified is True; deserializing sets the flag when the
    ''' attribute is present.
    ''' </summary>
    <XmlAttribute()> Public TipoComite As INETipoComite
    <XmlIgnore()> Public TipoComiteSpecified As Boolean
    ''' <summary>
    ''' IdContabilidad follows the same flag pattern, so a value of 0 is left out unless
    ''' IdContabilidadSpecified is True.
    ''' </summary>
    <XmlAttribute()> Public IdContabilidad As Integer
    <XmlIgnore()> Public IdContabilidadSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ine")>
Public Class INEEntidad
    <XmlElement("Contabilidad")> Public Contabilidad As INEEntidadContabilidad()
    <XmlAttribute()> Public ClaveEntidad As t_ClaveEntidad
    <XmlAttribute()> Public Ambito As INEEntidadAmbito
    <XmlIgnore()> Public AmbitoSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ine")>
Public Class INEEntidadContabilidad
    ''' <summary>
    ''' There is no flag here, so a zero IdContabilidad is still written.
    ''' </summary>
    <XmlAttribute()> Public IdContabilidad As Integer
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ine")>
Public Enum INETipoProceso
    Ordinario
    Precampaña
    Campaña
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ine")>
Public Enum INETipoComite
    <XmlEnum("Ejecutivo Nacional")> EjecutivoNacional
    <XmlEnum("Ejecutivo Estatal")> EjecutivoEstatal
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ine")>
Public Enum INEEntidadAmbito
    Local
    Federal
End Enum

''' <summary>
''' Not anonymous, so this enum is a named type in the ine namespace; members without XmlEnum are
''' written by their own names, for example AGU.
''' </summary>
<XmlType([Namespace]:="http://www.sat.gob.mx/ine")>
Public Enum t_ClaveEntidad
    AGU
    BCN
    BCS
    CAM
    CHP
    CHH
    COA
    COL
    DIF
    DUR
    GUA
    GRO
    HID
    JAL
    MEX
    MIC
    MOR
    NAY
    NLE
    OAX
    PUE
    ' Querétaro's code in the schema is QUE.
    <XmlEnum("QUE")> QTO
    ROO
    SLP
    SIN
    SON
    TAB
    TAM
    TLA
    VER
    YUC
    ZAC
End Enum

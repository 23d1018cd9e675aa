Imports System.Xml.Serialization

' Complemento concepto de instituciones educativas privadas 1.0 (http://www.sat.gob.mx/iedu).

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/iedu")>
<XmlRoot([Namespace]:="http://www.sat.gob.mx/iedu", IsNullable:=False)>
Public Class instEducativas
    ''' <summary>
    ''' Written as "1.0" unless reassigned; null string attributes such as the ones below are left
    ''' out of the output.
    ''' </summary>
    <XmlAttribute()> Public version As String = "1.0"
    <XmlAttribute()> Public nombreAlumno As String
    <XmlAttribute()> Public CURP As String
    ''' <summary>
    ''' There is no Specified flag, so this attribute is always written; left unset it goes out as
    ''' Preescolar, the first member.
    ''' </summary>
    <XmlAttribute()> Public nivelEducativo As instEducativasNivelEducativo
    <XmlAttribute()> Public autRVOE As String
    <XmlAttribute()> Public rfcPago As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/iedu")>
Public Enum instEducativasNivelEducativo
    Preescolar
    Primaria
    Secundaria
    ''' <summary>
    ''' XmlEnum supplies the spaced text the XML carries; the member name itself never appears in
    ''' the document.
    ''' </summary>
    <XmlEnum("Profesional técnico")> Profesionaltécnico
    <XmlEnum("Bachillerato o su equivalente")> Bachilleratoosuequivalente
End Enum

Imports System.Xml.Serialization

' Complemento de impuestos locales 1.0 (http://www.sat.gob.mx/implocal).

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/implocal")>
<XmlRoot([Namespace]:="http://www.sat.gob.mx/implocal", IsNullable:=False)>
Public Class ImpuestosLocales
    ''' <summary>
    ''' These become repeated RetencionesLocales and TrasladosLocales siblings with no wrapper; null
    ''' arrays write nothing.
    ''' </summary>
    <XmlElement("RetencionesLocales")> Public RetencionesLocales As ImpuestosLocalesRetencionesLocales()
    <XmlElement("TrasladosLocales")> Public TrasladosLocales As ImpuestosLocalesTrasladosLocales()
    <XmlAttribute()> Public version As String = "1.0"
    ''' <summary>
    ''' Both totals are always written, even when zero. Nothing here sums the Importe values of the
    ''' arrays into them, so they hold whatever was assigned.
    ''' </summary>
    <XmlAttribute()> Public TotaldeRetenciones As Decimal
    <XmlAttribute()> Public TotaldeTraslados As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/implocal")>
Public Class ImpuestosLocalesRetencionesLocales
    <XmlAttribute()> Public ImpLocRetenido As String
    ''' <summary>
    ''' A Decimal keeps its own scale when written, so 0.03D and 0.030D produce different attribute
    ''' text.
    ''' </summary>
    <XmlAttribute()> Public TasadeRetencion As Decimal
    <XmlAttribute()> Public Importe As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/implocal")>
Public Class ImpuestosLocalesTrasladosLocales
    <XmlAttribute()> Public ImpLocTrasladado As String
    <XmlAttribute()> Public TasadeTraslado As Decimal
    <XmlAttribute()> Public Importe As Decimal
End Class

Imports System.Xml.Serialization

' Complemento de leyendas fiscales 1.0 (http://www.sat.gob.mx/leyendasFiscales).

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/leyendasFiscales")>
<XmlRoot([Namespace]:="http://www.sat.gob.mx/leyendasFiscales", IsNullable:=False)>
Public Class LeyendasFiscales
    ''' <summary>
    ''' Each Leyenda is a direct child element; with a null array the LeyendasFiscales element
    ''' carries only version.
    ''' </summary>
    <XmlElement("Leyenda")> Public Leyenda As LeyendasFiscalesLeyenda()
    <XmlAttribute()> Public version As String = "1.0"
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/leyendasFiscales")>
Public Class LeyendasFiscalesLeyenda
    ''' <summary>
    ''' Null strings are omitted, so an unset disposicionFiscal or norma leaves no attribute at all.
    ''' </summary>
    <XmlAttribute()> Public disposicionFiscal As String
    <XmlAttribute()> Public norma As String
    <XmlAttribute()> Public textoLeyenda As String
End Class

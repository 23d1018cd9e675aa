Imports System.Xml.Serialization

' Complemento de donatarias 1.1 (http://www.sat.gob.mx/donat).

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/donat")>
<XmlRoot([Namespace]:="http://www.sat.gob.mx/donat", IsNullable:=False)>
Public Class Donatarias
    ''' <summary>
    ''' Preset to "1.1" and written on every serialization; a read without the attribute keeps this
    ''' default.
    ''' </summary>
    <XmlAttribute()> Public version As String = "1.1"
    <XmlAttribute()> Public noAutorizacion As String
    ''' <summary>
    ''' The date DataType writes only the yyyy-MM-dd part, so any time of day is dropped.
    ''' </summary>
    <XmlAttribute(DataType:="date")> Public fechaAutorizacion As Date
    <XmlAttribute()> Public leyenda As String
End Class

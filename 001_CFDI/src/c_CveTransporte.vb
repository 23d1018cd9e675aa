Imports System.Xml.Serialization


''' <summary>
''' XmlSerializer rejects any code other than "01" to "05" when reading.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")> _
<System.SerializableAttribute()> _
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/CartaPorte")> _
Public Enum c_CveTransporte
    ''' <summary>
    ''' Written as the text "01", but the member's integer value is 0, so numeric casts are off
    ''' by one.
    ''' </summary>
    <System.Xml.Serialization.XmlEnumAttribute("01")> _
    Item01
    <System.Xml.Serialization.XmlEnumAttribute("02")> _
    Item02
    <System.Xml.Serialization.XmlEnumAttribute("03")> _
    Item03
    <System.Xml.Serialization.XmlEnumAttribute("04")> _
    Item04
    <System.Xml.Serialization.XmlEnumAttribute("05")> _
    Item05
End Enum

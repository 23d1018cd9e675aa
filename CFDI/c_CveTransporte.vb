Imports System.Xml.Serialization


''' <summary>
''' XmlSerializer rejects any code other than "01" to "05" when reading.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")> _
<System.SerializableAttribute()> _
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/CartaPorte")> _
Public Enum c_CveTransporte
    ''' <summary>
    ''' Each member's integer value equals its code, so the text "01" or the number 1 gives Item01.
    ''' </summary>
    <System.Xml.Serialization.XmlEnumAttribute("01")> _
    Item01 = 1
    <System.Xml.Serialization.XmlEnumAttribute("02")> _
    Item02 = 2
    <System.Xml.Serialization.XmlEnumAttribute("03")> _
    Item03 = 3
    <System.Xml.Serialization.XmlEnumAttribute("04")> _
    Item04 = 4
    <System.Xml.Serialization.XmlEnumAttribute("05")> _
    Item05 = 5
End Enum

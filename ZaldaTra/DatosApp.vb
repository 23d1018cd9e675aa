' Saves the two public string fields to an XML file with XmlSerializer and reads them back.
' SalvaClase writes the current instance, while restauraClase builds and returns a new instance
' instead of filling the one it is called on, so callers must use the returned object.
Imports System.Data.Common
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Security.Cryptography
Imports System.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml.Schema
Imports CFDI

Public Class DatosApp
    Public Directorio As String
    Public Formato As String

    ''' <summary>
    ''' XmlSerializer needs this public parameterless constructor to build the object it returns.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub SalvaClase(ByVal sFile As String)
        Dim x As System.Xml.Serialization.XmlSerializer
        x = New System.Xml.Serialization.XmlSerializer(GetType(DatosApp))
        ' This StreamWriter constructor overwrites any existing file at the path.
        Dim Sw As New System.IO.StreamWriter(sFile)
        x.Serialize(Sw, Me)
        Sw.Close()
    End Sub

    Public Function restauraClase(ByVal sFile As String) As DatosApp
        Dim x As System.Xml.Serialization.XmlSerializer
        Dim sr As System.IO.StreamReader
        x = New System.Xml.Serialization.XmlSerializer(GetType(DatosApp))
        sr = New System.IO.StreamReader(sFile)
        Dim obj As DatosApp
        ' The file is closed also when it can't be read as a DatosApp.
        Try
            obj = CType(x.Deserialize(sr), DatosApp)
        Finally
            sr.Close()
        End Try
        Return obj
    End Function

End Class

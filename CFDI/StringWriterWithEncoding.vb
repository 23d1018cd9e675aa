Imports System.IO
Imports System.Text

''' <summary>
''' A StringWriter whose declared encoding is the one given, so the XML declaration written
''' through it names that encoding instead of UTF-16.
''' </summary>
Public Class StringWriterWithEncoding
    Inherits StringWriter

    Private ReadOnly m_encoding As Encoding

    Public Sub New(ByVal encoding As Encoding)
        m_encoding = encoding
    End Sub

    Public Overrides ReadOnly Property Encoding As Encoding
        Get
            Return m_encoding
        End Get
    End Property
End Class

Imports System.Security.Cryptography.X509Certificates
''' <summary>
''' The issuer's SAT certificate (.cer, DER): its Base64, serial number and validity dates.
''' </summary>
Public Class Certificado
    Public CertificadoBase64 As String
    Public FechaInicial As Date
    Public FechaFinal As Date
    Private serialNumber As String

    ''' <summary>
    ''' Returns "Ok." or "Error: " plus the message.
    ''' </summary>
    Public Function leerCertificado(ByVal sArchivo As String) As String
        Try
            Dim cert As New X509Certificate2(sArchivo)
            CertificadoBase64 = Convert.ToBase64String(cert.RawData)
            serialNumber = cert.SerialNumber
            FechaInicial = cert.NotBefore
            FechaFinal = cert.NotAfter
            Return "Ok."
        Catch ex As Exception
            Return "Error: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' SAT's serial numbers hold the ASCII codes of the certificate number: each hex pair is one character.
    ''' </summary>
    Public Function serialNumberAsAscii() As String
        Dim numero As New System.Text.StringBuilder
        For i As Integer = 0 To serialNumber.Length - 2 Step 2
            numero.Append(ChrW(Convert.ToInt32(serialNumber.Substring(i, 2), 16)))
        Next
        Return numero.ToString
    End Function
End Class

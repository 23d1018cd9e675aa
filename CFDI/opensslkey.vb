Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Cryptography
Imports Org.BouncyCastle.Asn1
Imports Org.BouncyCastle.Asn1.Pkcs
Imports Org.BouncyCastle.Crypto.Parameters
Imports Org.BouncyCastle.Pkcs
Imports Org.BouncyCastle.Security

Namespace CryptoCFD
    ''' <summary>
    ''' Reads SAT's private key (.key: PKCS#8, encrypted with a password, DER).
    ''' </summary>
    Public Class opensslkey
        ''' <summary>
        ''' Nothing when the password does not decrypt the key. A missing file or one that is no
        ''' encrypted PKCS#8 key throws.
        ''' </summary>
        Public Function GetRSAFromFile(ByVal sArchivo As String, ByVal password As SecureString) As RSACryptoServiceProvider
            Dim llave As EncryptedPrivateKeyInfo = EncryptedPrivateKeyInfo.GetInstance(Asn1Object.FromByteArray(File.ReadAllBytes(sArchivo)))
            Dim clave As Char()
            Dim ptr As IntPtr = Marshal.SecureStringToGlobalAllocUnicode(password)
            Try
                clave = Marshal.PtrToStringUni(ptr, password.Length).ToCharArray()
            Finally
                Marshal.ZeroFreeGlobalAllocUnicode(ptr)
            End Try

            Dim rsaParams As RsaPrivateCrtKeyParameters
            Try
                Dim info As PrivateKeyInfo = PrivateKeyInfoFactory.CreatePrivateKeyInfo(clave, llave)
                rsaParams = CType(PrivateKeyFactory.CreateKey(info), RsaPrivateCrtKeyParameters)
            Catch ex As Exception
                Return Nothing
            End Try

            Dim rsa As New RSACryptoServiceProvider()
            rsa.ImportParameters(DotNetUtilities.ToRSAParameters(rsaParams))
            Return rsa
        End Function
    End Class
End Namespace

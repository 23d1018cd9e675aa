Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates

' Certificate, private key, original chain and seal. The certificates and key in data/ were
' made for these tests with openssl: see data/README.
Public Class SelloTests
    ''' <summary>
    ''' Tests a CFDI 4.0 object's certificate and key-password checks, its original chain and its
    ''' seal, using the certificate and key files in data/. Each test starts from a fresh object
    ''' built by the NuevoCFDI or Factura helpers, and any files it writes go into that object's
    ''' DirectorioDeTrabajo. Chain tests compare cadenaOriginal with literal strings. Seal tests
    ''' check generaSello's Base64 result with the certificate's public key, using SHA-256 over the
    ''' UTF-8 bytes of StringCadenaOriginal.
    ''' </summary>
    Private Shared ReadOnly Datos As String = Salida & "data/"
    ''' <summary>
    ''' Password of prueba.key; pruebaPassword answers "Ok." only with this value and "Password
    ''' incorrecto" with a different one.
    ''' </summary>
    Private Const Clave As String = "12345678a"

    <Fact>
    Public Sub ElConstructorLeeElCertificadoEnElComprobante()
        Dim cfdi As CFDI.CFDI40 = NuevoCFDI()
        ' NoCertificado is the serial number read from prueba.cer, and Certificado is the whole
        ' file in Base64, both filled when the object is built.
        Assert.Equal("30001000000500003416", cfdi.Comprobante.NoCertificado)
        Assert.Equal(Convert.ToBase64String(File.ReadAllBytes(Datos & "prueba.cer")), cfdi.Comprobante.Certificado)
    End Sub

    <Fact>
    Public Sub ValidaCertificadoVigenteCaducadoYFaltante()
        Dim cfdi As CFDI.CFDI40 = NuevoCFDI()
        Assert.Equal("Ok.", cfdi.ValidaCertificado(Datos & "prueba.cer"))
        Assert.StartsWith("Error certificado caducado: ", cfdi.ValidaCertificado(Datos & "caducado.cer"))
        ' After caducado.cer is validated, llavePublica holds that certificate; its end date is
        ' compared in UTC so the result does not depend on the machine's time zone.
        Assert.Equal(New Date(2021, 1, 1, 0, 0, 0, DateTimeKind.Utc), cfdi.llavePublica.FechaFinal.ToUniversalTime())
        ' A missing certificate gives a fixed message instead of an exception.
        Assert.Equal("Archivo de certificado no encontrado", cfdi.ValidaCertificado(Datos & "no-existe.cer"))
    End Sub

    <Fact>
    Public Sub PruebaPasswordCorrectoIncorrectoYSinArchivo()
        Dim cfdi As CFDI.CFDI40 = NuevoCFDI()
        Assert.Equal("Ok.", cfdi.pruebaPassword(Datos & "prueba.key", Clave))
        Assert.Equal("Password incorrecto", cfdi.pruebaPassword(Datos & "prueba.key", "otra-clave"))
        ' A missing key file gives a message starting with "Error: ", distinct from the
        ' wrong-password text.
        Assert.StartsWith("Error: ", cfdi.pruebaPassword(Datos & "no-existe.key", Clave))
    End Sub

    ' The Comprobante's own taxes go as SAT's stylesheet gives them: each Retencion, its total, each
    ' Traslado, its total. A concept's taxes stay in document order.
    <Fact>
    Public Sub CadenaOriginalDeUnaFacturaGuardada()
        Dim cfdi As CFDI.CFDI40 = Factura()
        ' Adds an ISR (001) retention of 10 on base 100 at rate 0.1 to the first concept;
        ' calculaImpuestosRetenidos then carries it into the Comprobante-level totals, giving the
        ' "|001|10.00|10.00|" run in the expected chain.
        cfdi.RetencionImpuesto(cfdi.Comprobante.Conceptos(0), 100, 10, "ISR", "Tasa", 0.1D)
        cfdi.calculaImpuestosRetenidos()
        Assert.Equal("Ok.", cfdi.salvaComprobante(cfdi.DirectorioDeTrabajo & "factura.xml"))
        Dim cadena As String = cfdi.cadenaOriginal()
        ' The description holds raw >, & and <, which must appear in the chain unescaped.
        Assert.Equal(String.Format("||4.0|A|{0}|{1}|03|30001000000500003416|100|MXN|0|I|01|PUE|06000", cfdi.Comprobante.Folio, cfdi.Comprobante.Fecha) &
                     "|EPR010101AB1|EMPRESA DE PRUEBA|601|XAXX010101000|PUBLICO EN GENERAL|06000|616|S01" &
                     "|01010101|P1|2|H87|Pieza|Cable HDMI > 2 m & <adaptador>|50.000000|100.000000|02" &
                     "|100.000000|002|Tasa|0.16|16.000000|100.000000|001|Tasa|0.1|10.000000" &
                     "|001|10.00|10.00|100.00|002|Tasa|0.160000|16.00|16.00||", cadena)
        ' The chain file stores those characters as XML entities, so they are turned back before
        ' comparing.
        Assert.Equal(cadena, File.ReadAllText(cfdi.ArchivoCadenaOriginal).Replace("&lt;", "<").Replace("&gt;", ">").Replace("&amp;", "&"))
    End Sub

    <Fact>
    Public Sub CadenaOriginalLlevaComplementosPeroNoAddendaNiTimbre()
        Dim cfdi As CFDI.CFDI40 = NuevoCFDI()
        Dim archivo As String = cfdi.DirectorioDeTrabajo & "timbrada.xml"
        ' Hand-written stamped invoice with Sello, Certificado, a fiscal-legends complement, a
        ' TimbreFiscalDigital and an Addenda.
        File.WriteAllText(archivo,
            "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/4"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" " &
            "xsi:schemaLocation=""http://www.sat.gob.mx/cfd/4 cfdv40.xsd"" Version=""4.0"" Sello=""S"" NoCertificado=""N"" Certificado=""C"" Total=""1"">" &
            "<cfdi:Emisor Rfc=""EPR010101AB1"" Nombre=""  DOS   ESPACIOS ""/>" &
            "<cfdi:Complemento><leyendasFisc:LeyendasFiscales xmlns:leyendasFisc=""http://www.sat.gob.mx/leyendasFiscales"" version=""1.0"">" &
            "<leyendasFisc:Leyenda textoLeyenda=""L1""/></leyendasFisc:LeyendasFiscales>" &
            "<tfd:TimbreFiscalDigital xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" Version=""1.1"" UUID=""U""/></cfdi:Complemento>" &
            "<cfdi:Addenda><x:Dato xmlns:x=""urn:x"" Valor=""A""/></cfdi:Addenda></cfdi:Comprobante>")
        Assert.Equal("Ok.", cfdi.restauraComprobante(archivo))
        ' The chain trims the Emisor name and collapses its inner spaces to one. It includes the
        ' complement's version and legend, but not Sello, Certificado, the timbre or the Addenda.
        Assert.Equal("||4.0|N|1|EPR010101AB1|DOS ESPACIOS|1.0|L1||", cfdi.cadenaOriginal())
    End Sub

    <Fact>
    Public Sub GeneraSelloFirmaLaCadenaConLaLlave()
        Dim cfdi As CFDI.CFDI40 = Factura()
        Dim sello As String = cfdi.generaSello()
        Assert.Equal(sello, cfdi.Comprobante.Sello)
        ' RSACryptoServiceProvider.VerifyData checks a PKCS#1 v1.5 signature, so this confirms
        ' that the seal signs exactly the chain text.
        Dim publica As RSACryptoServiceProvider = CType(New X509Certificate2(Datos & "prueba.cer").PublicKey.Key, RSACryptoServiceProvider)
        Assert.True(publica.VerifyData(Text.Encoding.UTF8.GetBytes(cfdi.StringCadenaOriginal), "SHA256", Convert.FromBase64String(sello)))

        ' Sealing again after a change signs the new chain.
        cfdi.Comprobante.Receptor.Nombre = "OTRO RECEPTOR"
        ' Sealing again rebuilds the chain, so the new receiver name is part of what is signed.
        sello = cfdi.generaSello()
        Assert.Contains("|OTRO RECEPTOR|", cfdi.StringCadenaOriginal)
        Assert.True(publica.VerifyData(Text.Encoding.UTF8.GetBytes(cfdi.StringCadenaOriginal), "SHA256", Convert.FromBase64String(sello)))

        ' The sealed and saved invoice gives the same chain: Sello and Certificado are outside it.
        Assert.Equal("Ok.", cfdi.salvaComprobante(cfdi.DirectorioDeTrabajo & "sellada.xml"))
        Dim otro As CFDI.CFDI40 = NuevoCFDI()
        otro.restauraComprobante(cfdi.DirectorioDeTrabajo & "sellada.xml")
        ' Reloading the saved file must give the same chain that was sealed.
        Assert.Equal(cfdi.StringCadenaOriginal, otro.cadenaOriginal())
    End Sub

    <Fact>
    Public Sub GeneraSelloConCertificadoCaducadoDevuelveElError()
        Dim cfdi As CFDI.CFDI40 = Factura(certificado:="caducado.cer")
        Assert.StartsWith("Error certificado caducado: ", cfdi.generaSello())
        ' With an expired certificate, sealing stops before signing and leaves Sello unset.
        Assert.Null(cfdi.Comprobante.Sello)
    End Sub
End Class

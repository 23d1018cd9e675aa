Imports System.Diagnostics
Imports System.Net.Sockets
Imports System.Text

' The invoice's PDF and printing, the amount in words, the SAT catalogs and mail. The
' catalog stand-in (18081) runs as test.sh starts it.
Public Class ReportesCatalogosCorreoTests
    ''' <summary>
    ''' The CFDI 4.0 and stamp namespaces used to append the Complemento and Addenda to the saved
    ''' XML.
    ''' </summary>
    Private Shared ReadOnly NsCfdi As XNamespace = "http://www.sat.gob.mx/cfd/4"
    Private Shared ReadOnly Tfd As XNamespace = "http://www.sat.gob.mx/TimbreFiscalDigital"
    ''' <summary>
    ''' Fixed UUID of the hand-made stamp, so the PDF text can be matched against it.
    ''' </summary>
    Private Const Uuid As String = "6F3E9B1A-52C4-4D7E-9A0B-1C2D3E4F5A6B"

    ' The invoice saved in its working directory with its total, as stamping leaves it, and a stamp
    ' added by hand.
    Private Shared Function Guardada(fe As CFDI.CFDI40, Optional addenda As XElement = Nothing) As String
        Dim archivo = fe.DirectorioDeTrabajo & "factura.xml"
        ' Total set to 100 plus the 16 of VAT, so the amount in words reads CIENTO DIECISEIS.
        fe.Comprobante.Total = 116D
        Assert.Equal("Ok.", fe.salvaComprobante(archivo))
        Dim doc = XDocument.Load(archivo)
        ' The stamp goes into a Complemento after saving; the PDF's stamp chain joins these
        ' attributes in this order between || delimiters.
        doc.Root.Add(New XElement(NsCfdi + "Complemento", New XElement(Tfd + "TimbreFiscalDigital",
            New XAttribute("Version", "1.1"), New XAttribute("UUID", Uuid), New XAttribute("FechaTimbrado", "2026-01-02T03:04:05"),
            New XAttribute("RfcProvCertif", "SPR190613I52"), New XAttribute("SelloCFD", "U0VMTE9DRkQ="),
            New XAttribute("NoCertificadoSAT", "30001000000500003456"), New XAttribute("SelloSAT", "U0VMTE9TQVQ="))))
        ' The addenda is optional and goes after the Complemento, under the CFDI namespace.
        If addenda IsNot Nothing Then doc.Root.Add(New XElement(NsCfdi + "Addenda", addenda))
        doc.Save(archivo)
        Return archivo
    End Function

    ' The PDF's text as it stands in its content streams.
    Private Shared Function TextoPdf(archivo As String) As String
        ' Read with a single-byte code page so every byte of the binary PDF maps to one character
        ' and the text in its streams can be searched.
        Dim texto = File.ReadAllText(archivo, Encoding.GetEncoding(28591))
        Assert.StartsWith("%PDF-1.4", texto)
        Return texto
    End Function

    Private Shared Function Pdfs(dir As String) As String()
        ' Only the upper-case extension the library writes is matched.
        Return Directory.GetFiles(dir, "*.PDF")
    End Function

    <Fact>
    Public Sub Xml2pdfEscribeElPdfDeLaFacturaGuardadaJuntoAlXml()
        Dim fe = Factura()
        Dim archivo = Guardada(fe)
        ' Called with no arguments it renders the file this invoice last saved, so the PDF is
        ' FACTURA.PDF next to factura.xml.
        Assert.Equal("Ok.", fe.xml2pdf())
        Dim pdf = Assert.Single(Pdfs(fe.DirectorioDeTrabajo))
        Assert.Equal("FACTURA.PDF", Path.GetFileName(pdf))
        Dim texto = TextoPdf(pdf)
        Assert.Contains("RFC: EPR010101AB1    Nombre: EMPRESA DE PRUEBA    R" & ChrW(233) & "gimen fiscal: 601", texto)
        Assert.Contains("PUBLICO EN GENERAL", texto)
        Assert.Contains("01010101    2    H87 Pieza    Cable HDMI > 2 m & <adaptador>    50.000000    100.000000", texto)
        Assert.Contains("Impuestos trasladados: 16.00", texto)
        Assert.Contains("(Importe con letra: CIENTO  DIECISEIS PESOS 00/100 MXN)", texto)
        ' Parentheses are escaped with a backslash inside PDF string literals, hence the escaped
        ' text.
        Assert.Contains("Folio fiscal \(UUID\): " & Uuid, texto)
        Assert.Contains("(||1.1|" & Uuid & "|2026-01-02T03:04:05|SPR190613I52|U0VMTE9DRkQ=|30001000000500003456||)", texto)
        Assert.Contains("(||4.0|A|", texto)
    End Sub

    <Fact>
    Public Sub LaPlantillaQueGanaYLasVariablesDelLlamador()
        Dim fe = Factura()
        Dim archivo = Guardada(fe)
        Dim plantilla = fe.DirectorioDeTrabajo & "propia.mrt"
        ' A template of plain lines: {Name} takes a variable or a data field, and a line starting
        ' with [DatosFactura.Concepto] repeats once for each concept.
        File.WriteAllText(plantilla, "# propia" & vbLf & "Vendedor: {Vendedor}" & vbLf & "[DatosFactura.Concepto] Concepto {DatosFactura.Concepto.Descripcion}")
        fe.AddVariable("Vendedor", "JUAN PEREZ")
        Assert.Equal("Ok.", fe.xml2pdf(plantilla, False, archivo))
        Dim texto = TextoPdf(Assert.Single(Pdfs(fe.DirectorioDeTrabajo)))
        Assert.Contains("(Vendedor: JUAN PEREZ)", texto)
        Assert.Contains("(Concepto Cable HDMI > 2 m & <adaptador>)", texto)
        ' The default template's EMISOR heading is absent, so only the given template was used.
        Assert.DoesNotContain("EMISOR", texto)
        ' The given template stays for later calls; a template held as text wins over it.
        File.Delete(Assert.Single(Pdfs(fe.DirectorioDeTrabajo)))
        Assert.Equal("Ok.", fe.xml2pdf())
        Assert.Contains("(Vendedor: JUAN PEREZ)", TextoPdf(Assert.Single(Pdfs(fe.DirectorioDeTrabajo))))
        fe.mrtAsString = "Desde texto {Vendedor}"
        Assert.Equal("Ok.", fe.xml2pdf(plantilla, False, archivo))
        Dim ultimo = TextoPdf(Assert.Single(Pdfs(fe.DirectorioDeTrabajo)))
        Assert.Contains("(Desde texto JUAN PEREZ)", ultimo)
        Assert.DoesNotContain("Vendedor:", ultimo)
    End Sub

    <Fact>
    Public Sub Xml2pdfWithoutAddendaDejaFueraLaAddenda()
        Dim fe = Factura()
        Dim archivo = Guardada(fe, New XElement("Pedido", New XAttribute("Numero", "P-77")))
        Dim plantilla = fe.DirectorioDeTrabajo & "pedido.mrt"
        File.WriteAllText(plantilla, "Pedido: {DatosFactura.Pedido.Numero} Total: {DatosFactura.Comprobante.Total}")
        ' A new CFDI40 with no data of its own renders from the file alone, and the addenda's
        ' Pedido is reachable as DatosFactura.Pedido.
        Assert.Equal("Ok.", NuevoCFDI().xml2pdf(plantilla, False, archivo))
        Assert.Contains("(Pedido: P-77 Total: 116)", TextoPdf(Assert.Single(Pdfs(fe.DirectorioDeTrabajo))))
        File.Delete(Assert.Single(Pdfs(fe.DirectorioDeTrabajo)))
        Assert.Equal("Ok.", NuevoCFDI().xml2pdfWithoutAddenda(archivo, plantilla))
        ' Without the addenda the Pedido field renders empty, leaving two spaces before Total.
        Assert.Contains("(Pedido:  Total: 116)", TextoPdf(Assert.Single(Pdfs(fe.DirectorioDeTrabajo))))
    End Sub

    <Fact>
    Public Sub ElDisenoNoEscribePdfEImprimeDirectoMandaElReporte()
        Dim fe = Factura()
        Dim archivo = Guardada(fe)
        ' Design mode prints fields to the console; output is captured here and restored in
        ' Finally so a failing assert still gives it back.
        Dim consola = Console.Out
        Dim diseno As New StringWriter
        Console.SetOut(diseno)
        Try
            fe.DesigneON()
            Assert.Equal("Ok.", fe.xml2pdf("", False, archivo))
            fe.DesigneOff()
            Assert.Equal("Ok.", fe.xml2pdf("", True, archivo))
        Finally
            Console.SetOut(consola)
        End Try
        ' Neither the design-mode call nor the call with True leaves a PDF in the working folder.
        Assert.Empty(Pdfs(fe.DirectorioDeTrabajo))
        Assert.Contains("{DatosFactura.Emisor.Rfc} = EPR010101AB1", diseno.ToString())
        ' A unique printer name keeps this job alone in its folder under the temp Reportes
        ' directory.
        Dim impresora = "prueba-" & Guid.NewGuid().ToString("N")
        Assert.Equal("Ok.", fe.imprimeDirecto(impresora, False))
        Dim trabajo = Assert.Single(Directory.GetFiles(Path.Combine(Path.GetTempPath(), "Reportes", impresora)))
        Assert.Contains("PUBLICO EN GENERAL", TextoPdf(trabajo))
    End Sub

    <Fact>
    Public Sub LasPalabrasDeLaMonedaEnElPdf()
        ' For EUR no currency word follows the number and nothing follows 00/100, so the closing
        ' parenthesis comes right after it.
        For Each caso In {({"USD", "CIENTO  DIECISEIS DOLARES 00/100 USD"}), ({"EUR", "CIENTO  DIECISEIS 00/100 )"})}
            Dim fe = Factura(moneda:=caso(0))
            Guardada(fe)
            Assert.Equal("Ok.", fe.xml2pdf())
            Assert.Contains("(Importe con letra: " & caso(1), TextoPdf(Assert.Single(Pdfs(fe.DirectorioDeTrabajo))))
        Next
    End Sub

    <Fact>
    Public Sub PonLetraEscribeLaCantidad()
        Dim fe As New CFDI.CFDI40()
        Assert.Equal("UNO PESOS 00/100 MXN", fe.PonLetra(1, "MXN", True, "PESOS"))
        Assert.Equal("VEINTIUNO PESOS 00/100 MXN", fe.PonLetra(21, "MXN", True, "PESOS"))
        Assert.Equal("CIEN PESOS 00/100 MXN", fe.PonLetra(100, "MXN", True, "PESOS"))
        Assert.Equal("UN MIL   UNO PESOS 00/100 MXN", fe.PonLetra(1001, "MXN", True, "PESOS"))
        Assert.Equal("UN MILLON UN MIL   UNO PESOS 00/100 MXN", fe.PonLetra(1001001, "MXN", True, "PESOS"))
        Assert.Equal("UN MILLON DOSCIENTOS TREINTA Y CUATRO MIL QUINIENTOS SESENTA Y SIETE PESOS 89 /100 MXN", fe.PonLetra(1234567.89, "MXN", True, "PESOS"))
        ' Cents: two digits with a space before the slash, "00/100" when there are none; no
        ' currency word when none is given, and nothing trimmed without cents.
        Assert.Equal("DOS 05 /100 ", fe.PonLetra(2.05, "", True))
        ' 2.995 rounds up to 3.00, so the units read TRES and the cents 00.
        Assert.Equal("TRES 00/100 ", fe.PonLetra(2.995, "", True))
        ' With False no cents are written and 0.4 reads as CERO, with its leading spaces kept.
        Assert.Equal("    CERO", fe.PonLetra(0.4, "", False))
    End Sub

    <Fact>
    Public Sub BuscaClavesDeProductosYServiciosPorTexto()
        Dim fe As New CFDI.CFDI40()
        ' The text matches descriptions, and exactly one key comes back for this fragment.
        Dim dt = fe.dtBuscaCodigoSat("FACTURACI")
        Assert.Equal("84111506", Assert.Single(dt.Rows)("Clave"))
        Dim rs = fe.rsBuscaCodigoSat("4321")
        Dim claves As New List(Of String)
        Do Until rs.EOF
            claves.Add(rs.Fields("Clave").Value)
            rs.MoveNext()
        Loop
        ' The recordset yields the five keys that start with 4321, in this order.
        Assert.Equal({"43211503", "43211507", "43211706", "43211708", "43212105"}, claves)
    End Sub

    <Fact>
    Public Sub CatalogosDelServicioDelSAT()
        Dim fe As New CFDI.CFDI40()
        Dim dt = fe.dtCatalogosSAT("c_FormaPago", "tarjeta")
        ' Matching "tarjeta" in c_FormaPago returns three keys, in this order.
        Assert.Equal({"04", "28", "29"}, dt.Rows.Cast(Of DataRow)().Select(Function(r) r("Clave").ToString()).ToArray())
        Dim rs = fe.rsCatalogosSAT("c_UsoCFDI", "G03")
        Assert.Equal(1, rs.RecordCount)
        Assert.Equal("Gastos en general", rs.Fields("Descripcion").Value)
        ' A catalog the service doesn't hold comes back without tables.
        Assert.Throws(Of IndexOutOfRangeException)(Function() fe.dtCatalogosSAT("c_NoExiste", ""))
    End Sub

    <Fact>
    Public Sub SendEmailEntregaElCorreoOResponde()
        Dim buzon = NuevoDirectorio()
        Dim puerto = 18026
        ' A local SMTP server from Python's aiosmtpd with a Mailbox handler writes each message it
        ' gets into a maildir under the new folder.
        Dim smtp = Process.Start(New ProcessStartInfo("/usr/bin/python3", String.Format("-m aiosmtpd -n -l 127.0.0.1:{0} -c aiosmtpd.handlers.Mailbox {1}correo", puerto, buzon)) With {.UseShellExecute = False})
        Try
            ' Up to 50 tries 200 ms apart, about ten seconds, until the port accepts a connection.
            For i = 1 To 50
                Try
                    Using New TcpClient("127.0.0.1", puerto)
                    End Using
                    Exit For
                Catch ex As SocketException
                    Threading.Thread.Sleep(200)
                End Try
            Next
            File.WriteAllText(buzon & "factura.xml", "<factura/>")
            File.WriteAllText(buzon & "texto.txt", "Su factura en texto plano")
            Dim fe As New CFDI.CFDI40()
            ' No user or password; the XML goes as an attachment and texto.txt supplies a
            ' plain-text part alongside the HTML body.
            Assert.Equal("Ok.", fe.SendEmail("127.0.0.1", "", "", "ventas@example.com", "Ventas", "cliente@example.com", "Cliente", "Su factura F-1",
                                             "<p>Su factura</p>", buzon & "factura.xml", buzon & "texto.txt", "", puerto, 0))
            Dim correo = File.ReadAllText(Assert.Single(Directory.GetFiles(buzon & "correo/new")))
            Assert.Contains("Subject: Su factura F-1", correo)
            Assert.Contains("name=factura.xml", correo)
            Assert.Contains("text/plain", correo)
            Assert.Contains("text/html", correo)
        Finally
            ' Killing and waiting frees the port, so the last send finds no server and must return
            ' text starting "Error: " instead of throwing.
            smtp.Kill()
            smtp.WaitForExit()
        End Try
        Assert.StartsWith("Error: ", New CFDI.CFDI40().SendEmail("127.0.0.1", "", "", "a@example.com", "", "b@example.com", "", "x", "x", port:=puerto))
    End Sub
End Class

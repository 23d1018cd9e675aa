' Stand-in for the stamping service (PAC) at CFDI40_ObdeMex_MiriVik: SOAP 1.1 on 127.0.0.1, namespace http://facturacion.example/.
' Run: PacService.exe PORT DATADIR [cadenaoriginal_4_0.xslt]. It stamps, keeps the stamped invoices under DATADIR\RFC\UUID.xml
' with their records in DATADIR\registros.xml, and answers cancellation, status and record queries from them.
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Xsl

Public Class Registro
    Public Rfc, Serie, Folio, UUID, Tipo, UUIDRelacionado, Ventas, Fecha, FechaTimbrado, RfcReceptor, Total, Estado As String
End Class

Module PacService
    Const NS As String = "http://facturacion.example/"
    Const SOAP As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Const XSI As String = "http://www.w3.org/2001/XMLSchema-instance"
    Const CFDI As String = "http://www.sat.gob.mx/cfd/4"
    Const TFD As String = "http://www.sat.gob.mx/TimbreFiscalDigital"
    Const RfcProvCertif As String = "PAC010101AB1"
    Const NoCertificadoSAT As String = "00001000000000000001"

    Private dataDir As String
    Private xslt As New XslCompiledTransform
    ''' <summary>
    ''' A new 2048-bit key is made on each start, and no certificate goes with it. The SelloSAT
    ''' values signed with it therefore can't be checked against any certificate, including the
    ''' fixed NoCertificadoSAT, and they change meaning on every restart. A real PAC's SelloSAT is
    ''' made with the SAT certificate whose number it writes, so it can be verified.
    ''' </summary>
    Private llaveSAT As RSA = New RSACryptoServiceProvider(2048)
    Private registros As New List(Of Registro)
    Private serializador As New XmlSerializer(GetType(List(Of Registro)))

    Sub Main(args() As String)
        dataDir = args(1)
        Directory.CreateDirectory(dataDir)
        xslt.Load(If(args.Length > 2, args(2), buscaXslt()))
        If File.Exists(Path.Combine(dataDir, "registros.xml")) Then
            Using r As New StreamReader(Path.Combine(dataDir, "registros.xml"))
                registros = serializador.Deserialize(r)
            End Using
        End If
        Dim listener As New HttpListener
        listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", args(0)))
        listener.Start()
        Console.WriteLine("PAC stand-in on 127.0.0.1:{0}, data in {1}", args(0), dataDir)
        Do
            atiende(listener.GetContext())
        Loop
    End Sub

    ' The project's own stylesheet: CFDI/xslv4 in the nearest folder above this program that holds it.
    Function buscaXslt() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do While d IsNot Nothing
            Dim f As String = Path.Combine(d.FullName, "CFDI", "xslv4", "cadenaoriginal_4_0.xslt")
            If File.Exists(f) Then Return f
            d = d.Parent
        Loop
        Throw New FileNotFoundException("cadenaoriginal_4_0.xslt not found above " & AppDomain.CurrentDomain.BaseDirectory)
    End Function

    Sub atiende(ctx As HttpListenerContext)
        Dim ms As New MemoryStream
        Try
            Dim doc As New XmlDocument
            doc.Load(ctx.Request.InputStream)
            ' XmlDocument drops whitespace between elements: the first child is the operation.
            Dim op As XmlElement = doc.DocumentElement.Item("Body", SOAP).FirstChild
            Dim a As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each n As XmlNode In op.ChildNodes
                If n.NodeType = XmlNodeType.Element Then a(n.LocalName) = n.InnerText
            Next
            Dim resultado As Object = opera(op.LocalName, a)
            Using w As XmlWriter = XmlWriter.Create(ms, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False)})
                w.WriteStartElement("soap", "Envelope", SOAP)
                w.WriteAttributeString("xmlns", "xsi", Nothing, XSI)
                w.WriteAttributeString("xmlns", "xsd", Nothing, "http://www.w3.org/2001/XMLSchema")
                w.WriteStartElement("Body", SOAP)
                w.WriteStartElement(op.LocalName & "Response", NS)
                w.WriteStartElement(op.LocalName & "Result", NS)
                If TypeOf resultado Is DataSet Then
                    CType(resultado, IXmlSerializable).WriteXml(w)
                Else
                    ' These two are declared As Object in the client: the type travels with the value.
                    If op.LocalName.StartsWith("ConsultaEstado") Then w.WriteAttributeString("type", XSI, "xsd:string")
                    w.WriteString(resultado)
                End If
                w.WriteEndDocument()
            End Using
        Catch ex As Exception
            Console.WriteLine(ex)
            ctx.Response.StatusCode = 500
            ms = New MemoryStream
            Using w As XmlWriter = XmlWriter.Create(ms, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False)})
                w.WriteStartElement("soap", "Envelope", SOAP)
                w.WriteStartElement("Body", SOAP)
                w.WriteStartElement("Fault", SOAP)
                w.WriteElementString("faultcode", "soap:Server")
                w.WriteElementString("faultstring", ex.Message)
                w.WriteEndDocument()
            End Using
        End Try
        ctx.Response.ContentType = "text/xml; charset=utf-8"
        Dim bytes() As Byte = ms.ToArray()
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

    Function opera(op As String, a As Dictionary(Of String, String)) As Object
        Dim r As Registro
        Select Case op
            Case "TimbreCFDI40"
                Return timbra(a("xmlString"), v(a, "Ventas"), v(a, "Addenda"))
            Case "cancelaFactura"
                r = registroDe(a("cfdiXML"))
                If r Is Nothing Then Return fallo("El CFDI no tiene timbre o no fue timbrado aquí")
                Select Case v(a, "Motivo")
                    Case "01"
                        If busca(Function(x) x.Rfc = r.Rfc And x.UUID = v(a, "FolioSustitucion")) Is Nothing Then Return fallo("El motivo 01 requiere el UUID del CFDI que sustituye")
                    Case "02", "03", "04"
                    Case Else
                        Return fallo("Motivo de cancelación no válido: " & v(a, "Motivo"))
                End Select
                ' 201: cancellation accepted; 202: it was already cancelled.
                Dim estatus As String = If(r.Estado = "Cancelado", "202", "201")
                r.Estado = "Cancelado"
                guardaRegistros()
                Return String.Format("<Acuse Fecha=""{0:yyyy-MM-ddTHH:mm:ss}"" RfcEmisor=""{1}""><Folios><UUID>{2}</UUID><EstatusUUID>{3}</EstatusUUID></Folios></Acuse>", Now, r.Rfc, r.UUID, estatus)
            Case "ConsultaEstadoCancelacion"
                r = registroDe(a("cfdiXML"))
                If r Is Nothing Then Return fallo("El CFDI no tiene timbre o no fue timbrado aquí")
                Return If(r.Estado = "Cancelado", "Cancelado sin aceptación", "Sin solicitud de cancelación")
            Case "ConsultaEstadoComprobante"
                r = registroDe(a("cfdiXML"))
                Return If(r Is Nothing, "No Encontrado", r.Estado)
            Case "ConsultaTimbres"
                Return registros.Where(Function(x) x.Rfc = v(a, "RFC")).Count().ToString()
            Case "ValidaDatosFiscales"
                ' A licence check: this stand-in grants no licence.
                Return fallo("Licencia no válida para el RFC " & v(a, "RFC"))
            Case "ventaFacturada"
                Return (busca(Function(x) x.Rfc = v(a, "rfc") And x.Ventas <> "" And x.Ventas = v(a, "GUID") And x.Estado = "Vigente") IsNot Nothing).ToString()
            Case "uuidSerieFolio"
                r = busca(Function(x) x.Rfc = v(a, "rfc") And x.Serie = v(a, "Serie") And x.Folio = v(a, "Folio"))
                Return If(r Is Nothing, "", r.UUID)
            Case "obtieneFactura"
                Return lee(v(a, "rfc"), v(a, "UUID") & ".xml")
            Case "obtieneString"
                Return lee(v(a, "container"), v(a, "file"))
            Case "getGUIDVentaFromUUID"
                r = busca(Function(x) x.Rfc = v(a, "cuenta") And x.UUID = v(a, "uuid"))
                Return If(r Is Nothing, "", r.Ventas)
            Case "getGUIDVentaFromUUIDEgreso"
                r = busca(Function(x) x.Rfc = v(a, "cuenta") And x.Tipo = "E" And x.UUIDRelacionado = v(a, "uuid"))
                Return If(r Is Nothing, "", r.Ventas)
            Case "getUUIDFromGuidVenta"
                r = busca(Function(x) x.Rfc = v(a, "cuenta") And x.Ventas <> "" And x.Ventas = v(a, "GUIDVenta"))
                Return If(r Is Nothing, "", r.UUID)
            Case "FacturasporFechaUUID"
                ' Dates as yyyy-MM-dd or as written in Mexico (dd/MM/yyyy).
                Dim desde As String = Date.Parse(v(a, "fInicial"), New Globalization.CultureInfo("es-MX")).ToString("yyyy-MM-dd")
                Dim hasta As String = Date.Parse(v(a, "fFinal"), New Globalization.CultureInfo("es-MX")).ToString("yyyy-MM-dd")
                Dim ds As New DataSet("Facturas")
                Dim t As DataTable = ds.Tables.Add("Factura")
                For Each c As String In {"UUID", "Serie", "Folio", "rfcReceptor", "fechaFactura", "fechaTimbrado", "tipo", "total", "estado", "guid", "uuidreferencia"}
                    t.Columns.Add(c)
                Next
                For Each x As Registro In registros
                    If x.Rfc = v(a, "RFC") And x.Fecha.Substring(0, 10) >= desde And x.Fecha.Substring(0, 10) <= hasta Then
                        t.Rows.Add(x.UUID, x.Serie, x.Folio, x.RfcReceptor, x.Fecha, x.FechaTimbrado, x.Tipo, x.Total, x.Estado, x.Ventas, x.UUIDRelacionado)
                    End If
                Next
                Return ds
        End Select
        Throw New InvalidOperationException("Operación no soportada: " & op)
    End Function

    Function timbra(xmlString As String, ventas As String, addenda As String) As String
        Dim doc As New XmlDocument
        doc.PreserveWhitespace = True
        Try
            doc.LoadXml(xmlString)
        Catch ex As XmlException
            Return fallo("XML mal formado: " & ex.Message)
        End Try
        Dim c As XmlElement = doc.DocumentElement
        If c.LocalName <> "Comprobante" Or c.NamespaceURI <> CFDI Or c.GetAttribute("Version") <> "4.0" Then Return fallo("No es un CFDI 4.0")
        If c.GetAttribute("Sello") = "" Or c.GetAttribute("Certificado") = "" Then Return fallo("El CFDI no está sellado")
        If doc.GetElementsByTagName("TimbreFiscalDigital", TFD).Count > 0 Then Return fallo("El CFDI ya está timbrado")
        Dim cadena As New StringWriter
        xslt.Transform(New XmlNodeReader(doc), Nothing, cadena)
        Dim certificado As X509Certificate2, sello() As Byte
        Try
            certificado = New X509Certificate2(Convert.FromBase64String(c.GetAttribute("Certificado")))
            sello = Convert.FromBase64String(c.GetAttribute("Sello"))
        Catch ex As Exception
            Return fallo("Certificado o sello no válidos: " & ex.Message)
        End Try
        ' The only check on the seal is that it verifies against the invoice's own certificate.
        ' Any self-made certificate passes, and neither its issuer, its validity dates nor its RFC
        ' is compared with the Emisor. A real PAC rejects invoices whose certificate was not
        ' issued by SAT for the issuing RFC or has expired.
        If Not certificado.GetRSAPublicKey().VerifyData(Encoding.UTF8.GetBytes(cadena.ToString()), sello, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1) Then
            Return fallo("El sello del comprobante no corresponde a su cadena original y certificado")
        End If

        Dim uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim fecha As String = Now.ToString("yyyy-MM-ddTHH:mm:ss")
        Dim tfdCadena As String = String.Format("||1.1|{0}|{1}|{2}|{3}|{4}||", uuid, fecha, RfcProvCertif, c.GetAttribute("Sello"), NoCertificadoSAT)
        Dim t As XmlElement = doc.CreateElement("tfd", "TimbreFiscalDigital", TFD)
        t.SetAttribute("xmlns:tfd", TFD)
        Dim loc As XmlAttribute = doc.CreateAttribute("xsi", "schemaLocation", XSI)
        loc.Value = "http://www.sat.gob.mx/TimbreFiscalDigital http://www.sat.gob.mx/sitio_internet/cfd/TimbreFiscalDigital/TimbreFiscalDigitalv11.xsd"
        t.Attributes.Append(loc)
        t.SetAttribute("Version", "1.1")
        t.SetAttribute("UUID", uuid)
        t.SetAttribute("FechaTimbrado", fecha)
        t.SetAttribute("RfcProvCertif", RfcProvCertif)
        t.SetAttribute("SelloCFD", c.GetAttribute("Sello"))
        t.SetAttribute("NoCertificadoSAT", NoCertificadoSAT)
        t.SetAttribute("SelloSAT", Convert.ToBase64String(llaveSAT.SignData(Encoding.UTF8.GetBytes(tfdCadena), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)))
        Dim complemento As XmlElement = c.Item("Complemento", CFDI)
        If complemento Is Nothing Then
            complemento = doc.CreateElement(c.Prefix, "Complemento", CFDI)
            ' Complemento goes before Addenda, the only element the schema puts after it.
            c.InsertBefore(complemento, c.Item("Addenda", CFDI))
        End If
        complemento.AppendChild(t)
        ' The Addenda argument, when the invoice brings none, goes last, into cfdi:Addenda, outside the seal.
        If addenda.Trim() <> "" And c.Item("Addenda", CFDI) Is Nothing Then
            Dim a As New XmlDocument
            a.LoadXml(addenda)
            c.AppendChild(doc.CreateElement(c.Prefix, "Addenda", CFDI)).AppendChild(doc.ImportNode(a.DocumentElement, True))
        End If

        Dim rfc As String = c.Item("Emisor", CFDI).GetAttribute("Rfc")
        Dim relacionado As XmlElement = doc.GetElementsByTagName("CfdiRelacionado", CFDI).Item(0)
        Dim r As New Registro With {.Rfc = rfc, .Serie = c.GetAttribute("Serie"), .Folio = c.GetAttribute("Folio"), .UUID = uuid,
            .Tipo = c.GetAttribute("TipoDeComprobante"), .UUIDRelacionado = If(relacionado Is Nothing, "", relacionado.GetAttribute("UUID")),
            .Ventas = ventas, .Fecha = c.GetAttribute("Fecha"), .FechaTimbrado = fecha, .RfcReceptor = c.Item("Receptor", CFDI).GetAttribute("Rfc"),
            .Total = c.GetAttribute("Total"), .Estado = "Vigente"}
        Directory.CreateDirectory(Path.Combine(dataDir, rfc))
        File.WriteAllText(Path.Combine(dataDir, rfc, uuid & ".xml"), doc.OuterXml, New UTF8Encoding(False))
        registros.Add(r)
        guardaRegistros()
        Return doc.OuterXml
    End Function

    ' The kept record of the stamped invoice given as XML, by its stamp's UUID.
    Function registroDe(cfdiXML As String) As Registro
        Dim doc As New XmlDocument
        Try
            doc.LoadXml(cfdiXML)
        Catch ex As XmlException
            Return Nothing
        End Try
        Dim t As XmlElement = doc.GetElementsByTagName("TimbreFiscalDigital", TFD).Item(0)
        If t Is Nothing Then Return Nothing
        Return busca(Function(x) x.UUID = t.GetAttribute("UUID"))
    End Function

    Function busca(condicion As Func(Of Registro, Boolean)) As Registro
        Return registros.FirstOrDefault(condicion)
    End Function

    Function lee(container As String, archivo As String) As String
        Dim f As String = Path.Combine(dataDir, container, archivo)
        Return If(File.Exists(f), File.ReadAllText(f, Encoding.UTF8), "")
    End Function

    Function v(a As Dictionary(Of String, String), nombre As String) As String
        Return If(a.ContainsKey(nombre), a(nombre), "")
    End Function

    Function fallo(mensaje As String) As String
        Return "<ERROR>" & mensaje & "</ERROR>"
    End Function

    Sub guardaRegistros()
        Using w As New StreamWriter(Path.Combine(dataDir, "registros.xml"))
            serializador.Serialize(w, registros)
        End Using
    End Sub
End Module

' Stand-in for the SAT catalog web service that the CFDI part's client wsCatalogosCFDI33.wsCatalogos
' calls (operation BuscaenCatalogo): a SOAP 1.1 service on 127.0.0.1 answering from the small
' catalogs in catalogos.txt (payment forms, uses of CFDI, tax regimes, units), one
' "catalog|key|description" a line. Run: mono CatalogService.exe PORT
Imports System.Net

Module CatalogService
    Const Ns As String = "http://facturacion.example/"
    Const SoapNs As String = "http://schemas.xmlsoap.org/soap/envelope/"

    Sub Main(args As String())
        Dim rows As String() = File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "catalogos.txt"), Text.Encoding.UTF8)
        Dim listener As New HttpListener
        listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", args(0)))
        listener.Start()
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim answer As DataSet = Nothing, fault As String = Nothing
            Try
                Dim request As New XmlDocument
                request.Load(context.Request.InputStream)
                Dim operation As XmlElement = request.GetElementsByTagName("Body", SoapNs)(0).FirstChild
                If operation.LocalName <> "BuscaenCatalogo" Then Throw New Exception("Unknown operation " & operation.LocalName)
                answer = Search(rows, operation("catalogo", Ns).InnerText, operation("descripcion", Ns).InnerText)
            Catch ex As Exception
                fault = ex.Message
            End Try
            Reply(context, answer, fault)
        Loop
    End Sub

    ' An unknown catalog gives a DataSet without tables. An empty description gives the whole
    ' catalog; otherwise a row matches on its key or on text within its description, in any case.
    Function Search(rows As String(), catalog As String, description As String) As DataSet
        Dim answer As New DataSet("Catalogos")
        Dim table As DataTable = Nothing
        For Each row As String In rows
            Dim fields As String() = row.Split("|"c)
            If Not String.Equals(fields(0), catalog, StringComparison.OrdinalIgnoreCase) Then Continue For
            If table Is Nothing Then
                table = answer.Tables.Add(fields(0))
                table.Columns.Add("Clave")
                table.Columns.Add("Descripcion")
            End If
            If description = "" OrElse String.Equals(fields(1), description, StringComparison.OrdinalIgnoreCase) OrElse fields(2).IndexOf(description, StringComparison.OrdinalIgnoreCase) >= 0 Then
                table.Rows.Add(fields(1), fields(2))
            End If
        Next
        answer.AcceptChanges()
        Return answer
    End Function

    ' The DataSet goes as ASP.NET web services send one: its schema, then its diffgram.
    Sub Reply(context As HttpListenerContext, answer As DataSet, fault As String)
        context.Response.ContentType = "text/xml; charset=utf-8"
        If fault IsNot Nothing Then context.Response.StatusCode = 500
        Using writer As XmlWriter = XmlWriter.Create(context.Response.OutputStream, New XmlWriterSettings With {.Encoding = New Text.UTF8Encoding(False)})
            writer.WriteStartElement("soap", "Envelope", SoapNs)
            writer.WriteStartElement("Body", SoapNs)
            If fault IsNot Nothing Then
                writer.WriteStartElement("Fault", SoapNs)
                writer.WriteElementString("faultcode", "", "soap:Server")
                writer.WriteElementString("faultstring", "", fault)
                writer.WriteEndElement()
            Else
                writer.WriteStartElement("BuscaenCatalogoResponse", Ns)
                writer.WriteStartElement("BuscaenCatalogoResult", Ns)
                answer.WriteXmlSchema(writer)
                answer.WriteXml(writer, XmlWriteMode.DiffGram)
                writer.WriteEndElement()
                writer.WriteEndElement()
            End If
            writer.WriteEndElement()
            writer.WriteEndElement()
        End Using
        context.Response.Close()
    End Sub
End Module

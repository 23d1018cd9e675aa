' Builds, seals, stamps and renders CFDI 4.0 invoices held in Me.Comprobante.
' generaFacturaElectronica recomputes totals and inserts complements. generaSello then saves the
' document to xmlMain, turns it into the original chain through cadenaOriginal's XSLT, and signs
' that chain; the sealed document is saved again and sent to the ZaldaTra40 stamping service,
' whose reply is saved and reloaded. xml2pdf and xml2pdfWithoutAddenda feed a report template in
' formato with XML data and variables, then export a PDF next to the XML or open the designer.
' State is shared through xmlMain, ComprobanteXML, StringCadenaOriginal, m_Addenda, m_adicionales
' and TableCollection. Results come back as text, "Ok." or a message, tested by equality or by
' searching for "Error".
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Xml
Imports System.Net

Partial Public Class CFDI40
    ''' <summary>
    ''' Writes Me.Comprobante to the given path, overwriting it, then rereads the file as UTF-8 into
    ''' ComprobanteXML so that string matches the file byte for byte. Returns "Ok." or "Error: "
    ''' plus the message.
    ''' </summary>
    Function salvaComprobante(sXmlFile As String) As String
        Dim response As String = Nothing
        Try
            ' xmlMain is repointed before serializing, so later chain building and PDF naming use
            ' this path even if the write then fails.
            xmlMain = sXmlFile
            Dim writer As System.IO.StreamWriter
            writer = New System.IO.StreamWriter(xmlMain)
            Dim x = New System.Xml.Serialization.XmlSerializer(GetType(Comprobante))
            x.Serialize(writer, Me.Comprobante)
            writer.Close()
            ComprobanteXML = System.IO.File.ReadAllText(xmlMain, System.Text.Encoding.UTF8)
            response = "Ok."
        Catch ex As Exception
            response = "Error: " & ex.Message
        End Try
        Return response
    End Function
    ''' <summary>
    ''' Serializes Me.Comprobante to memory only: ComprobanteXML is replaced, while xmlMain and
    ''' every file stay as they were.
    ''' </summary>
    Function salvaComprobanteString() As String
        Dim response As String = Nothing
        Try
            Dim writer As StringWriterWithEncoding
            writer = New StringWriterWithEncoding(Encoding.UTF8)
            Dim x = New System.Xml.Serialization.XmlSerializer(GetType(Comprobante))
            x.Serialize(writer, Me.Comprobante)
            writer.Close()
            ComprobanteXML = writer.ToString()
            response = "Ok."
        Catch ex As Exception
            response = "Error: " & ex.Message
        End Try
        Return response
    End Function
    ''' <summary>
    ''' Returns the Base64 seal and stores it in both Comprobante.Sello and StringSello, or returns
    ''' error text. The file on disk does not yet hold the seal, so callers save again afterwards.
    ''' </summary>
    Function generaSello() As String
        Dim signatureResult As Byte()
        Dim RSA As RSACryptoServiceProvider

        Try

            ' Every call saves the Comprobante as it stands and makes its chain again, so a later
            ' seal never signs an earlier chain or the stamp's. Errors come back as text and are
            ' detected by the substring "Error".
            Dim lError As String = Me.salvaComprobante()
            If lError = "Ok." Then lError = Me.cadenaOriginal
            If lError.IndexOf("Error") >= 0 Then
                Return lError
            End If

            If Me.Comprobante IsNot Nothing Then
                ' The expiry check is skipped only when the issuer RFC is exactly AAA010101AAA.
                ' For any other RFC the current time must be before FechaFinal; FechaInicial
                ' appears only in the message.
                If Me.Comprobante.Emisor.Rfc <> "AAA010101AAA" Then
                    If (Now < Me.llavePublica.FechaFinal) = False Then
                        Return (String.Format("Error certificado caducado: Fecha inicial {0} Fecha final {1}", Me.llavePublica.FechaInicial, Me.llavePublica.FechaFinal))
                    End If
                End If
            End If

            ' The private key is opened with its password on every call; a wrong password or key
            ' throws and ends up in the catch below.
            RSA = open_RsaDerPemFile(Me.LlavePrivada, Me.ClaveLlavePrivada)

            ' The signed bytes are the UTF-8 form of the chain that cadenaOriginal just produced,
            ' hashed with digestMethod. Any later change to the Comprobante needs a new call.
            signatureResult = RSA.SignData(System.Text.Encoding.UTF8.GetBytes(Me.StringCadenaOriginal), digestMethod)
            Me.Comprobante.Sello = ToBase64(signatureResult)
            Me.StringSello = Me.Comprobante.Sello
            Return (Me.StringSello)
        Catch ex As Exception
            ' The message starts with "Error al generar", so the "Error" search in
            ' generaFacturaElectronica catches it.
            Return "Error al generar el sello: " & ex.ToString()
        End Try
    End Function
    ''' <summary>
    ''' Loads a template and the invoice data into formato, adds the variables, then exports
    ''' "&lt;xml path&gt;.PDF" or opens the designer. When sinPDF is set it returns "Ok." at once
    ''' and does nothing.
    ''' </summary>
    Function xml2pdf(Optional ArchivoFormato As String = "", Optional Design As Boolean = False, Optional xmlFile As String = "") As String
        Dim response As String = Nothing


        If Me.sinPDF = True Then
            response = "Ok."
        Else

            Try

                If String.IsNullOrEmpty(ArchivoFormato) = False Then
                    formatoMRT = ArchivoFormato
                End If

                ' Template source, in order: mrtAsString text, then the formatoMRT path, then
                ' comprobanteCFDI.mrt in MainDirectory. Comparing a String with Nothing in VB also
                ' treats "" as Nothing, so an empty formatoMRT falls back to the default file too.
                If String.IsNullOrEmpty(Me.mrtAsString) = True Then
                    If Me.formatoMRT <> Nothing Then
                        Me.formato.LoadReport(Me.formatoMRT.Trim())
                    Else
                        Me.formato.LoadReport(MainDirectory & "comprobanteCFDI.mrt")
                    End If
                Else
                    Me.formato.reportFromString(Me.mrtAsString)
                End If

                If String.IsNullOrEmpty(ArchivoFormato) = False Then
                    formatoMRT = ArchivoFormato
                End If

                ' With no file given, Me.Comprobante is reloaded from xmlMain, so unsaved
                ' in-memory changes are dropped and the data matches the file.
                If xmlFile.Trim().Length = 0 Then
                    Dim xmlMainTemp As String

                    xmlMainTemp = Me.xmlMain
                    restauraComprobante(Me.xmlMain)
                    If Me.Comprobante.TipoDeComprobante = c_TipoDeComprobante.I Or Me.Comprobante.TipoDeComprobante = c_TipoDeComprobante.E Then
                        If Me.Comprobante.Impuestos Is Nothing Then
                            Me.Comprobante.Impuestos = New ComprobanteImpuestos()
                            Me.Comprobante.Impuestos.TotalImpuestosRetenidosSpecified = True
                            Me.Comprobante.Impuestos.TotalImpuestosRetenidos = 0
                            ' salvaComprobante repoints xmlMain at the temp file; xmlMainTemp
                            ' keeps the original path so the Comprobante is reloaded from it right
                            ' after.
                            salvaComprobante("C:\FacturaElectronica\Comprobantes\xmlTemp.xml")
                            Me.formato.LoadDataFromXML("C:\FacturaElectronica\Comprobantes\xmlTemp.xml", "DatosFactura")
                            restauraComprobante(xmlMainTemp)
                        Else
                            Me.formato.LoadDataFromXML(Me.xmlMain, "DatosFactura")
                        End If
                    Else
                        Me.formato.LoadDataFromXML(Me.xmlMain, "DatosFactura")

                    End If

                Else
                    Dim serializer As System.Xml.Serialization.XmlSerializer
                    Dim myFileStream As StreamReader
                    ' With an explicit file, it becomes both the data source and xmlMain, so the
                    ' PDF is written beside it. The deserialized Comprobante supplies the
                    ' variables below.
                    serializer = New System.Xml.Serialization.XmlSerializer(GetType(CFDI.Comprobante))
                    myFileStream = New StreamReader(xmlFile)
                    Me.formato.LoadDataFromXML(xmlFile, "DatosFactura")
                    Me.xmlMain = xmlFile
                    Me.Comprobante = serializer.Deserialize(myFileStream)
                    myFileStream.Close()
                    myFileStream.Dispose()

                End If

                ' Nothing is turned into "" so Trim cannot fail. Non-blank extra data is written
                ' to MainDirectory\temp.xml and bound as the DatosAdicionales source.
                If Me.m_adicionales Is Nothing Then Me.m_adicionales = ""

                If Me.m_adicionales.Trim.Length > 0 Then
                    SaveAsUTF8(MainDirectory & "temp.xml", Me.m_adicionales)
                    Me.formato.LoadDataFromXML(MainDirectory & "temp.xml", "DatosAdicionales")
                End If

                Dim moneda As String
                Dim monedaEtiqueta As String
                moneda = ""
                monedaEtiqueta = ""
                ' Only MXN (PESOS/MXN) and USD (DOLARES/USD) get a currency word and label. Any
                ' other code passes two blanks to PonLetra.
                If Not String.IsNullOrEmpty(Me.Comprobante.Moneda) Then
                    If Me.Comprobante.Moneda = c_Moneda.MXN Then
                        moneda = "PESOS"
                        monedaEtiqueta = "MXN"
                    End If
                    If Me.Comprobante.Moneda = c_Moneda.USD Then
                        moneda = "DOLARES"
                        monedaEtiqueta = "USD"
                    End If

                End If

                Me.formato.AddVariable("EmisorRFC", Me.Comprobante.Emisor.Rfc)
                Me.formato.AddVariable("EmisorNombre", Me.Comprobante.Emisor.Nombre)
                Me.formato.AddVariable("EmisorRegimen", Me.Comprobante.Emisor.RegimenFiscal)

                Me.formato.AddVariable("ReceptorRFC", Me.Comprobante.Receptor.Rfc)
                Me.formato.AddVariable("ReceptorNombre", Me.Comprobante.Receptor.Nombre)
                Me.formato.AddVariable("ReceptorUso", Me.Comprobante.Receptor.UsoCFDI)
                Me.formato.AddVariable("ReceptorRegimen", Me.Comprobante.Receptor.RegimenFiscalReceptor)
                Me.formato.AddVariable("ReceptorCP", Me.Comprobante.Receptor.DomicilioFiscalReceptor)

                ' Vencimiento is simply the invoice Fecha and Saldo equals Total. For example, a
                ' Total of 1160.50 gives the Saldo text from Double.ToString in the current
                ' culture, such as "1160.5".
                Dim fechaVenc As New Date
                Dim saldo As Double
                Dim observFactura As String
                fechaVenc = Me.Comprobante.Fecha
                saldo = Convert.ToDouble(Me.Comprobante.Total)
                observFactura = ""

                Me.formato.AddVariable("totalConLetra", PonLetra(Convert.ToDouble(Me.Comprobante.Total), monedaEtiqueta, True, moneda))
                ' Both calls write StringCadenaOriginal, and cadenaOriginalTimbre runs last, so
                ' after this method the field holds the stamp chain. cadenaOriginal also rereads
                ' xmlMain and rewrites its .txt file.
                Me.formato.AddVariable("CadenaOriginal", Me.cadenaOriginal())
                Me.formato.AddVariable("CadenaOriginalTimbre", Me.cadenaOriginalTimbre())

                Me.formato.AddVariable("ObservacionesFactura", observFactura)
                Me.formato.AddVariable("Vencimiento", fechaVenc.ToString("yyyy-MM-dd HH:mm:ss"))

                Me.formato.AddVariable("Saldo", saldo.ToString())

                ' TableCollection is a 1-based VB Collection filled by AddVariable. Its entries
                ' are added after the built-in variables, in insertion order.
                If Not Me.TableCollection Is Nothing Then
                    If TableCollection.Count > 0 Then
                        Dim i As Integer, reg As cVariables
                        For i = 1 To Me.TableCollection.Count
                            reg = Me.TableCollection.Item(i)
                            Me.formato.AddVariable(reg.VarName, reg.Varvalue)
                        Next
                    End If
                End If

                ' The designer opens when either the Design argument or m_designe is set.
                ' Otherwise the whole path is upper-cased and ".XML" is replaced, so c:\cfdi\a.xml
                ' becomes C:\CFDI\A.PDF.
                If Design = False And Me.m_designe = False Then
                    Dim ExportResponse As String = Me.formato.ExportToPDF(Me.xmlMain.ToUpper.Replace(".XML", ".PDF"))
                    If ExportResponse <> "Ok." Then
                        Return ExportResponse
                    End If
                Else
                    Dim designResponse As String = Me.formato.DesignReport()
                    If designResponse <> "Ok." Then
                        Return designResponse
                    End If
                End If

                Return "Ok."

            Catch ex As Exception
                Dim st As New StackTrace(ex, True)
                ' The line number comes from the top stack frame and is 0 when no debug symbols
                ' are present.
                Return "Line: " & st.GetFrame(0).GetFileLineNumber().ToString & " " & ex.ToString
            End Try
        End If
        Return response
    End Function
    ''' <summary>
    ''' Renders xmlFile without its addenda. The Comprobante is reloaded from the file, its Addenda
    ''' is cleared, and the copy is saved as TempWithOutAddenda.xml under the application base
    ''' directory, which becomes the data source. The PDF is still named after xmlFile. Unlike
    ''' xml2pdf, it adds no Emisor, Receptor or TableCollection variables.
    ''' </summary>
    Function xml2pdfWithoutAddenda(xmlFile As String, Optional ArchivoFormato As String = "", Optional EditFormat As Boolean = False) As String
        Dim response As String = Nothing

        If Me.sinPDF = True Then
            response = "Ok."
        Else
            Try

                restauraComprobante(xmlFile)
                Me.Comprobante.Addenda = Nothing
                ' This save also repoints xmlMain at the temp copy, and that stays in effect after
                ' the call. cadenaOriginal below therefore reads the copy without the addenda.
                salvaComprobante(System.AppDomain.CurrentDomain.BaseDirectory & "\TempWithOutAddenda.xml")

                If Me.m_adicionales Is Nothing Then Me.m_adicionales = ""

                If Me.m_adicionales.Trim.Length > 0 Then
                    SaveAsUTF8(MainDirectory & "temp.xml", Me.m_adicionales)
                    Me.formato.LoadDataFromXML(MainDirectory & "temp.xml", "DatosAdicionales")
                End If

                ' Only the ArchivoFormato argument or the default template is used here;
                ' mrtAsString and formatoMRT are ignored.
                If ArchivoFormato.Trim.Length > 0 Then
                    Me.formato.LoadReport(ArchivoFormato)
                Else
                    Me.formato.LoadReport(MainDirectory & "comprobanteCFDI.mrt")
                End If

                Me.formato.LoadDataFromXML(System.AppDomain.CurrentDomain.BaseDirectory & "\TempWithOutAddenda.xml", "DatosFactura")

                Dim moneda As String
                Dim monedaEtiqueta As String
                moneda = ""
                monedaEtiqueta = ""
                If String.IsNullOrEmpty(Me.Comprobante.Moneda) = False Then
                    If Me.Comprobante.Moneda = c_Moneda.MXN Then
                        moneda = "PESOS"
                        monedaEtiqueta = "MXN"
                    End If
                    If Me.Comprobante.Moneda = c_Moneda.USD Then
                        moneda = "DOLARES"
                        monedaEtiqueta = "USD"
                    End If

                End If

                If moneda.Trim.Length = 0 Then moneda = ""

                Dim fechaVenc As New Date
                Dim saldo As Double
                Dim observFactura As String
                fechaVenc = Me.Comprobante.Fecha
                saldo = Convert.ToDouble(Me.Comprobante.Total)
                observFactura = ""

                Me.formato.AddVariable("totalConLetra", PonLetra(Convert.ToDouble(Me.Comprobante.Total), monedaEtiqueta, True, moneda))
                Me.formato.AddVariable("CadenaOriginal", Me.cadenaOriginal())
                Me.formato.AddVariable("CadenaOriginalTimbre", Me.cadenaOriginalTimbre())

                Me.formato.AddVariable("ObservacionesFactura", observFactura)
                Me.formato.AddVariable("Vencimiento", fechaVenc.ToString("yyyy-MM-dd HH:mm:ss"))

                Me.formato.AddVariable("Saldo", saldo.ToString())

                ' The designer's or exporter's own result text is returned unchanged, so "Ok."
                ' means success.
                If EditFormat = True Then
                    response = Me.formato.DesignReport()
                Else
                    response = Me.formato.ExportToPDF(xmlFile.ToUpper.Replace(".XML", ".PDF"))
                End If

                Return response

            Catch ex As Exception
                If ex.InnerException IsNot Nothing Then
                    ' When the exception has an inner one, its message is included between the
                    ' outer message and the stack trace.
                    Return String.Format("Error: {0} - {1} - {2}", ex.Message, ex.InnerException.Message, ex.StackTrace)
                Else
                    Return String.Format("Error: {0} - {1}", ex.Message, ex.StackTrace)
                End If
            End Try
        End If
        Return response
    End Function

    ''' <summary>
    ''' Reloads the Comprobante from sFile, which replaces the in-memory one, then puts the parsed
    ''' sAddenda element into it and saves it back to sFile. That save also makes sFile the new
    ''' xmlMain. Returns "Ok." or a message.
    ''' </summary>
    Function AgregaAddenda(sFile As String, sAddenda As String) As String

        Dim xml As System.Xml.XmlDocument = New System.Xml.XmlDocument()

        If System.IO.File.Exists(sFile) = False Then
            Return "El archivo al que intenta agregar la Addenda no existe"
        End If

        ' Cuando se le agrega addenda a un archivo, este se le hace restauración del comprobante con el archivo solicitado 

        Dim _resp As String = restauraComprobante(sFile)

        If _resp <> "Ok." Then
            Return _resp
        End If

        Try
            xml.LoadXml(sAddenda)
            ' A fresh Addenda object is created, so any addenda already in the file is replaced
            ' rather than added to.
            Me.Comprobante.Addenda = New CFDI.ComprobanteAddenda()

            If Me.Comprobante.Addenda.Any Is Nothing Then
                ' ReDim Preserve grows Any by one slot and the element goes in the last slot. When
                ' Any is Nothing, Any(0) gives length 1 and index 0; a length of 2 becomes 3 and
                ' uses index 2.
                ReDim Preserve Me.Comprobante.Addenda.Any(0)
            Else
                ReDim Preserve Me.Comprobante.Addenda.Any(Me.Comprobante.Addenda.Any.Length)
            End If
            Me.Comprobante.Addenda.Any(Me.Comprobante.Addenda.Any.Length - 1) = xml.DocumentElement

            Return salvaComprobante(sFile)

        Catch ex As Exception
            ' Malformed addenda XML returns the parser message unchanged, and the file is not
            ' rewritten.
            Return ex.Message
        End Try

    End Function
    ''' <summary>
    ''' Puts the addenda text stored by Addenda into Me.Comprobante in memory only; nothing is
    ''' saved. Nothing or blank text is a no-op that returns "Ok.".
    ''' </summary>
    Function InsertAddenda() As String
        Dim xml As System.Xml.XmlDocument = New System.Xml.XmlDocument()

        If Me.m_Addenda Is Nothing Then
            Return "Ok."
        End If

        If Me.m_Addenda.Trim.Length = 0 Then Return "Ok."

        Try

            xml.LoadXml(Me.m_Addenda)
            Me.Comprobante.Addenda = New CFDI.ComprobanteAddenda()

            If Me.Comprobante.Addenda.Any Is Nothing Then
                ReDim Preserve Me.Comprobante.Addenda.Any(0)
            Else
                ReDim Preserve Me.Comprobante.Addenda.Any(Me.Comprobante.Addenda.Any.Length)
            End If
            Me.Comprobante.Addenda.Any(Me.Comprobante.Addenda.Any.Length - 1) = xml.DocumentElement
            Return "Ok."

        Catch ex As Exception
            Return ex.Message
        End Try

    End Function
    ''' <summary>
    ''' Only stores the text; it is parsed later by InsertAddenda and is also passed as is to the
    ''' stamping service.
    ''' </summary>
    Function Addenda(sAddenda As String) As String
        Me.m_Addenda = sAddenda
        Return "Ok."
    End Function
    ''' <summary>
    ''' Main path: fix totals, store options, insert complements, seal and save, then stamp through
    ''' the web service and save the stamped XML. Any value of Comando other than blank or "TELLARA"
    ''' instead runs archivoZaldaTra after sealing.
    ''' </summary>
    Function generaFacturaElectronica(Optional ArchivoFormato As String = "", Optional xmlString As String = "", Optional datosAdicionales As String = "", Optional correo As String = "", Optional ventas As String = "") As String
        ' This sets the protocol for the whole process, so every later ServicePointManager
        ' connection uses TLS 1.2.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Me.correo = correo
        Try
            ' Types P and T get SubTotal and Total forced to 0, and type N keeps its totals as
            ' given. Every other type has its totals recomputed below.
            If Me.Comprobante.TipoDeComprobante = c_TipoDeComprobante.P Or Me.Comprobante.TipoDeComprobante = c_TipoDeComprobante.T Then
                Me.Comprobante.SubTotal = 0
                Me.Comprobante.Total = 0
            Else
                If Me.Comprobante.TipoDeComprobante <> c_TipoDeComprobante.N Then
                    If Me.impLocal Is Nothing Then
                        Try
                            If Me.Comprobante.Impuestos Is Nothing Then
                                ' Rounding uses PresicionTotales digits. For example, with 2
                                ' digits, SubTotal 100.004, transferred tax 16, withheld 0 and
                                ' discount 0 give SubTotal 100.00 and Total 116.00. An exception
                                ' leaves the totals assigned so far and carries on.
                                Me.Comprobante.SubTotal = Round(Me.Comprobante.SubTotal, Me.PresicionTotales)
                                Me.Comprobante.Total = Round(Me.Comprobante.SubTotal - Me.Comprobante.Descuento, Me.PresicionTotales)
                            Else
                                Me.Comprobante.SubTotal = Round(Me.Comprobante.SubTotal, Me.PresicionTotales)
                                Me.Comprobante.Total = Round(Me.Comprobante.SubTotal + Me.Comprobante.Impuestos.TotalImpuestosTrasladados - Me.Comprobante.Impuestos.TotalImpuestosRetenidos - Me.Comprobante.Descuento, Me.PresicionTotales)
                            End If
                        Catch ex As Exception

                        End Try
                    Else
                        Try
                            If Me.Comprobante.Impuestos Is Nothing Then
                                Me.Comprobante.SubTotal = Round(Me.Comprobante.SubTotal, Me.PresicionTotales)
                                ' Local taxes are added like federal ones. For example, SubTotal
                                ' 1000, transferred 160, withheld 0, local transferred 20, local
                                ' withheld 10 and discount 50 give Total 1120.
                                Me.Comprobante.Total = Round(Me.Comprobante.SubTotal + Me.impLocal.TotaldeTraslados - Me.impLocal.TotaldeRetenciones - Me.Comprobante.Descuento, Me.PresicionTotales)
                            Else
                                Me.Comprobante.SubTotal = Round(Me.Comprobante.SubTotal, Me.PresicionTotales)
                                Me.Comprobante.Total = Round(Me.Comprobante.SubTotal + Me.Comprobante.Impuestos.TotalImpuestosTrasladados + Me.impLocal.TotaldeTraslados - Me.Comprobante.Impuestos.TotalImpuestosRetenidos - Me.impLocal.TotaldeRetenciones - Me.Comprobante.Descuento, Me.PresicionTotales)
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
            ' Both fields are replaced on every call, so an empty argument clears a value set
            ' earlier.
            m_adicionales = datosAdicionales

            formatoMRT = ArchivoFormato

            ' Each complement object that is set has its XML inserted before sealing, so the chain
            ' built in generaSello already contains it.
            If Not impLocal Is Nothing Then
                InsertaComplementosinNS(impuestoLocalXML)
            End If
            If Not nomina Is Nothing Then
                InsertaComplementosinNS(nominaXML)
            End If
            If Not pagos Is Nothing Then
                InsertaComplementosinNS(pagosXML)
            End If
            If Not donataria Is Nothing Then
                InsertaComplementosinNS(donatariaXML)
            End If
            If Not notariospublicos Is Nothing Then
                InsertaComplementosinNS(NotariosPublicosXML)
            End If
            If Not Detallistas Is Nothing Then
                InsertaComplementosinNS(DetallistasXML)
            End If
            If Not ine Is Nothing Then
                InsertaComplementosinNS(ineXML)
            End If
            If Not ComercioExt Is Nothing Then
                InsertaComplementosinNS(ComercioExtXML)
            End If
            If Not Me.CartaPorte Is Nothing Then
                InsertaComplementosinNS(CartaPorteXML)
            End If
            If Not leyendasFisc Is Nothing Then
                InsertaComplementosinNS(leyendasFiscalesXML)
            End If

            Dim signature As String
            signature = ""
            ' With xmlString, the given document replaces the Comprobante. The certificate and the
            ' seal are added only where missing, so an already sealed string keeps its seal and
            ' signature stays "".
            If xmlString.Length > 0 Then
                ComprobanteXML = xmlString
                restauraString(xmlString)
                If Me.Comprobante.Certificado Is Nothing Then
                    Me.Comprobante.Certificado = llavePublica.CertificadoBase64
                    ' The certificate number is taken from the public key's serial in ASCII form,
                    ' next to the Base64 certificate.
                    Me.Comprobante.NoCertificado = llavePublica.serialNumberAsAscii()
                    Dim resp As String = salvaComprobante()
                    If resp <> "Ok." Then
                        Return "Error: " & resp
                    End If

                End If
                If Me.Comprobante.Sello Is Nothing Then
                    signature = generaSello()
                    Dim resp As String = salvaComprobante()
                    If resp <> "Ok." Then
                        Return "Error: " & resp
                    End If
                End If
            Else
                ' generaSello saves and chains the document itself; the second save writes the new
                ' Sello into the file that is sent for stamping.
                signature = generaSello()
                If signature.IndexOf("Error") >= 0 Then
                    Return signature
                End If
                Dim resp As String = salvaComprobante()
                If resp <> "Ok." Then
                    Return "Error: " & resp
                End If

            End If
            If signature.IndexOf("Error") >= 0 Then
                Return signature
            Else
                ' Stamping runs only when Comando is blank or "TELLARA". Any other value skips the
                ' web service and goes straight to compiling archivoZaldaTra. Comando is set to
                ' "TELLARA" further down, so later calls on this instance stamp again.
                If Me.Comando.Trim.Length = 0 Or Me.Comando = "TELLARA" Then

                    Dim sVersion As String = ""
                    Dim sSerie As String = ""

                    ' Without xmlString, the sealed file on disk is what gets sent.
                    If Not xmlString.Length > 0 Then ComprobanteXML = System.IO.File.ReadAllText(xmlMain, System.Text.Encoding.UTF8)

                    Try
                        ' Environment version and series are optional, and a failure reading them
                        ' leaves both blank.
                        If oAmbiente Is Nothing = False Then
                            sVersion = oAmbiente.Version
                            sSerie = oAmbiente.Serie
                        End If
                    Catch ex As Exception

                    End Try
                    Dim oObdeMex As CFDI.ObdeMex.ZaldaTra40
                    oObdeMex = New CFDI.ObdeMex.ZaldaTra40()
                    ' A blank UrlWebService keeps the proxy's built-in address. The timeout is
                    ' 300000 ms, which is five minutes.
                    If Me.UrlWebService.Trim.Length > 0 Then
                        oObdeMex.Url = Me.UrlWebService
                    End If
                    oObdeMex.Timeout = 300000
                    Dim xRes As String
                    xRes = oObdeMex.TimbreCFDI40(Me.Comprobante.Emisor.Rfc, Me.Comprobante.Emisor.Nombre,
                                                 Me.Comprobante.Receptor.Rfc, Me.Comprobante.Receptor.Nombre,
                                                 Me.Comprobante.Serie, Me.Comprobante.Folio, ComprobanteXML,
                                                 Me.modoDePrueba, Me.m_Addenda, datosAdicionales, correo.Trim.ToLower, ventas, sVersion, sSerie, "", "", "")
                    ' A reply containing "</ERROR>" is returned as is; any other reply is taken as
                    ' the stamped XML.
                    If xRes.IndexOf("</ERROR>") >= 0 Then
                        Return xRes
                    End If
                    ComprobanteXML = xRes

                    ' When unset, the name is DirectorioDeTrabajo plus CFDI-RFC-Serie-Folio.XML.
                    ' For example, RFC R, Serie A and Folio 10 give "CFDI-R-A-10.XML".
                    If xmlMain Is Nothing Then
                        xmlMain = String.Format("{0}CFDI-{1}-{2}-{3}.XML", Me.DirectorioDeTrabajo, Me.Comprobante.Emisor.Rfc, Me.Comprobante.Serie, Me.Comprobante.Folio)
                    End If
                    If Not Me.sinPDF Then
                        Try
                            ' A failed save ends here with its error: the stamped XML stays in
                            ' ComprobanteXML, and no PDF is made from the unstamped file.
                            SaveAsUTF8(xmlMain, xRes)
                        Catch ex As Exception
                            Return "Error: " & ex.Message
                        End Try
                        ' The Comprobante is reloaded from the saved stamped file before
                        ' archivoZaldaTra, read from MainDirectory, is run through CompilaCodigo,
                        ' whose result is returned.
                        restauraComprobante(xmlMain)

                        Me.Comando = "TELLARA"
                        Return CompilaCodigo(File.ReadAllText(String.Format("{0}{1}", Me.MainDirectory, Me.archivoZaldaTra)))
                    Else
                        ' With sinPDF, the stamped XML is not written to disk; it lives only in
                        ' ComprobanteXML and the reloaded Comprobante.
                        restauraString(ComprobanteXML)
                        Return "Ok."
                    End If
                Else
                    ' Reached after sealing, with the web service skipped.
                    Return CompilaCodigo(File.ReadAllText(String.Format("{0}{1}", Me.MainDirectory, Me.archivoZaldaTra)))
                End If
            End If

        Catch ex As Exception
            Return "Error en la función genera factura: " + ex.ToString
        End Try
    End Function
    ''' <summary>
    ''' Runs the 4.0 XSLT over the file at xmlMain and stores the result in StringCadenaOriginal.
    ''' The result is also written to DirectorioDeTrabajo\CFDI-RFC-Serie-Folio.txt, whose path goes
    ''' into ArchivoCadenaOriginal.
    ''' </summary>
    Function cadenaOriginal() As String
        Dim xslt As New System.Xml.Xsl.XslCompiledTransform()
        Dim cadena_original_filename As String = String.Format("{0}{1}-{2}-{3}.txt", Me.DirectorioDeTrabajo, "CFDI-" + Me.Comprobante.Emisor.Rfc, Me.Comprobante.Serie, Me.Comprobante.Folio)

        Me.ArchivoCadenaOriginal = cadena_original_filename

        ' The file is saved here only when xmlMain is unset. Otherwise the transform reads
        ' whatever is on disk, and unsaved in-memory changes are not in the chain.
        If Me.xmlMain Is Nothing Then
            Me.xmlMain = String.Format("{0}CFDI-{1}-{2}-{3}.xml", Me.DirectorioDeTrabajo, Me.Comprobante.Emisor.Rfc, Me.Comprobante.Serie, Me.Comprobante.Folio)
            Dim resp As String = salvaComprobante()
            If resp <> "Ok." Then
                Return "Error: " & resp
            End If
        End If

        Try
            Dim mySettings As New XmlReaderSettings
            ' DTDs are allowed, but with no resolver no external entity or schema is fetched.
            mySettings.ProhibitDtd = False
            mySettings.XmlResolver = Nothing
            ' Both files are closed when the block ends, also when the transform fails.
            Using comprobanteReader As XmlReader = XmlReader.Create(Me.xmlMain, mySettings), writer As New System.Xml.XmlTextWriter(Me.ArchivoCadenaOriginal, System.Text.Encoding.UTF8)

                ' xsltDirectory must end with a path separator. For any version other than "4.0"
                ' no stylesheet is loaded, and the failing transform comes back as the Error text.
                If Me.Comprobante.Version = "4.0" Then xslt.Load(Me.xsltDirectory & "cadenaoriginal_4_0.xslt")

                xslt.Transform(comprobanteReader, writer)
            End Using

            ' Every "&lt;", "&gt;" and "&amp;" in the XSLT output becomes a literal "<", ">" and "&".
            ' generaSello signs exactly this string, so any change to this cleanup changes the seal.
            Me.StringCadenaOriginal = System.IO.File.ReadAllText(Me.ArchivoCadenaOriginal, System.Text.Encoding.UTF8).Replace("&lt;", "<").Replace("&gt;", ">").Replace("&amp;", "&")
            Return Me.StringCadenaOriginal
        Catch ex As Exception
            Return String.Format("Error: Error al generar cadena original: {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds the stamp chain from the TimbreFiscalDigital element in Complemento, matched by local
    ''' name in any namespace. Attributes are matched by qualified name, ignoring case. Version 1.1,
    ''' uuid U, date F, provider P, seal S and certificate N give "||1.1|U|F|P|S|N||"; a non-empty
    ''' leyenda goes between the provider and the seal.
    ''' </summary>
    Function cadenaOriginalTimbre() As String

        Dim Complemento As ComprobanteComplemento
        Dim i, j As Integer
        Dim node As XmlElement

        Dim version As String = ""
        Dim uuid As String = ""
        Dim fechaTimbrado As String = ""
        Dim rfcProvCertif As String = ""
        Dim leyenda As String = ""
        Dim selloCFD As String = ""
        Dim noCertificadoSAT As String = ""

        Dim resp As String = ""

        Complemento = Me.Comprobante.Complemento

        If Me.Comprobante.Complemento Is Nothing Then

            ' With no Complemento at all, the text is returned and StringCadenaOriginal stays
            ' untouched.
            Return "Factura sin timbre fiscal"

        End If

        'Búsqueda del nodo Timbre
        For i = 0 To Complemento.Any.Count - 1 Step 1

            node = Complemento.Any(i)

            ' A node other than the stamp leaves a stamp chain found before it in place.
            If node.LocalName <> "TimbreFiscalDigital" Then
                If resp.Length = 0 Then resp = "Factura sin timbre fiscal"
            ElseIf node.LocalName = "TimbreFiscalDigital" Then
                For j = 0 To node.Attributes.Count - 1 Step 1

                    If node.Attributes(j).Name.ToLower = "version" Then version = node.Attributes(j).Value
                    If node.Attributes(j).Name.ToLower = "uuid" Then uuid = node.Attributes(j).Value
                    If node.Attributes(j).Name.ToLower = "fechatimbrado" Then fechaTimbrado = node.Attributes(j).Value
                    If node.Attributes(j).Name.ToLower = "rfcprovcertif" Then rfcProvCertif = node.Attributes(j).Value
                    If node.Attributes(j).Name.ToLower = "leyenda" Then leyenda = node.Attributes(j).Value
                    If node.Attributes(j).Name.ToLower = "sellocfd" Then selloCFD = node.Attributes(j).Value
                    If node.Attributes(j).Name.ToLower = "nocertificadosat" Then noCertificadoSAT = node.Attributes(j).Value

                Next

                If String.IsNullOrEmpty(leyenda) Then
                    ' This overwrites the chain generaSello signs; generaSello rebuilds it through
                    ' cadenaOriginal before signing, so the order is harmless. If several stamp
                    ' nodes are present, the last one wins.
                    Me.StringCadenaOriginal = String.Format("||{0}|{1}|{2}|{3}|{4}|{5}||", version, uuid, fechaTimbrado, rfcProvCertif, selloCFD, noCertificadoSAT)
                Else
                    Me.StringCadenaOriginal = String.Format("||{0}|{1}|{2}|{3}|{4}|{5}|{6}||", version, uuid, fechaTimbrado, rfcProvCertif, leyenda, selloCFD, noCertificadoSAT)
                End If
                resp = Me.StringCadenaOriginal
            End If

        Next

        ' An empty Any array returns "".
        Return resp

    End Function

    ''' <summary>
    ''' Adds a name/value pair that xml2pdf passes to the report. The collection is created on first
    ''' use, keeps duplicates and is never cleared here, so pairs build up across xml2pdf calls.
    ''' </summary>
    Sub AddVariable(Name As String, Value As String)

        If Me.TableCollection Is Nothing Then
            Me.TableCollection = New Collection
        End If

        Dim ovar As cVariables
        ovar = New cVariables
        ovar.VarName = Name
        ovar.Varvalue = Value
        Me.TableCollection.Add(ovar)

    End Sub

End Class

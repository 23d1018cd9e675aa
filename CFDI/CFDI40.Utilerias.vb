' Helpers built around the shared Comprobante object: they append complement XML elements to
' Comprobante.Complemento.Any, rebuild Comprobante from XML text or a file and copy the stamp
' attributes into fields, call the ZaldaTra40 and catalogue web services, spell amounts in Spanish
' words, load the private key and certificate, and compile user code that runs against this
' instance. The insert methods and the restore methods share the Any array: each insert adds one
' slot, while a restore replaces Comprobante entirely, so complements inserted earlier are
' dropped. ValidaCertificado writes onto Comprobante, so Comprobante must already be set. Each web
' call sets TLS 1.2 for the whole process before it builds its proxy.
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports System.Xml

Partial Public Class CFDI40
    ''' <summary>
    ''' Removes the listed namespace declarations from the complement text and parses it with
    ''' namespace processing turned off, so prefixed names such as pago20:Pagos stay literal element
    ''' names. The root element is then appended to Complemento.Any. Returns "Ok." or the exception
    ''' message, and nothing is appended when parsing fails.
    ''' </summary>
    Public Function InsertaComplementosinNS(ByVal sComplemento As String) As String
        Dim XmlDoc As New XmlDocument
        Dim sComplementoLocal As String = ""
        ' Each Replace removes only that exact text, with its prefix, URI and double quotes. A
        ' declaration written with other spacing or quotes is left in place, and with Namespaces
        ' off it is read as an ordinary attribute.
        sComplementoLocal = sComplemento.Replace("xmlns:pago20=""http://www.sat.gob.mx/Pagos20""", "")
        sComplementoLocal = sComplementoLocal.Replace("xmlns:nomina12=""http://www.sat.gob.mx/nomina12""", "")
        sComplementoLocal = sComplementoLocal.Replace("xmlns:ine=""http://www.sat.gob.mx/ine""", "")
        sComplementoLocal = sComplementoLocal.Replace("xmlns:implocal=""http://www.sat.gob.mx/implocal""", "")
        sComplementoLocal = sComplementoLocal.Replace("xmlns:detallista=""http://www.sat.gob.mx/detallista""", "")
        sComplementoLocal = sComplementoLocal.Replace("xmlns:cce11=""http://www.sat.gob.mx/ComercioExterior11""", "")
        sComplementoLocal = sComplementoLocal.Replace("xmlns:cartaporte30=""http://www.sat.gob.mx/CartaPorte30""", "")
        sComplementoLocal = sComplementoLocal.Replace("xmlns:donat=""http://www.sat.gob.mx/donat""", "")
        sComplementoLocal = sComplementoLocal.Replace("xmlns:leyendasFisc=""http://www.sat.gob.mx/leyendasFiscales""", "")
        Try
            Dim stringReader As System.IO.StringReader = New System.IO.StringReader(sComplementoLocal)
            Dim xmlTextReader As XmlTextReader = New XmlTextReader(stringReader)
            ' With namespace processing off, a prefix whose declaration was removed does not raise
            ' an undeclared-prefix error, because names containing a colon are taken as they are.
            xmlTextReader.Namespaces = False
            ' With no resolver, external DTDs and entities named in the text are not fetched.
            xmlTextReader.XmlResolver = Nothing
            XmlDoc.Load(xmlTextReader)

            If Comprobante.Complemento Is Nothing Then
                Comprobante.Complemento = New ComprobanteComplemento
                ReDim Preserve Comprobante.Complemento.Any(0)
            Else
                ReDim Preserve Comprobante.Complemento.Any(Comprobante.Complemento.Any.Length)
            End If
            Comprobante.Complemento.Any(Comprobante.Complemento.Any.Length - 1) = XmlDoc.DocumentElement
            Return "Ok."
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Appends in the same way as InsertaComplementosinNS, but LoadXml keeps namespace processing
    ''' on. The text must therefore declare every prefix it uses, or the parse error message is
    ''' returned and nothing is appended.
    ''' </summary>
    Public Function InsertaComplemento(ByVal sComplemento As String) As String
        Dim XmlDoc As New XmlDocument
        Try
            XmlDoc.LoadXml(sComplemento)
            If Comprobante.Complemento Is Nothing Then
                Comprobante.Complemento = New ComprobanteComplemento
                ReDim Preserve Comprobante.Complemento.Any(0)
            Else
                ReDim Preserve Comprobante.Complemento.Any(Comprobante.Complemento.Any.Length)
            End If
            Comprobante.Complemento.Any(Comprobante.Complemento.Any.Length - 1) = XmlDoc.DocumentElement
            Return "Ok."
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Compiles Visual Basic source in memory and runs it against this instance. The source must
    ''' define a top-level class ZaldaTra with a settable MainCfdi member and a parameterless Main,
    ''' both reached by late binding. Returns "Ok.", the compiler messages one per line, or the
    ''' runtime error text.
    ''' </summary>
    Public Function CompilaCodigo(ByVal Codigo As String) As String
        Dim icp As New System.CodeDom.Compiler.CompilerParameters
        Dim Source(1) As String
        Dim ce As System.CodeDom.Compiler.CompilerError
        Dim _object As Object = Nothing
        Dim s As String = ""
        Source(0) = Codigo
        '//We can pass an codearray to compileassemblyfromsource
        Dim provider As System.CodeDom.Compiler.CodeDomProvider
        provider = System.CodeDom.Compiler.CodeDomProvider.CreateProvider("VisualBasic")
        icp.GenerateExecutable = False
        ' The assembly is built and loaded into the current AppDomain without an output file, so
        ' every call loads one more assembly.
        icp.GenerateInMemory = True
        icp.TreatWarningsAsErrors = False
        'libreria
        icp.ReferencedAssemblies.Add("System.dll")
        icp.ReferencedAssemblies.Add("System.Windows.Forms.dll")
        icp.ReferencedAssemblies.Add("System.Xml.dll")
        icp.ReferencedAssemblies.Add("System.Drawing.dll")
        icp.ReferencedAssemblies.Add("System.Data.dll") 'Referencia al SDK Microsoft
        Dim result As System.CodeDom.Compiler.CompilerResults = provider.CompileAssemblyFromSource(icp, Source)
        'Record errors, do not return modules that contain errors
        If result.Errors.Count <> 0 Then
            ' Each entry becomes one line, for example "Línea:3 Columna:5 -->message" followed by
            ' CRLF. The collection also holds warnings, so a warning on its own returns here
            ' without running the code.
            For Each ce In result.Errors
                s &= String.Format("Línea:{0} Columna:{1} -->{2}{3}", ce.Line, ce.Column, ce.ErrorText, vbCrLf)
            Next
            Return s
        Else
            Try
                ' The class name must match "ZaldaTra" exactly, with no namespace. If it is not
                ' found, CreateInstance returns Nothing, the next line throws, and the Catch
                ' returns that message.
                _object = result.CompiledAssembly.CreateInstance("ZaldaTra")
                _object.MainCfdi = Me
                _object.Main()
                _object = Nothing
                Return "Ok."
            Catch ex As Exception
                ' When the error wraps another exception, both messages are joined so that the
                ' script's own error text comes back.
                If ex.InnerException IsNot Nothing Then
                    Return String.Format("{0} {1}", ex.Message, ex.InnerException.Message)
                Else
                    Return ex.Message
                End If
            End Try
        End If
    End Function
    ''' <summary>
    ''' Sends the XML, the cancellation reason and the optional substitute folio to the proxy's
    ''' cancelaFactura and returns its text unchanged.
    ''' </summary>
    Public Function cancelaCFDI(ByVal cfdiXML As String, ByVal Motivo As String, Optional ByVal FolioSustitucion As String = "") As String
        ' Assigning SecurityProtocol changes the setting for the whole process and leaves TLS 1.2
        ' as the only protocol enabled.
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Dim wsTimbrado As New ObdeMex.ZaldaTra40
        ' A blank or whitespace UrlWebService keeps the proxy's default URL. UrlWebService must
        ' not be Nothing, because Trim is called on it.
        If UrlWebService.Trim.Length > 0 Then
            wsTimbrado.Url = UrlWebService
        End If
        ' This Timeout is set by the three cancellation and status methods. ValidaDatosF,
        ' ConsultaTimbres and the catalogue methods leave the proxy's default value.
        wsTimbrado.Timeout = 300000
        Return wsTimbrado.cancelaFactura(cfdiXML, Motivo, FolioSustitucion)
    End Function
    Public Function ConsultaEstadoCancelacion(ByVal cfdiXML As String, ByVal Id As String) As String
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Dim wsTimbrado As New ObdeMex.ZaldaTra40
        If UrlWebService.Trim.Length > 0 Then
            wsTimbrado.Url = UrlWebService
        End If
        wsTimbrado.Timeout = 300000
        ' Whatever the service returns is converted to String, so a result that cannot be
        ' converted throws to the caller.
        Return CType(wsTimbrado.ConsultaEstadoCancelacion(cfdiXML, Id), String)
    End Function
    ''' <summary>
    ''' Returns the service result as Object without converting it.
    ''' </summary>
    Public Function ConsultaEstadoComprobante(ByVal cfdiXML As String) As Object
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Dim wsTimbrado As New ObdeMex.ZaldaTra40
        If UrlWebService.Trim.Length > 0 Then
            wsTimbrado.Url = UrlWebService
        End If
        wsTimbrado.Timeout = 300000
        Return wsTimbrado.ConsultaEstadoComprobante(cfdiXML)
    End Function
    Public Function ValidaDatosF(ByVal RFCZaldaTra As String, ByVal RFC As String, ByVal Nombre As String, ByVal CodigoPostal As String) As String
        'Esta funcion ejecuta un webservice para validar que exista
        'la licencia y el RFC por el que se van a timbrar los comprobantes
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Dim wsTimbrado As New ObdeMex.ZaldaTra40
        If UrlWebService.Trim.Length > 0 Then
            wsTimbrado.Url = UrlWebService
        End If
        ' The first argument is a fixed literal, not one of the parameters. The reply is returned
        ' unchanged.
        Dim sRegreso As String = wsTimbrado.ValidaDatosFiscales("YOUR-LICENSE-ID", RFCZaldaTra, RFC, Nombre, CodigoPostal)
        Return sRegreso
    End Function
    'Funciones para trabajar con el xml del comprobante fiscal
    Public Sub SaveAsUTF8(ByVal sFile As String, ByVal sData As String)

        ' Create or open the specified file.
        Using fs As FileStream = New FileStream(sFile, FileMode.Create)

            ' Create a byte array of the correct size and encoding, 
            ' and populate it using the GetBytes method.
            Dim info As Byte() = New UTF8Encoding().GetBytes(sData)

            ' Use the Write method to write to the file specified above.
            fs.Write(info, 0, info.Length)
            ' FileMode.Create truncates an existing file first. GetBytes writes no byte order
            ' mark, so the file holds only the UTF-8 bytes of sData.
            fs.Close()
        End Using
    End Sub
    Public Sub DesigneON()
        m_designe = True
    End Sub
    Public Sub DesigneOff()
        m_designe = False
    End Sub
    ''' <summary>
    ''' Passes straight through to formato.PrintReport and returns its text.
    ''' </summary>
    Public Function imprimeDirecto(ByVal sPrinterName As String, ByVal ShowDialog As Boolean) As String
        Return formato.PrintReport(sPrinterName, ShowDialog)
    End Function
    'Funciones utilitarias
    Public Function PonLetra(ByVal Numero As Double, ByVal Leyenda As String, ByVal bolDecimales As Boolean, Optional ByVal strMoneda As String = "") As String
        'Esta funcion genera una cadena de caracteres que describen de forma literal una cantidad en pesos.
        'Requiere como parametros la cadena, la palabra moneda pesos o dolares la abreviacion del tipo de moneda
        'la bandera si requiere de decimales o es en moneda nacional y deshecha los decimales
        'Ej. MontoFactura, "Pesos", MNx.
        Dim Resultado As String
        Dim UnidadesLetra As String = ""
        Dim Decenas As Long
        Dim Unidades As Long
        Dim Centenas As Long
        Dim MillonesLetra As String = ""
        Dim MilesLetra As String = ""
        Dim Miles As Long
        Dim Millones As Long
        Dim CC As String = ""
        Dim DC As String = ""
        Dim NumDec As Double

        ' Rounds to cents away from zero through this class's Round, splits off the fraction, and
        ' then reads digits from the right. Units, tens and hundreds are taken one digit at a
        ' time, then three digits for Miles and three for Millones, so the amount must be below
        ' 1,000,000,000. For 1234.50: NumDec is 0.5; Unidades 4, Decenas 3, Centenas 2, Miles 1;
        ' the result is "UN MIL DOSCIENTOS TREINTA Y CUATRO".
        Numero = CDbl(Round(CType(Numero, Decimal), 2))
        NumDec = Numero - Int(Numero)
        Numero = Int(Numero)

        ' A whole part of 0 gives "CERO", so 0.75 is spelled CERO followed by the cents.
        If Numero = 0 Then
            UnidadesLetra = "CERO "
        End If
        If Numero >= 1 Then
            ' The Double remainder can come out as 3.9999…; assigning it to a Long rounds to the
            ' nearest whole number, so the digit is still 4.
            Unidades = (((Numero / 10 - Int(Numero / 10)) * 10))
            Numero = Int(Numero / 10)
        End If
        If Numero >= 1 Then
            Decenas = (((Numero / 10 - Int(Numero / 10)) * 10))
            Numero = Int(Numero / 10)
        End If
        If Numero >= 1 Then
            Centenas = (((Numero / 10 - Int(Numero / 10)) * 10))
            Numero = Int(Numero / 10)
        End If
        If Numero >= 1 Then
            Miles = (((Numero / 1000 - Int(Numero / 1000)) * 1000))
            Numero = Int(Numero / 1000)
        End If
        If Numero >= 1 Then
            Millones = (((Numero / 1000 - Int(Numero / 1000)) * 1000))
            Numero = Int(Numero / 1000)
        End If
        ' Tens of 1 and 2 form single words (ONCE, VEINTIUNO). For exactly 10 or 20, DC holds DIEZ
        ' or VEINTE and the unit word stays empty.
        If Decenas = 1 Then
            Select Case Unidades
                Case 0
                    UnidadesLetra = ""
                    DC = "DIEZ"
                Case 1
                    UnidadesLetra = "ONCE"
                Case 2
                    UnidadesLetra = "DOCE"
                Case 3
                    UnidadesLetra = "TRECE"
                Case 4
                    UnidadesLetra = "CATORCE"
                Case 5
                    UnidadesLetra = "QUINCE"
                Case 6
                    UnidadesLetra = "DIECISEIS"
                Case 7
                    UnidadesLetra = "DIECISIETE"
                Case 8
                    UnidadesLetra = "DIECIOCHO"
                Case 9
                    UnidadesLetra = "DIECINUEVE"
            End Select
        End If
        If Decenas = 2 Then
            Select Case Unidades
                Case 0
                    UnidadesLetra = ""
                    DC = "VEINTE"
                Case 1
                    UnidadesLetra = "VEINTIUNO"
                Case 2
                    UnidadesLetra = "VEINTIDOS"
                Case 3
                    UnidadesLetra = "VEINTITRES"
                Case 4
                    UnidadesLetra = "VEINTICUATRO"
                Case 5
                    UnidadesLetra = "VEINTICINCO"
                Case 6
                    UnidadesLetra = "VEINTISEIS"
                Case 7
                    UnidadesLetra = "VEINTISIETE"
                Case 8
                    UnidadesLetra = "VEINTIOCHO"
                Case 9
                    UnidadesLetra = "VEINTINUEVE"
            End Select
        End If
        ' For tens of 0 and 3 to 9, the unit word is separate. One is "UN" after a tens word
        ' (TREINTA Y UN) and "UNO" alone. DC gains "Y" only when a unit follows.
        If Decenas >= 3 Or Decenas = 0 Then
            Select Case Unidades
                Case 1
                    UnidadesLetra = "UN"
                    If Decenas = 0 Then
                        UnidadesLetra = "UNO"
                    End If
                Case 2
                    UnidadesLetra = "DOS"
                Case 3
                    UnidadesLetra = "TRES"
                Case 4
                    UnidadesLetra = "CUATRO"
                Case 5
                    UnidadesLetra = "CINCO"
                Case 6
                    UnidadesLetra = "SEIS"
                Case 7
                    UnidadesLetra = "SIETE"
                Case 8
                    UnidadesLetra = "OCHO"
                Case 9
                    UnidadesLetra = "NUEVE"
            End Select
            Select Case Decenas
                Case 3
                    DC = "TREINTA"
                    If Unidades >= 1 Then
                        DC = "TREINTA Y"
                    End If
                Case 4
                    DC = "CUARENTA"
                    If Unidades >= 1 Then
                        DC = "CUARENTA Y"
                    End If
                Case 5
                    DC = "CINCUENTA"
                    If Unidades >= 1 Then
                        DC = "CINCUENTA Y"
                    End If
                Case 6
                    DC = "SESENTA"
                    If Unidades >= 1 Then
                        DC = "SESENTA Y"
                    End If
                Case 7
                    DC = "SETENTA"
                    If Unidades >= 1 Then
                        DC = "SETENTA Y"
                    End If
                Case 8
                    DC = "OCHENTA"
                    If Unidades >= 1 Then
                        DC = "OCHENTA Y"
                    End If
                Case 9
                    DC = "NOVENTA"
                    If Unidades >= 1 Then
                        DC = "NOVENTA Y"
                    End If
            End Select
        End If
        ' CIEN is used only when tens and units are both zero: 100 gives CIEN, 101 gives CIENTO
        ' UNO.
        Select Case Centenas
            Case 1
                If Unidades = 0 And Decenas = 0 Then
                    CC = "CIEN"
                Else
                    CC = "CIENTO"
                End If
            Case 2
                CC = "DOSCIENTOS"
            Case 3
                CC = "TRESCIENTOS"
            Case 4
                CC = "CUATROCIENTOS"
            Case 5
                CC = "QUINIENTOS"
            Case 6
                CC = "SEISCIENTOS"
            Case 7
                CC = "SETECIENTOS"
            Case 8
                CC = "OCHOCIENTOS"
            Case 9
                CC = "NOVECIENTOS"
        End Select
        ' One thousand is "UN MIL". Larger groups are spelled by a recursive call without cents,
        ' so Miles 25 gives "VEINTICINCO MIL" and Millones 3 gives "TRES MILLONES".
        If Miles > 0 Then
            If Miles = 1 Then
                MilesLetra = "UN MIL"
            End If
            If Miles > 1 Then
                MilesLetra = PonLetra(Miles, "", False) & " MIL"
            End If
        End If
        If Millones > 0 Then
            If Millones = 1 Then
                MillonesLetra = "UN MILLON"
            End If
            If Millones > 1 Then
                MillonesLetra = PonLetra(Millones, "", False) & " MILLONES"
            End If
        End If
        ' Empty pieces still add their separating space. The Trim calls below remove only the
        ' outer spaces, and when bolDecimales is False the text is returned untrimmed.
        Resultado = Trim(MillonesLetra) & " " & Trim(MilesLetra) & " " & Trim(CC) & " " & Trim(DC) & " " & Trim(UnidadesLetra)

        Leyenda = Trim(Leyenda)
        If bolDecimales Then
            If Not clEmpty(strMoneda) Then
                ' NumDec comes from a Double subtraction, so 10.10 leaves 0.0999…; rounding
                ' NumDec*100 gives 10 cents, and zero cents are written "00/100".
                If Round(NumDec * 100, 0) = 0 Then
                    Resultado = Trim(Resultado) & " " & Trim(strMoneda) & " " & "00/100" & " " & Trim(Leyenda)
                Else
                    ' strCero gives the cents in two digits: 5 cents gives "05 /100". Nonzero
                    ' cents carry a space before the slash, while zero cents are written "00/100".
                    Resultado = Trim(Resultado) & " " & Trim(strMoneda) & " " & strCero(CLng(Round(NumDec * 100, 0)), 2) & " /100" & " " & Trim(Leyenda)
                End If
            Else
                If Round(NumDec * 100, 0) = 0 Then
                    Resultado = Trim(Resultado) & " " & "00/100" & " " & Trim(Leyenda)
                Else
                    Resultado = Trim(Resultado) & " " & strCero(CLng(Round(NumDec * 100, 0)), 2) & " /100" & " " & Trim(Leyenda)
                End If
            End If
        End If
        PonLetra = Resultado
    End Function
    ''' <summary>
    ''' Returns "Password incorrecto" only when the key loader returns Nothing. A missing file or
    ''' any other exception gives "Error: " followed by the message.
    ''' </summary>
    Public Function pruebaPassword(ByVal sArchivoLlavePrivada As String, ByVal sPassword As String) As String
        Try
            Dim rsaKey As System.Security.Cryptography.RSACryptoServiceProvider = open_RsaDerPemFile(sArchivoLlavePrivada, sPassword)
            If rsaKey Is Nothing Then
                Return "Password incorrecto"
            End If
            Return "Ok."
        Catch ex As Exception
            Return String.Format("Error: {0} ", ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Replaces Comprobante with the deserialized text; if deserialization fails, the old
    ''' Comprobante stays because the assignment never runs. Only the attributes of each
    ''' complement's root element are scanned, by name and ignoring case. When several complements
    ''' carry the same attribute, the last one wins, and fields with no match keep their earlier
    ''' values.
    ''' </summary>
    Public Function restauraString(ByVal xmlData As String) As String
        'Primero leemos el xml
        Try
            Dim serializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Comprobante))
            Dim textReader As System.IO.StringReader = New System.IO.StringReader(xmlData)
            Comprobante = CType(serializer.Deserialize(textReader), Comprobante)
            textReader.Close()
            If Comprobante.Complemento IsNot Nothing Then
                For x As Integer = 0 To Comprobante.Complemento.Any.Count - 1
                    Dim nodo As XmlElement = Comprobante.Complemento.Any(x)
                    For y As Integer = 0 To nodo.Attributes.Count - 1
                        If nodo.Attributes(y).Name.ToLower = "uuid" Then
                            UUID = nodo.Attributes(y).Value
                        End If
                        If nodo.Attributes(y).Name.ToLower = "fechatimbrado" Then
                            FechaTimbrado = nodo.Attributes(y).Value
                        End If
                        If nodo.Attributes(y).Name.ToLower = "rfcprovcertif" Then
                            RfcProvCertif = nodo.Attributes(y).Value
                        End If
                        If nodo.Attributes(y).Name.ToLower = "sellocfd" Then
                            SelloCFD = nodo.Attributes(y).Value
                        End If
                        If nodo.Attributes(y).Name.ToLower = "nocertificadosat" Then
                            NoCertificadoSAT = nodo.Attributes(y).Value
                        End If
                        If nodo.Attributes(y).Name.ToLower = "sellosat" Then
                            SelloSAT = nodo.Attributes(y).Value
                        End If
                    Next
                Next
            End If
            Return "Ok."
        Catch ex As Exception
            ' ToString returns the full exception, stack trace included, not just the message.
            Return "Error: " & ex.ToString
        End Try
    End Function
    ''' <summary>
    ''' Same restore as restauraString, but it reads from a file path. The StreamReader is opened
    ''' before the Try, so a missing or locked file throws to the caller instead of returning an
    ''' "Error: " string.
    ''' </summary>
    Public Function restauraComprobante(ByVal xmlFile As String) As String
        Dim serializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Comprobante))
        Dim textReader As System.IO.StreamReader = New System.IO.StreamReader(xmlFile)
        Try
            ' xmlMain receives the path before deserializing, so it holds the path even when the
            ' restore fails.
            xmlMain = xmlFile
            Comprobante = CType(serializer.Deserialize(textReader), Comprobante)
            textReader.Close()
            textReader.Dispose()
            If Comprobante.Complemento IsNot Nothing Then
                For x As Integer = 0 To Comprobante.Complemento.Any.Count - 1
                    Dim nodo As XmlElement = Comprobante.Complemento.Any(x)
                    For y As Integer = 0 To nodo.Attributes.Count - 1
                        If nodo.Attributes(y).Name.ToLower = "uuid" Then
                            UUID = nodo.Attributes(y).Value
                        End If
                        If nodo.Attributes(y).Name.ToLower = "fechatimbrado" Then
                            FechaTimbrado = nodo.Attributes(y).Value
                        End If
                        If nodo.Attributes(y).Name.ToLower = "rfcprovcertif" Then
                            RfcProvCertif = nodo.Attributes(y).Value
                        End If
                        If nodo.Attributes(y).Name.ToLower = "sellocfd" Then
                            SelloCFD = nodo.Attributes(y).Value
                        End If
                        If nodo.Attributes(y).Name.ToLower = "nocertificadosat" Then
                            NoCertificadoSAT = nodo.Attributes(y).Value
                        End If
                        If nodo.Attributes(y).Name.ToLower = "sellosat" Then
                            SelloSAT = nodo.Attributes(y).Value
                        End If
                    Next
                Next
            End If
            Return "Ok."
        Catch ex As Exception
            textReader.Close()
            textReader.Dispose()
            If ex.InnerException Is Nothing Then
                Return "Error: " & ex.Message
            Else
                ' XmlSerializer reports malformed XML as an outer "error in XML document"
                ' exception whose inner exception carries the detail, so both messages are
                ' returned.
                Return String.Format("Error: {0} {1}", ex.Message, ex.InnerException.Message)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Nothing, empty and whitespace-only strings all give Nothing, since in Visual Basic a string
    ''' compared with Nothing equals "". Any other string comes back untrimmed.
    ''' </summary>
    Public Function Ad(ByVal sData As String) As String
        If sData = Nothing Then
            Return Nothing
        Else
            If sData.Trim.Length = 0 Then
                Return Nothing
            Else
                Return sData
            End If
        End If
    End Function
    ''' <summary>
    ''' Whitespace-only counts as empty. A Nothing argument throws, because Trim is called on it.
    ''' </summary>
    Public Function clEmpty(ByVal sData As String) As Boolean
        If sData.Trim.Length = 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The result is text, so the leading zero built for values under 10 is kept: 5 gives "05".
    ''' </summary>
    Public Function strCero(ByVal nNumero As Long, ByVal nCeros As Integer) As String
        If nNumero < 10 Then
            Return String.Format("0{0}", nNumero)
        Else
            Return nNumero.ToString
        End If
    End Function
    ''' <summary>
    ''' Inside this class, unqualified Trim calls resolve to this member rather than the Visual
    ''' Basic runtime Trim, so a Nothing argument throws instead of giving "".
    ''' </summary>
    Public Function Trim(ByVal sData As String) As String
        Return sData.Trim
    End Function
    Public Function Round(ByVal nDato As Decimal, ByVal nDigits As Integer) As Decimal
        ' Midpoints move away from zero: 2.345 gives 2.35, where the default to-even rounding
        ' would give 2.34.
        Return Math.Round(nDato, nDigits, MidpointRounding.AwayFromZero)
    End Function
    Public Sub logError(ByVal sData As String)
        Dim sFile As String
        sData = sData & vbCrLf
        ' One file per calendar day in the application base directory, named from the current date
        ' as year, month and day digits. Each entry is prefixed with the current time.
        sFile = String.Format("{0}\LogErr{1:yyyyMMdd}.txt", System.AppDomain.CurrentDomain.BaseDirectory, Now)
        Try
            ' A failure to write the file is ignored, and the text is still echoed to the console.
            System.IO.File.AppendAllText(sFile, String.Format("{0} {1}", Now, sData))
        Catch ex As Exception
        End Try
        Console.Write(sData)
    End Sub
    ''' <summary>
    ''' The parameter is untyped, so Decimal.Parse is bound late and uses the current culture.
    ''' Nothing, empty or unparsable input gives 0, which a caller cannot tell apart from a parsed
    ''' zero.
    ''' </summary>
    Public Shared Function Val2(ByVal s) As Decimal
        Try
            Return Decimal.Parse(s)
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Public Function ToBase64(ByVal data() As Byte) As String
        If data Is Nothing Then
            Throw New ArgumentNullException("data")
        End If
        Return System.Convert.ToBase64String(data)
    End Function
    ''' <summary>
    ''' Text that is not valid Base64 throws a FormatException to the caller.
    ''' </summary>
    Public Function FromBase64(ByVal base64 As String) As Byte()
        If base64 Is Nothing Then
            Throw New ArgumentNullException("base64")
        End If
        Return System.Convert.FromBase64String(base64)
    End Function
    ''' <summary>
    ''' Copies the password into a SecureString one character at a time and passes it to
    ''' GetRSAFromFile. The SecureString is disposed after the result is obtained, and
    ''' pruebaPassword reads a Nothing result as a wrong password.
    ''' </summary>
    Public Function open_RsaDerPemFile(ByVal sFileName As String, ByVal sPassword As String) As System.Security.Cryptography.RSACryptoServiceProvider
        Dim opensslkey As New CryptoCFD.opensslkey
        Using pass As New System.Security.SecureString
            ' An empty password skips the loop and passes an empty SecureString; a Nothing
            ' password throws.
            For i As Integer = 0 To sPassword.Length - 1
                pass.AppendChar(CType(sPassword.Substring(i, 1), Char))
            Next
            Return opensslkey.GetRSAFromFile(sFileName, pass)
        End Using
    End Function
    ''' <summary>
    ''' Delegates the product search to productossat and returns its DataTable.
    ''' </summary>
    Public Function dtBuscaCodigoSat(ByVal ToSearch As String) As DataTable
        Dim buscaSAT As New productossat
        Return buscaSAT.SearchProductAsDataTable(ToSearch)
    End Function
    ''' <summary>
    ''' Same search, returned as an ADO Recordset.
    ''' </summary>
    Public Function rsBuscaCodigoSat(ByVal ToSearch As String) As ADOR.Recordset
        Dim buscaSAT As New productossat
        Return buscaSAT.SearchProductAsRecordSet(ToSearch)
    End Function
    ''' <summary>
    ''' Uses the catalogue proxy's default URL and timeout, and returns only the first table of the
    ''' returned DataSet.
    ''' </summary>
    Public Function dtCatalogosSAT(ByVal Catalogo As String, ByVal Descripcion As String) As DataTable
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Dim wsCatalogos As New wsCatalogosCFDI33.wsCatalogos
        Dim dsCatalogo As DataSet = wsCatalogos.BuscaenCatalogo(Catalogo, Descripcion)
        Return dsCatalogo.Tables(0)
    End Function
    ''' <summary>
    ''' Same catalogue query, with the first table converted to an ADO Recordset by productossat.
    ''' </summary>
    Public Function rsCatalogosSAT(ByVal Catalogo As String, ByVal Descripcion As String) As ADOR.Recordset
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Dim convierteRs As New productossat
        Dim wsCatalogos As New wsCatalogosCFDI33.wsCatalogos
        Dim dsCatalogo As DataSet = wsCatalogos.BuscaenCatalogo(Catalogo, Descripcion)
        Return convierteRs.ConvertToRecordset(dsCatalogo.Tables(0))
    End Function
    Public Function ConsultaTimbres(ByVal RFC As String) As String
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Dim wsTimbres As New ObdeMex.ZaldaTra40
        ' UrlWebService is not applied here, so this call always goes to the proxy's default URL.
        ' The second argument is a fixed literal.
        Return wsTimbres.ConsultaTimbres(RFC, "YOUR-SERVICE-PASSWORD")
    End Function
    ''' <summary>
    ''' Stores the path in the Certificado field before checking that the file exists. The
    ''' certificate's Base64 text and serial number are copied onto Comprobante before the expiry
    ''' check, so an expired certificate still leaves them there while the error is returned.
    ''' </summary>
    Public Function ValidaCertificado(ByVal sCertificado As String) As String
        Certificado = sCertificado
        If System.IO.File.Exists(Certificado) Then
            llavePublica = New Certificado
            Dim resp As String = llavePublica.leerCertificado(Certificado)
            If resp = "Ok." Then
                Comprobante.Certificado = llavePublica.CertificadoBase64
                Comprobante.NoCertificado = llavePublica.serialNumberAsAscii()
            Else
                Return resp
            End If
            ' Expiry is compared against the local current time, so a certificate is rejected from
            ' the moment of its FechaFinal onward.
            If Now >= llavePublica.FechaFinal Then
                Return String.Format("Error certificado caducado: Fecha inicial {0} Fecha final {1}", llavePublica.FechaInicial, llavePublica.FechaFinal)
            End If
        Else
            Return "Archivo de certificado no encontrado"
        End If
        Return "Ok."
    End Function
End Class

' Builds a version 4.0 electronic invoice by filling one shared Comprobante object through a
' series of setter-style calls, and keeps the paths, key material and settings needed later to
' seal and stamp it. The constructor records the certificate, key, working and tool directories,
' reads the certificate file when it exists to fill the certificate and its number, and applies
' the precision overrides. Callers then set header data with datosComprobante, the parties with
' datosEmisor and datosReceptor, optional global data and related documents, and the line items
' with ConceptoNuevo. ConceptoNuevo adds to Comprobante.SubTotal as it goes, so each concept
' should be added once, and nomina should be assigned beforehand when payroll handling of
' discounts is wanted.
Imports System.IO
Imports System.Collections.ObjectModel
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports System.Security.Cryptography
Imports System.Web.Mail
Imports Newtonsoft.Json
Partial Public Class CFDI40
    ''' <summary>
    ''' Path of the certificate file. The constructor reads it only when the file exists.
    ''' </summary>
    Public Certificado As String
    Public LlavePrivada As String
    Public ClaveLlavePrivada As String
    Public ArchivoCadenaOriginal As String
    Public ArchivoSello As String
    Public DirectorioDeTrabajo As String
    Public MainDirectory As String
    Public OpenSSLDirectory As String
    Public xsltDirectory As String
    Public xmlMain As String
    Public wkhtmltopdfDirectory As String
    Public StringCadenaOriginal As String
    Public StringSello As String
    Public Comprobante As New Comprobante
    ''' <summary>
    ''' Set from the constructor's sMetodo, which defaults to "SHA256". The parameterless
    ''' constructor leaves it Nothing.
    ''' </summary>
    Private digestMethod As String

    ''' <summary>
    ''' The constructor replaces this with a fresh instance only when the certificate file exists.
    ''' Otherwise the default instance is kept unread.
    ''' </summary>
    Public llavePublica As New Certificado

    Private Const numeroMaximoDemo As Integer = 50

    Public formato As New Reportes.Reportes
    'Decimales paras
    Public Presicion As Integer = 6
    Public PresicionTotales As Integer = 2
    ''' <summary>
    ''' Overridden by the constructor's PresisionMoneda argument only when that argument is greater
    ''' than zero.
    ''' </summary>
    Public DecSoporteMoneda As Integer = 2

    Public Comando As String
    Public UrlWebService As String
    Public modoDePrueba As Boolean

    'Resultado
    Public UUID As String
    Public FechaTimbrado As String
    Public RfcProvCertif As String
    Public SelloCFD As String
    Public NoCertificadoSAT As String
    Public SelloSAT As String
    Public ComprobanteXML As String
    Public erroresDeValidacion As String
    Public formatoMRT As String

    Private m_Addenda As String = ""
    Private m_adicionales As String = ""
    Private m_designe As Boolean = False
    Public impuestosTrasladadosAdicionales As New Collection
    Public ImpLTRet As Integer = 0
    Public sinPDF As Boolean = False
    Public mrtAsString As String = ""
    Public archivoZaldaTra As String = "ZaldaTra.vb"
    Public correo As String
    Public impLocal As ImpuestosLocales

    Public Function Version() As String
        Version = My.Application.Info.Version.ToString
    End Function

    ''' <summary>
    ''' Ambiente is stored untyped in oAmbiente. The Test flag defaults to True, so a caller must
    ''' pass False explicitly to leave test mode.
    ''' </summary>
    Sub New(Ambiente As Object, sCertificado As String, sLlavePrivada As String, sClavePrivada As String, sDirectorioDeTrabajo As String, _
                   MyDirectory As String, _
                   Optional sMetodo As String = "SHA256", _
                   Optional Comando As String = "", _
                   Optional UrlService As String = "https://stamping.example/ZaldaTra40.asmx", Optional Test As Boolean = True, Optional nPresicion As Integer = 0, Optional PresisionMoneda As Integer = 0)


        Me.Certificado = sCertificado
        LlavePrivada = sLlavePrivada
        ClaveLlavePrivada = sClavePrivada
        DirectorioDeTrabajo = sDirectorioDeTrabajo
        ' MyDirectory must end with a path separator, because the subfolder names are appended
        ' directly. For example, C:\app\ gives C:\app\xslv4\, while C:\app gives C:\appxslv4\.
        xsltDirectory = MyDirectory & "xslv4\"
        wkhtmltopdfDirectory = MyDirectory & "wkhtmltopdf\"
        MainDirectory = MyDirectory
        digestMethod = sMetodo
        modoDePrueba = Test
        oAmbiente = Ambiente

        ' The certificate and its number are copied into the Comprobante only when the file exists
        ' and leerCertificado returns exactly "Ok.". Any other outcome leaves both unset and
        ' raises no error here.
        If File.Exists(Me.Certificado) Then
            llavePublica = New Certificado
            Dim res As String = llavePublica.leerCertificado(Me.Certificado)
            If res = "Ok." Then
                Me.Comprobante.Certificado = llavePublica.CertificadoBase64
                Me.Comprobante.NoCertificado = llavePublica.serialNumberAsAscii
            End If
        End If

        ' A value of zero or less keeps the default precision of 6 decimals.
        If nPresicion > 0 Then
            Me.Presicion = nPresicion
        End If

        If PresisionMoneda > 0 Then
            Me.DecSoporteMoneda = PresisionMoneda
        End If


        ' The Comando parameter shadows the field, so Me is needed here. Passing Nothing
        ' explicitly stores an empty string instead.
        If Comando Is Nothing Then
            Me.Comando = ""
        Else
            Me.Comando = Comando
        End If
        'Guardo Propiedades

        UrlWebService = UrlService
    End Sub

    ''' <summary>
    ''' Leaves every path and the digest method unset. All later filling must go through the public
    ''' fields and the setter methods.
    ''' </summary>
    Sub New()

    End Sub

    Public Sub datosComprobante(Serie As String, Folio As String, Fecha As Date, formaDePago As String, condicionesDePago As String, Moneda As String, tipoDeCambio As Decimal, tipoComprobante As String, _
                 Exportacion As String, metodoDePago As String, lugarExpedicion As String, Optional Confirmacion As String = "")

        ' Any other code is looked up in the c_Moneda catalog; a code it lacks throws.
        Select Case Moneda.Trim.ToUpper
            ' "MN" is accepted as an alias and stored as MXN.
            Case "MXN", "MN"
                Comprobante.Moneda = c_Moneda.MXN
            Case "USD"
                Comprobante.Moneda = c_Moneda.USD
            Case "EUR"
                Comprobante.Moneda = c_Moneda.EUR
            Case "XXX"
                Comprobante.Moneda = c_Moneda.XXX
            Case "JPY"
                Comprobante.Moneda = c_Moneda.JPY
            Case "COP"
                Comprobante.Moneda = c_Moneda.COP
            Case Else
                Comprobante.Moneda = CType([Enum].Parse(GetType(c_Moneda), Moneda.Trim.ToUpper), c_Moneda)
        End Select

        ' The exchange rate is left out for MXN, MN, XXX and for payroll. For example, "USD" with
        ' a rate of 17.5 marks TipoCambio as specified and stores 17.5.
        If Moneda.Trim.ToUpper = "MN" Or Moneda.Trim.ToUpper = "MXN" Or Moneda.Trim.ToUpper = "XXX" Or tipoComprobante.Trim.ToLower = "nomina" Then
            Comprobante.TipoCambioSpecified = False
        Else
            Comprobante.TipoCambioSpecified = True
            Comprobante.TipoCambio = tipoDeCambio
        End If

        Comprobante.Serie = Ad(Serie)
        Comprobante.Folio = Ad(Folio)
        ' The date is written as local wall-clock time, to the second, with no time zone or
        ' fraction. For example, 5 March at 14:07:09 becomes "…-03-05T14:07:09".
        Comprobante.Fecha = Fecha.ToString("yyyy-MM-ddTHH:mm:ss")

        ' A type outside these five names leaves TipoDeComprobante unchanged. Later checks test
        ' the raw string again, not this value.
        Select Case tipoComprobante.Trim.ToLower
            Case "ingreso"
                Comprobante.TipoDeComprobante = c_TipoDeComprobante.I
            Case "egreso"
                Comprobante.TipoDeComprobante = c_TipoDeComprobante.E
            Case "traslado"
                Comprobante.TipoDeComprobante = c_TipoDeComprobante.T
            Case "nomina"
                Comprobante.TipoDeComprobante = c_TipoDeComprobante.N
            Case "pago"
                Comprobante.TipoDeComprobante = c_TipoDeComprobante.P
        End Select

        ' Form and method of payment apply only to ingreso, egreso and nomina. For traslado and
        ' pago, both are always flagged as not specified.
        If tipoComprobante.Trim.ToLower = "ingreso" Or tipoComprobante.Trim.ToLower = "egreso" Or tipoComprobante.Trim.ToLower = "nomina" Then

            ' formaDePago must not be Nothing, because it is trimmed before the emptiness test. A
            ' blank value marks the form of payment as absent.
            If Not String.IsNullOrEmpty(formaDePago.Trim) Then
                Comprobante.FormaPagoSpecified = True
                Select Case formaDePago.Trim
                    Case "01"
                        Comprobante.FormaPago = c_FormaPago.Item01
                    Case "02"
                        Comprobante.FormaPago = c_FormaPago.Item02
                    Case "03"
                        Comprobante.FormaPago = c_FormaPago.Item03
                    Case "04"
                        Comprobante.FormaPago = c_FormaPago.Item04
                    Case "05"
                        Comprobante.FormaPago = c_FormaPago.Item05
                    Case "06"
                        Comprobante.FormaPago = c_FormaPago.Item06
                    Case "08"
                        Comprobante.FormaPago = c_FormaPago.Item08
                    Case "12"
                        Comprobante.FormaPago = c_FormaPago.Item12
                    Case "13"
                        Comprobante.FormaPago = c_FormaPago.Item13
                    Case "14"
                        Comprobante.FormaPago = c_FormaPago.Item14
                    Case "15"
                        Comprobante.FormaPago = c_FormaPago.Item15
                    Case "17"
                        Comprobante.FormaPago = c_FormaPago.Item17
                    Case "23"
                        Comprobante.FormaPago = c_FormaPago.Item23
                    Case "24"
                        Comprobante.FormaPago = c_FormaPago.Item24
                    Case "25"
                        Comprobante.FormaPago = c_FormaPago.Item25
                    Case "26"
                        Comprobante.FormaPago = c_FormaPago.Item26
                    Case "27"
                        Comprobante.FormaPago = c_FormaPago.Item27
                    Case "28"
                        Comprobante.FormaPago = c_FormaPago.Item28
                    Case "29"
                        Comprobante.FormaPago = c_FormaPago.Item29
                    Case "30"
                        Comprobante.FormaPago = c_FormaPago.Item30
                    Case "31"
                        Comprobante.FormaPago = c_FormaPago.Item31
                    Case "99"
                        Comprobante.FormaPago = c_FormaPago.Item99
                    ' Any code not listed falls back to Item01. For example, "07" is stored as
                    ' Item01.
                    Case Else
                        Comprobante.FormaPago = c_FormaPago.Item01
                End Select
            Else
                Comprobante.FormaPagoSpecified = False
            End If

            ' A value other than PUE or PPD still sets MetodoPagoSpecified, but leaves MetodoPago
            ' at whatever value it already held.
            If Not String.IsNullOrEmpty(metodoDePago.Trim) Then
                Comprobante.MetodoPagoSpecified = True
                Select Case metodoDePago.Trim.ToUpper
                    Case "PUE"
                        Comprobante.MetodoPago = c_MetodoPago.PUE
                    Case "PPD"
                        Comprobante.MetodoPago = c_MetodoPago.PPD
                End Select
            Else
                Comprobante.MetodoPagoSpecified = False
            End If
        Else
            Comprobante.FormaPagoSpecified = False
            Comprobante.MetodoPagoSpecified = False
        End If

        ' An unrecognised or blank export code falls back to Item01.
        Select Case Exportacion.Trim
            Case "01"
                Comprobante.Exportacion = c_Exportacion.Item01
            Case "02"
                Comprobante.Exportacion = c_Exportacion.Item02
            Case "03"
                Comprobante.Exportacion = c_Exportacion.Item03
            Case "04"
                Comprobante.Exportacion = c_Exportacion.Item04
            Case Else
                Comprobante.Exportacion = c_Exportacion.Item01
        End Select

        ' Payment conditions are recorded only for ingreso and egreso. For the other types, any
        ' earlier value is kept.
        If tipoComprobante.Trim.ToLower = "ingreso" Or tipoComprobante.Trim.ToLower = "egreso" Then
            Comprobante.CondicionesDePago = Ad(condicionesDePago)
        End If

        'Datos de expedicion
        Comprobante.LugarExpedicion = Ad(lugarExpedicion)

        ' Confirmacion defaults to "" and must not be Nothing. When it is blank, any previously
        ' set confirmation is left in place.
        If Not String.IsNullOrEmpty(Confirmacion.Trim) Then
            Comprobante.Confirmacion = Ad(Confirmacion.Trim)
        End If
    End Sub

    ''' <summary>
    ''' Each call replaces any earlier global information. A Periodicidad outside "01" to "05"
    ''' leaves that field at its default. Anio is passed through Ad and then converted to Short, so
    ''' it must fit in the Short range.
    ''' </summary>
    Public Sub InformacionGlobal(Periodicidad As String, Meses As String, Anio As Double)

        'Informacion global del comprobante
        Comprobante.InformacionGlobal = New ComprobanteInformacionGlobal

        'Periodicidad
        Select Case Periodicidad
            Case "01"
                Comprobante.InformacionGlobal.Periodicidad = c_Periodicidad.Item01
            Case "02"
                Comprobante.InformacionGlobal.Periodicidad = c_Periodicidad.Item02
            Case "03"
                Comprobante.InformacionGlobal.Periodicidad = c_Periodicidad.Item03
            Case "04"
                Comprobante.InformacionGlobal.Periodicidad = c_Periodicidad.Item04
            Case "05"
                Comprobante.InformacionGlobal.Periodicidad = c_Periodicidad.Item05
        End Select

        'Meses
        Comprobante.InformacionGlobal.Meses = Me.Ad(Meses)

        'Año
        Comprobante.InformacionGlobal.Año = CType(Me.Ad(Anio), Short)

    End Sub


    ''' <summary>
    ''' Appends a new relation group by growing the array by one with ReDim Preserve. With 2
    ''' existing groups, for example, index 2 is created and the array length becomes 3. The group
    ''' is returned so CFDIRelacionado can add folios to it.
    ''' </summary>
    Public Function TipoRelacion(Tipo As String) As ComprobanteCfdiRelacionados
        Dim noConcepto As Integer = 0
        If Me.Comprobante.CfdiRelacionados Is Nothing Then
            noConcepto = 0
        Else
            noConcepto = Me.Comprobante.CfdiRelacionados.Length
        End If
        'Establezco los elementos de Conceptos
        ReDim Preserve Me.Comprobante.CfdiRelacionados(noConcepto)
        Me.Comprobante.CfdiRelacionados(noConcepto) = New ComprobanteCfdiRelacionados

        Me.Comprobante.CfdiRelacionados(noConcepto).TipoRelacion = Me.Ad(Tipo)

        Return Me.Comprobante.CfdiRelacionados(noConcepto)
    End Function

    ''' <summary>
    ''' Uses the same grow-by-one pattern on the given group's list. Concepto must be a group
    ''' already obtained, for example from TipoRelacion. The folio is only trimmed and is not passed
    ''' through Ad.
    ''' </summary>
    Public Sub CFDIRelacionado(Concepto As ComprobanteCfdiRelacionados, FolioFiscal As String)
        Dim noConcepto As Integer = 0
        If Concepto.CfdiRelacionado Is Nothing Then
            noConcepto = 0
        Else
            noConcepto = Concepto.CfdiRelacionado.Length
        End If
        'Establezco los elementos de Conceptos
        ReDim Preserve Concepto.CfdiRelacionado(noConcepto)
        Concepto.CfdiRelacionado(noConcepto) = New ComprobanteCfdiRelacionadosCfdiRelacionado

        Concepto.CfdiRelacionado(noConcepto).UUID = FolioFiscal.Trim

    End Sub

    ''' <summary>
    ''' When this is set before ConceptoNuevo is called, a concept's Descuento is taken as an amount
    ''' rather than a percentage, and the concept is not added to SubTotal.
    ''' </summary>
    Public nomina As Nomina
    Public donataria As Donatarias
    Public notariospublicos As NotariosPublicos
    Public Enajenantes As NotariosPublicosDatosEnajenanteDatosEnajenantesCopSC
    Public Adquiriente As NotariosPublicosDatosAdquirienteDatosAdquirientesCopSC
    Public Detallistas As detallista
    Public leyendasFisc As LeyendasFiscales
    Public enviarCorreo As Boolean

    ''' <summary>
    ''' Each call replaces the whole Emisor, so no earlier issuer fields survive.
    ''' </summary>
    Public Sub datosEmisor(RFC As String, Nombre As String, RegimenFiscal As String)
        Comprobante.Emisor = New ComprobanteEmisor
        Comprobante.Emisor.Rfc = Ad(RFC)
        Comprobante.Emisor.Nombre = Ad(Nombre)
        Comprobante.Emisor.RegimenFiscal = Ad(RegimenFiscal)
    End Sub

    ''' <summary>
    ''' Both optional arguments must not be Nothing, since they are trimmed. NumRegIdTrib is
    ''' recorded only when ResidenciaFiscal is non-blank.
    ''' </summary>
    Public Sub datosReceptor(RFC As String, Nombre As String, DomicilioFiscalReceptor As String, RegimenFiscalReceptor As String, usoCFDI As String, Optional ResidenciaFiscal As String = "", Optional NumRegTributario As String = "")
        'Datos Del Receptor
        Comprobante.Receptor = New ComprobanteReceptor
        Comprobante.Receptor.Rfc = Ad(RFC)
        Comprobante.Receptor.Nombre = Ad(Nombre)
        Comprobante.Receptor.DomicilioFiscalReceptor = Ad(DomicilioFiscalReceptor)
        Comprobante.Receptor.RegimenFiscalReceptor = Ad(RegimenFiscalReceptor)
        Comprobante.Receptor.UsoCFDI = Ad(usoCFDI)

        If Not String.IsNullOrEmpty(ResidenciaFiscal.Trim) Then
            Comprobante.Receptor.ResidenciaFiscalSpecified = True
            Comprobante.Receptor.ResidenciaFiscal = Ad(ResidenciaFiscal)
            If Not String.IsNullOrEmpty(NumRegTributario.Trim) Then
                Comprobante.Receptor.NumRegIdTrib = Ad(NumRegTributario)
            End If
        Else
            Comprobante.Receptor.ResidenciaFiscalSpecified = False
        End If

    End Sub

    Public ine As INE
    Public pagos As Pagos
    Public ComercioExt As ComercioExterior
    Public CartaPorte As CartaPorte

    Public Complementos() As String
    Private TableCollection As Collection


    ''' <summary>
    ''' Holds the constructor's Ambiente argument as an untyped object.
    ''' </summary>
    Private oAmbiente As Object = Nothing

    ''' <summary>
    ''' Example with the default precision: valorUnitario 100, Cantidad 2, nIepsLitro 0.5 and
    ''' Descuento 10 give an Importe of 201. The discount is 10 percent of 200, which is 20, and
    ''' excludes the per-litre amount. SubTotal then grows by 201, the undiscounted Importe.
    ''' </summary>
    Public Function ConceptoNuevo(clabeProdServ As String, noIdentificacion As String, Cantidad As Decimal, claveUnidad As String, Unidad As String, Descripcion As String, valorUnitario As Decimal, Descuento As Decimal, objetoImp As String, Optional nIepsLitro As Decimal = 0) As ComprobanteConcepto
        Dim noConcepto As Integer = 0
        Dim descuentoR As Decimal = 0
        If Me.Comprobante.Conceptos Is Nothing Then
            noConcepto = 0
        Else
            noConcepto = Me.Comprobante.Conceptos.Length
        End If

        'Establezco los elementos de Conceptos
        valorUnitario = Round(valorUnitario, Me.Presicion)
        ' Grows the concept array by one, so each call adds exactly one line. Calling this again
        ' for the same item duplicates it and adds it to SubTotal twice.
        ReDim Preserve Me.Comprobante.Conceptos(noConcepto)
        Me.Comprobante.Conceptos(noConcepto) = New ComprobanteConcepto

        Me.Comprobante.Conceptos(noConcepto).ClaveProdServ = Me.Ad(clabeProdServ)
        If Not String.IsNullOrEmpty(noIdentificacion) Then
            Me.Comprobante.Conceptos(noConcepto).NoIdentificacion = Me.Ad(noIdentificacion)
        End If
        Me.Comprobante.Conceptos(noConcepto).Cantidad = Me.Round(Cantidad, Me.Presicion)
        Me.Comprobante.Conceptos(noConcepto).ClaveUnidad = Me.Ad(claveUnidad.Trim)

        If Unidad.Trim.Length > 0 Then
            Me.Comprobante.Conceptos(noConcepto).Unidad = Me.Ad(Unidad)
        End If

        Me.Comprobante.Conceptos(noConcepto).Descripcion = Me.Ad(Descripcion)
        ' FormatNumber pads the value to Presicion decimals using the current culture, so 12.5
        ' becomes "12.500000" at 6 decimals.
        Me.Comprobante.Conceptos(noConcepto).ValorUnitario = FormatNumber(Me.Round(valorUnitario, Me.Presicion), Me.Presicion)
        Me.Comprobante.Conceptos(noConcepto).Importe = FormatNumber(Me.Round((valorUnitario * Cantidad) + (nIepsLitro * Cantidad), Me.Presicion), Me.Presicion)
        descuentoR = Descuento
        ' Outside payroll, Descuento is a percentage of unit value times quantity, and only a
        ' positive value creates a discount.
        If nomina Is Nothing Then
            If descuentoR > 0 Then
                descuentoR = (valorUnitario * Cantidad) * (Descuento / 100)
                Me.Comprobante.Conceptos(noConcepto).DescuentoSpecified = True
                Me.Comprobante.Conceptos(noConcepto).Descuento = FormatNumber(Me.Round(descuentoR, Me.Presicion), Me.Presicion)
                ' SubTotal accumulates the gross Importe. The discount is recorded per concept but
                ' is not subtracted from SubTotal here.
                Me.Comprobante.SubTotal += Me.Comprobante.Conceptos(noConcepto).Importe
            Else
                Me.Comprobante.Conceptos(noConcepto).DescuentoSpecified = False
                ' Without a discount, the amount is recomputed from the stored, already rounded
                ' Cantidad rather than the raw argument.
                Me.Comprobante.SubTotal += Me.Round((valorUnitario * Me.Comprobante.Conceptos(noConcepto).Cantidad) + (nIepsLitro * Me.Comprobante.Conceptos(noConcepto).Cantidad), Me.Presicion)

            End If
        Else
            If descuentoR > 0 Then
                Me.Comprobante.Conceptos(noConcepto).DescuentoSpecified = True
                ' In payroll mode, Descuento is stored as a rounded amount, and SubTotal is not
                ' touched.
                Me.Comprobante.Conceptos(noConcepto).Descuento = Me.Round(Descuento, Me.Presicion).ToString

            Else
                Me.Comprobante.Conceptos(noConcepto).DescuentoSpecified = False
            End If
        End If

        ' An unknown or blank tax-object code defaults to Item02.
        Select Case objetoImp
            Case "01"
                Me.Comprobante.Conceptos(noConcepto).ObjetoImp = c_ObjetoImp.Item01
            Case "02"
                Me.Comprobante.Conceptos(noConcepto).ObjetoImp = c_ObjetoImp.Item02
            Case "03"
                Me.Comprobante.Conceptos(noConcepto).ObjetoImp = c_ObjetoImp.Item03
            Case "04"
                Me.Comprobante.Conceptos(noConcepto).ObjetoImp = c_ObjetoImp.Item04
            Case Else
                Me.Comprobante.Conceptos(noConcepto).ObjetoImp = c_ObjetoImp.Item02
        End Select

        ' Returns the stored concept so the caller can set further fields on the same instance
        ' held in the array.
        Return Me.Comprobante.Conceptos(noConcepto)
    End Function

End Class

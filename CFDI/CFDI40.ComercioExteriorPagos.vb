Imports System.Xml.Serialization
Imports System.IO
Imports Newtonsoft

Partial Public Class CFDI40

    ''' <summary>
    ''' Agrega Informacion del Receptor
    ''' </summary>
    ''' <param name="NumReg">Numero de Registro Tributario</param>
    ''' <param name="Calle">Calle del Domicilio</param>
    ''' <param name="CodigoPostal">Codigo Postal</param>
    ''' <param name="Colonia">Colonia del Domicilio</param>
    ''' <param name="Estado">Estado del Domicilio</param>
    ''' <param name="Localidad">Localidad del Domicilio</param>
    ''' <param name="Municipio">Municipio del Domicilio</param>
    ''' <param name="NumeroExterior">Numero Exterior</param>
    ''' <param name="NumeroInterior">Numero Interior</param>
    ''' <param name="Pais">Pais del Domicilio</param>
    ''' <param name="Referencia">Referencia del Domicilio</param>
    Sub ComExtReceptor(ByVal NumReg As String, ByVal Calle As String, ByVal CodigoPostal As String, ByVal Colonia As String, ByVal Estado As String,
                       ByVal Localidad As String, ByVal Municipio As String, ByVal NumeroExterior As String, ByVal NumeroInterior As String,
                       ByVal Pais As String, ByVal Referencia As String)

        ' ComercioExt must already be set. The receptor and its domicilio are created only once,
        ' so repeated calls merge into the same receptor. An empty or Nothing argument keeps the
        ' value from an earlier call.
        If ComercioExt.Receptor Is Nothing Then ComercioExt.Receptor = New ComercioExteriorReceptor 'Inicializa el Receptor

        'Asignaciones
        If Not String.IsNullOrEmpty(NumReg) Then ComercioExt.Receptor.NumRegIdTrib = NumReg
        If ComercioExt.Receptor.Domicilio Is Nothing Then ComercioExt.Receptor.Domicilio = New ComercioExteriorReceptorDomicilio
        If Not String.IsNullOrEmpty(Calle) Then ComercioExt.Receptor.Domicilio.Calle = Calle
        If Not String.IsNullOrEmpty(CodigoPostal) Then ComercioExt.Receptor.Domicilio.CodigoPostal = CodigoPostal
        If Not String.IsNullOrEmpty(Colonia) Then ComercioExt.Receptor.Domicilio.Colonia = Colonia
        If Not String.IsNullOrEmpty(Estado) Then ComercioExt.Receptor.Domicilio.Estado = Estado
        If Not String.IsNullOrEmpty(Localidad) Then ComercioExt.Receptor.Domicilio.Localidad = Localidad
        If Not String.IsNullOrEmpty(Municipio) Then ComercioExt.Receptor.Domicilio.Municipio = Municipio
        If Not String.IsNullOrEmpty(NumeroExterior) Then ComercioExt.Receptor.Domicilio.NumeroExterior = NumeroExterior
        If Not String.IsNullOrEmpty(NumeroInterior) Then ComercioExt.Receptor.Domicilio.NumeroInterior = NumeroInterior
        If Not String.IsNullOrEmpty(Pais) Then ComercioExt.Receptor.Domicilio.Pais = Pais
        If Not String.IsNullOrEmpty(Referencia) Then ComercioExt.Receptor.Domicilio.Referencia = Referencia

    End Sub

    ''' <summary>
    ''' Agrega un Destinatario
    ''' </summary>
    ''' <param name="NumReg">Numero de Registro Tributario</param>
    ''' <param name="Nombre">Nombre del Destinatario</param>
    ''' <param name="Calle">Calle del Domicilio</param>
    ''' <param name="CodigoPostal">Codigo Postal del Domicilio</param>
    ''' <param name="Colonia">Colonia del Domicilio</param>
    ''' <param name="Estado">Estado del Domicilio</param>
    ''' <param name="Localidad">Localidad del Domicilio</param>
    ''' <param name="Municipio">Municipio del Domicilio</param>
    ''' <param name="NumeroExterior">Numero Exterior</param>
    ''' <param name="NumeroInterior">Numero Interior</param>
    ''' <param name="Pais">Pais del Domicilio</param>
    ''' <param name="Referencia">Referencia del Domicilio</param>
    Sub ComExtDestinatario(ByVal NumReg As String, ByVal Nombre As String, ByVal Calle As String, ByVal CodigoPostal As String, ByVal Colonia As String,
                           ByVal Estado As String, ByVal Localidad As String, ByVal Municipio As String, ByVal NumeroExterior As String, ByVal NumeroInterior As String,
                           ByVal Pais As String, ByVal Referencia As String)

        ' This is the append pattern used throughout. With n existing elements, ReDim Preserve (n)
        ' keeps them and adds index n. For example, 2 destinatarios become 3, and the new one is
        ' at index 2.
        Dim NumDestinatarios As Integer = 0
        If ComercioExt.Destinatario Is Nothing Then
            NumDestinatarios = 0
        Else
            NumDestinatarios = ComercioExt.Destinatario.Count
        End If

        'Agrega el Destinatario
        ReDim Preserve ComercioExt.Destinatario(NumDestinatarios)
        ComercioExt.Destinatario(NumDestinatarios) = New ComercioExteriorDestinatario 'Inicializa el Destinatario
        ' NumRegIdTrib and Nombre are assigned as given, even when empty or Nothing. The address
        ' fields below are set only when they have text.
        ComercioExt.Destinatario(NumDestinatarios).NumRegIdTrib = NumReg 'Numero de Registro Tributario
        ComercioExt.Destinatario(NumDestinatarios).Nombre = Nombre 'Nombre del Destinatario

        'Agrega el Domicilio
        Dim Domicilios(0) As ComercioExteriorDestinatarioDomicilio
        Domicilios(0) = New ComercioExteriorDestinatarioDomicilio

        'Asignaciones
        If Not String.IsNullOrEmpty(Calle) Then Domicilios(0).Calle = Calle
        If Not String.IsNullOrEmpty(CodigoPostal) Then Domicilios(0).CodigoPostal = CodigoPostal
        If Not String.IsNullOrEmpty(Colonia) Then Domicilios(0).Colonia = Colonia
        If Not String.IsNullOrEmpty(Estado) Then Domicilios(0).Estado = Estado
        If Not String.IsNullOrEmpty(Localidad) Then Domicilios(0).Localidad = Localidad
        If Not String.IsNullOrEmpty(Municipio) Then Domicilios(0).Municipio = Municipio
        If Not String.IsNullOrEmpty(NumeroExterior) Then Domicilios(0).NumeroExterior = NumeroExterior
        If Not String.IsNullOrEmpty(NumeroInterior) Then Domicilios(0).NumeroInterior = NumeroInterior
        If Not String.IsNullOrEmpty(Pais) Then Domicilios(0).Pais = Pais
        If Not String.IsNullOrEmpty(Referencia) Then Domicilios(0).Referencia = Referencia

        ' Each destinatario holds exactly one domicilio. ReDim Preserve on a Domicilio array that
        ' is still Nothing creates a one-element array, and index 0 always ends up holding the
        ' Domicilios(0) built above.
        ReDim Preserve ComercioExt.Destinatario(NumDestinatarios).Domicilio(0)
        ComercioExt.Destinatario(NumDestinatarios).Domicilio(0) = Domicilios(0) 'Agrega el Domicilio

    End Sub

    ''' <summary>
    ''' Agrega una Mercancia
    ''' </summary>
    ''' <param name="noIdentificacion">Numero para identificar el Concepto</param>
    ''' <param name="ValorDolares">Valor en Dolares del Producto</param>
    ''' <param name="CantAduanaSpecified">Indica si el Producto cuenta con Cantidad Aduana</param>
    ''' <param name="CantidadAduana">Cantidad del Producto en Aduana</param>
    ''' <param name="FraArancelariaSpecified">Indica si el Producto cuenta con Fraccion Arancelaria aduanera</param>
    ''' <param name="FraccionArancelaria">Numero de Fraccion Arancelaria aduanera</param>
    ''' <param name="UnAduanaSpecified">Indica si el Producto cuenta con Unidad Aduana</param>
    ''' <param name="UnidadAduana">Unidad de Medida Aduanera</param>
    ''' <param name="ValUnAduanaSpecified">Indica si el Producto cuenta con Valor Unitario Aduana</param>
    ''' <param name="ValorUnitarioAduana">Valor Unitario en Aduana del Producto</param>
    ''' <returns>Objeto Mercancia agregado</returns>
    Function ComExtMercancias(ByVal noIdentificacion As String, ByVal ValorDolares As Decimal, ByVal CantAduanaSpecified As Boolean, ByVal CantidadAduana As Decimal, ByVal FraArancelariaSpecified As Boolean, ByVal FraccionArancelaria As String, ByVal UnAduanaSpecified As Boolean, ByVal UnidadAduana As String, ByVal ValUnAduanaSpecified As Boolean, ByVal ValorUnitarioAduana As Decimal) As ComercioExteriorMercancia

        Dim NumMercancia As Integer
        If ComercioExt.Mercancias Is Nothing Then
            NumMercancia = 0
        Else
            NumMercancia = ComercioExt.Mercancias.Length
        End If

        ' ComercioExt must already be set. Each call appends one mercancia, and repeated
        ' noIdentificacion values are not checked.
        ReDim Preserve ComercioExt.Mercancias(NumMercancia)
        ComercioExt.Mercancias(NumMercancia) = New ComercioExteriorMercancia 'Inicializa el nuevo Concepto

        ComercioExt.Mercancias(NumMercancia).NoIdentificacion = noIdentificacion
        ' Only the dollar amounts are rounded to DecSoporteMoneda places, for example 12.3456 with
        ' 2 places gives 12.35. CantidadAduana is stored unrounded.
        ComercioExt.Mercancias(NumMercancia).ValorDolares = Round(ValorDolares, DecSoporteMoneda)
        ' XmlSerializer writes each value only when its matching Specified flag is True. The value
        ' is stored either way.
        ComercioExt.Mercancias(NumMercancia).CantidadAduanaSpecified = CantAduanaSpecified
        ComercioExt.Mercancias(NumMercancia).CantidadAduana = CantidadAduana
        ComercioExt.Mercancias(NumMercancia).FraccionArancelariaSpecified = FraArancelariaSpecified
        ComercioExt.Mercancias(NumMercancia).FraccionArancelaria = FraccionArancelaria
        ComercioExt.Mercancias(NumMercancia).UnidadAduanaSpecified = UnAduanaSpecified
        ComercioExt.Mercancias(NumMercancia).UnidadAduana = UnidadAduana
        ComercioExt.Mercancias(NumMercancia).ValorUnitarioAduanaSpecified = ValUnAduanaSpecified
        ComercioExt.Mercancias(NumMercancia).ValorUnitarioAduana = Round(ValorUnitarioAduana, DecSoporteMoneda)

        'Devuelve el concepto creado
        Return ComercioExt.Mercancias(NumMercancia)

    End Function

    ''' <summary>
    ''' Agrega una Descripcion Especifica al Concepto
    ''' </summary>
    ''' <param name="Concepto">Concepto a Modificar</param>
    ''' <param name="Marca">Marca del Producto</param>
    ''' <param name="Modelo">Modelo del Producto</param>
    ''' <param name="Serie">Serie del Producto</param>
    ''' <param name="SubModelo">Submodelo del Producto</param>
    Sub ComExtDescripEsp(ByVal Concepto As ComercioExteriorMercancia, ByVal Marca As String, ByVal Modelo As String, ByVal Serie As String, ByVal SubModelo As String)

        ' Concepto must not be Nothing. Pass the object returned by ComExtMercancias. Each call
        ' appends one description, and empty fields stay unset.
        Dim NumDescripciones As Integer
        If Concepto.DescripcionesEspecificas Is Nothing Then
            NumDescripciones = 0
        Else
            NumDescripciones = Concepto.DescripcionesEspecificas.Length
        End If

        ReDim Preserve Concepto.DescripcionesEspecificas(NumDescripciones)
        Concepto.DescripcionesEspecificas(NumDescripciones) = New ComercioExteriorMercanciaDescripcionesEspecificas 'Inicializa la nueva Descripcion

        If Not String.IsNullOrEmpty(Marca) Then
            Concepto.DescripcionesEspecificas(NumDescripciones).Marca = Marca
        End If

        If Not String.IsNullOrEmpty(Modelo) Then
            Concepto.DescripcionesEspecificas(NumDescripciones).Modelo = Modelo
        End If

        If Not String.IsNullOrEmpty(Serie) Then
            Concepto.DescripcionesEspecificas(NumDescripciones).NumeroSerie = Serie
        End If

        If Not String.IsNullOrEmpty(SubModelo) Then
            Concepto.DescripcionesEspecificas(NumDescripciones).SubModelo = SubModelo
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string when no payment was created. Output is a single line without
    ''' indentation, with the Pagos 2.0 namespace under the prefix pago20. Because the text goes
    ''' through a StringWriter, the XML declaration names UTF-16.
    ''' </summary>
    Function pagosXML() As String
        If pagos Is Nothing Then Return ""
        Dim XS As New System.Xml.Serialization.XmlSerializer(GetType(Pagos))
        Dim SW As New System.IO.StringWriter()
        Dim XW As New System.Xml.XmlTextWriter(SW)
        Dim Namespaces As New System.Xml.Serialization.XmlSerializerNamespaces
        Namespaces.Add("pago20", "http://www.sat.gob.mx/Pagos20")
        XW.Formatting = System.Xml.Formatting.None
        XS.Serialize(XW, pagos, Namespaces)
        Return SW.ToString()
    End Function

    ''' <summary>
    ''' Agrega un Pago
    ''' </summary>
    ''' <param name="FechaPago">Fecha del Pago</param>
    ''' <param name="FormaDePagoP">Forma de Pago</param>
    ''' <param name="MonedaP">Moneda del Pago</param>
    ''' <param name="TipoCambioP">En caso de MonedaP = XXX este debe de ir en 1</param>
    ''' <param name="Monto">Monto del Pago</param>
    ''' <param name="NumOperacion">Numero de Operacion</param>
    ''' <param name="RfcEmisorCtaOrd">Cuenta del Emisor</param>
    ''' <param name="NomBancoOrdExt">Nombre del Banco (Htto)</param>
    ''' <param name="CtaOrdenante">Cuenta del Ordenante</param>
    ''' <param name="RfcEmisorCtaBen">Cuenta del Beneficario</param>
    ''' <param name="CtaBeneficiario">No Cuenta del Beneficario</param>
    ''' <param name="TipoCadPago">Indica si el pago es Electronico "01"</param>
    ''' <param name="CertPago">Certificado Publico en Base64 que lo genero, generalmente te lo proporciona el BAnco</param>
    ''' <param name="CadPago">Cadena Original del Pago9</param>
    ''' <param name="SelloPago">Sello Digital del Pago</param>
    ''' <returns>Pago Creado</returns>
    Function creaPagos(ByVal FechaPago As String, ByVal FormaDePagoP As String, ByVal MonedaP As String, ByVal TipoCambioP As Decimal, ByVal Monto As Decimal,
                       ByVal NumOperacion As String, ByVal RfcEmisorCtaOrd As String, ByVal NomBancoOrdExt As String, ByVal CtaOrdenante As String,
                       ByVal RfcEmisorCtaBen As String, ByVal CtaBeneficiario As String, Optional ByVal TipoCadPago As String = "",
                       Optional ByVal CertPago() As Byte = Nothing, Optional ByVal CadPago As String = "", Optional ByVal SelloPago() As Byte = Nothing) As PagosPago

        Dim NumPagos As Integer = 0
        ' The Pagos node is created on the first payment, so pagosXML returns an empty string
        ' until this runs.
        If pagos Is Nothing Then pagos = New Pagos
        If pagos.Pago Is Nothing Then
            NumPagos = 0
        Else
            NumPagos = pagos.Pago.Count
        End If

        ReDim Preserve pagos.Pago(NumPagos)
        pagos.Pago(NumPagos) = New PagosPago 'Inicializa el nuevo Concepto

        pagos.Pago(NumPagos).FechaPago = FechaPago 'Fecha del Pago
        ' FormaDePagoP must not be Nothing, since Trim would throw. Any code not listed, including
        ' an empty one, is stored as 01.
        Select Case FormaDePagoP.Trim
            Case "01" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item01 'Efectivo
            Case "02" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item02 'Cheque
            Case "03" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item03 'Transferencia
            Case "04" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item04 'Tarjeta Credito
            Case "05" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item05 'Monedero Electronico
            Case "06" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item06 'Dinero Electronico
            Case "08" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item08 'Vale Despensa
            Case "12" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item12 'Dacion de Pago
            Case "13" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item13 'Pago por Subrogacion
            Case "14" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item14 'Pago por Consignacion
            Case "15" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item15 'Condonacion
            Case "17" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item17 'Compensacion
            Case "23" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item23 'Novacion
            Case "24" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item24 'Confusion
            Case "25" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item25 'Remision de Deuda
            Case "26" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item26 'Prescripcion o Caducidad
            Case "27" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item27 'A Satisfaccion del Acreedor
            Case "28" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item28 'Tarjeta de Debito
            Case "29" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item29 'Tarjeta de Servicio
            Case "30" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item30 'Aplicacion de Anticipos
            Case "31" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item31 'Intermediario Pagos
            Case "99" : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item99 'Por Definir
            Case Else : pagos.Pago(NumPagos).FormaDePagoP = c_FormaPago.Item01 'Efectivo
        End Select

        'MonedaP
        Select Case MonedaP.Trim.ToUpper
            Case "MXN" : pagos.Pago(NumPagos).MonedaP = c_Moneda.MXN 'Pesos mexicanos
            Case "USD" : pagos.Pago(NumPagos).MonedaP = c_Moneda.USD 'Dolares
            Case "EUR" : pagos.Pago(NumPagos).MonedaP = c_Moneda.EUR 'Euros
            Case Else : pagos.Pago(NumPagos).MonedaP = CType([Enum].Parse(GetType(c_Moneda), MonedaP.Trim.ToUpper), c_Moneda) 'Otras monedas del catalogo
        End Select

        'Solo se incluye en caso de que aplique
        If TipoCambioP > 0 Then
            pagos.Pago(NumPagos).TipoCambioPSpecified = True
            pagos.Pago(NumPagos).TipoCambioP = TipoCambioP
        Else
            pagos.Pago(NumPagos).TipoCambioPSpecified = False
        End If

        ' FormatNumber rounds to DecSoporteMoneda places and returns a string in the current
        ' culture's format, which is then converted to Monto's type. For example, 1234.5 with 2
        ' places becomes "1,234.50" under en-US. The DoctoRelacionado amounts and the BaseDR and
        ' ImporteDR of retentions go through the same path.
        pagos.Pago(NumPagos).Monto = FormatNumber(Monto, DecSoporteMoneda, , , )
        If Not String.IsNullOrEmpty(NumOperacion) Then pagos.Pago(NumPagos).NumOperacion = NumOperacion
        If Not String.IsNullOrEmpty(RfcEmisorCtaOrd) Then pagos.Pago(NumPagos).RfcEmisorCtaOrd = RfcEmisorCtaOrd
        If Not String.IsNullOrEmpty(NomBancoOrdExt) Then pagos.Pago(NumPagos).NomBancoOrdExt = NomBancoOrdExt
        If Not String.IsNullOrEmpty(CtaOrdenante) Then pagos.Pago(NumPagos).CtaOrdenante = CtaOrdenante
        If Not String.IsNullOrEmpty(RfcEmisorCtaBen) Then pagos.Pago(NumPagos).RfcEmisorCtaBen = RfcEmisorCtaBen
        If Not String.IsNullOrEmpty(CtaBeneficiario) Then pagos.Pago(NumPagos).CtaBeneficiario = CtaBeneficiario

        'Solo se incluye en caso de que aplique
        If Not String.IsNullOrEmpty(TipoCadPago.Trim) Then
            Select Case TipoCadPago
                Case "01" : pagos.Pago(NumPagos).TipoCadPago = c_TipoCadenaPago.Item01 : pagos.Pago(NumPagos).TipoCadPagoSpecified = True
            End Select
            pagos.Pago(NumPagos).CertPago = CertPago
            pagos.Pago(NumPagos).CadPago = CadPago
            pagos.Pago(NumPagos).SelloPago = SelloPago
        End If

        'Expando el monto de 0 a 1 concepto
        ReDim Preserve Me.Comprobante.Conceptos(0)
        ' Each call cuts Comprobante.Conceptos down to one element and overwrites it with this
        ' fixed concept. Any concepts added earlier are lost, and several payments still give one
        ' concept. Comprobante must already be set, or this throws.
        Me.Comprobante.Conceptos(0) = New ComprobanteConcepto 'Inicializa el nuevo Concepto

        'Concepto a Expandir
        Me.Comprobante.Conceptos(0).ClaveProdServ = "84111506"
        Me.Comprobante.Conceptos(0).Cantidad = 1
        Me.Comprobante.Conceptos(0).ClaveUnidad = "ACT"
        Me.Comprobante.Conceptos(0).Descripcion = "Pago"
        Me.Comprobante.Conceptos(0).ValorUnitario = 0
        Me.Comprobante.Conceptos(0).Descuento = 0
        Me.Comprobante.Conceptos(0).ObjetoImp = c_ObjetoImp.Item01

        ' Pass this object to creaDoctoRelacionado to attach paid documents to this payment.
        Return pagos.Pago(NumPagos)

    End Function

    ''' <summary>
    ''' Agrega un Documento Relacionado
    ''' </summary>
    ''' <param name="Concepto">Pago al que se le agregara el Documento Relacionado</param>
    ''' <param name="IdDocumento">Clave unica de identificacion del documento</param>
    ''' <param name="Serie">Serie del Documento</param>
    ''' <param name="Folio">Folio del Documento</param>
    ''' <param name="MonedaDR">Moneda del Documento</param>
    ''' <param name="EquivalenciaDR">En caso de MonedaDR = XXX este debe de ir en 1</param>
    ''' <param name="NumParcialidad">Numero de Parcialidad</param>
    ''' <param name="ImpSaldoAnt">Importe del Saldo Anterior</param>
    ''' <param name="ImpPagado">Importe del Pago</param>
    ''' <param name="ImpSaldoInsoluto">Importe del Saldo Insoluto</param>
    ''' <param name="ObjetoImpDR">Indica si el comprobante contiene algun impuesto</param>
    ''' <returns>Doctorelacionado Creado</returns>
    Function creaDoctoRelacionado(ByVal Concepto As PagosPago, ByVal IdDocumento As String, ByVal Serie As String, ByVal Folio As String, ByVal MonedaDR As String,
                                  ByVal EquivalenciaDR As Decimal, ByVal NumParcialidad As Integer, ByVal ImpSaldoAnt As Decimal, ByVal ImpPagado As Decimal,
                                  ByVal ImpSaldoInsoluto As Decimal, ByVal ObjetoImpDR As String) As PagosPagoDoctoRelacionado

        Dim NumDocRela As Integer = 0
        If Concepto.DoctoRelacionado Is Nothing Then
            NumDocRela = 0
        Else
            NumDocRela = Concepto.DoctoRelacionado.Count
        End If

        ' Concepto must not be Nothing. Each call appends one paid document to that payment, and
        ' repeated IdDocumento values are not checked.
        ReDim Preserve Concepto.DoctoRelacionado(NumDocRela)
        Concepto.DoctoRelacionado(NumDocRela) = New PagosPagoDoctoRelacionado 'Inicializa el nuevo Concepto

        Concepto.DoctoRelacionado(NumDocRela).IdDocumento = IdDocumento 'Clave unica de identificacion del documento
        ' Serie is left unset when empty, but Folio is assigned as given even when empty.
        If Not String.IsNullOrEmpty(Serie) Then Concepto.DoctoRelacionado(NumDocRela).Serie = Serie 'Serie del Documento
        Concepto.DoctoRelacionado(NumDocRela).Folio = Folio 'Folio del Documento

        'MonedaDR
        Select Case MonedaDR.Trim.ToUpper
            Case "MXN", "MN" : Concepto.DoctoRelacionado(NumDocRela).MonedaDR = c_Moneda.MXN 'Pesos mexicanos
            Case "USD" : Concepto.DoctoRelacionado(NumDocRela).MonedaDR = c_Moneda.USD 'Dolares
            Case "EUR" : Concepto.DoctoRelacionado(NumDocRela).MonedaDR = c_Moneda.EUR 'Euros
            Case Else : Concepto.DoctoRelacionado(NumDocRela).MonedaDR = CType([Enum].Parse(GetType(c_Moneda), MonedaDR.Trim.ToUpper), c_Moneda) 'Otras monedas del catalogo
        End Select

        'EquivalenciaDR = XX//..//YY, depende de la MonedaDR = XXX
        If EquivalenciaDR > 0 Then
            Concepto.DoctoRelacionado(NumDocRela).EquivalenciaDRSpecified = True
            Concepto.DoctoRelacionado(NumDocRela).EquivalenciaDR = EquivalenciaDR
        Else
            Concepto.DoctoRelacionado(NumDocRela).EquivalenciaDRSpecified = False
        End If

        Concepto.DoctoRelacionado(NumDocRela).NumParcialidad = NumParcialidad
        Concepto.DoctoRelacionado(NumDocRela).ImpSaldoAnt = FormatNumber(ImpSaldoAnt, DecSoporteMoneda, , , )
        Concepto.DoctoRelacionado(NumDocRela).ImpPagado = FormatNumber(ImpPagado, DecSoporteMoneda, , , )
        Concepto.DoctoRelacionado(NumDocRela).ImpSaldoInsoluto = FormatNumber(ImpSaldoInsoluto, DecSoporteMoneda, , , )

        'ObjetoImpDR
        Select Case ObjetoImpDR
            Case "01" : Concepto.DoctoRelacionado(NumDocRela).ObjetoImpDR = c_ObjetoImp.Item01 'No Objeto de Impuesto
            Case "02" : Concepto.DoctoRelacionado(NumDocRela).ObjetoImpDR = c_ObjetoImp.Item02 'Si objeto de impuesto
            Case "03" : Concepto.DoctoRelacionado(NumDocRela).ObjetoImpDR = c_ObjetoImp.Item03 'Si objeto de impuesto y No obligado al desglose
        End Select

        'Devuelve el documento creado
        Return Concepto.DoctoRelacionado(NumDocRela)

    End Function

    ''' <summary>
    ''' Agrega una Retencion a un Documento Relacionado
    ''' </summary>
    ''' <param name="Concepto">Concepto a Modificar</param>
    ''' <param name="BaseDR">Base del impuesto</param>
    ''' <param name="ImpuestoDR">Nombre del Impuesto</param>
    ''' <param name="TipoFactorDR">Tipo de Factor: Tasa, Cuota o Exento</param>
    ''' <param name="TasaOCuotaDR">La Tasa o Cuota del Impuesto</param>
    ''' <param name="ImporteDR">El Importe del Impuesto</param>
    Sub PagosImpuestosRetDR(ByVal Concepto As PagosPagoDoctoRelacionado, ByVal BaseDR As Decimal, ByVal ImpuestoDR As String,
                            ByVal TipoFactorDR As String, ByVal TasaOCuotaDR As String, ByVal ImporteDR As Decimal)

        Dim NumRetenciones As Integer = 0
        ' ImpuestosDR is created on the first retention, and later calls append to the same
        ' RetencionesDR array.
        If Concepto.ImpuestosDR Is Nothing Then Concepto.ImpuestosDR = New PagosPagoDoctoRelacionadoImpuestosDR
        If Concepto.ImpuestosDR.RetencionesDR Is Nothing Then
            NumRetenciones = 0
        Else
            NumRetenciones = Concepto.ImpuestosDR.RetencionesDR.Length
        End If

        ReDim Preserve Concepto.ImpuestosDR.RetencionesDR(NumRetenciones)
        Concepto.ImpuestosDR.RetencionesDR(NumRetenciones) = New PagosPagoDoctoRelacionadoImpuestosDRRetencionDR 'Inicializa la Retencion

        Concepto.ImpuestosDR.RetencionesDR(NumRetenciones).BaseDR = FormatNumber(BaseDR, DecSoporteMoneda, , , )

        'Impuesto
        Select Case ImpuestoDR.ToUpper
            Case "ISR" : Concepto.ImpuestosDR.RetencionesDR(NumRetenciones).ImpuestoDR = c_Impuesto.Item001 'ISR
            Case "IVA" : Concepto.ImpuestosDR.RetencionesDR(NumRetenciones).ImpuestoDR = c_Impuesto.Item002 'IVA
            Case "IEPS" : Concepto.ImpuestosDR.RetencionesDR(NumRetenciones).ImpuestoDR = c_Impuesto.Item003 'IEPS
        End Select

        'TipoFactor
        Select Case TipoFactorDR.ToUpper
            Case "TASA" : Concepto.ImpuestosDR.RetencionesDR(NumRetenciones).TipoFactorDR = c_TipoFactor.Tasa 'Tasa
            Case "CUOTA" : Concepto.ImpuestosDR.RetencionesDR(NumRetenciones).TipoFactorDR = c_TipoFactor.Cuota 'Cuota
            Case "EXENTO" : Concepto.ImpuestosDR.RetencionesDR(NumRetenciones).TipoFactorDR = c_TipoFactor.Exento 'Exento
        End Select

        ' TasaOCuotaDR is stored as given, without the rounding applied to the amounts.
        Concepto.ImpuestosDR.RetencionesDR(NumRetenciones).TasaOCuotaDR = TasaOCuotaDR
        Concepto.ImpuestosDR.RetencionesDR(NumRetenciones).ImporteDR = FormatNumber(ImporteDR, DecSoporteMoneda, , , )

    End Sub

End Class

' Builds the payroll, notary-public and INE complement data held on a CFDI40 instance, and derives
' the voucher's SubTotal, Descuento and Total from the payroll figures. The payroll helpers add
' one entry per call by growing the nomina arrays with ReDim Preserve. nominaOtrosPagos keeps a
' running TotalOtrosPagos that nominaTotales reads, so every other-payment entry and the
' percepción/deducción group totals must be in place before nominaTotales runs. The notary helpers
' build the notariospublicos tree on demand, but only creaNotario creates its root; the property,
' operation, seller and buyer helpers dereference it without a check, so creaNotario must be
' called first. NotariosPublicosXML and ineXML turn those trees into compact XML strings with
' their own namespace prefixes, or into an empty string when nothing was built.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Security
Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates


Partial Public Class CFDI40


    ''' <summary>
    ''' Derives the payroll totals, rebuilds the single payroll concept and sets the voucher
    ''' amounts. Each currency value is formatted to DecSoporteMoneda decimals with FormatNumber and
    ''' parsed back with CDec, so results come out rounded to that many places. Example: Sueldos
    ''' 10000, OtrosPagos 500, retained taxes 1500, other deductions 200, and TotalExento +
    ''' TotalGravado 10000 give SubTotal 10500, Descuento 1700 and Total 10000 + 500 - 1700 = 8800.
    ''' </summary>
    Public Sub nominaTotales()
        ' These three stay zero when Percepciones is Nothing, so the concept amount and SubTotal
        ' then come from TotalOtrosPagos alone.
        Dim totalPercepcion As Decimal
        totalPercepcion = 0
        Dim totalImporteExento As Decimal
        totalImporteExento = 0
        Dim ImporteGravado As Decimal
        ImporteGravado = 0

        If Not IsNothing(nomina.Percepciones) Then
            nomina.TotalPercepcionesSpecified = True
            ' TotalPercepciones is the sum of the three group totals, while the voucher Total
            ' further down is built from TotalExento + TotalGravado instead.
            totalPercepcion = nomina.Percepciones.TotalSueldos + nomina.Percepciones.TotalSeparacionIndemnizacion +
                nomina.Percepciones.TotalJubilacionPensionRetiro
            totalImporteExento = nomina.Percepciones.TotalExento
            ImporteGravado = nomina.Percepciones.TotalGravado

            nomina.TotalPercepciones =
                CDec(FormatNumber(totalPercepcion, Me.DecSoporteMoneda, TriState.UseDefault, TriState.UseDefault,
                TriState.UseDefault))
        Else
            nomina.TotalPercepcionesSpecified = False
        End If

        If Not IsNothing(nomina.Deducciones) Then
            nomina.TotalDeduccionesSpecified = True
            ' The same sum fills both TotalDeducciones and the voucher-level Descuento; the
            ' concept's Descuento below reads TotalDeducciones back after it is set here.
            nomina.TotalDeducciones =
                CDec(FormatNumber(nomina.Deducciones.TotalImpuestosRetenidos + nomina.Deducciones.TotalOtrasDeducciones, Me.DecSoporteMoneda, TriState.UseDefault, TriState.UseDefault,
                TriState.UseDefault))
            Me.Comprobante.Descuento =
                CDec(FormatNumber(nomina.Deducciones.TotalImpuestosRetenidos + nomina.Deducciones.TotalOtrasDeducciones, Me.DecSoporteMoneda, TriState.UseDefault, TriState.UseDefault,
                TriState.UseDefault))
            ' ReDim Preserve to upper bound 0 leaves exactly one slot, creating the array when it
            ' is Nothing and dropping any later concepts. That slot is then replaced, so each call
            ' ends with a single fresh concept.
            ReDim Preserve Me.Comprobante.Conceptos(0)
            Me.Comprobante.Conceptos(0) = New ComprobanteConcepto
            Me.Comprobante.Conceptos(0).ClaveProdServ = "84111505"
            Me.Comprobante.Conceptos(0).Cantidad = 1
            Me.Comprobante.Conceptos(0).ClaveUnidad = "ACT"
            Me.Comprobante.Conceptos(0).Descripcion = "Pago de nómina"
            ' Cantidad is 1, so ValorUnitario and Importe carry the same amount; both are rounded
            ' to Presicion, and Importe is additionally passed through FormatNumber to
            ' DecSoporteMoneda decimals.
            Me.Comprobante.Conceptos(0).ValorUnitario = Round(totalPercepcion + nomina.TotalOtrosPagos, Me.Presicion)
            Me.Comprobante.Conceptos(0).Importe =
                CDec(FormatNumber(Round(totalPercepcion + nomina.TotalOtrosPagos, Me.Presicion), Me.DecSoporteMoneda, TriState.UseDefault, TriState.UseDefault,
                TriState.UseDefault))
            Me.Comprobante.Conceptos(0).DescuentoSpecified = True
            Me.Comprobante.Conceptos(0).Descuento = Round(nomina.TotalDeducciones, Me.Presicion)
            Me.Comprobante.Conceptos(0).ObjetoImp = c_ObjetoImp.Item01
        Else
            ' Without deductions neither the voucher nor the concept carries a discount; the
            ' concept is otherwise built the same way as in the branch above.
            Me.Comprobante.DescuentoSpecified = False
            ReDim Preserve Me.Comprobante.Conceptos(0)
            Me.Comprobante.Conceptos(0) = New ComprobanteConcepto
            Me.Comprobante.Conceptos(0).ClaveProdServ = "84111505"
            Me.Comprobante.Conceptos(0).Cantidad = 1
            Me.Comprobante.Conceptos(0).ClaveUnidad = "ACT"
            Me.Comprobante.Conceptos(0).Descripcion = "Pago de nómina"
            Me.Comprobante.Conceptos(0).ValorUnitario = Round(totalPercepcion + nomina.TotalOtrosPagos, Me.Presicion)
            Me.Comprobante.Conceptos(0).Importe =
                CDec(FormatNumber(Round(totalPercepcion + nomina.TotalOtrosPagos, Me.Presicion), Me.DecSoporteMoneda, TriState.UseDefault, TriState.UseDefault,
                TriState.UseDefault))
            Me.Comprobante.Conceptos(0).DescuentoSpecified = False
            Me.Comprobante.Conceptos(0).ObjetoImp = c_ObjetoImp.Item01
        End If
        ' SubTotal is gross pay plus other payments before any deduction, e.g. 10000 + 500 =
        ' 10500.
        Me.Comprobante.SubTotal =
            CDec(FormatNumber(totalPercepcion + nomina.TotalOtrosPagos, Me.DecSoporteMoneda, TriState.UseDefault, TriState.UseDefault,
                TriState.UseDefault))
        ' TotalDeducciones is subtracted only when Deducciones exists, which is also the only case
        ' in which this method assigns it.
        If Not IsNothing(nomina.Deducciones) Then
            Me.Comprobante.Total = CDec(FormatNumber(totalImporteExento + ImporteGravado + nomina.TotalOtrosPagos -
                nomina.TotalDeducciones, Me.DecSoporteMoneda, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault))
        Else
            Me.Comprobante.Total = CDec(FormatNumber(totalImporteExento + ImporteGravado + nomina.TotalOtrosPagos,
                Me.DecSoporteMoneda, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault))
        End If

        ' A negative running total keeps TotalOtrosPagos out of the serialized output; zero or
        ' positive totals are emitted, zero included.
        If nomina.TotalOtrosPagos < 0 Then
            nomina.TotalOtrosPagosSpecified = False
        Else
            nomina.TotalOtrosPagosSpecified = True
        End If

    End Sub

    ''' <summary>
    ''' Appends one overtime record to the HorasExtra array of the given percepción. It does not
    ''' touch nomina totals, so the percepción amounts stay with the caller.
    ''' </summary>
    Public Sub nominaHorasExtras(ByVal nPercepcion As NominaPercepcionesPercepcion, ByVal Dias As Integer,
        ByVal cantHorasExtra As Integer, ByVal ImportePagado As Decimal, ByVal TipoHoras As String)

        Dim numreg As Integer
        Dim cHorasExtra As NominaPercepcionesPercepcionHorasExtra

        ' numreg is the current length, which is also the index of the new last slot: Nothing
        ' gives index 0 and a one-element array; two existing entries give index 2 and three
        ' elements.
        If nPercepcion.HorasExtra Is Nothing Then
            numreg = 0
        Else
            numreg = nPercepcion.HorasExtra.Length
        End If
        ReDim Preserve nPercepcion.HorasExtra(numreg)
        cHorasExtra = New NominaPercepcionesPercepcionHorasExtra
        cHorasExtra.Dias = Dias
        cHorasExtra.HorasExtra = cantHorasExtra
        ' FormatNumber returns a string that is converted back to Decimal on assignment, leaving
        ' the value rounded to DecSoporteMoneda places.
        cHorasExtra.ImportePagado = FormatNumber(ImportePagado, DecSoporteMoneda, TriState.UseDefault,
                TriState.UseDefault, TriState.UseDefault)

        ' Codes are compared after trimming. A code other than 01, 02 or 03 leaves TipoHoras at
        ' whatever value the new object was constructed with.
        If TipoHoras.ToLower.Trim = "01" Then cHorasExtra.TipoHoras = c_TipoHoras.Item01
        If TipoHoras.ToLower.Trim = "02" Then cHorasExtra.TipoHoras = c_TipoHoras.Item02
        If TipoHoras.ToLower.Trim = "03" Then cHorasExtra.TipoHoras = c_TipoHoras.Item03

        nPercepcion.HorasExtra(numreg) = cHorasExtra

    End Sub

    ''' <summary>
    ''' Appends one disability record to nomina.Incapacidades, growing the array by one slot per
    ''' call.
    ''' </summary>
    Public Sub nominaIncapacidades(ByVal DiasIncapacidad As Integer, ByVal TipoIncapacidad As String, ByVal Importe As Decimal)

        Dim numreg As Integer
        If nomina.Incapacidades Is Nothing Then
            numreg = 0
        Else
            ' Count on an array is the LINQ extension and returns the same value as Length.
            numreg = nomina.Incapacidades.Count
        End If
        ReDim Preserve nomina.Incapacidades(numreg)

        nomina.Incapacidades(numreg) = New NominaIncapacidad()

        nomina.Incapacidades(numreg).DiasIncapacidad = DiasIncapacidad
        ' Only the codes 01 to 04 are mapped; any other text leaves TipoIncapacidad at the new
        ' object's initial value.
        If TipoIncapacidad.Trim.ToLower = "01" Then nomina.Incapacidades(numreg).TipoIncapacidad = c_TipoIncapacidad.Item01
        If TipoIncapacidad.Trim.ToLower = "02" Then nomina.Incapacidades(numreg).TipoIncapacidad = c_TipoIncapacidad.Item02
        If TipoIncapacidad.Trim.ToLower = "03" Then nomina.Incapacidades(numreg).TipoIncapacidad = c_TipoIncapacidad.Item03
        If TipoIncapacidad.Trim.ToLower = "04" Then nomina.Incapacidades(numreg).TipoIncapacidad = c_TipoIncapacidad.Item04

        ' The amount is always flagged as specified, so it is serialized even when Importe is
        ' zero.
        nomina.Incapacidades(numreg).ImporteMonetarioSpecified = True
        nomina.Incapacidades(numreg).ImporteMonetario = FormatNumber(Importe, DecSoporteMoneda, TriState.UseDefault,
                TriState.UseDefault, TriState.UseDefault)

    End Sub

    ''' <summary>
    ''' Appends one other-payment record and adds its Importe to nomina.TotalOtrosPagos, which
    ''' nominaTotales later uses for the concept, SubTotal and Total. Only the sub-element that
    ''' matches the payment code is built; for other codes the extra arguments are ignored.
    ''' </summary>
    Public Sub nominaOtrosPagos(ByVal TipoOtroPago As String, ByVal Clave As String, ByVal Concepto As String, _
                                ByVal Importe As Decimal, ByVal SubsidioCausado As Decimal, ByVal Anio As Int16, _
                                 ByVal RemanenteSalFav As Decimal, ByVal SaldoAFavor As Decimal)

        Dim numreg As Integer
        If nomina.OtrosPagos Is Nothing Then
            numreg = 0
        Else
            numreg = nomina.OtrosPagos.Count
        End If
        ReDim Preserve nomina.OtrosPagos(numreg)

        nomina.OtrosPagos(numreg) = New NominaOtroPago()

        If TipoOtroPago.Trim.ToLower = "001" Then nomina.OtrosPagos(numreg).TipoOtroPago = c_TipoOtroPago.Item001
        If TipoOtroPago.Trim.ToLower = "002" Then nomina.OtrosPagos(numreg).TipoOtroPago = c_TipoOtroPago.Item002
        If TipoOtroPago.Trim.ToLower = "003" Then nomina.OtrosPagos(numreg).TipoOtroPago = c_TipoOtroPago.Item003
        If TipoOtroPago.Trim.ToLower = "004" Then nomina.OtrosPagos(numreg).TipoOtroPago = c_TipoOtroPago.Item004
        If TipoOtroPago.Trim.ToLower = "005" Then nomina.OtrosPagos(numreg).TipoOtroPago = c_TipoOtroPago.Item005
        If TipoOtroPago.Trim.ToLower = "006" Then nomina.OtrosPagos(numreg).TipoOtroPago = c_TipoOtroPago.Item006
        If TipoOtroPago.Trim.ToLower = "007" Then nomina.OtrosPagos(numreg).TipoOtroPago = c_TipoOtroPago.Item007
        If TipoOtroPago.Trim.ToLower = "008" Then nomina.OtrosPagos(numreg).TipoOtroPago = c_TipoOtroPago.Item008
        If TipoOtroPago.Trim.ToLower = "009" Then nomina.OtrosPagos(numreg).TipoOtroPago = c_TipoOtroPago.Item009
        If TipoOtroPago.Trim.ToLower = "999" Then nomina.OtrosPagos(numreg).TipoOtroPago = c_TipoOtroPago.Item999

        nomina.OtrosPagos(numreg).Clave = Clave
        nomina.OtrosPagos(numreg).Concepto = Concepto
        nomina.OtrosPagos(numreg).Importe = FormatNumber(Importe, DecSoporteMoneda, TriState.UseDefault,
                TriState.UseDefault, TriState.UseDefault)

        ' SubsidioCausado is used only for code 002; with any other code the argument has no
        ' effect.
        If TipoOtroPago.Trim.ToLower = "002" Then

            nomina.OtrosPagos(numreg).SubsidioAlEmpleo = New NominaOtroPagoSubsidioAlEmpleo()

            nomina.OtrosPagos(numreg).SubsidioAlEmpleo.SubsidioCausado =
                FormatNumber(SubsidioCausado, DecSoporteMoneda, TriState.UseDefault,
                TriState.UseDefault, TriState.UseDefault)


        End If
        ' Anio, RemanenteSalFav and SaldoAFavor are used only for code 004, which creates the
        ' CompensacionSaldosAFavor node.
        If TipoOtroPago.Trim.ToLower = "004" Then

            nomina.OtrosPagos(numreg).CompensacionSaldosAFavor = New NominaOtroPagoCompensacionSaldosAFavor()
            nomina.OtrosPagos(numreg).CompensacionSaldosAFavor.Año = Anio
            nomina.OtrosPagos(numreg).CompensacionSaldosAFavor.RemanenteSalFav =
                FormatNumber(RemanenteSalFav, DecSoporteMoneda, TriState.UseDefault,
                TriState.UseDefault, TriState.UseDefault)
            nomina.OtrosPagos(numreg).CompensacionSaldosAFavor.SaldoAFavor =
                FormatNumber(SaldoAFavor, DecSoporteMoneda, TriState.UseDefault,
                TriState.UseDefault, TriState.UseDefault)

        End If
        ' The running total is never reset here, so it accumulates across calls on the same
        ' instance. Example: calls with 300 and 200 leave 500, which nominaTotales adds to gross
        ' pay.
        nomina.TotalOtrosPagos = CDec(FormatNumber(nomina.TotalOtrosPagos + Importe, DecSoporteMoneda, TriState.UseDefault,
                TriState.UseDefault, TriState.UseDefault))

    End Sub

    ''' <summary>
    ''' Returns the notary complement as a single unindented XML string, with the notariospublicos
    ''' prefix bound to its SAT namespace. It returns an empty string when no notary data was
    ''' created.
    ''' </summary>
    Public Function NotariosPublicosXML() As String
        If Me.notariospublicos Is Nothing Then
            Return ""
        End If
        Dim oSerializer As New XmlSerializer(GetType(NotariosPublicos))
        Dim sw As New StringWriter()
        Dim writer As New XmlTextWriter(sw)
        Dim ns As New XmlSerializerNamespaces()
        ns.Add("notariospublicos", "http://www.sat.gob.mx/notariospublicos")
        writer.Formatting = Formatting.None
        oSerializer.Serialize(writer, Me.notariospublicos, ns)
        Return sw.ToString
    End Function

    ''' <summary>
    ''' Creates the notary root and DatosNotario on first use; later calls overwrite the same single
    ''' notary rather than adding another.
    ''' </summary>
    Public Sub creaNotario(ByVal CURP As String, ByVal Notaria As Integer, ByVal Entidad As String,
            Optional ByVal Adscripcion As String = "")

        If Me.notariospublicos Is Nothing Then Me.notariospublicos = New NotariosPublicos()
        If Me.notariospublicos.DatosNotario Is Nothing Then Me.notariospublicos.DatosNotario = New NotariosPublicosDatosNotario()

        Me.notariospublicos.DatosNotario.CURP = CURP
        ' The state arrives as text and is converted with CInt, which throws when it is not
        ' numeric.
        Me.notariospublicos.DatosNotario.EntidadFederativa = CInt(Entidad)
        Me.notariospublicos.DatosNotario.NumNotaria = Notaria
        ' An empty Adscripcion leaves any value stored by an earlier call in place.
        If Not String.IsNullOrEmpty(Adscripcion) Then Me.notariospublicos.DatosNotario.Adscripcion = Adscripcion

    End Sub

    ''' <summary>
    ''' Appends one property description to DescInmuebles. notariospublicos must already exist,
    ''' normally from creaNotario, or the first access throws a NullReferenceException.
    ''' </summary>
    Public Sub NotarioInmueble(ByVal tipo As String, ByVal calle As String, ByVal cp As String, ByVal estado As String,
            ByVal municipio As String, ByVal pais As String, Optional ByVal noexterior As String = "",
            Optional ByVal nointerior As String = "", Optional ByVal colonia As String = "",
            Optional ByVal localidad As String = "", Optional ByVal referencia As String = "")

        Dim numreg As Integer
        If Me.notariospublicos.DescInmuebles Is Nothing Then
            numreg = 0
        Else
            numreg = Me.notariospublicos.DescInmuebles.Count
        End If

        ReDim Preserve Me.notariospublicos.DescInmuebles(numreg)
        Me.notariospublicos.DescInmuebles(numreg) = New NotariosPublicosDescInmueble()

        Me.notariospublicos.DescInmuebles(numreg).TipoInmueble = tipo
        Me.notariospublicos.DescInmuebles(numreg).Calle = calle
        ' Optional address parts are assigned only when non-empty; otherwise they stay unassigned
        ' on the new object.
        If Not String.IsNullOrEmpty(noexterior) Then Me.notariospublicos.DescInmuebles(numreg).NoExterior = noexterior
        If Not String.IsNullOrEmpty(nointerior) Then Me.notariospublicos.DescInmuebles(numreg).NoInterior = nointerior
        If Not String.IsNullOrEmpty(colonia) Then Me.notariospublicos.DescInmuebles(numreg).Colonia = colonia
        Me.notariospublicos.DescInmuebles(numreg).CodigoPostal = cp
        ' Estado is converted with CInt, so non-numeric text throws.
        Me.notariospublicos.DescInmuebles(numreg).Estado = CInt(estado)
        If Not String.IsNullOrEmpty(localidad) Then Me.notariospublicos.DescInmuebles(numreg).Localidad = localidad
        Me.notariospublicos.DescInmuebles(numreg).Municipio = municipio
        If Not String.IsNullOrEmpty(referencia) Then Me.notariospublicos.DescInmuebles(numreg).Referencia = referencia
        Me.notariospublicos.DescInmuebles(numreg).Pais = pais

    End Sub

    ''' <summary>
    ''' Creates DatosOperacion on first use and overwrites all five values on each call. The amounts
    ''' are stored exactly as passed, without the FormatNumber rounding used by the payroll helpers.
    ''' </summary>
    Public Sub NotarioOperacion(ByVal NumInstrumental As String, ByVal FechaNotarial As Date, ByVal MontoOperacion As Decimal,
            ByVal SubTotal As Decimal, ByVal IVA As Decimal)

        If Me.notariospublicos.DatosOperacion Is Nothing Then Me.notariospublicos.DatosOperacion = New NotariosPublicosDatosOperacion()

        Me.notariospublicos.DatosOperacion.NumInstrumentoNotarial = NumInstrumental
        Me.notariospublicos.DatosOperacion.FechaInstNotarial = FechaNotarial
        Me.notariospublicos.DatosOperacion.MontoOperacion = MontoOperacion
        Me.notariospublicos.DatosOperacion.Subtotal = SubTotal
        Me.notariospublicos.DatosOperacion.IVA = IVA

    End Sub

    ''' <summary>
    ''' Records a seller. Me.Enajenantes is a field that persists across calls: each co-ownership
    ''' call appends one entry and re-attaches the whole list to DatosEnajenante.Item, so three
    ''' calls produce three co-owners.
    ''' </summary>
    Public Sub NotarioEnajenante(ByVal copropiedad As Boolean, ByVal nombre As String, ByVal rfc As String,
            Optional ByVal apaterno As String = "", Optional ByVal amaterno As String = "",
            Optional ByVal curp As String = "", Optional ByVal porcentaje As Decimal = 0)
        Dim numreg As Integer
        If Me.Enajenantes Is Nothing Then Me.Enajenantes = New NotariosPublicosDatosEnajenanteDatosEnajenantesCopSC
        If Me.notariospublicos.DatosEnajenante Is Nothing Then Me.notariospublicos.DatosEnajenante = New NotariosPublicosDatosEnajenante()

        ' The co-ownership flag, Si or No, is rewritten on every call, so the last call decides
        ' which form the complement takes.
        If copropiedad = True Then
            Me.notariospublicos.DatosEnajenante.CoproSocConyugalE = NotariosPublicosDatosEnajenanteCoproSocConyugalE.Si

            Dim Enajenante As New NotariosPublicosDatosEnajenanteDatosEnajenantesCopSCDatosEnajenanteCopSC
            With Enajenante
                .Nombre = nombre
                If Not String.IsNullOrEmpty(apaterno) Then .ApellidoPaterno = apaterno
                If Not String.IsNullOrEmpty(amaterno) Then .ApellidoMaterno = amaterno
                .RFC = rfc
                If Not String.IsNullOrEmpty(curp) Then .CURP = curp
                .Porcentaje = porcentaje
            End With
            If Me.Enajenantes.DatosEnajenanteCopSC Is Nothing Then
                numreg = 0
            Else
                numreg = Me.Enajenantes.DatosEnajenanteCopSC.Count
            End If
            ' Grows the co-owner array by one slot, using the same current-length-as-index pattern
            ' as the payroll helpers.
            ReDim Preserve Me.Enajenantes.DatosEnajenanteCopSC(numreg)
            Me.Enajenantes.DatosEnajenanteCopSC(numreg) = Enajenante

            Me.notariospublicos.DatosEnajenante.Item = Me.Enajenantes
        Else

            ' The single-seller form replaces Item outright and ignores porcentaje. The
            ' Enajenantes field keeps its earlier co-owners, so a later co-ownership call would
            ' re-attach them together with the new one.
            Me.notariospublicos.DatosEnajenante.CoproSocConyugalE = NotariosPublicosDatosEnajenanteCoproSocConyugalE.No

            Dim Enajenante As New NotariosPublicosDatosEnajenanteDatosUnEnajenante

            Enajenante.Nombre = nombre
            If Not String.IsNullOrEmpty(apaterno) Then Enajenante.ApellidoPaterno = apaterno
            If Not String.IsNullOrEmpty(amaterno) Then Enajenante.ApellidoMaterno = amaterno
            Enajenante.RFC = rfc
            If Not String.IsNullOrEmpty(curp) Then Enajenante.CURP = curp
            Me.notariospublicos.DatosEnajenante.Item = Enajenante
        End If

    End Sub

    ''' <summary>
    ''' Mirrors NotarioEnajenante for buyers, accumulating co-owners in the Me.Adquiriente field and
    ''' attaching either that list or one buyer to DatosAdquiriente.Item.
    ''' </summary>
    Public Sub NotarioAdquiriente(ByVal copropiedad As Boolean, ByVal nombre As String, ByVal rfc As String,
            Optional ByVal apaterno As String = "", Optional ByVal amaterno As String = "",
            Optional ByVal curp As String = "", Optional ByVal porcentaje As Decimal = 0)
        Dim numreg As Integer
        If Me.Adquiriente Is Nothing Then Me.Adquiriente = New NotariosPublicosDatosAdquirienteDatosAdquirientesCopSC
        If Me.notariospublicos.DatosAdquiriente Is Nothing Then Me.notariospublicos.DatosAdquiriente = New NotariosPublicosDatosAdquiriente()

        If copropiedad = True Then
            Me.notariospublicos.DatosAdquiriente.CoproSocConyugalE = NotariosPublicosDatosAdquirienteCoproSocConyugalE.Si

            Dim Adquiriente As New NotariosPublicosDatosAdquirienteDatosAdquirientesCopSCDatosAdquirienteCopSC
            With Adquiriente
                .Nombre = nombre
                If Not String.IsNullOrEmpty(apaterno) Then .ApellidoPaterno = apaterno
                If Not String.IsNullOrEmpty(amaterno) Then .ApellidoMaterno = amaterno
                .RFC = rfc
                If Not String.IsNullOrEmpty(curp) Then .CURP = curp
                .Porcentaje = porcentaje
            End With
            If Me.Adquiriente.DatosAdquirienteCopSC Is Nothing Then
                numreg = 0
            Else
                ' Length here gives the same count as Count in the seller version.
                numreg = Me.Adquiriente.DatosAdquirienteCopSC.Length
            End If
            ReDim Preserve Me.Adquiriente.DatosAdquirienteCopSC(numreg)
            Me.Adquiriente.DatosAdquirienteCopSC(numreg) = Adquiriente

            Me.notariospublicos.DatosAdquiriente.Item = Me.Adquiriente
        Else
            Me.notariospublicos.DatosAdquiriente.CoproSocConyugalE = NotariosPublicosDatosAdquirienteCoproSocConyugalE.No

            ' As with sellers, a single buyer replaces Item and porcentaje is not used.
            Dim Adquiriente As New NotariosPublicosDatosAdquirienteDatosUnAdquiriente

            Adquiriente.Nombre = nombre
            If Not String.IsNullOrEmpty(apaterno) Then Adquiriente.ApellidoPaterno = apaterno
            If Not String.IsNullOrEmpty(amaterno) Then Adquiriente.ApellidoMaterno = amaterno
            Adquiriente.RFC = rfc
            If Not String.IsNullOrEmpty(curp) Then Adquiriente.CURP = curp
            Me.notariospublicos.DatosAdquiriente.Item = Adquiriente
        End If

    End Sub

    ''' <summary>
    ''' Serializes the INE complement the same way as NotariosPublicosXML, with the ine prefix, and
    ''' returns an empty string when creaINE was never called.
    ''' </summary>
    Public Function ineXML() As String
        If Me.ine Is Nothing Then
            Return ""
        End If
        Dim oSerializer As New XmlSerializer(GetType(INE))
        Dim sw As New StringWriter()
        Dim writer As New XmlTextWriter(sw)
        Dim ns As New XmlSerializerNamespaces()
        ns.Add("ine", "http://www.sat.gob.mx/ine")
        writer.Formatting = Formatting.None
        oSerializer.Serialize(writer, Me.ine, ns)
        Return sw.ToString
    End Function

    ''' <summary>
    ''' Creates the INE object on first use and updates it on later calls. The Specified flags are
    ''' only ever switched on here, so passing False later does not clear a flag set earlier.
    ''' </summary>
    Public Sub creaINE(ByVal idContabilidad As Integer, ByVal TipoComite As Integer, ByVal TipoProceso As String, _
                       ByVal IdContabilidadSpecified As Boolean, ByVal TipoComiteSpecified As Boolean)
        If Me.ine Is Nothing Then Me.ine = New INE

        If IdContabilidadSpecified Then
            Me.ine.IdContabilidadSpecified = True
            Me.ine.IdContabilidad = idContabilidad
        End If

        If TipoComiteSpecified Then Me.ine.TipoComiteSpecified = True

        ' Only 0 and 1 are mapped; any other number leaves TipoComite unchanged.
        If TipoComite = 0 Then Me.ine.TipoComite = INETipoComite.EjecutivoNacional
        If TipoComite = 1 Then Me.ine.TipoComite = INETipoComite.EjecutivoEstatal
        ' The process type must match exactly, including case and accents, because no Trim or
        ' ToLower is applied; any other text leaves TipoProceso unchanged.
        If TipoProceso = "Campaña" Then Me.ine.TipoProceso = INETipoProceso.Campaña
        If TipoProceso = "Ordinario" Then Me.ine.TipoProceso = INETipoProceso.Ordinario
        If TipoProceso = "Precampaña" Then Me.ine.TipoProceso = INETipoProceso.Precampaña


    End Sub


End Class

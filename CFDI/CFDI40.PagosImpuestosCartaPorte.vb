' Fills the payment complement and the transport waybill (CartaPorte) objects of a CFDI40
' instance, and serializes the waybill to XML. Each tax method appends one withholding or transfer
' entry to an array on a payment or related document that the caller passes in. The array grows by
' one per call, and its container is created on first use. PagosTotales writes the summary totals
' into the shared pagos field. CreaCartaPorte must run before CartaPorteUbicaciones, because the
' latter appends to the Me.CartaPorte that the former creates and adds each positive distance to
' its running total. CartaPorteXML then serializes whatever Me.CartaPorte holds at that moment.
Imports System.Xml.Serialization
Imports CFDI.PersonalizedSchema

Imports System.IO
Imports SSLMain
Imports System.Xml
Imports Newtonsoft.Json

Partial Public Class CFDI40

    ''' <summary>
    ''' Appends one transferred-tax entry to the related document's TrasladosDR array and creates
    ''' ImpuestosDR on first use, so two calls yield two entries. ImpuestoDR and TipoFactorDR are
    ''' matched case-insensitively and must not be Nothing, because ToUpper is called on them. A
    ''' value that matches no case leaves that property at its default.
    ''' </summary>
    Public Sub PagosImpuestosTraDR(Concepto As Pagos20.PagosPagoDoctoRelacionado, BaseDR As Decimal, ImpuestoDR As String, TipoFactorDR As String, TasaOCuotaDR As String, ImporteDRSpecified As Boolean, ImporteDR As Decimal)
        Dim indT As Integer = 0

        If Concepto.ImpuestosDR Is Nothing Then Concepto.ImpuestosDR = New Pagos20.PagosPagoDoctoRelacionadoImpuestosDR
        If Concepto.ImpuestosDR.TrasladosDR Is Nothing Then
            indT = 0
        Else
            indT = Concepto.ImpuestosDR.TrasladosDR.Length
        End If
        ' indT is the current length, and it becomes the index of the new slot. With two entries
        ' present, indT is 2 and ReDim Preserve grows the array to three elements, keeping the
        ' first two in place.
        ReDim Preserve Concepto.ImpuestosDR.TrasladosDR(indT)
        Concepto.ImpuestosDR.TrasladosDR(indT) = New Pagos20.PagosPagoDoctoRelacionadoImpuestosDRTrasladoDR

        ' FormatNumber renders the amount as text rounded to DecSoporteMoneda decimals before it
        ' is stored. Every Pagos amount in this file goes through the same step.
        Concepto.ImpuestosDR.TrasladosDR(indT).BaseDR = FormatNumber(BaseDR, DecSoporteMoneda)
        ' ISR, IVA and IEPS map to catalogue items 001, 002 and 003. Any other name assigns
        ' nothing.
        Select Case ImpuestoDR.ToUpper
            Case "ISR"
                Concepto.ImpuestosDR.TrasladosDR(indT).ImpuestoDR = Pagos20.c_Impuesto.Item001
            Case "IVA"
                Concepto.ImpuestosDR.TrasladosDR(indT).ImpuestoDR = Pagos20.c_Impuesto.Item002
            Case "IEPS"
                Concepto.ImpuestosDR.TrasladosDR(indT).ImpuestoDR = Pagos20.c_Impuesto.Item003
        End Select


        Select Case TipoFactorDR.ToUpper
            Case "TASA"
                Concepto.ImpuestosDR.TrasladosDR(indT).TipoFactorDR = Pagos20.c_TipoFactor.Tasa
            Case "CUOTA"
                Concepto.ImpuestosDR.TrasladosDR(indT).TipoFactorDR = Pagos20.c_TipoFactor.Cuota
            Case "EXENTO"
                Concepto.ImpuestosDR.TrasladosDR(indT).TipoFactorDR = Pagos20.c_TipoFactor.Exento
        End Select

        ' An empty or Nothing rate clears the Specified flag, so the serializer omits
        ' TasaOCuotaDR. A given rate is stored verbatim as text, without FormatNumber.
        If String.IsNullOrEmpty(TasaOCuotaDR) Then
            Concepto.ImpuestosDR.TrasladosDR(indT).TasaOCuotaDRSpecified = False
        Else
            Concepto.ImpuestosDR.TrasladosDR(indT).TasaOCuotaDRSpecified = True
            Concepto.ImpuestosDR.TrasladosDR(indT).TasaOCuotaDR = TasaOCuotaDR
        End If

        ' The caller's flag, not the amount, decides whether ImporteDR is written. When the flag
        ' is False, the amount passed in is ignored.
        If ImporteDRSpecified Then
            Concepto.ImpuestosDR.TrasladosDR(indT).ImporteDRSpecified = True
            Concepto.ImpuestosDR.TrasladosDR(indT).ImporteDR = FormatNumber(ImporteDR, DecSoporteMoneda)
        Else
            Concepto.ImpuestosDR.TrasladosDR(indT).ImporteDRSpecified = False
        End If

    End Sub

    ''' <summary>
    ''' Appends one withheld-tax entry to the payment's RetencionesP array and creates ImpuestosP on
    ''' first use. That container is shared with PagosImpuestosPTra, so the withholdings and
    ''' transfers of one payment sit side by side. Only the tax and the amount are set here, and
    ''' ImpuestoP must not be Nothing.
    ''' </summary>
    Public Sub PagosImpuestosPRet(Concepto As Pagos20.PagosPago, ImpuestoP As String, ImporteP As Decimal)
        Dim indR As Integer = 0

        If Concepto.ImpuestosP Is Nothing Then Concepto.ImpuestosP = New Pagos20.PagosPagoImpuestosP
        If Concepto.ImpuestosP.RetencionesP Is Nothing Then
            indR = 0
        Else
            indR = Concepto.ImpuestosP.RetencionesP.Length
        End If
        ReDim Preserve Concepto.ImpuestosP.RetencionesP(indR)
        Concepto.ImpuestosP.RetencionesP(indR) = New Pagos20.PagosPagoImpuestosPRetencionP

        Select Case ImpuestoP.ToUpper
            Case "ISR"
                Concepto.ImpuestosP.RetencionesP(indR).ImpuestoP = Pagos20.c_Impuesto.Item001
            Case "IVA"
                Concepto.ImpuestosP.RetencionesP(indR).ImpuestoP = Pagos20.c_Impuesto.Item002
            Case "IEPS"
                Concepto.ImpuestosP.RetencionesP(indR).ImpuestoP = Pagos20.c_Impuesto.Item003
        End Select


        ' The amount is written unconditionally, zero included, because RetencionesP carries no
        ' Specified flag here.
        Concepto.ImpuestosP.RetencionesP(indR).ImporteP = FormatNumber(ImporteP, DecSoporteMoneda)
    End Sub

    ''' <summary>
    ''' Payment-level counterpart of PagosImpuestosTraDR. It follows the same append, name-mapping
    ''' and Specified rules, but acts on the payment's TrasladosP rather than a related document.
    ''' </summary>
    Public Sub PagosImpuestosPTra(Concepto As Pagos20.PagosPago, BaseP As Decimal, ImpuestoP As String, TipoFactorP As String, TasaOCuotaP As String, ImportePSpecified As Boolean, ImporteP As Decimal)
        Dim indT As Integer = 0

        If Concepto.ImpuestosP Is Nothing Then Concepto.ImpuestosP = New Pagos20.PagosPagoImpuestosP
        If Concepto.ImpuestosP.TrasladosP Is Nothing Then
            indT = 0
        Else
            indT = Concepto.ImpuestosP.TrasladosP.Length
        End If
        ' Same growth step as above. A payment that already has one transfer gets its new entry at
        ' index 1.
        ReDim Preserve Concepto.ImpuestosP.TrasladosP(indT)
        Concepto.ImpuestosP.TrasladosP(indT) = New Pagos20.PagosPagoImpuestosPTrasladoP

        Concepto.ImpuestosP.TrasladosP(indT).BaseP = FormatNumber(BaseP, DecSoporteMoneda)
        Select Case ImpuestoP.ToUpper
            Case "ISR"
                Concepto.ImpuestosP.TrasladosP(indT).ImpuestoP = Pagos20.c_Impuesto.Item001
            Case "IVA"
                Concepto.ImpuestosP.TrasladosP(indT).ImpuestoP = Pagos20.c_Impuesto.Item002
            Case "IEPS"
                Concepto.ImpuestosP.TrasladosP(indT).ImpuestoP = Pagos20.c_Impuesto.Item003
        End Select


        Select Case TipoFactorP.ToUpper
            Case "TASA"
                Concepto.ImpuestosP.TrasladosP(indT).TipoFactorP = Pagos20.c_TipoFactor.Tasa
            Case "CUOTA"
                Concepto.ImpuestosP.TrasladosP(indT).TipoFactorP = Pagos20.c_TipoFactor.Cuota
            Case "EXENTO"
                Concepto.ImpuestosP.TrasladosP(indT).TipoFactorP = Pagos20.c_TipoFactor.Exento
        End Select

        ' The branches are in the opposite order from the DR version, with the same outcome: a
        ' non-empty rate is stored verbatim and flagged for output.
        If Not String.IsNullOrEmpty(TasaOCuotaP) Then
            Concepto.ImpuestosP.TrasladosP(indT).TasaOCuotaPSpecified = True
            Concepto.ImpuestosP.TrasladosP(indT).TasaOCuotaP = TasaOCuotaP
        Else
            Concepto.ImpuestosP.TrasladosP(indT).TasaOCuotaPSpecified = False
        End If

        If ImportePSpecified Then
            Concepto.ImpuestosP.TrasladosP(indT).ImportePSpecified = True
            Concepto.ImpuestosP.TrasladosP(indT).ImporteP = FormatNumber(ImporteP, DecSoporteMoneda)
        Else
            Concepto.ImpuestosP.TrasladosP(indT).ImportePSpecified = False
        End If

    End Sub

    ''' <summary>
    ''' Writes the summary totals into the shared pagos field, creating Totales on the first call
    ''' and overwriting values on later calls. A negative argument is the marker for omitting that
    ''' total. MontoTotalPagos has no such marker and is always written.
    ''' </summary>
    Public Sub PagosTotales(TotalRetencionesIVA As Decimal, TotalRetencionesISR As Decimal, TotalRetencionesIEPS As Decimal,
                            TotalTrasladosBaseIVA16 As Decimal, TotalTrasladosImpuestoIVA16 As Decimal,
                            TotalTrasladosBaseIVA8 As Decimal, TotalTrasladosImpuestoIVA8 As Decimal,
                            TotalTrasladosBaseIVA0 As Decimal, TotalTrasladosImpuestoIVA0 As Decimal,
                            TotalTrasladosBaseIVAExento As Decimal, MontoTotalPagos As Decimal)

        If pagos.Totales Is Nothing Then pagos.Totales = New Pagos20.PagosTotales

        ' Each block below follows this pattern. A value of 0 gives Specified True and writes a
        ' zero total. A value of -0.01 gives Specified False, and the property keeps whatever
        ' value it held before.
        If TotalRetencionesIVA >= 0 Then
            pagos.Totales.TotalRetencionesIVASpecified = True
            pagos.Totales.TotalRetencionesIVA = FormatNumber(TotalRetencionesIVA, DecSoporteMoneda)
        Else
            pagos.Totales.TotalRetencionesIVASpecified = False
        End If

        If TotalRetencionesISR >= 0 Then
            pagos.Totales.TotalRetencionesISRSpecified = True
            pagos.Totales.TotalRetencionesISR = FormatNumber(TotalRetencionesISR, DecSoporteMoneda)
        Else
            pagos.Totales.TotalRetencionesISRSpecified = False
        End If

        If TotalRetencionesIEPS >= 0 Then
            pagos.Totales.TotalRetencionesIEPSSpecified = True
            pagos.Totales.TotalRetencionesIEPS = FormatNumber(TotalRetencionesIEPS, DecSoporteMoneda)
        Else
            pagos.Totales.TotalRetencionesIEPSSpecified = False
        End If

        If TotalTrasladosBaseIVA16 >= 0 Then
            pagos.Totales.TotalTrasladosBaseIVA16Specified = True
            pagos.Totales.TotalTrasladosBaseIVA16 = FormatNumber(TotalTrasladosBaseIVA16, DecSoporteMoneda)
        Else
            pagos.Totales.TotalTrasladosBaseIVA16Specified = False
        End If

        If TotalTrasladosImpuestoIVA16 >= 0 Then
            pagos.Totales.TotalTrasladosImpuestoIVA16Specified = True
            pagos.Totales.TotalTrasladosImpuestoIVA16 = FormatNumber(TotalTrasladosImpuestoIVA16, DecSoporteMoneda)
        Else
            pagos.Totales.TotalTrasladosImpuestoIVA16Specified = False
        End If

        If TotalTrasladosBaseIVA8 >= 0 Then
            pagos.Totales.TotalTrasladosBaseIVA8Specified = True
            pagos.Totales.TotalTrasladosBaseIVA8 = FormatNumber(TotalTrasladosBaseIVA8, DecSoporteMoneda)
        Else
            pagos.Totales.TotalTrasladosBaseIVA8Specified = False
        End If

        If TotalTrasladosImpuestoIVA8 >= 0 Then
            pagos.Totales.TotalTrasladosImpuestoIVA8Specified = True
            pagos.Totales.TotalTrasladosImpuestoIVA8 = FormatNumber(TotalTrasladosImpuestoIVA8, DecSoporteMoneda)
        Else
            pagos.Totales.TotalTrasladosImpuestoIVA8Specified = False
        End If

        If TotalTrasladosBaseIVA0 >= 0 Then
            pagos.Totales.TotalTrasladosBaseIVA0Specified = True
            pagos.Totales.TotalTrasladosBaseIVA0 = FormatNumber(TotalTrasladosBaseIVA0, DecSoporteMoneda)
        Else
            pagos.Totales.TotalTrasladosBaseIVA0Specified = False
        End If

        If TotalTrasladosImpuestoIVA0 >= 0 Then
            pagos.Totales.TotalTrasladosImpuestoIVA0Specified = True
            pagos.Totales.TotalTrasladosImpuestoIVA0 = FormatNumber(TotalTrasladosImpuestoIVA0, DecSoporteMoneda)
        Else
            pagos.Totales.TotalTrasladosImpuestoIVA0Specified = False
        End If

        If TotalTrasladosBaseIVAExento >= 0 Then
            pagos.Totales.TotalTrasladosBaseIVAExentoSpecified = True
            pagos.Totales.TotalTrasladosBaseIVAExento = FormatNumber(TotalTrasladosBaseIVAExento, DecSoporteMoneda)
        Else
            pagos.Totales.TotalTrasladosBaseIVAExentoSpecified = False
        End If

        ' No sign check applies here, unlike the optional totals above.
        pagos.Totales.MontoTotalPagos = FormatNumber(MontoTotalPagos, DecSoporteMoneda)

    End Sub

    ''' <summary>
    ''' Serializes Me.CartaPorte to a single-line XML string, or returns an empty string when no
    ''' waybill has been created. The text reflects the object at call time, so locations added
    ''' afterwards need a new call.
    ''' </summary>
    Public Function CartaPorteXML() As String
        If Me.CartaPorte Is Nothing Then Return ""

        Dim CP As New XmlSerializer(GetType(CartaPorte30.CartaPorte))
        Dim mem As New StringWriter()
        Dim escritor As New XmlTextWriter(mem)
        ' Binding the cartaporte30 prefix to the CartaPorte30 namespace makes the serialized
        ' elements carry that prefix.
        Dim name As XmlSerializerNamespaces = New XmlSerializerNamespaces()

        name.Add("cartaporte30", "http://www.sat.gob.mx/CartaPorte30")
        ' Formatting.None writes no indentation or line breaks between elements.
        escritor.Formatting = System.Xml.Formatting.None
        CP.Serialize(escritor, Me.CartaPorte, name)

        Return mem.ToString

    End Function

    ''' <summary>
    ''' Creates Me.CartaPorte on the first call and reuses it afterwards. A second call therefore
    ''' overwrites header fields but keeps the existing Ubicaciones and TotalDistRec. TranspInternac
    ''' is compared case-insensitively with "si" and "no". Any other value enters neither branch and
    ''' leaves TranspInternac as it was.
    ''' </summary>
    Public Sub CreaCartaPorte(IdCCP As String, TranspInternac As String, RegimenAduanero As String, EntradaSalidaMerc As String, ViaEntradaSalida As String, PaisOrigenDestino As String, RegistroISTMO As String, UbicacionPoloOrigen As String, UbicacionPoloDestino As String)
        If Me.CartaPorte Is Nothing Then Me.CartaPorte = New CartaPorte30.CartaPorte()

        Me.CartaPorte.IdCCP = Ad(IdCCP)
        ' The customs fields are read only for international transport. If one of them is empty,
        ' its Specified flag is left as it was, except for RegimenAduanero, which is cleared.
        If TranspInternac.ToLower = "si" Then
            Me.CartaPorte.TranspInternac = CartaPorte30.CartaPorteTranspInternac.Sí
            If String.IsNullOrEmpty(RegimenAduanero) Then
                Me.CartaPorte.RegimenAduaneroSpecified = False
            Else
                Me.CartaPorte.RegimenAduaneroSpecified = True
                Me.CartaPorte.RegimenAduanero = RegimenAduanero
            End If
            If Not String.IsNullOrEmpty(EntradaSalidaMerc) Then
                Me.CartaPorte.EntradaSalidaMercSpecified = True
                ' Specified is set before the match. A value other than entrada or salida
                ' therefore still writes the element, with whatever EntradaSalidaMerc already
                ' held.
                If EntradaSalidaMerc.ToLower = "entrada" Then Me.CartaPorte.EntradaSalidaMerc = CartaPorte30.CartaPorteEntradaSalidaMerc.Entrada
                If EntradaSalidaMerc.ToLower = "salida" Then Me.CartaPorte.EntradaSalidaMerc = CartaPorte30.CartaPorteEntradaSalidaMerc.Salida
            End If
            If Not String.IsNullOrEmpty(ViaEntradaSalida) Then
                Me.CartaPorte.ViaEntradaSalidaSpecified = True
                ' The match is an exact string comparison. Codes 01 to 05 pass through unchanged,
                ' and any other non-empty code, such as "07" or "1", is stored as "01".
                Select Case ViaEntradaSalida
                    Case "01"
                        Me.CartaPorte.ViaEntradaSalida = "01"
                    Case "02"
                        Me.CartaPorte.ViaEntradaSalida = "02"
                    Case "03"
                        Me.CartaPorte.ViaEntradaSalida = "03"
                    Case "04"
                        Me.CartaPorte.ViaEntradaSalida = "04"
                    Case "05"
                        Me.CartaPorte.ViaEntradaSalida = "05"
                    Case Else
                        Me.CartaPorte.ViaEntradaSalida = "01"
                End Select
            End If
        End If
        ' The customs regime and the entry and exit fields are dropped for domestic transport.
        If TranspInternac.ToLower = "no" Then
            Me.CartaPorte.TranspInternac = CartaPorte30.CartaPorteTranspInternac.No
            Me.CartaPorte.RegimenAduaneroSpecified = False
            Me.CartaPorte.EntradaSalidaMercSpecified = False
            Me.CartaPorte.ViaEntradaSalidaSpecified = False
        End If

        ' PaisOrigenDestino is handled for both transport kinds, outside the TranspInternac
        ' branches.
        If Not String.IsNullOrEmpty(PaisOrigenDestino) Then
            Me.CartaPorte.PaisOrigenDestinoSpecified = True
            Me.CartaPorte.PaisOrigenDestino = PaisOrigenDestino
        Else
            Me.CartaPorte.PaisOrigenDestinoSpecified = False
        End If

        ' The two Polo locations are considered only when RegistroISTMO is non-empty. Otherwise
        ' their Specified flags stay untouched. CInt converts the text, so "1" gives 1, and
        ' non-numeric text raises an InvalidCastException.
        If String.IsNullOrEmpty(RegistroISTMO) Then
            Me.CartaPorte.RegistroISTMOSpecified = False
        Else
            Me.CartaPorte.RegistroISTMOSpecified = True
            Me.CartaPorte.RegistroISTMO = CInt(RegistroISTMO)
            If String.IsNullOrEmpty(UbicacionPoloOrigen) Then
                Me.CartaPorte.UbicacionPoloOrigenSpecified = False
            Else
                Me.CartaPorte.UbicacionPoloOrigenSpecified = True
                Me.CartaPorte.UbicacionPoloOrigen = UbicacionPoloOrigen
            End If
            If String.IsNullOrEmpty(UbicacionPoloDestino) Then
                Me.CartaPorte.UbicacionPoloDestinoSpecified = False
            Else
                Me.CartaPorte.UbicacionPoloDestinoSpecified = True
                Me.CartaPorte.UbicacionPoloDestino = UbicacionPoloDestino
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends one location to Me.CartaPorte.Ubicaciones and returns the new element.
    ''' CreaCartaPorte must have run first, because Me.CartaPorte is used without a Nothing check.
    ''' An empty optional string leaves a plain property unset and clears the flag of a Specified
    ''' one.
    ''' </summary>
    Public Function CartaPorteUbicaciones(TipoUbicacion As String, IdUbicacion As String, RFCRemitenteDestinatario As String, NombreRemitenteDestinatario As String, RegTrib As String, ResidenciaFiscal As String, NumEstacion As String, NombreEstacion As String, NavegacionTrafico As String, FechaHoraSalidaLlegada As Date, TipoEstacion As String, DistanciaRecorrida As Decimal) As CartaPorte30.CartaPorteUbicacion
        Dim Ind As Integer
        If Me.CartaPorte.Ubicaciones Is Nothing Then
            Ind = 0
        Else
            Ind = Me.CartaPorte.Ubicaciones.Length
        End If

        ' Same append pattern as the tax methods. Ind equals the old length and becomes the new
        ' last index, so the first call stores at 0 and the third at 2.
        ReDim Preserve Me.CartaPorte.Ubicaciones(Ind)

        Me.CartaPorte.Ubicaciones(Ind) = New CartaPorte30.CartaPorteUbicacion()
        ' Anything other than ORIGEN or DESTINO, including an empty string, falls back to Origen.
        ' TipoUbicacion must not be Nothing.
        Select Case TipoUbicacion.ToUpper
            Case "ORIGEN"
                Me.CartaPorte.Ubicaciones(Ind).TipoUbicacion = CartaPorte30.CartaPorteUbicacionTipoUbicacion.Origen
            Case "DESTINO"
                Me.CartaPorte.Ubicaciones(Ind).TipoUbicacion = CartaPorte30.CartaPorteUbicacionTipoUbicacion.Destino
            Case Else
                Me.CartaPorte.Ubicaciones(Ind).TipoUbicacion = CartaPorte30.CartaPorteUbicacionTipoUbicacion.Origen
        End Select
        If Not String.IsNullOrEmpty(IdUbicacion) Then Me.CartaPorte.Ubicaciones(Ind).IDUbicacion = IdUbicacion
        Me.CartaPorte.Ubicaciones(Ind).RFCRemitenteDestinatario = Ad(RFCRemitenteDestinatario)
        If Not String.IsNullOrEmpty(NombreRemitenteDestinatario) Then Me.CartaPorte.Ubicaciones(Ind).NombreRemitenteDestinatario = NombreRemitenteDestinatario
        If Not String.IsNullOrEmpty(RegTrib) Then Me.CartaPorte.Ubicaciones(Ind).NumRegIdTrib = RegTrib
        If Not String.IsNullOrEmpty(ResidenciaFiscal) Then
            Me.CartaPorte.Ubicaciones(Ind).ResidenciaFiscalSpecified = True
            Me.CartaPorte.Ubicaciones(Ind).ResidenciaFiscal = ResidenciaFiscal
        Else
            Me.CartaPorte.Ubicaciones(Ind).ResidenciaFiscalSpecified = False
        End If
        If Not String.IsNullOrEmpty(NumEstacion) Then
            Me.CartaPorte.Ubicaciones(Ind).NumEstacionSpecified = True
            Me.CartaPorte.Ubicaciones(Ind).NumEstacion = NumEstacion
        Else
            Me.CartaPorte.Ubicaciones(Ind).NumEstacionSpecified = False
        End If
        If Not String.IsNullOrEmpty(NombreEstacion) Then Me.CartaPorte.Ubicaciones(Ind).NombreEstacion = NombreEstacion
        ' As with EntradaSalidaMerc, a non-empty value other than altura or cabotaje
        ' (case-insensitive) still sets the flag without choosing a value.
        If Not String.IsNullOrEmpty(NavegacionTrafico) Then
            Me.CartaPorte.Ubicaciones(Ind).NavegacionTraficoSpecified = True
            If NavegacionTrafico.ToLower = "altura" Then Me.CartaPorte.Ubicaciones(Ind).NavegacionTrafico = CartaPorte30.CartaPorteUbicacionNavegacionTrafico.Altura
            If NavegacionTrafico.ToLower = "cabotaje" Then Me.CartaPorte.Ubicaciones(Ind).NavegacionTrafico = CartaPorte30.CartaPorteUbicacionNavegacionTrafico.Cabotaje
        Else
            Me.CartaPorte.Ubicaciones(Ind).NavegacionTraficoSpecified = False
        End If
        Me.CartaPorte.Ubicaciones(Ind).FechaHoraSalidaLlegada = Ad(FechaHoraSalidaLlegada)
        If Not String.IsNullOrEmpty(TipoEstacion) Then
            Me.CartaPorte.Ubicaciones(Ind).TipoEstacionSpecified = True
            ' Station types 01 to 03 map to their items, and any other non-empty code becomes
            ' Item01.
            Select Case TipoEstacion
                Case "01"
                    Me.CartaPorte.Ubicaciones(Ind).TipoEstacion = CartaPorte30.c_TipoEstacion.Item01
                Case "02"
                    Me.CartaPorte.Ubicaciones(Ind).TipoEstacion = CartaPorte30.c_TipoEstacion.Item02
                Case "03"
                    Me.CartaPorte.Ubicaciones(Ind).TipoEstacion = CartaPorte30.c_TipoEstacion.Item03
                Case Else
                    Me.CartaPorte.Ubicaciones(Ind).TipoEstacion = CartaPorte30.c_TipoEstacion.Item01
            End Select
        Else
            Me.CartaPorte.Ubicaciones(Ind).TipoEstacionSpecified = False
        End If
        ' Each positive distance is added to TotalDistRec, so the total grows by the same amount
        ' each time this is called. Zero or negative distances are not added, and TotalDistRec stays
        ' written while earlier locations have added to it.
        If DistanciaRecorrida > 0 Then
            Me.CartaPorte.TotalDistRecSpecified = True
            Me.CartaPorte.Ubicaciones(Ind).DistanciaRecorridaSpecified = True
            Me.CartaPorte.Ubicaciones(Ind).DistanciaRecorrida = DistanciaRecorrida
            ' Example: distances of 120.5 and then 80 leave TotalDistRec at 200.5. Neither
            ' CreaCartaPorte nor this method resets it, so it accumulates for as long as the same
            ' CartaPorte object lives.
            Me.CartaPorte.TotalDistRec += Me.CartaPorte.Ubicaciones(Ind).DistanciaRecorrida
        Else
            Me.CartaPorte.TotalDistRecSpecified = Me.CartaPorte.TotalDistRec > 0
            Me.CartaPorte.Ubicaciones(Ind).DistanciaRecorridaSpecified = False
        End If
        Return Me.CartaPorte.Ubicaciones(Ind)
    End Function
End Class

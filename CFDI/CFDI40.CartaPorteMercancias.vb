' Fills the goods section of the CartaPorte object held by this class: the section header, a
' growing list of goods items with their customs documents, tracking guides, transported
' quantities and weight details, and the road or sea transport blocks. The calls must come in
' order. CartaPorteMercancias creates Mercancias, which CartaPorteMercancia,
' CartaPorteAutotransporte and CartaPorteTransMaritimo read without creating it, and
' CartaPorteAutotransporte creates Autotransporte, which the vehicle, insurance and trailer
' methods need. CartaPorteMercancia returns the new item, and the per-item methods take that item
' as Concepto and attach children to it. Lists grow by one element per call through ReDim
' Preserve, and many optional values are written only when non-empty or above zero, with a
' matching Specified flag set to mark them present or absent. Both transport methods overwrite
' PesoBrutoTotal from the items already added, so they should run after the items.
Partial Public Class CFDI40

    ''' <summary>
    ''' Fills or updates the address of the location passed in. Concepto must not be Nothing, or
    ''' reading its Domicilio throws a NullReferenceException. Optional parts are written only when
    ''' non-empty, so a later call with an empty argument keeps the value set earlier.
    ''' </summary>
    Public Sub CartaPorteDomicilio(Concepto As CartaPorteUbicacion, Calle As String, NumExterior As String, NumInterior As String, Colonia As String, Localidad As String, Referencia As String, Municipio As String, Estado As String, Pais As String, CodigoPostal As String)
        ' The address object is created on first use only, so repeated calls for the same location
        ' edit one Domicilio rather than replacing it.
        If Concepto.Domicilio Is Nothing Then Concepto.Domicilio = New CartaPorteUbicacionDomicilio
        If Not String.IsNullOrEmpty(Calle) Then Concepto.Domicilio.Calle = Calle
        If Not String.IsNullOrEmpty(NumExterior) Then Concepto.Domicilio.NumeroExterior = NumExterior
        If Not String.IsNullOrEmpty(NumInterior) Then Concepto.Domicilio.NumeroInterior = NumInterior
        If Not String.IsNullOrEmpty(Colonia) Then Concepto.Domicilio.Colonia = Colonia
        If Not String.IsNullOrEmpty(Localidad) Then Concepto.Domicilio.Localidad = Localidad
        If Not String.IsNullOrEmpty(Referencia) Then Concepto.Domicilio.Referencia = Referencia
        If Not String.IsNullOrEmpty(Municipio) Then Concepto.Domicilio.Municipio = Municipio
        ' These three are assigned on every call through Ad, even for empty input, unlike the
        ' optional parts above that are skipped when empty.
        Concepto.Domicilio.Estado = Ad(Estado)
        Concepto.Domicilio.Pais = Ad(Pais)
        Concepto.Domicilio.CodigoPostal = Ad(CodigoPostal)
    End Sub
    ''' <summary>
    ''' Sets the section header. It must run before CartaPorteMercancia, CartaPorteAutotransporte or
    ''' CartaPorteTransMaritimo, because those read Me.CartaPorte.Mercancias without creating it.
    ''' Calling it again keeps the existing object and its items and rewrites only these header
    ''' values.
    ''' </summary>
    Public Sub CartaPorteMercancias(UnidadPeso As String, PesoNetoTotal As Decimal, CargoPorTasacion As Decimal, LogisticaInversaRecoleccionDevolucion As String)
        If Me.CartaPorte.Mercancias Is Nothing Then Me.CartaPorte.Mercancias = New CartaPorteMercancias

        Me.CartaPorte.Mercancias.UnidadPeso = Ad(UnidadPeso)
        ' A weight of zero or less only clears the flag. The PesoNetoTotal field is written only
        ' in the positive branch, so a value stored by an earlier call stays in the field.
        If PesoNetoTotal > 0 Then
            Me.CartaPorte.Mercancias.PesoNetoTotalSpecified = True
            Me.CartaPorte.Mercancias.PesoNetoTotal = PesoNetoTotal
        Else
            Me.CartaPorte.Mercancias.PesoNetoTotalSpecified = False
        End If
        ' Same rule as the weight: only a positive charge is stored and flagged, and zero or a
        ' negative value only clears the flag.
        If CargoPorTasacion > 0 Then
            Me.CartaPorte.Mercancias.CargoPorTasacionSpecified = True
            Me.CartaPorte.Mercancias.CargoPorTasacion = CargoPorTasacion
        Else
            Me.CartaPorte.Mercancias.CargoPorTasacionSpecified = False
        End If
        ' An empty or Nothing argument marks the field absent. Any non-empty text is stored as
        ' given, with no check here.
        If String.IsNullOrEmpty(LogisticaInversaRecoleccionDevolucion) Then
            Me.CartaPorte.Mercancias.LogisticaInversaRecoleccionDevolucionSpecified = False
        Else
            Me.CartaPorte.Mercancias.LogisticaInversaRecoleccionDevolucionSpecified = True
            Me.CartaPorte.Mercancias.LogisticaInversaRecoleccionDevolucion = LogisticaInversaRecoleccionDevolucion
        End If
    End Sub
    ''' <summary>
    ''' Appends one goods item to Mercancias.Mercancia and returns it, so the caller can pass it as
    ''' Concepto to the per-item methods for customs documents, guides, transported quantities and
    ''' weight detail. Mercancias must already exist from CartaPorteMercancias. Required fields go
    ''' through Ad or Val2 on every call, and optional strings are set only when non-empty.
    ''' </summary>
    Public Function CartaPorteMercancia(BienesTransp As String, ClaveSTCC As String, Descripcion As String, Cantidad As Decimal, ClaveUnidad As String, Unidad As String, Dimensiones As String, MaterialPeligroso As String, CveMaterialPeligroso As String, Embalaje As String, DescripEmbalaje As String, SectorCOFEPRIS As String, NombreIngredienteActivo As String, NomQuimico As String, DenominacionGenericaProd As String, DenominacionDistintivaProd As String, Fabricante As String, FechaCaducidad As String, LoteMedicamento As String, FormaFarmaceutica As String, CondicionesEspTransp As String, RegistroSanitarioFolioAutorizacion As String, PermisoImportacion As String, FolioImpoVUCEM As String, NumCAS As String, RazonSocialEmpImp As String, NumRegSanPlagCOFEPRIS As String, DatosFabricante As String, DatosFormulador As String, DatosMaquilador As String, UsoAutorizado As String, PesoEnKg As Decimal, ValorMercancia As Decimal, Moneda As String, FraccionArancelaria As String, UUIDComercioExt As String, TipoMateria As String, DescripcionMateria As String) As CartaPorteMercanciasMercancia
        Dim Len As Integer
        ' Len is both the current count and the index of the new slot. With 2 items, Len is 2,
        ' ReDim Preserve to upper bound 2 gives 3 elements, and the new item lands at index 2.
        ' With no array yet, Len is 0 and a one-element array is created.
        If Me.CartaPorte.Mercancias.Mercancia Is Nothing Then Len = 0 Else Len = Me.CartaPorte.Mercancias.Mercancia.Length
        ReDim Preserve Me.CartaPorte.Mercancias.Mercancia(Len)
        ' The slot added by ReDim Preserve has to hold a new item before any of its fields can be
        ' written.
        Me.CartaPorte.Mercancias.Mercancia(Len) = New CartaPorteMercanciasMercancia

        Me.CartaPorte.Mercancias.Mercancia(Len).BienesTransp = Ad(BienesTransp)
        If Not String.IsNullOrEmpty(ClaveSTCC) Then Me.CartaPorte.Mercancias.Mercancia(Len).ClaveSTCC = ClaveSTCC
        Me.CartaPorte.Mercancias.Mercancia(Len).Descripcion = Ad(Descripcion)
        Me.CartaPorte.Mercancias.Mercancia(Len).Cantidad = Val2(Cantidad)
        Me.CartaPorte.Mercancias.Mercancia(Len).ClaveUnidad = Ad(ClaveUnidad)
        If Not String.IsNullOrEmpty(Unidad) Then Me.CartaPorte.Mercancias.Mercancia(Len).Unidad = Unidad
        If Not String.IsNullOrEmpty(Dimensiones) Then Me.CartaPorte.Mercancias.Mercancia(Len).Dimensiones = Dimensiones
        ' This field and the flagged fields below follow one rule. Empty or Nothing clears the
        ' flag, and any text sets the flag and is stored.
        If Not String.IsNullOrEmpty(MaterialPeligroso) Then
            Me.CartaPorte.Mercancias.Mercancia(Len).MaterialPeligrosoSpecified = True
            ' ToUpper makes "si", "Si" and "SI" all map to Sí. Any other non-empty text, such as
            ' "No" or "x", maps to No. An accented input upper-cases to a string different from
            ' "SI", so it also maps to No.
            If MaterialPeligroso.ToUpper = "SI" Then Me.CartaPorte.Mercancias.Mercancia(Len).MaterialPeligroso = CartaPorteMercanciasMercanciaMaterialPeligroso.Sí Else Me.CartaPorte.Mercancias.Mercancia(Len).MaterialPeligroso = CartaPorteMercanciasMercanciaMaterialPeligroso.No
        Else
            Me.CartaPorte.Mercancias.Mercancia(Len).MaterialPeligrosoSpecified = False
        End If
        If Not String.IsNullOrEmpty(CveMaterialPeligroso) Then
            Me.CartaPorte.Mercancias.Mercancia(Len).CveMaterialPeligrosoSpecified = True
            Me.CartaPorte.Mercancias.Mercancia(Len).CveMaterialPeligroso = CveMaterialPeligroso
        Else
            Me.CartaPorte.Mercancias.Mercancia(Len).CveMaterialPeligrosoSpecified = False
        End If
        If Not String.IsNullOrEmpty(Embalaje) Then
            Me.CartaPorte.Mercancias.Mercancia(Len).EmbalajeSpecified = True
            Me.CartaPorte.Mercancias.Mercancia(Len).Embalaje = Embalaje
        Else
            Me.CartaPorte.Mercancias.Mercancia(Len).EmbalajeSpecified = False
        End If
        If Not String.IsNullOrEmpty(DescripEmbalaje) Then Me.CartaPorte.Mercancias.Mercancia(Len).DescripEmbalaje = DescripEmbalaje

        If Not String.IsNullOrEmpty(SectorCOFEPRIS) Then
            Me.CartaPorte.Mercancias.Mercancia(Len).SectorCOFEPRISSpecified = True
            Me.CartaPorte.Mercancias.Mercancia(Len).SectorCOFEPRIS = SectorCOFEPRIS
        Else
            Me.CartaPorte.Mercancias.Mercancia(Len).SectorCOFEPRISSpecified = False
        End If

        If Not String.IsNullOrEmpty(NombreIngredienteActivo) Then Me.CartaPorte.Mercancias.Mercancia(Len).NombreIngredienteActivo = NombreIngredienteActivo
        If Not String.IsNullOrEmpty(NomQuimico) Then Me.CartaPorte.Mercancias.Mercancia(Len).NomQuimico = NomQuimico
        If Not String.IsNullOrEmpty(DenominacionGenericaProd) Then Me.CartaPorte.Mercancias.Mercancia(Len).DenominacionGenericaProd = DenominacionGenericaProd
        If Not String.IsNullOrEmpty(DenominacionDistintivaProd) Then Me.CartaPorte.Mercancias.Mercancia(Len).DenominacionDistintivaProd = DenominacionDistintivaProd
        If Not String.IsNullOrEmpty(Fabricante) Then Me.CartaPorte.Mercancias.Mercancia(Len).Fabricante = Fabricante

        ' FechaCaducidad is stored as the text passed in; no date parsing happens here.
        If Not String.IsNullOrEmpty(FechaCaducidad) Then
            Me.CartaPorte.Mercancias.Mercancia(Len).FechaCaducidadSpecified = True
            Me.CartaPorte.Mercancias.Mercancia(Len).FechaCaducidad = FechaCaducidad
        Else
            Me.CartaPorte.Mercancias.Mercancia(Len).FechaCaducidadSpecified = False
        End If

        If Not String.IsNullOrEmpty(LoteMedicamento) Then Me.CartaPorte.Mercancias.Mercancia(Len).LoteMedicamento = LoteMedicamento

        If Not String.IsNullOrEmpty(FormaFarmaceutica) Then
            Me.CartaPorte.Mercancias.Mercancia(Len).FormaFarmaceuticaSpecified = True
            Me.CartaPorte.Mercancias.Mercancia(Len).FormaFarmaceutica = FormaFarmaceutica
        Else
            Me.CartaPorte.Mercancias.Mercancia(Len).FormaFarmaceuticaSpecified = False
        End If
        If Not String.IsNullOrEmpty(CondicionesEspTransp) Then
            Me.CartaPorte.Mercancias.Mercancia(Len).CondicionesEspTranspSpecified = True
            Me.CartaPorte.Mercancias.Mercancia(Len).CondicionesEspTransp = CondicionesEspTransp
        Else
            Me.CartaPorte.Mercancias.Mercancia(Len).CondicionesEspTranspSpecified = False
        End If
        If Not String.IsNullOrEmpty(RegistroSanitarioFolioAutorizacion) Then Me.CartaPorte.Mercancias.Mercancia(Len).RegistroSanitarioFolioAutorizacion = RegistroSanitarioFolioAutorizacion

        If Not String.IsNullOrEmpty(PermisoImportacion) Then Me.CartaPorte.Mercancias.Mercancia(Len).PermisoImportacion = PermisoImportacion
        If Not String.IsNullOrEmpty(FolioImpoVUCEM) Then Me.CartaPorte.Mercancias.Mercancia(Len).FolioImpoVUCEM = FolioImpoVUCEM
        If Not String.IsNullOrEmpty(NumCAS) Then Me.CartaPorte.Mercancias.Mercancia(Len).NumCAS = NumCAS
        If Not String.IsNullOrEmpty(RazonSocialEmpImp) Then Me.CartaPorte.Mercancias.Mercancia(Len).RazonSocialEmpImp = RazonSocialEmpImp
        If Not String.IsNullOrEmpty(NumRegSanPlagCOFEPRIS) Then Me.CartaPorte.Mercancias.Mercancia(Len).NumRegSanPlagCOFEPRIS = NumRegSanPlagCOFEPRIS
        If Not String.IsNullOrEmpty(DatosFabricante) Then Me.CartaPorte.Mercancias.Mercancia(Len).DatosFabricante = DatosFabricante
        If Not String.IsNullOrEmpty(DatosFormulador) Then Me.CartaPorte.Mercancias.Mercancia(Len).DatosFormulador = DatosFormulador
        If Not String.IsNullOrEmpty(DatosMaquilador) Then Me.CartaPorte.Mercancias.Mercancia(Len).DatosMaquilador = DatosMaquilador

        If Not String.IsNullOrEmpty(UsoAutorizado) Then Me.CartaPorte.Mercancias.Mercancia(Len).UsoAutorizado = UsoAutorizado
        ' PesoEnKg is stored on every call, even when zero or negative, and has no Specified flag.
        ' CartaPorteAutotransporte sums this field into PesoBrutoTotal.
        Me.CartaPorte.Mercancias.Mercancia(Len).PesoEnKg = PesoEnKg

        ' Only a positive value counts as given; 0 leaves ValorMercancia unspecified.
        If ValorMercancia > 0 Then
            Me.CartaPorte.Mercancias.Mercancia(Len).ValorMercanciaSpecified = True
            Me.CartaPorte.Mercancias.Mercancia(Len).ValorMercancia = ValorMercancia
        Else
            Me.CartaPorte.Mercancias.Mercancia(Len).ValorMercanciaSpecified = False
        End If
        If Not String.IsNullOrEmpty(Moneda) Then
            Me.CartaPorte.Mercancias.Mercancia(Len).MonedaSpecified = True
            Me.CartaPorte.Mercancias.Mercancia(Len).Moneda = Moneda
        Else
            Me.CartaPorte.Mercancias.Mercancia(Len).MonedaSpecified = False
        End If
        If Not String.IsNullOrEmpty(FraccionArancelaria) Then
            Me.CartaPorte.Mercancias.Mercancia(Len).FraccionArancelariaSpecified = True
            Me.CartaPorte.Mercancias.Mercancia(Len).FraccionArancelaria = FraccionArancelaria
        Else
            Me.CartaPorte.Mercancias.Mercancia(Len).FraccionArancelariaSpecified = False
        End If
        If Not String.IsNullOrEmpty(UUIDComercioExt) Then Me.CartaPorte.Mercancias.Mercancia(Len).UUIDComercioExt = UUIDComercioExt
        If Not String.IsNullOrEmpty(TipoMateria) Then
            Me.CartaPorte.Mercancias.Mercancia(Len).TipoMateriaSpecified = True
            Me.CartaPorte.Mercancias.Mercancia(Len).TipoMateria = TipoMateria
        Else
            Me.CartaPorte.Mercancias.Mercancia(Len).TipoMateriaSpecified = False
        End If

        If Not String.IsNullOrEmpty(DescripcionMateria) Then Me.CartaPorte.Mercancias.Mercancia(Len).DescripcionMateria = DescripcionMateria

        ' Adding a goods item keeps PesoNetoTotal and CargoPorTasacion set earlier by
        ' CartaPorteMercancias: each is written while it is above zero.
        Me.CartaPorte.Mercancias.PesoNetoTotalSpecified = Me.CartaPorte.Mercancias.PesoNetoTotal > 0
        Me.CartaPorte.Mercancias.CargoPorTasacionSpecified = Me.CartaPorte.Mercancias.CargoPorTasacion > 0

        ' Incremented once per call, so it rises by one for each item appended here, starting from
        ' whatever value the field already holds.
        Me.CartaPorte.Mercancias.NumTotalMercancias += 1

        ' Returns the element at index Len, which is the item just filled.
        Return Me.CartaPorte.Mercancias.Mercancia(Len)
    End Function
    ''' <summary>
    ''' Appends one customs document to the given item, growing its DocumentacionAduanera array by
    ''' one in the same way goods items are appended. TipoDocumento is assigned on every call, and
    ''' the other three are written only when non-empty. Concepto is the item returned by
    ''' CartaPorteMercancia.
    ''' </summary>
    Public Sub CartaPorteMercanciaDocumentacionAduanera(Concepto As CartaPorteMercanciasMercancia, TipoDocumento As String, NumPedimento As String, IdentDocAduanero As String, RFCImpo As String)
        Dim Len As Integer
        If Concepto.DocumentacionAduanera Is Nothing Then Len = 0 Else Len = Concepto.DocumentacionAduanera.Length
        ReDim Preserve Concepto.DocumentacionAduanera(Len)
        Concepto.DocumentacionAduanera(Len) = New CartaPorteMercanciasMercanciaDocumentacionAduanera

        Concepto.DocumentacionAduanera(Len).TipoDocumento = Ad(TipoDocumento)
        If Not String.IsNullOrEmpty(NumPedimento) Then Concepto.DocumentacionAduanera(Len).NumPedimento = NumPedimento
        If Not String.IsNullOrEmpty(IdentDocAduanero) Then Concepto.DocumentacionAduanera(Len).IdentDocAduanero = IdentDocAduanero
        If Not String.IsNullOrEmpty(RFCImpo) Then Concepto.DocumentacionAduanera(Len).RFCImpo = RFCImpo
    End Sub
    ''' <summary>
    ''' Appends one tracking guide to the given item. All three fields are assigned on every call
    ''' through Ad and Val2, with no emptiness check.
    ''' </summary>
    Public Sub CartaPorteMercanciaGuiasIdentifiacion(Concepto As CartaPorteMercanciasMercancia, NumeroGuiaIdentificacion As String, DescripGuiaIdentificacion As String, PesoGuiaIdentificacion As Decimal)
        Dim Len As Integer
        If Concepto.GuiasIdentificacion Is Nothing Then Len = 0 Else Len = Concepto.GuiasIdentificacion.Length
        ReDim Preserve Concepto.GuiasIdentificacion(Len)
        Concepto.GuiasIdentificacion(Len) = New CartaPorteMercanciasMercanciaGuiasIdentificacion

        Concepto.GuiasIdentificacion(Len).NumeroGuiaIdentificacion = Ad(NumeroGuiaIdentificacion)
        Concepto.GuiasIdentificacion(Len).DescripGuiaIdentificacion = Ad(DescripGuiaIdentificacion)
        Concepto.GuiasIdentificacion(Len).PesoGuiaIdentificacion = Val2(PesoGuiaIdentificacion)
    End Sub
    ''' <summary>
    ''' Appends one transported-quantity entry to the given item. Cantidad, IDOrigen and IDDestino
    ''' are assigned on every call with no emptiness check.
    ''' </summary>
    Public Sub CartaPorteMercanciaCantTrans(Concepto As CartaPorteMercanciasMercancia, Cantidad As Decimal, IDOrigen As String, IDDestino As String, CvesTransporte As Integer)
        Dim Len As Integer
        If Concepto.CantidadTransporta Is Nothing Then Len = 0 Else Len = Concepto.CantidadTransporta.Length
        ReDim Preserve Concepto.CantidadTransporta(Len)
        Concepto.CantidadTransporta(Len) = New CartaPorteMercanciasMercanciaCantidadTransporta

        Concepto.CantidadTransporta(Len).Cantidad = Val2(Cantidad)
        Concepto.CantidadTransporta(Len).IDOrigen = Ad(IDOrigen)
        Concepto.CantidadTransporta(Len).IDDestino = Ad(IDDestino)
        ' Only the integers 1 to 5 select a transport key, mapped to Item01 to Item05; for
        ' example, 3 gives Item03. Any other number, including 0 or 6, leaves CvesTransporte
        ' unspecified.
        Select Case CvesTransporte
            Case 1
                Concepto.CantidadTransporta(Len).CvesTransporteSpecified = True
                Concepto.CantidadTransporta(Len).CvesTransporte = c_CveTransporte.Item01
            Case 2
                Concepto.CantidadTransporta(Len).CvesTransporteSpecified = True
                Concepto.CantidadTransporta(Len).CvesTransporte = c_CveTransporte.Item02
            Case 3
                Concepto.CantidadTransporta(Len).CvesTransporteSpecified = True
                Concepto.CantidadTransporta(Len).CvesTransporte = c_CveTransporte.Item03
            Case 4
                Concepto.CantidadTransporta(Len).CvesTransporteSpecified = True
                Concepto.CantidadTransporta(Len).CvesTransporte = c_CveTransporte.Item04
            Case 5
                Concepto.CantidadTransporta(Len).CvesTransporteSpecified = True
                Concepto.CantidadTransporta(Len).CvesTransporte = c_CveTransporte.Item05
            Case Else
                Concepto.CantidadTransporta(Len).CvesTransporteSpecified = False
        End Select
    End Sub
    ''' <summary>
    ''' Sets the weight detail of the given item, creating DetalleMercancia on the first call and
    ''' overwriting its values on later calls. CartaPorteTransMaritimo reads PesoBruto from this
    ''' object for every item, so each item needs this call before that method runs.
    ''' </summary>
    Public Sub CartaPorteMercanciaDetMercancia(Concepto As CartaPorteMercanciasMercancia, UnidadPesoMerc As String, PesoBruto As Decimal, PesoNeto As Decimal, PesoTara As Decimal, NumPiezas As Integer)
        If Concepto.DetalleMercancia Is Nothing Then Concepto.DetalleMercancia = New CartaPorteMercanciasMercanciaDetalleMercancia

        ' The unit and all three weights are assigned on every call, with no check here that gross
        ' equals net plus tare.
        Concepto.DetalleMercancia.UnidadPesoMerc = Ad(UnidadPesoMerc)
        Concepto.DetalleMercancia.PesoBruto = Val2(PesoBruto)
        Concepto.DetalleMercancia.PesoNeto = Val2(PesoNeto)
        Concepto.DetalleMercancia.PesoTara = Val2(PesoTara)
        ' A piece count of 0 or less marks NumPiezas as absent.
        If NumPiezas > 0 Then
            Concepto.DetalleMercancia.NumPiezasSpecified = True
            Concepto.DetalleMercancia.NumPiezas = NumPiezas
        Else
            Concepto.DetalleMercancia.NumPiezasSpecified = False
        End If
    End Sub
    ''' <summary>
    ''' Creates or reuses the road transport block and stores the permit fields; Mercancias must
    ''' already exist. It also rewrites PesoBrutoTotal, which CartaPorteTransMaritimo writes too
    ''' from a different source, so whichever of the two runs last decides the total.
    ''' </summary>
    Public Sub CartaPorteAutotransporte(PermSCT As String, NumPermisoSCT As String)
        If Me.CartaPorte.Mercancias.Autotransporte Is Nothing Then Me.CartaPorte.Mercancias.Autotransporte = New CartaPorteMercanciasAutotransporte

        Me.CartaPorte.Mercancias.Autotransporte.PermSCT = Ad(PermSCT)
        Me.CartaPorte.Mercancias.Autotransporte.NumPermisoSCT = Ad(NumPermisoSCT)

        ' PesoBrutoTotal becomes the sum of PesoEnKg of the items added so far. For example, items
        ' of 120.5 and 30 kg give 150.5, however often this is called. Items added after this call
        ' are not counted.
        Me.CartaPorte.Mercancias.PesoBrutoTotal = 0
        ' With no items the loop is skipped and the total stays 0.
        If Not Me.CartaPorte.Mercancias.Mercancia Is Nothing Then
            For Fila = 0 To Me.CartaPorte.Mercancias.Mercancia.Length - 1
                Me.CartaPorte.Mercancias.PesoBrutoTotal += Me.CartaPorte.Mercancias.Mercancia(Fila).PesoEnKg
            Next
        End If
    End Sub
    ''' <summary>
    ''' Sets vehicle identification. Autotransporte must already exist from
    ''' CartaPorteAutotransporte, or reading IdentificacionVehicular throws a
    ''' NullReferenceException. A second call overwrites the same object, and AnioModeloVM is stored
    ''' as given with no range check.
    ''' </summary>
    Public Sub CartaPorteAutotransporteIDVehicular(ConfigVehicular As String, PesoBrutoVehicular As Decimal, PlacaVM As String, AnioModeloVM As Integer)
        If Me.CartaPorte.Mercancias.Autotransporte.IdentificacionVehicular Is Nothing Then Me.CartaPorte.Mercancias.Autotransporte.IdentificacionVehicular = New CartaPorteMercanciasAutotransporteIdentificacionVehicular

        Me.CartaPorte.Mercancias.Autotransporte.IdentificacionVehicular.ConfigVehicular = Ad(ConfigVehicular)
        Me.CartaPorte.Mercancias.Autotransporte.IdentificacionVehicular.PesoBrutoVehicular = Val2(PesoBrutoVehicular)
        Me.CartaPorte.Mercancias.Autotransporte.IdentificacionVehicular.PlacaVM = Ad(PlacaVM)
        Me.CartaPorte.Mercancias.Autotransporte.IdentificacionVehicular.AnioModeloVM = AnioModeloVM
    End Sub
    ''' <summary>
    ''' Needs Autotransporte from CartaPorteAutotransporte. The civil liability insurer and policy
    ''' are assigned on every call. Environmental and cargo insurance are set only when non-empty,
    ''' and PrimaSeguro only when positive.
    ''' </summary>
    Public Sub CartaPorteAutotransporteSeguros(AseguraRespCivil As String, PolizaRespCivil As String, AseguraMedAmbiente As String, PolizaMedAmbiente As String, AseguraCarga As String, PolizaCarga As String, PrimaSeguro As Decimal)
        If Me.CartaPorte.Mercancias.Autotransporte.Seguros Is Nothing Then Me.CartaPorte.Mercancias.Autotransporte.Seguros = New CartaPorteMercanciasAutotransporteSeguros

        Me.CartaPorte.Mercancias.Autotransporte.Seguros.AseguraRespCivil = Ad(AseguraRespCivil)
        Me.CartaPorte.Mercancias.Autotransporte.Seguros.PolizaRespCivil = Ad(PolizaRespCivil)
        If Not String.IsNullOrEmpty(AseguraMedAmbiente) Then Me.CartaPorte.Mercancias.Autotransporte.Seguros.AseguraMedAmbiente = AseguraMedAmbiente
        If Not String.IsNullOrEmpty(PolizaMedAmbiente) Then Me.CartaPorte.Mercancias.Autotransporte.Seguros.PolizaMedAmbiente = PolizaMedAmbiente
        If Not String.IsNullOrEmpty(AseguraCarga) Then Me.CartaPorte.Mercancias.Autotransporte.Seguros.AseguraCarga = AseguraCarga
        If Not String.IsNullOrEmpty(PolizaCarga) Then Me.CartaPorte.Mercancias.Autotransporte.Seguros.PolizaCarga = PolizaCarga
        If PrimaSeguro > 0 Then
            Me.CartaPorte.Mercancias.Autotransporte.Seguros.PrimaSeguroSpecified = True
            Me.CartaPorte.Mercancias.Autotransporte.Seguros.PrimaSeguro = PrimaSeguro
        Else
            Me.CartaPorte.Mercancias.Autotransporte.Seguros.PrimaSeguroSpecified = False
        End If
    End Sub
    ''' <summary>
    ''' Appends one trailer per call to Autotransporte.Remolques, growing the array by one as with
    ''' goods items. Autotransporte must already exist, or reading Remolques throws a
    ''' NullReferenceException.
    ''' </summary>
    Public Sub CartaPorteAutotransporteRemolques(SubTipoRem As String, Placa As String)
        Dim Len As Integer
        If Me.CartaPorte.Mercancias.Autotransporte.Remolques Is Nothing Then Len = 0 Else Len = Me.CartaPorte.Mercancias.Autotransporte.Remolques.Length
        ReDim Preserve Me.CartaPorte.Mercancias.Autotransporte.Remolques(Len)
        Me.CartaPorte.Mercancias.Autotransporte.Remolques(Len) = New CartaPorteMercanciasAutotransporteRemolque

        Me.CartaPorte.Mercancias.Autotransporte.Remolques(Len).SubTipoRem = Ad(SubTipoRem)
        Me.CartaPorte.Mercancias.Autotransporte.Remolques(Len).Placa = Ad(Placa)
    End Sub
    ''' <summary>
    ''' Creates or reuses the sea transport block and fills it; Mercancias must already exist.
    ''' Required vessel and agent fields are assigned on every call through Ad or Val2. Optional
    ''' fields are written only when non-empty or, for numbers, above zero, and their Specified
    ''' flags are kept in step.
    ''' </summary>
    Public Sub CartaPorteTransMaritimo(PermSCT As String, NumPermisoSCT As String, NombreAseg As String, NumPolizaSeguro As String, TipoEmbarcacion As String, Matricula As String, NumeroOMI As String, AnioEmbarcacion As Integer, NombreEmbarc As String, NacionalidadEmbarc As String, UnidadesDeArqBruto As Decimal, TipoCarga As String, Eslora As Decimal, Manga As Decimal, Calado As Decimal, Puntal As Decimal, LineaNaviera As String, NombreAgenteNaviero As String, NumAutorizacionNaviero As String, NumViaje As String, NumConocEmbarc As String, PermisoTempNavegacion As String)
        If Me.CartaPorte.Mercancias.TransporteMaritimo Is Nothing Then Me.CartaPorte.Mercancias.TransporteMaritimo = New CartaPorteMercanciasTransporteMaritimo

        ' PermSCT has a Specified flag, while NumPermisoSCT beside it is a plain optional string
        ' set only when non-empty.
        If Not String.IsNullOrEmpty(PermSCT) Then
            Me.CartaPorte.Mercancias.TransporteMaritimo.PermSCTSpecified = True
            Me.CartaPorte.Mercancias.TransporteMaritimo.PermSCT = PermSCT
        Else
            Me.CartaPorte.Mercancias.TransporteMaritimo.PermSCTSpecified = False
        End If
        If Not String.IsNullOrEmpty(NumPermisoSCT) Then Me.CartaPorte.Mercancias.TransporteMaritimo.NumPermisoSCT = NumPermisoSCT
        If Not String.IsNullOrEmpty(NombreAseg) Then Me.CartaPorte.Mercancias.TransporteMaritimo.NombreAseg = NombreAseg
        If Not String.IsNullOrEmpty(NumPolizaSeguro) Then Me.CartaPorte.Mercancias.TransporteMaritimo.NumPolizaSeguro = NumPolizaSeguro
        Me.CartaPorte.Mercancias.TransporteMaritimo.TipoEmbarcacion = Ad(TipoEmbarcacion)
        Me.CartaPorte.Mercancias.TransporteMaritimo.Matricula = Ad(Matricula)
        Me.CartaPorte.Mercancias.TransporteMaritimo.NumeroOMI = Ad(NumeroOMI)
        ' A year of 0 or less leaves AnioEmbarcacion unspecified.
        If AnioEmbarcacion > 0 Then
            Me.CartaPorte.Mercancias.TransporteMaritimo.AnioEmbarcacionSpecified = True
            Me.CartaPorte.Mercancias.TransporteMaritimo.AnioEmbarcacion = AnioEmbarcacion
        Else
            Me.CartaPorte.Mercancias.TransporteMaritimo.AnioEmbarcacionSpecified = False
        End If
        If Not String.IsNullOrEmpty(NombreEmbarc) Then Me.CartaPorte.Mercancias.TransporteMaritimo.NombreEmbarc = NombreEmbarc
        Me.CartaPorte.Mercancias.TransporteMaritimo.NacionalidadEmbarc = Ad(NacionalidadEmbarc)
        Me.CartaPorte.Mercancias.TransporteMaritimo.UnidadesDeArqBruto = Val2(UnidadesDeArqBruto)
        Me.CartaPorte.Mercancias.TransporteMaritimo.TipoCarga = Ad(TipoCarga)
        ' Each of Eslora, Manga, Calado and Puntal is tested through Val2. When that result is
        ' above zero, the argument as passed is stored and its flag set; otherwise only the flag
        ' is cleared.
        If Val2(Eslora) > 0 Then
            Me.CartaPorte.Mercancias.TransporteMaritimo.EsloraSpecified = True
            Me.CartaPorte.Mercancias.TransporteMaritimo.Eslora = Eslora
        Else
            Me.CartaPorte.Mercancias.TransporteMaritimo.EsloraSpecified = False
        End If
        If Val2(Manga) > 0 Then
            Me.CartaPorte.Mercancias.TransporteMaritimo.MangaSpecified = True
            Me.CartaPorte.Mercancias.TransporteMaritimo.Manga = Manga
        Else
            Me.CartaPorte.Mercancias.TransporteMaritimo.MangaSpecified = False
        End If
        If Val2(Calado) > 0 Then
            Me.CartaPorte.Mercancias.TransporteMaritimo.CaladoSpecified = True
            Me.CartaPorte.Mercancias.TransporteMaritimo.Calado = Calado
        Else
            Me.CartaPorte.Mercancias.TransporteMaritimo.CaladoSpecified = False
        End If
        If Val2(Puntal) > 0 Then
            Me.CartaPorte.Mercancias.TransporteMaritimo.PuntalSpecified = True
            Me.CartaPorte.Mercancias.TransporteMaritimo.Puntal = Puntal
        Else
            Me.CartaPorte.Mercancias.TransporteMaritimo.PuntalSpecified = False
        End If
        If Not String.IsNullOrEmpty(LineaNaviera) Then Me.CartaPorte.Mercancias.TransporteMaritimo.LineaNaviera = LineaNaviera
        Me.CartaPorte.Mercancias.TransporteMaritimo.NombreAgenteNaviero = Ad(NombreAgenteNaviero)
        Me.CartaPorte.Mercancias.TransporteMaritimo.NumAutorizacionNaviero = Ad(NumAutorizacionNaviero)
        If Not String.IsNullOrEmpty(NumViaje) Then Me.CartaPorte.Mercancias.TransporteMaritimo.NumViaje = NumViaje
        If Not String.IsNullOrEmpty(NumConocEmbarc) Then Me.CartaPorte.Mercancias.TransporteMaritimo.NumConocEmbarc = NumConocEmbarc
        If Not String.IsNullOrEmpty(PermisoTempNavegacion) Then Me.CartaPorte.Mercancias.TransporteMaritimo.PermisoTempNavegacion = PermisoTempNavegacion

        ' PesoBrutoTotal becomes the sum of the gross weights of the items added before this call.
        ' For example, items with PesoBruto 500 and 250.5 give 750.5.
        Me.CartaPorte.Mercancias.PesoBrutoTotal = 0
        ' Unlike CartaPorteAutotransporte, this sums DetalleMercancia.PesoBruto rather than
        ' PesoEnKg. Every item must already have DetalleMercancia from
        ' CartaPorteMercanciaDetMercancia, or the read throws a NullReferenceException. With no
        ' items the total stays 0.
        If Not Me.CartaPorte.Mercancias.Mercancia Is Nothing Then
            Dim Fila As Integer = 0
            Do Until Fila > Me.CartaPorte.Mercancias.Mercancia.Length - 1
                Me.CartaPorte.Mercancias.PesoBrutoTotal += Me.CartaPorte.Mercancias.Mercancia(Fila).DetalleMercancia.PesoBruto
                Fila += 1
            Loop
        End If
    End Sub
End Class

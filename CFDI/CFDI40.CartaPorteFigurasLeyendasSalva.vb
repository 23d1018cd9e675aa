Imports CFDI.Ope

Partial Public Class CFDI40



    ''' <summary>
    ''' Permite inicializa el Objeto Carta Porte, Mercancia, TransporteMaritimo y Contenedor
    ''' </summary>
    ''' <param name="TipoContenedor">Obligatorio del Catalogo. Atributo requerido para expresar el tipo de contenedor. catCartaPorte:c_TipoContenedor</param>
    ''' <param name="MatriculaContenedor">Opcional Matricula del Contenedor</param>
    ''' <param name="NumPrecinto">Opcional NumPrecinto del Contenedor</param>
    ''' <param name="IdCCPRelacionado">Opcional Identificador alfanumérico único de la Carta Porte relacionado con el contenedor</param>
    ''' <param name="PlacaVMCCP">Opcional Placa de la VM de la CartaPorte relacionada al contenedor</param>
    ''' <param name="FechaCertificacionCCP">Opcional Fecha de Certificacion de la Carta Porte relacionada al contenedor</param>
    Public Sub CartaPorteTransMaritimoContenedor(TipoContenedor As String, MatriculaContenedor As String, NumPrecinto As String,
                                                IdCCPRelacionado As String, PlacaVMCCP As String, FechaCertificacionCCP As String)
        ' CartaPorte, Mercancias and TransporteMaritimo must already exist, because this method
        ' creates none of them. The array grows by one on each call: Nothing becomes length 1 and
        ' the new container goes at index count.
        Dim count As Integer = If(CartaPorte.Mercancias.TransporteMaritimo.Contenedor Is Nothing, 0, CartaPorte.Mercancias.TransporteMaritimo.Contenedor.Length)
        ReDim Preserve CartaPorte.Mercancias.TransporteMaritimo.Contenedor(count)
        CartaPorte.Mercancias.TransporteMaritimo.Contenedor(count) = New CartaPorteMercanciasTransporteMaritimoContenedor
        CartaPorte.Mercancias.TransporteMaritimo.Contenedor(count).TipoContenedor = Ad(TipoContenedor)
        If Not String.IsNullOrEmpty(MatriculaContenedor) Then CartaPorte.Mercancias.TransporteMaritimo.Contenedor(count).MatriculaContenedor = MatriculaContenedor
        If Not String.IsNullOrEmpty(NumPrecinto) Then CartaPorte.Mercancias.TransporteMaritimo.Contenedor(count).NumPrecinto = NumPrecinto
        If Not String.IsNullOrEmpty(IdCCPRelacionado) Then CartaPorte.Mercancias.TransporteMaritimo.Contenedor(count).IdCCPRelacionado = IdCCPRelacionado
        If Not String.IsNullOrEmpty(PlacaVMCCP) Then CartaPorte.Mercancias.TransporteMaritimo.Contenedor(count).PlacaVMCCP = PlacaVMCCP
        If Not String.IsNullOrEmpty(FechaCertificacionCCP) Then
            ' XmlSerializer writes a value-type member only while its Specified flag is True, so
            ' the date is omitted whenever the argument is empty.
            CartaPorte.Mercancias.TransporteMaritimo.Contenedor(count).FechaCertificacionCCPSpecified = True
            ' CDate parses with the current culture and throws on text it cannot read. The
            ' Specified flag is set to True just before the conversion, and the container is
            ' already appended at that point.
            CartaPorte.Mercancias.TransporteMaritimo.Contenedor(count).FechaCertificacionCCP = CDate(FechaCertificacionCCP)
        Else
            CartaPorte.Mercancias.TransporteMaritimo.Contenedor(count).FechaCertificacionCCPSpecified = False
        End If
    End Sub

    ''' <summary>
    ''' Permite inicializa el Objeto Carta Porte, Mercancia, TransporteMaritimo y RemolqueCCP
    ''' </summary>
    ''' <param name="SubTipoRemCCP">Obligatorio del Catalogo. Atributo requerido para expresar el sub tipo del Remolque de la Carta Porte relacionado con el contenedor. catCartaPorte:c_SubTipoRem</param>
    ''' <param name="PlacaCCP">Obligatorio Atributo requerido para expresar el número de placa del Remolque de la Carta Porte relacionado.</param>
    Public Sub CartaPorteTransMaritimoRemolquesCCP(SubTipoRemCCP As String,
                                                    PlacaCCP As String)
        ' TransporteMaritimo must already exist. Each call appends one trailer, and duplicates are
        ' not checked.
        Dim count As Integer = If(CartaPorte.Mercancias.TransporteMaritimo.RemolquesCCP Is Nothing, 0, CartaPorte.Mercancias.TransporteMaritimo.RemolquesCCP.Length)
        ReDim Preserve CartaPorte.Mercancias.TransporteMaritimo.RemolquesCCP(count)
        CartaPorte.Mercancias.TransporteMaritimo.RemolquesCCP(count) = New CartaPorteMercanciasTransporteMaritimoRemolqueCCP
        CartaPorte.Mercancias.TransporteMaritimo.RemolquesCCP(count).SubTipoRemCCP = Ad(SubTipoRemCCP)
        CartaPorte.Mercancias.TransporteMaritimo.RemolquesCCP(count).PlacaCCP = Ad(PlacaCCP)
    End Sub

    ''' <summary>
    ''' Permite inicializa el Objeto Carta Porte, Mercancia, TransporteAereo
    ''' </summary>
    ''' <param name="PermSCT">Obligatorio del Catalogo. Atributo requerido para expresar el tipo de permiso otorgado por la Secretaría De Comunicaciones y Transportes. catCartaPorte:c_TipoPermiso</param>
    ''' <param name="NumPermisoSCT">Obligatorio Atributo requerido para expresar el número de permiso otorgado por la Secretaría de Comunicaciones y Transportes al transportista.</param>
    ''' <param name="MatriculaAeronave">Opcional Atributo requerido para precisar la matrícula o identificación de la aeronave que transporta los bienes o mercancías.</param>
    ''' <param name="NombreAseg">Opcional Atributo requerido para precisar el nombre del asegurador del transporte aéreo de los bienes o mercancías en caso de tenerlo.</param>
    ''' <param name="NumPolizaSeguro">Opcional Atributo requerido para precisar el número de póliza con el cual se encuentra asegurado el transporte aéreo de los bienes o mercancías en caso de contar con seguro de carga.</param>
    ''' <param name="NumeroGuia">Obligatorio Atributo requerido para precisar el número o código de guía con el cual se lleva el control del transporte aéreo de los bienes o mercancías.</param>
    ''' <param name="LugarContrato">Opcional Atributo requerido para precisar el lugar de contratación en el formato especificado en artículo 20 de la Ley General de Mecrología y Normalización.</param>
    ''' <param name="CodigoTransportista">Obligatorio Atributo requerido para precisar el código o clave asignado al transportista dentro de las bases de datos de las líneas aéreas.</param>
    ''' <param name="RFCEmbarcador">Opcional Atributo requerido para precisar el Registro Federal de el Embarcador de los bienes o mercancías, conforme al artículo 27 fracción III del CFF</param>
    ''' <param name="NumRegIdTribEmbarc">Opcional Atributo requerido para precisar el número de registro o máximo número identificador fiscal asignado al EMBARCADOR por el país de residencia para efectos fiscales.</param>
    ''' <param name="ResidenciaFiscalEmbarc">Opcional del catalogo c_Pais Atributo opcional para precisar la clave del país de residencia para efectos fiscales del EMBARCADOR de los bienes o mercancías, cuando se trate de residentes en el extranjero.</param>
    ''' <param name="NombreEmbarcador">Opcional Atributo opcional para precisar el nombre de el embarcador</param>
    Public Sub CartaPorteTransAereo(PermSCT As String, NumPermisoSCT As String, MatriculaAeronave As String,
                                     NombreAseg As String, NumPolizaSeguro As String, NumeroGuia As String, LugarContrato As String,
                                     CodigoTransportista As String, RFCEmbarcador As String, NumRegIdTribEmbarc As String, ResidenciaFiscalEmbarc As String, NombreEmbarcador As String)
        ' TransporteAereo is created only if missing, so a later call reuses it. Required fields
        ' are overwritten each time. An optional field passed empty keeps whatever an earlier call
        ' stored.
        If CartaPorte.Mercancias.TransporteAereo Is Nothing Then CartaPorte.Mercancias.TransporteAereo = New CartaPorteMercanciasTransporteAereo

        CartaPorte.Mercancias.TransporteAereo.PermSCT = Ad(PermSCT)
        CartaPorte.Mercancias.TransporteAereo.NumPermisoSCT = Ad(NumPermisoSCT)
        If Not String.IsNullOrEmpty(MatriculaAeronave) Then CartaPorte.Mercancias.TransporteAereo.MatriculaAeronave = MatriculaAeronave
        If Not String.IsNullOrEmpty(NombreAseg) Then CartaPorte.Mercancias.TransporteAereo.NombreAseg = NombreAseg
        If Not String.IsNullOrEmpty(NumPolizaSeguro) Then CartaPorte.Mercancias.TransporteAereo.NumPolizaSeguro = NumPolizaSeguro
        CartaPorte.Mercancias.TransporteAereo.NumeroGuia = Ad(NumeroGuia)
        If Not String.IsNullOrEmpty(LugarContrato) Then CartaPorte.Mercancias.TransporteAereo.LugarContrato = LugarContrato
        CartaPorte.Mercancias.TransporteAereo.CodigoTransportista = Ad(CodigoTransportista)
        If Not String.IsNullOrEmpty(RFCEmbarcador) Then CartaPorte.Mercancias.TransporteAereo.RFCEmbarcador = RFCEmbarcador
        If Not String.IsNullOrEmpty(NumRegIdTribEmbarc) Then CartaPorte.Mercancias.TransporteAereo.NumRegIdTribEmbarc = NumRegIdTribEmbarc
        If Not String.IsNullOrEmpty(ResidenciaFiscalEmbarc) Then
            CartaPorte.Mercancias.TransporteAereo.ResidenciaFiscalEmbarcSpecified = True
            CartaPorte.Mercancias.TransporteAereo.ResidenciaFiscalEmbarc = ResidenciaFiscalEmbarc
        Else
            CartaPorte.Mercancias.TransporteAereo.ResidenciaFiscalEmbarcSpecified = False
        End If

        If Not String.IsNullOrEmpty(NombreEmbarcador) Then CartaPorte.Mercancias.TransporteAereo.NombreEmbarcador = NombreEmbarcador

        ' PesoBrutoTotal becomes the sum of the goods' weights. Example: goods of 10 and 5 kg give
        ' 15, also on a second call or after the rail method.
        CartaPorte.Mercancias.PesoBrutoTotal = 0
        If CartaPorte.Mercancias.Mercancia IsNot Nothing Then
            For i As Integer = 0 To CartaPorte.Mercancias.Mercancia.Length - 1
                CartaPorte.Mercancias.PesoBrutoTotal = Val2(CartaPorte.Mercancias.PesoBrutoTotal + CartaPorte.Mercancias.Mercancia(i).PesoEnKg)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Permite inicializa el Objeto Carta Porte, Mercancia, TransporteFerroviario
    ''' </summary>
    ''' <param name="TipoDeServicio">Atributo requerido para identificar al menos un tipo de servicio para el que se encuentra autorizado a brindar el concesionario de servicio público ferroviario. catCartaPorte:c_TipoServicio</param>
    ''' <param name="TipoDeTrafico">Atributo requerido para identificar el tipo de tráfico realizado por el concesionario de servicio público de transporte ferroviario. catCartaPorte:c_TipoDeTrafico</param>
    ''' <param name="NombreAseg">Opcional Atributo requerido para precisar el nombre de la aseguradora contratada para amparar el traslado de los bienes o mercancías.</param>
    ''' <param name="NumPolizaSeguro">Opcional Atributo requerido para precisar el número de póliza con el cual se encuentra asegurado el traslado de los bienes o mercancías.</param>
    Public Sub CartaPorteTransFerroviario(TipoDeServicio As String, TipoDeTrafico As String,
                                    NombreAseg As String, NumPolizaSeguro As String)
        ' TransporteFerroviario is created only if missing. A repeat call overwrites the required
        ' fields and leaves earlier optional values in place when new ones are empty.
        If CartaPorte.Mercancias.TransporteFerroviario Is Nothing Then CartaPorte.Mercancias.TransporteFerroviario = New CartaPorteMercanciasTransporteFerroviario
        CartaPorte.Mercancias.TransporteFerroviario.TipoDeServicio = Ad(TipoDeServicio)
        CartaPorte.Mercancias.TransporteFerroviario.TipoDeTrafico = Ad(TipoDeTrafico)
        If Not String.IsNullOrEmpty(NombreAseg) Then CartaPorte.Mercancias.TransporteFerroviario.NombreAseg = NombreAseg
        If Not String.IsNullOrEmpty(NumPolizaSeguro) Then CartaPorte.Mercancias.TransporteFerroviario.NumPolizaSeguro = NumPolizaSeguro

        ' Same sum as the air method: PesoBrutoTotal starts again from zero on each call.
        CartaPorte.Mercancias.PesoBrutoTotal = 0
        If CartaPorte.Mercancias.Mercancia IsNot Nothing Then
            For i As Integer = 0 To CartaPorte.Mercancias.Mercancia.Length - 1
                CartaPorte.Mercancias.PesoBrutoTotal = Val2(CartaPorte.Mercancias.PesoBrutoTotal + CartaPorte.Mercancias.Mercancia(i).PesoEnKg)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Permite inicializa el Objeto Carta Porte, Mercancia, TransporteFerroviario y DerechosDePaso
    ''' </summary>
    ''' <param name="TipoDerechoDePaso">Obligatorio del catalogo Atributo requerido para registrar el tipo de derecho de paso que se paga por el uso de la vía. catCartaPorte:cTipoDerechoDePaso</param>
    ''' <param name="KilometrajePagado">Obligatorio Atributo requerido para registrar el kilometraje que se paga por el derecho de paso utilizado para el transporte del bien o mercancía.</param>
    Public Sub CartaPorteTransFerrDerecho(TipoDerechoDePaso As String, KilometrajePagado As Decimal)
        ' TransporteFerroviario must exist before this runs, so CartaPorteTransFerroviario has to
        ' be called first.
        Dim count As Integer = If(CartaPorte.Mercancias.TransporteFerroviario.DerechosDePaso Is Nothing, 0, CartaPorte.Mercancias.TransporteFerroviario.DerechosDePaso.Length)
        ReDim Preserve CartaPorte.Mercancias.TransporteFerroviario.DerechosDePaso(count)
        CartaPorte.Mercancias.TransporteFerroviario.DerechosDePaso(count) = New CartaPorteMercanciasTransporteFerroviarioDerechosDePaso
        CartaPorte.Mercancias.TransporteFerroviario.DerechosDePaso(count).TipoDerechoDePaso = Ad(TipoDerechoDePaso)
        CartaPorte.Mercancias.TransporteFerroviario.DerechosDePaso(count).KilometrajePagado = Val2(KilometrajePagado)
    End Sub

    ''' <summary>
    ''' Permite inicializa el Objeto Carta Porte, Mercancia, TransporteFerroviario y Carro
    ''' </summary>
    ''' <param name="TipoCarro">Obligatorio del Catalogo Atributo requerido para identificar cada una de las unidades de arrastre de tracción animal o mecánica para transportar mercancías. catCartaPorte:c_TipoCarro</param>
    ''' <param name="MatriculaCarro">Obligatorio Atributo requerido para identificar cada unidad de arrastre de tracción animal o mecánica para transportar mercancías.</param>
    ''' <param name="GuiaCarro">Obligatorio Atributo requerido para identificar cada unidad de arrastre de tracción animal o mecánica para transportar mercancías por número de control.</param>
    ''' <param name="ToneladasNetasCarro">Obligatorio Atributo requerido para precisar la cantidad total en toneladas netas de mercancías que soporta el carro.</param>
    ''' <returns>Retorna El Carro creado, util para funciones anidadas.</returns>
    Public Function CartaPorteTransFerrCarro(TipoCarro As String, MatriculaCarro As String, GuiaCarro As String, ToneladasNetasCarro As Decimal) As CartaPorteMercanciasTransporteFerroviarioCarro
        ' Needs TransporteFerroviario to exist. The new carro is returned so containers can be
        ' attached to it with CartaPorteTransFerrCarroCont.
        Dim count As Integer = If(CartaPorte.Mercancias.TransporteFerroviario.Carro Is Nothing, 0, CartaPorte.Mercancias.TransporteFerroviario.Carro.Length)
        ReDim Preserve CartaPorte.Mercancias.TransporteFerroviario.Carro(count)
        CartaPorte.Mercancias.TransporteFerroviario.Carro(count) = New CartaPorteMercanciasTransporteFerroviarioCarro
        CartaPorte.Mercancias.TransporteFerroviario.Carro(count).TipoCarro = Ad(TipoCarro)
        CartaPorte.Mercancias.TransporteFerroviario.Carro(count).MatriculaCarro = Ad(MatriculaCarro)
        CartaPorte.Mercancias.TransporteFerroviario.Carro(count).GuiaCarro = Ad(GuiaCarro)
        CartaPorte.Mercancias.TransporteFerroviario.Carro(count).ToneladasNetasCarro = Val2(ToneladasNetasCarro)
        ' Returns the element just stored in the array, so later changes through it reach the same
        ' carro.
        Return CartaPorte.Mercancias.TransporteFerroviario.Carro(count)
    End Function

    ''' <summary>
    ''' Permite inicializa la Carta Porte, Mercancia, TransporteFerroviario, Carro y Contenedor
    ''' </summary>
    ''' <param name="Concepto">CartaPorteMercanciasTransporteFerroviarioCarro creado con la funcion CartaPorteTransFerrCarro</param>
    ''' <param name="TipoContenedor">Obligatorio del Catalogo Atributo requerido para registrar el tipo de contenedor en el cual se transportan los bienes o mercancías utilizando el sistema de arrastre llamado Piggy Back, también conocido como transporte trimodal. (Movimiento de remolques sobre vehículos ferroviarios). catCartaPorte:c_TipoContenedor</param>
    ''' <param name="PesoContenedorVacio">Obligatorio Atributo requeridopara registrar el peso del contenedor vacío.</param>
    ''' <param name="PesoNetoMercancia">Obligatorio Atributo requerido para registrar el peso neto de la mercancía en kilogramos; sin el embalaje ni el envase.</param>
    Public Sub CartaPorteTransFerrCarroCont(Concepto As CartaPorteMercanciasTransporteFerroviarioCarro, TipoContenedor As String, PesoContenedorVacio As Decimal, PesoNetoMercancia As Decimal)
        ' Concepto must be a carro returned by CartaPorteTransFerrCarro. A Nothing value throws
        ' here.
        Dim count As Integer = If(Concepto.Contenedor Is Nothing, 0, Concepto.Contenedor.Length)
        ReDim Preserve Concepto.Contenedor(count)
        Concepto.Contenedor(count) = New CartaPorteMercanciasTransporteFerroviarioCarroContenedor
        Concepto.Contenedor(count).TipoContenedor = Ad(TipoContenedor)
        Concepto.Contenedor(count).PesoContenedorVacio = Val2(PesoContenedorVacio)
        Concepto.Contenedor(count).PesoNetoMercancia = Val2(PesoNetoMercancia)
    End Sub

    ''' <summary>
    ''' Permite inicializa el Objeto Carta Porte, TiposFigura
    ''' </summary>
    ''' <param name="TipoFigura">Obligatorio del Catalogo Atributo requerido para expresar el tipo de figura: 'Chofer', 'Proveedor de Seguros' y 'Otro' que interviene en el traslado de los bienes o mercancías. catCartaPorte:c_FiguraTransporte</param>
    ''' <param name="RFCFigura">Opcional Atributo opcional para expresar el RFC de la persona que interviene en el traslado de los bienes o mercancías.</param>
    ''' <param name="NumLicencia">Opcional Atributo requerido para expresar el número de licencia del Operador de la Figura de Transporte Cuando se trata de 'Chofer'.</param>
    ''' <param name="NombreFigura">Obligatorio Atributo requerido para expresar el nombre de la persona que interviene en el traslado de los bienes o mercancías.</param>
    ''' <param name="NumRegIdTribFigura">Opcional Atributo opcional para registrar el número de identificación o Registro fiscal de la persona que interviene en el traslado de los bienes o mercancías.</param>
    ''' <param name="ResidenciaFiscalFigura">Opcional del catalogo c_Pais Atributo opcional para precisar el país de residencia para efectos fiscales del registrado en el atributo Numregidtriboperador, cuando se trate de residentes en el extranjero.</param>
    ''' <returns>Retorna la Figura creada, util para funciones anidadas.</returns>
    Public Function CartaPorteTipoFigura(TipoFigura As String, RFCFigura As String, NumLicencia As String,
                                    NombreFigura As String, NumRegIdTribFigura As String, ResidenciaFiscalFigura As String) As CartaPorteTiposFigura

        ' CartaPorte must already be assigned. Each call appends one figure, so calling twice with
        ' the same data gives two figures.
        Dim count As Integer = If(CartaPorte.FiguraTransporte Is Nothing, 0, CartaPorte.FiguraTransporte.Length)
        ReDim Preserve CartaPorte.FiguraTransporte(count)
        CartaPorte.FiguraTransporte(count) = New CartaPorteTiposFigura
        ' Any code other than "01" to "04", including an empty or Nothing string, falls through to
        ' Item01.
        Select Case TipoFigura
            Case "01" : CartaPorte.FiguraTransporte(count).TipoFigura = c_FiguraTransporte.Item01
            Case "02" : CartaPorte.FiguraTransporte(count).TipoFigura = c_FiguraTransporte.Item02
            Case "03" : CartaPorte.FiguraTransporte(count).TipoFigura = c_FiguraTransporte.Item03
            Case "04" : CartaPorte.FiguraTransporte(count).TipoFigura = c_FiguraTransporte.Item04
            Case Else : CartaPorte.FiguraTransporte(count).TipoFigura = c_FiguraTransporte.Item01
        End Select

        If Not String.IsNullOrEmpty(RFCFigura) Then CartaPorte.FiguraTransporte(count).RFCFigura = RFCFigura
        If Not String.IsNullOrEmpty(NumLicencia) Then CartaPorte.FiguraTransporte(count).NumLicencia = NumLicencia
        CartaPorte.FiguraTransporte(count).NombreFigura = Ad(NombreFigura)
        If Not String.IsNullOrEmpty(NumRegIdTribFigura) Then CartaPorte.FiguraTransporte(count).NumRegIdTribFigura = NumRegIdTribFigura
        If Not String.IsNullOrEmpty(ResidenciaFiscalFigura) Then
            CartaPorte.FiguraTransporte(count).ResidenciaFiscalFiguraSpecified = True
            CartaPorte.FiguraTransporte(count).ResidenciaFiscalFigura = ResidenciaFiscalFigura
        Else
            CartaPorte.FiguraTransporte(count).ResidenciaFiscalFiguraSpecified = False
        End If

        ' Returns the new figure so parts and a domicile can be attached with the nested methods.
        Return CartaPorte.FiguraTransporte(count)
    End Function
    ''' <summary>
    ''' Permite Agrefar Partes al Objeto de Figura. para precisar la parte del traslado de la mercancía, a la cual se asocia la figura; por ejemplo, dentro del autotransporte, para el caso de una tractocamión o para el ferroviario una locomotora o para una embarcación, para un remolcador, para un avión, para una aeronave de tipo dirigible, para un tren de aterrizaje....
    ''' </summary>
    ''' <param name="Concepto">CartaPorteTiposFigura creado con la funcion CartaPorteTipoFigura</param>
    ''' <param name="ParteTransporte">Obligatorio del Catalogo. Atributo requerido para precisar la parte del traslado de la mercancía, a la cual se asocia la figura; por ejemplo, dentro del autotransporte, para el caso de una tractocamión o para el ferroviario una locomotora o para una embarcación, para un remolcador, para un avión, para una aeronave de tipo dirigible, para un tren de aterrizaje.... catCartaPorte:c_ParteTransporte</param>
    ''' <returns>Retorna la ParteTransporte creada, util para funciones anidadas.</returns>
    Public Function CartaPorteTipFigPartTrans(Concepto As CartaPorteTiposFigura, ParteTransporte As String) As CartaPorteTiposFiguraPartesTransporte
        ' Concepto must be a figure returned by CartaPorteTipoFigura. Each call appends one more
        ' part.
        Dim count As Integer = If(Concepto.PartesTransporte Is Nothing, 0, Concepto.PartesTransporte.Length)
        ReDim Preserve Concepto.PartesTransporte(count)
        Concepto.PartesTransporte(count) = New CartaPorteTiposFiguraPartesTransporte
        Concepto.PartesTransporte(count).ParteTransporte = Ad(ParteTransporte)
        ' Returns the new part so callers can keep working on it.
        Return Concepto.PartesTransporte(count)
    End Function

    ''' <summary>
    ''' Permite inicializa la Carta Porte, TiposFigura, Domicilio para la Figura de Transporte
    ''' </summary>
    ''' <param name="Concepto">CartaPorteTiposFigura asignados con funcion CartaPorteTipoFigura</param>
    ''' <param name="Calle">Obligatorio Atributo requerido para expresar la calle en donde se da la ubicación del domicilio de la figura.</param>
    ''' <param name="NumeroExterior">Opcional Atributo opcional para expresar el número exterior en donde se da la ubicación del domicilio de la figura.</param>
    ''' <param name="NumeroInterior">Opcional Atributo opcional para expresar el número interior en donde se da la ubicación del domicilio de la figura.</param>
    ''' <param name="Colonia">Opcional Atributo opcional para expresar la colonia en donde se da la ubicación del domicilio de la figura.</param>
    ''' <param name="Localidad">Opcional Atributo opcional para expresar la localidad en donde se da la ubicación del domicilio de la figura.</param>
    ''' <param name="Referencia">Opcional Atributo opcional para expresar una referencia de ubicación adicional en donde se da la ubicación del domicilio de la figura.</param>
    ''' <param name="Municipio">Opcional Atributo requerido para expresar el municipio en donde se da la ubicación del domicilio de la figura.</param>
    ''' <param name="Estado">Obligatorio del catalogo Atributo requerido para expresar el estado en donde se da la ubicación del domicilio de la figura. c_Estado</param>
    ''' <param name="Pais">Obligatorio del catalogo Atributo requerido para expresar el país en donde se da la ubicación del domicilio de la figura. c_Pais</param>
    ''' <param name="CodigoPostal">Obligatorio Atributo requerido para expresar el código postal en donde se da la ubicación del domicilio de la figura.</param>
    Public Sub CartaPorteTipFigDom(Concepto As CartaPorteTiposFigura,
                                        Calle As String, NumeroExterior As String, NumeroInterior As String, Colonia As String, Localidad As String,
                                        Referencia As String, Municipio As String, Estado As String, Pais As String, CodigoPostal As String)
        ' An existing Domicilio is reused. Calle and the other optional fields are set only when
        ' non-empty, so a repeat call with blanks keeps the earlier values. Estado, Pais and
        ' CodigoPostal are always overwritten.
        If Concepto.Domicilio Is Nothing Then Concepto.Domicilio = New CartaPorteTiposFiguraDomicilio

        If Not String.IsNullOrEmpty(Calle) Then Concepto.Domicilio.Calle = Calle
        If Not String.IsNullOrEmpty(NumeroExterior) Then Concepto.Domicilio.NumeroExterior = NumeroExterior
        If Not String.IsNullOrEmpty(NumeroInterior) Then Concepto.Domicilio.NumeroInterior = NumeroInterior
        If Not String.IsNullOrEmpty(Colonia) Then Concepto.Domicilio.Colonia = Colonia
        If Not String.IsNullOrEmpty(Localidad) Then Concepto.Domicilio.Localidad = Localidad
        If Not String.IsNullOrEmpty(Referencia) Then Concepto.Domicilio.Referencia = Referencia
        If Not String.IsNullOrEmpty(Municipio) Then Concepto.Domicilio.Municipio = Municipio
        Concepto.Domicilio.Estado = Ad(Estado)
        Concepto.Domicilio.Pais = Ad(Pais)
        Concepto.Domicilio.CodigoPostal = Ad(CodigoPostal)

    End Sub


    ''' <summary>
    ''' Retorna las leyendas a insertar en el complemento
    ''' </summary>
    Public Function leyendasFiscalesXML() As String
        ' With no legends added, the result is an empty string rather than an empty element.
        If leyendasFisc Is Nothing Then Return ""
        Dim xmlSerializer As New System.Xml.Serialization.XmlSerializer(GetType(LeyendasFiscales))
        Dim stringWriter As New System.IO.StringWriter
        Dim xmlTextWriter As New System.Xml.XmlTextWriter(stringWriter)
        Dim nsLeyendas As New System.Xml.Serialization.XmlSerializerNamespaces
        ' This prefix matches the one that salvaComprobante registers for a
        ' leyendasFisc:LeyendasFiscales node. A different prefix here would not be recognized by
        ' that match.
        nsLeyendas.Add("leyendasFisc", "http://www.sat.gob.mx/leyendasFiscales")
        ' No indentation, so the fragment comes out on a single line.
        xmlTextWriter.Formatting = System.Xml.Formatting.None
        xmlSerializer.Serialize(xmlTextWriter, leyendasFisc, nsLeyendas)
        Return stringWriter.ToString()
    End Function

    ''' <summary>
    ''' Permite inicializar el objeto leyendasFisc
    ''' </summary>
    ''' <param name="disposicionFiscal">Obligatorio. Atributo utilizado para identificar la disposición legal según corresponda</param>
    ''' <param name="norma">Opcional. Atributo con el que se identifica la norma legal obligatoria según corresponda</param>
    ''' <param name="textoLeyenda">Obligatorio. Atributo que describe la leyenda obligatoria</param>
    Public Sub leyendasFiscales(disposicionFiscal As String, norma As String, textoLeyenda As String)
        ' The legend container is created on the first call. Later calls append to the same
        ' Leyenda array.
        If leyendasFisc Is Nothing Then leyendasFisc = New LeyendasFiscales

        Dim count As Integer = If(leyendasFisc.Leyenda Is Nothing, 0, leyendasFisc.Leyenda.Length)
        ' Grows the array by one, so the new legend always goes at the end in call order.
        ReDim Preserve leyendasFisc.Leyenda(count)
        leyendasFisc.Leyenda(count) = New LeyendasFiscalesLeyenda
        If Not String.IsNullOrEmpty(disposicionFiscal) Then leyendasFisc.Leyenda(count).disposicionFiscal = disposicionFiscal
        If Not String.IsNullOrEmpty(norma) Then leyendasFisc.Leyenda(count).norma = norma
        ' textoLeyenda is assigned even when empty or Nothing, while disposicionFiscal and norma
        ' are stored only when non-empty.
        leyendasFisc.Leyenda(count).textoLeyenda = textoLeyenda

    End Sub

    ''' <summary>
    ''' Salva el CFDI al disco, se crea con el formato "CFDI-RFCEmisor-Serie-Folio.xml"
    ''' </summary>
    ''' <returns>Retorna "Ok." o el mensaje de error</returns>
    Public Function salvaComprobante() As String
        Try
            ' DirectorioDeTrabajo is concatenated directly, so it must end with a path separator.
            ' Example: Serie "A" and Folio "15" give CFDI-<Rfc>-A-15.xml. A Nothing Serie formats
            ' as empty and gives CFDI-<Rfc>--15.xml.
            Dim nombreXML As String = String.Format("{0}CFDI-{1}-{2}-{3}.xml", DirectorioDeTrabajo, Comprobante.Emisor.Rfc, Comprobante.Serie, Comprobante.Folio)
            ' Each save points xmlMain at the file it writes, so a new Serie or Folio gives a new
            ' file that later steps read.
            xmlMain = nombreXML
            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(Comprobante))

            'ajustes para poner los schemaLocation
            If Comprobante.xmlns Is Nothing Then
                ' The "cfdi" prefix is added only when no namespace set exists yet. A set supplied
                ' by the caller is used as given.
                Comprobante.xmlns = New System.Xml.Serialization.XmlSerializerNamespaces
                Comprobante.xmlns.Add("cfdi", "http://www.sat.gob.mx/cfd/4")
            End If
            ' Namespaces and schema locations must be complete before the serialization below,
            ' because the serializer writes whatever xmlns and xsiSchemaLocation hold at that
            ' moment.
            Dim complemento As ComprobanteComplemento = Comprobante.Complemento
            Dim nodo As System.Xml.XmlElement
            If Not IsNothing(complemento) Then
                If Not complemento.Any Is Nothing Then
                    ' The schema-location text is checked before each addition. Because of that, a
                    ' complement that appears twice, or a second save of the same Comprobante,
                    ' does not add the namespace or the schema pair again.
                    For i As Integer = 0 To complemento.Any.Count - 1
                        nodo = complemento.Any(i)
                        ' Nodes are matched on their qualified name in lower case, so the prefix
                        ' must be exactly the one listed here. A node with the same namespace
                        ' under another prefix gets no namespace or schema location added.
                        If nodo.Name.ToLower = "implocal:impuestoslocales" Then
                            ' Every branch below needs Comprobante.xsiSchemaLocation to already
                            ' hold a string. If it is Nothing, IndexOf throws, and the outer Catch
                            ' returns that as an "Error: " message with no file written.
                            If Comprobante.xsiSchemaLocation.IndexOf("http://www.sat.gob.mx/implocal") < 0 Then
                                Comprobante.xmlns.Add("implocal", "http://www.sat.gob.mx/implocal")
                                Comprobante.xsiSchemaLocation +=
                                 " http://www.sat.gob.mx/implocal http://www.sat.gob.mx/sitio_internet/cfd/implocal/implocal.xsd"
                            End If
                        End If
                        If nodo.Name.ToLower = "detallista:detallista" Then
                            If Comprobante.xsiSchemaLocation.IndexOf("http://www.sat.gob.mx/detallista") < 0 Then
                                Comprobante.xmlns.Add("detallista", "http://www.sat.gob.mx/detallista")
                                Comprobante.xsiSchemaLocation +=
                                " http://www.sat.gob.mx/detallista http://www.sat.gob.mx/sitio_internet/cfd/detallista/detallista.xsd"
                            End If
                        End If
                        If nodo.Name.ToLower = "notariospublicos:notariospublicos" Then
                            If Me.Comprobante.xsiSchemaLocation.IndexOf("http://www.sat.gob.mx/notariospublicos") < 0 Then
                                Comprobante.xmlns.Add("notariospublicos", "http://www.sat.gob.mx/notariospublicos")
                                Comprobante.xsiSchemaLocation +=
                     " http://www.sat.gob.mx/notariospublicos http://www.sat.gob.mx/sitio_internet/cfd/notariospublicos/notariospublicos.xsd"
                            End If
                        End If
                        If nodo.Name.ToLower = "nomina12:nomina" Then
                            If Me.Comprobante.xsiSchemaLocation.IndexOf("http://www.sat.gob.mx/nomina12") < 0 Then
                                Comprobante.xmlns.Add("nomina12", "http://www.sat.gob.mx/nomina12")
                                Comprobante.xsiSchemaLocation +=
                    " http://www.sat.gob.mx/nomina12 http://www.sat.gob.mx/sitio_internet/cfd/nomina/nomina12.xsd"
                            End If
                        End If
                        If nodo.Name.ToLower = "donat:donatarias" Then
                            If Me.Comprobante.xsiSchemaLocation.IndexOf("http://www.sat.gob.mx/donat") < 0 Then
                                Comprobante.xmlns.Add("donat", "http://www.sat.gob.mx/donat")
                                Comprobante.xsiSchemaLocation +=
                    " http://www.sat.gob.mx/donat http://www.sat.gob.mx/sitio_internet/cfd/donat/donat11.xsd"
                            End If
                        End If
                        If nodo.Name.ToLower = "ine:ine" Then
                            If Me.Comprobante.xsiSchemaLocation.IndexOf("http://www.sat.gob.mx/ine") < 0 Then
                                Comprobante.xmlns.Add("ine", "http://www.sat.gob.mx/ine")
                                Comprobante.xsiSchemaLocation +=
                    " http://www.sat.gob.mx/ine http://www.sat.gob.mx/sitio_internet/cfd/ine/ine11.xsd"
                            End If
                        End If
                        If nodo.Name.ToLower = "pago20:pagos" Then
                            ' The namespace keeps its capital letters ("Pagos20") even though the
                            ' node name is compared in lower case.
                            If Me.Comprobante.xsiSchemaLocation.IndexOf("http://www.sat.gob.mx/Pagos20") < 0 Then
                                Comprobante.xmlns.Add("pago20", "http://www.sat.gob.mx/Pagos20")
                                Comprobante.xsiSchemaLocation +=
                    " http://www.sat.gob.mx/Pagos20 http://www.sat.gob.mx/sitio_internet/cfd/Pagos/Pagos20.xsd"
                            End If
                        End If
                        If nodo.Name.ToLower = "cce11:comercioexterior" Then
                            If Me.Comprobante.xsiSchemaLocation.IndexOf("http://www.sat.gob.mx/ComercioExterior11") < 0 Then
                                Comprobante.xmlns.Add("cce11", "http://www.sat.gob.mx/ComercioExterior11")
                                Comprobante.xsiSchemaLocation +=
                    " http://www.sat.gob.mx/ComercioExterior11 http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior11/ComercioExterior11.xsd"
                            End If
                        End If

                        If nodo.Name.ToLower = "cce11:comercioexterior" And nodo.Name.ToLower = "leyendasfisc:leyendasfiscales" Then
                            If Me.Comprobante.xsiSchemaLocation.IndexOf("http://www.sat.gob.mx/ComercioExterior11") < 0 Then
                                Comprobante.xmlns.Add("cce11", "http://www.sat.gob.mx/ComercioExterior11")
                                Comprobante.xmlns.Add("leyendasFisc", "http://www.sat.gob.mx/leyendasFiscales")
                                Comprobante.xsiSchemaLocation +=
                    " http://www.sat.gob.mx/ComercioExterior11 http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior11/ComercioExterior11.xsd" &
                    " http://www.sat.gob.mx/leyendasFiscales http://www.sat.gob.mx/sitio_internet/cfd/leyendasFiscales/leyendasFisc.xsd"
                            End If
                        End If
                        ' The check looks for the CartaPorte30 namespace text, so a schema
                        ' location already naming it is not appended again.
                        If nodo.Name.ToLower = "cartaporte30:cartaporte" Then
                            If Me.Comprobante.xsiSchemaLocation.IndexOf("http://www.sat.gob.mx/CartaPorte30") < 0 Then
                                Comprobante.xmlns.Add("cartaporte30", "http://www.sat.gob.mx/CartaPorte30")
                                Comprobante.xsiSchemaLocation +=
                    " http://www.sat.gob.mx/CartaPorte30 http://www.sat.gob.mx/sitio_internet/cfd/CartaPorte/CartaPorte30.xsd"
                            End If
                        End If

                        ' Registers the legends namespace with the same "leyendasFisc" prefix that
                        ' leyendasFiscalesXML writes.
                        If nodo.Name.ToLower = "leyendasfisc:leyendasfiscales" Then
                            If Me.Comprobante.xsiSchemaLocation.IndexOf("http://www.sat.gob.mx/leyendasFiscales") < 0 Then
                                Comprobante.xmlns.Add("leyendasFisc", "http://www.sat.gob.mx/leyendasFiscales")
                                Comprobante.xsiSchemaLocation +=
                                " http://www.sat.gob.mx/leyendasFiscales http://www.sat.gob.mx/sitio_internet/cfd/leyendasFiscales/leyendasFisc.xsd"
                            End If
                        End If
                    Next
                End If
            End If
            'ajustes para poner los schemaLocation de los complementos de conceptos
            Try
                ' If Conceptos is Nothing, Count throws. The inner Catch then returns an error
                ' before anything is serialized.
                Dim conceptos As ComprobanteConcepto() = Comprobante.Conceptos
                For j As Integer = 0 To conceptos.Count - 1
                    If conceptos(j).ComplementoConcepto IsNot Nothing Then
                        ' A ComplementoConcepto whose Any array is Nothing throws here and is
                        ' reported through the inner Catch.
                        For i As Integer = 0 To conceptos(j).ComplementoConcepto.Any.Count - 1
                            nodo = conceptos(j).ComplementoConcepto.Any(i)
                            If nodo.Name.ToLower = "iedu:insteducativas" Then
                                ' The check is a substring match on "iedu", so any schema location
                                ' that already contains that text skips this registration.
                                If Me.Comprobante.xsiSchemaLocation.IndexOf("iedu") < 0 Then
                                    Comprobante.xmlns.Add("iedu", "http://www.sat.gob.mx/iedu")

                                    Comprobante.xsiSchemaLocation +=
                        " http://www.sat.gob.mx/iedu http://www.sat.gob.mx/sitio_internet/cfd/iedu/iedu.xsd"

                                End If
                            End If
                            If nodo.Name.ToLower = "aieps:acreditamientoieps" Then
                                If Me.Comprobante.xsiSchemaLocation.IndexOf("acreditamiento") < 0 Then
                                    Comprobante.xmlns.Add("aieps", "http://www.sat.gob.mx/acreditamiento")
                                    Comprobante.xsiSchemaLocation +=
                     " http://www.sat.gob.mx/acreditamiento http://www.sat.gob.mx/sitio_internet/cfd/acreditamiento/AcreditamientoIEPS10.xsd"
                                End If
                            End If
                            ' The check is a substring match on "terceros", so any earlier schema
                            ' location containing that word suppresses this one.
                            If nodo.Name.ToLower = "terceros:porcuentadeterceros" Then
                                If Me.Comprobante.xsiSchemaLocation.IndexOf("terceros") < 0 Then
                                    Comprobante.xmlns.Add("terceros", "http://www.sat.gob.mx/terceros")
                                    Comprobante.xsiSchemaLocation +=
                     " http://www.sat.gob.mx/terceros http://www.sat.gob.mx/sitio_internet/cfd/terceros/terceros11.xsd"
                                End If
                            End If
                        Next
                    End If
                Next
            Catch ex As Exception
                ' Returns before the file is opened, so an earlier file of that name stays as it
                ' was.
                Return "Error: " & ex.ToString
            End Try

            ' Serializa el XML al archivo. The file is opened, and truncated if it already exists,
            ' only now; it is closed, and its buffered output flushed, before the read-back below,
            ' also when serializing fails.
            Using file As New System.IO.StreamWriter(nombreXML)
                serializer.Serialize(file, Comprobante)
            End Using

            ' The saved document is read back as UTF-8 into ComprobanteXML. That value is only
            ' refreshed when the whole save succeeds.
            ComprobanteXML = System.IO.File.ReadAllText(xmlMain, System.Text.Encoding.UTF8)

            Return "Ok."
        Catch ex As Exception
            ' Failures are never rethrown. Callers must compare the result with "Ok." to know
            ' whether the file was written.
            Return "Error: " & ex.ToString
        End Try
    End Function

End Class

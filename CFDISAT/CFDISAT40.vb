Imports System.Runtime.InteropServices

''' <summary>
'''  Clase con el acceso al CFDI (export to ASP ó Visual Basic 6.0, VB.net)
''' </summary>
<ComClass(CFDISAT40.ClassId, CFDISAT40.InterfaceId, CFDISAT40.EventsId)> Public Class CFDISAT40
#Region "Interface COM"
#Region "GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing  
    ' clients will no longer be able to access the class. 
    Public Const ClassId As String = "77323af0-13bb-4bff-9e39-a82ea0554d7d"
    ''' <summary>
    ''' ComClass builds the COM class interface from the public members in declaration order, so
    ''' inserting or reordering public members shifts what early-bound clients see under this
    ''' identifier.
    ''' </summary>
    Public Const InterfaceId As String = "26d0ad34-b541-4eeb-9935-422270c5e558"
    ''' <summary>
    ''' No events are declared in this class, so the events interface tied to this identifier has no
    ''' members.
    ''' </summary>
    Public Const EventsId As String = "d66e033d-8629-43e2-b496-2044e1814fdb"

#End Region

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters.
    Public Sub New()
        ' The constructor leaves fe as Nothing; until nuevaFacturaElectronica, nuevoDocumento or
        ' iniciaObjeto runs, every method that reads fe throws a NullReferenceException.
        MyBase.New()
    End Sub

#End Region

    ''' <summary>
    ''' The single document every wrapper method works on; each creator replaces it, so a second
    ''' creator call drops everything built so far through this wrapper.
    ''' </summary>
    Friend fe As CFDI.CFDI40

#Region "Funciones Necesarias"
    ''' <summary>
    ''' Reads from fe, so even the version needs one of the creator methods first.
    ''' </summary>
    Public Function Version() As String
        Return fe.Version()
    End Function

    ''' <summary>
    ''' Passes every argument in the same order to the CFDI40 constructor, stores the instance in fe
    ''' and returns that same instance, so a client may call the returned object directly or keep
    ''' using this wrapper; both change the same state.
    ''' </summary>
    Public Function nuevaFacturaElectronica(ByVal Ambiente As Object, ByVal sCertificado As String, ByVal sLlavePrivada As String, ByVal sClavePrivada As String, ByVal sDirectioDeTrabajo As String, ByVal MyDirectory As String, Optional ByVal sMetodo As String = "SHA256", Optional ByVal Comando As String = "", Optional ByVal sUrlService As String = "https://timbradocfdi40.example/ZaldaTra40.asmx", Optional ByVal bTest As Boolean = True, Optional ByVal iPresicion As Integer = 0, Optional ByVal iPresisionMoneda As Integer = 0) As CFDI.CFDI40
        ' With the defaults, the document is built with "SHA256", an empty command, test mode True
        ' and both precisions 0.
        fe = New CFDI.CFDI40(Ambiente, sCertificado, sLlavePrivada, sClavePrivada, sDirectioDeTrabajo, MyDirectory, sMetodo, Comando, sUrlService, bTest, iPresicion, iPresisionMoneda)
        Return fe
    End Function

    ''' <summary>
    ''' Uses the parameterless CFDI40 constructor, so no certificate, key or working directory is
    ''' handed over here.
    ''' </summary>
    Public Function nuevoDocumento() As CFDI.CFDI40
        fe = New CFDI.CFDI40()
        Return fe
    End Function

    ''' <summary>
    ''' Same as nuevoDocumento but returns nothing, for clients that can only call a Sub.
    ''' </summary>
    Public Sub iniciaObjeto()
        fe = New CFDI.CFDI40()
    End Sub

#End Region

#Region "Funciones para llenar el CFDI"
    ''' <summary>
    ''' A pure pass-through; note that tipoDeCambio travels as Double while the Pagos amounts
    ''' further down are Decimal.
    ''' </summary>
    Public Sub datosComprobante(ByVal Serie As String, ByVal Folio As String, ByVal Fecha As Date, ByVal formaDePago As String, ByVal condicionesDePago As String, ByVal Moneda As String, ByVal tipoDeCambio As Double, ByVal tipoComprobante As String, ByVal Exportacion As String, ByVal metodoDePago As String, ByVal LugarExpedicion As String, Optional ByVal Confirmacion As String = "")
        fe.datosComprobante(Serie, Folio, Fecha, formaDePago, condicionesDePago, Moneda, tipoDeCambio, tipoComprobante, Exportacion, metodoDePago, LugarExpedicion, Confirmacion)
    End Sub

    ''' <summary>
    ''' Anio is taken as Double and forwarded unchanged to fe.
    ''' </summary>
    Public Sub InformacionGlobal(ByVal Periodicidad As String, ByVal Meses As String, ByVal Anio As Double)
        fe.InformacionGlobal(Periodicidad, Meses, Anio)
    End Sub

    ''' <summary>
    ''' Returns an index, not a count: the last position of CfdiRelacionados after the call, e.g. 0
    ''' after the first call if each call adds one group, which the caller then passes as nConcepto
    ''' to CFDIRelacionado.
    ''' </summary>
    Public Function TipoRelacion(ByVal Tipo As String) As Integer
        fe.TipoRelacion(Tipo)
        ' Throws a NullReferenceException if CfdiRelacionados is still Nothing after
        ' fe.TipoRelacion.
        Return fe.Comprobante.CfdiRelacionados.Length - 1
    End Function

    ''' <summary>
    ''' nConcepto selects an existing relation group; an index past the end throws
    ''' IndexOutOfRangeException before fe is called.
    ''' </summary>
    Public Sub CFDIRelacionado(ByVal nConcepto As Integer, ByVal FolioFiscal As String)
        fe.CFDIRelacionado(fe.Comprobante.CfdiRelacionados(nConcepto), FolioFiscal)
    End Sub

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Sub datosEmisor(ByVal RFC As String, ByVal Nombre As String, ByVal RegimenFiscal As String)
        fe.datosEmisor(RFC, Nombre, RegimenFiscal)
    End Sub

    ''' <summary>
    ''' Parameter order differs from fe's: this method takes NumRegTributario before
    ''' residenciaFiscal but hands residenciaFiscal to fe first, so keep the swap when editing
    ''' either signature.
    ''' </summary>
    Public Sub datosReceptor(ByVal RFC As String, ByVal Nombre As String, ByVal DomicilioFiscalReceptor As String, ByVal RegimenFiscalReceptor As String, ByVal usoCFDI As String, Optional ByVal NumRegTributario As String = "", Optional ByVal residenciaFiscal As String = "")
        fe.datosReceptor(RFC, Nombre, DomicilioFiscalReceptor, RegimenFiscalReceptor, usoCFDI, residenciaFiscal, NumRegTributario)
    End Sub


    ''' <summary>
    ''' Returns the index of the last concept after the call; e.g. after three calls
    ''' Conceptos.Length is 3 and the method returns 2, the value TrasladoImpuesto,
    ''' RetencionImpuesto and the other per-concept methods take as nConcepto.
    ''' </summary>
    Public Function ConceptoNuevo(ByVal ClabeProdServ As String, ByVal noIdentificacion As String, ByVal Cantidad As Double, ByVal claveUnidad As String, ByVal Unidad As String, ByVal Descripcion As String, ByVal valorUnitario As Double, ByVal descuento As Double, ByVal objetoImp As String, Optional ByVal nIepsLitro As Double = 0) As Integer
        fe.ConceptoNuevo(ClabeProdServ, noIdentificacion, Cantidad, claveUnidad, Unidad, Descripcion, valorUnitario, descuento, objetoImp, nIepsLitro)
        Return fe.Comprobante.Conceptos.Length - 1
    End Function

    ''' <summary>
    ''' Same call as ConceptoNuevo without returning the index; callers that need it can count the
    ''' calls made, starting at 0.
    ''' </summary>
    Public Sub ConceptoNuevo2(ByVal ClabeProdServ As String, ByVal noIdentificacion As String, ByVal Cantidad As Double, ByVal claveUnidad As String, ByVal Unidad As String, ByVal Descripcion As String, ByVal valorUnitario As Double, ByVal descuento As Double, ByVal objetoImp As String, Optional ByVal nIepsLitro As Double = 0)
        fe.ConceptoNuevo(ClabeProdServ, noIdentificacion, Cantidad, claveUnidad, Unidad, Descripcion, valorUnitario, descuento, objetoImp, nIepsLitro)
    End Sub

    ''' <summary>
    ''' nConcepto picks the concept in fe.Comprobante.Conceptos; base and amount come from the
    ''' caller, not computed here.
    ''' </summary>
    Public Sub TrasladoImpuesto(ByVal nConcepto As Integer, ByVal nBase As Double, ByVal nImporte As Double, ByVal tipoImpuesto As String, ByVal TipoFactor As String, ByVal TasaCuota As String, Optional ByVal nImpuestoOtro As Double = 0)
        fe.TrasladoImpuesto(fe.Comprobante.Conceptos(nConcepto), nBase, nImporte, tipoImpuesto, TipoFactor, TasaCuota, nImpuestoOtro)
    End Sub

    ''' <summary>
    ''' Passes quantity, unit value and discount in place of a base amount.
    ''' </summary>
    Public Sub TrasladoImpuestoMB(ByVal nConcepto As Integer, ByVal nCantidad As Double, ByVal valorUnitario As Double, ByVal Descuento As Double, ByVal nImporte As Double, ByVal tipoImpuesto As String, ByVal TipoFactor As String, ByVal TasaCuota As String)
        fe.TrasladoImpuestoMB(fe.Comprobante.Conceptos(nConcepto), nCantidad, valorUnitario, Descuento, nImporte, tipoImpuesto, TipoFactor, TasaCuota)
    End Sub

    ''' <summary>
    ''' Per-concept withholding; the concept is found by index exactly as in TrasladoImpuesto.
    ''' </summary>
    Public Sub RetencionImpuesto(ByVal nConcepto As Integer, ByVal nBase As Double, ByVal nImpuesto As Double, ByVal tipoImpuesto As String, ByVal TipoFactor As String, ByVal TasaCuota As String)
        fe.RetencionImpuesto(fe.Comprobante.Conceptos(nConcepto), nBase, nImpuesto, tipoImpuesto, TipoFactor, TasaCuota)
    End Sub

    ''' <summary>
    ''' Takes no concept index, so it applies to the voucher as a whole; Base is Decimal while
    ''' Importe is Double.
    ''' </summary>
    Public Sub Traslados(ByVal Base As Decimal, ByVal Impuesto As String, ByVal tipoFactor As String, ByVal tasaCuota As String, ByVal Importe As Double, Optional ByVal nImpuestoOtro As Double = 0)
        fe.Traslados(Base, Impuesto, tipoFactor, tasaCuota, Importe, nImpuestoOtro)
    End Sub

    ''' <summary>
    ''' Voucher-level exempt transfer, with only a base amount to pass on.
    ''' </summary>
    Public Sub TrasladoExento(ByVal Base As Decimal)
        fe.TrasladoExento(Base)
    End Sub

    ''' <summary>
    ''' Voucher-level withholding: just the tax code and amount go through.
    ''' </summary>
    Public Sub Retenciones(ByVal impuesto As String, ByVal importe As Double)
        fe.Retenciones(impuesto, importe)
    End Sub

    ''' <summary>
    ''' Takes no arguments, so its result depends only on the state fe already holds.
    ''' </summary>
    Public Sub calculaDescuento()
        fe.calculaDescuento()
    End Sub

    ''' <summary>
    ''' Argument-less like calculaDescuento; works on whatever fe has gathered so far.
    ''' </summary>
    Public Sub calculaImpuestosRetenidos()
        fe.calculaImpuestosRetenidos()
    End Sub

    ''' <summary>
    ''' Argument-less; works on the transfers already held in fe.
    ''' </summary>
    Public Sub calculaImpuestosTraslados()
        fe.calculaImpuestosTraslados()
    End Sub

    ''' <summary>
    ''' Argument-less; works on the exempt transfers already held in fe.
    ''' </summary>
    Public Sub calculaImpuestosTrasladosExento()
        fe.calculaImpuestosTrasladosExento()
    End Sub

    ''' <summary>
    ''' Attaches third-party data to the concept at index nConcepto.
    ''' </summary>
    Public Sub ACuentadeTerceros(ByVal nConcepto As Integer, ByVal RFC As String, ByVal Nombre As String, ByVal Regimen As String, ByVal Domicilio As String)
        fe.ACuentadeTerceros(fe.Comprobante.Conceptos(nConcepto), RFC, Nombre, Regimen, Domicilio)
    End Sub

    ''' <summary>
    ''' Adds a customs record number to the concept at index nConcepto.
    ''' </summary>
    Public Sub InformacionAduanera(ByVal nConcepto As Integer, ByVal Pedimento As String)
        fe.InformacionAduanera(fe.Comprobante.Conceptos(nConcepto), Pedimento)
    End Sub

    ''' <summary>
    ''' Adds a property account number to the concept at index nConcepto.
    ''' </summary>
    Public Sub CuentaPredial(ByVal nConcepto As Integer, ByVal CuentaPredial As String)
        fe.CuentaPredial(fe.Comprobante.Conceptos(nConcepto), CuentaPredial)
    End Sub

    ''' <summary>
    ''' The only per-concept method here that returns something; it passes back fe's text result
    ''' unchanged.
    ''' </summary>
    Public Function IEDU(ByVal nConcepto As Integer, ByVal nombreAlumno As String, ByVal CURB As String, ByVal nivelEducativo As String, ByVal autRVOE As String, ByVal rfcPago As String) As String
        Return fe.IEDU(fe.Comprobante.Conceptos(nConcepto), nombreAlumno, CURB, nivelEducativo, autRVOE, rfcPago)
    End Function

    ''' <summary>
    ''' Each optional amount arrives paired with a Boolean (ValorUnitarioSpec, ImporteSpec) that is
    ''' forwarded alongside it.
    ''' </summary>
    Public Sub ConceptoParte(ByVal Concepto As Integer, ByVal ClaveProdServ As String, ByVal NoIdentificacion As String, ByVal Cantidad As Double, ByVal Unidad As String, ByVal Descripcion As String, ByVal ValorUnitarioSpec As Boolean, ByVal ValorUnitario As Double, ByVal ImporteSpec As Boolean, ByVal Importe As Double, ByVal InformacionAduanera As String)
        fe.ConceptoParte(fe.Comprobante.Conceptos(Concepto), ClaveProdServ, NoIdentificacion, Cantidad, Unidad, Descripcion, ValorUnitarioSpec, ValorUnitario, ImporteSpec, Importe, InformacionAduanera)
    End Sub

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Sub datosDonataria(ByVal fechaAutorizacion As Date, ByVal Leyenda As String, ByVal noAutorizacion As String)
        fe.datosDonataria(fechaAutorizacion, Leyenda, noAutorizacion)
    End Sub


    ''' <summary>
    ''' Local taxes take Double amounts and rates, unlike the Decimal amounts of Pagos.
    ''' </summary>
    Public Sub trasladosLocales(ByVal ImpLocTrasladado As String, ByVal Importe As Double, ByVal TasadeTraslado As Double)
        fe.trasladosLocales(ImpLocTrasladado, Importe, TasadeTraslado)
    End Sub

    ''' <summary>
    ''' Counterpart of trasladosLocales for withheld local taxes.
    ''' </summary>
    Public Sub retencionesLocales(ByVal ImpLocRetenido As String, ByVal Importe As Double, ByVal TasaRetencion As Double)
        fe.retencionesLocales(ImpLocRetenido, Importe, TasaRetencion)
    End Sub

#End Region


#Region "Detallista"

    ''' <summary>
    ''' Detallista values arrive as Integer codes and Boolean flags, which COM clients can pass
    ''' without knowing fe's types.
    ''' </summary>
    Public Sub creaDetallista(ByVal Status As Integer, ByVal Identification As Integer, ByVal totalAmount As Decimal)
        fe.creaDetallista(Status, Identification, totalAmount)
    End Sub

    ''' <summary>
    ''' Forwarded unchanged; Code travels as an Integer.
    ''' </summary>
    Public Sub specialInstruccionDetallistaXML(ByVal Code As Integer, ByVal Text As String)
        fe.specialInstruccionDetallistaXML(Code, Text)
    End Sub

    ''' <summary>
    ''' Specified is forwarded together with the date it goes with.
    ''' </summary>
    Public Sub orderIdentificationDetallistaXML(ByVal Value As String, ByVal Specified As Boolean, ByVal Fecha As Date)
        fe.orderIdentificationDetallistaXML(Value, Specified, Fecha)
    End Sub

    Public Sub AdditionalInformationDetallistaXML(ByVal type As Integer, ByVal value As String)
        fe.AdditionalInformationDetallistaXML(type, value)
    End Sub

    ''' <summary>
    ''' Same pattern as orderIdentificationDetallistaXML: a reference, its flag and a date.
    ''' </summary>
    Public Sub deliveryNoteDetallistaXML(ByVal Referencia As String, ByVal Specified As Boolean, ByVal Fecha As Date)
        fe.deliveryNoteDetallistaXML(Referencia, Specified, Fecha)
    End Sub

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Sub BuyerDetallistaXML(ByVal gln As String, ByVal Person As String)
        fe.BuyerDetallistaXML(gln, Person)
    End Sub

    ''' <summary>
    ''' Forwarded unchanged; Type travels as an Integer.
    ''' </summary>
    Public Sub SellerDetallistaXML(ByVal gln As String, ByVal Type As Integer, ByVal Value As String)
        fe.SellerDetallistaXML(gln, Type, Value)
    End Sub

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Sub shipToDetallistaXML(ByVal gln As String, ByVal name As String, ByVal street As String, ByVal city As String, ByVal postal As String)
        fe.shipToDetallistaXML(gln, name, street, city, postal)
    End Sub

    ''' <summary>
    ''' Forwarded unchanged; type travels as an Integer.
    ''' </summary>
    Public Sub InvoiceCreatorDetallistaXML(ByVal gln As String, ByVal type As Integer, ByVal value As String, ByVal name As String, ByVal address As String, ByVal city As String, ByVal postal As String)
        fe.InvoiceCreatorDetallistaXML(gln, type, value, name, address, city, postal)
    End Sub

    ''' <summary>
    ''' Takes only a gln value.
    ''' </summary>
    Public Sub CustomsDetallistaXML(ByVal gln As String)
        fe.CustomsDetallistaXML(gln)
    End Sub

    ''' <summary>
    ''' Specified travels with the exchange rate Tipo it qualifies.
    ''' </summary>
    Public Sub CurrencyDetallistaXML(ByVal moneda As Integer, ByVal Funcion As Integer, ByVal Specified As Boolean, ByVal Tipo As Decimal)
        fe.CurrencyDetallistaXML(moneda, Funcion, Specified, Tipo)
    End Sub

    ''' <summary>
    ''' RelationTimeSpecified travels with RelationTime; Period and Percentage are passed as text.
    ''' </summary>
    Public Sub PaymentTermsDetallistaXML(ByVal TermsEvent As Integer, ByVal RelationTime As Integer, ByVal RelationTimeSpecified As Boolean, ByVal NetPayment As Integer, ByVal Period As String, ByVal Discount As Integer, ByVal Percentage As String)
        fe.PaymentTermsDetallistaXML(TermsEvent, RelationTime, RelationTimeSpecified, NetPayment, Period, Discount, Percentage)
    End Sub

    ''' <summary>
    ''' sequenceNumber defaults to "" when the client omits it.
    ''' </summary>
    Public Sub allowanceChargeDetallistaXML(ByVal ChargeType As Integer, ByVal settlementType As Integer, ByVal TypeSpecified As Boolean, ByVal Type As Integer, ByVal percentage As Decimal, Optional ByVal sequenceNumber As String = "")
        fe.allowanceChargeDetallistaXML(ChargeType, settlementType, TypeSpecified, Type, percentage, sequenceNumber)
    End Sub

    ''' <summary>
    ''' Full line-item form with thirty-nine arguments, each forwarded in the same order; the
    ''' ...Specified flags sit right before the values they qualify.
    ''' </summary>
    Public Sub LineItemDetallistaXML(ByVal number As String, ByVal gtin As String, ByVal IDType As Integer, ByVal IDText As String, ByVal LanguageSpecified As Boolean, ByVal Language As Integer, ByVal longText As String, ByVal unitOfMeasure As String, ByVal QTYOfMeasure As String, ByVal aditionalQuantityValue As Integer, ByVal aditionalQuantityQTY As Decimal, ByVal GPamount As Decimal, ByVal NPamount As Decimal, ByVal gln As String, ByVal referenceIdentification As String, ByVal alternatePartyIdentification As String, ByVal ReferenceDate As Date, ByVal NameAndAddress As String, ByVal serialShippingContainerCode As Integer, ByVal serialShippingContainerValue As String, ByVal palletQuantity As String, ByVal palletInformation As Integer, ByVal methodOfPayment As Integer, ByVal productionDateEspecified As Boolean, ByVal productionDate As Date, ByVal allowanceChargeType As Integer, ByVal settlementType As Integer, ByVal sequenceNumber As String, ByVal specialServicesTypeSpecified As Boolean, ByVal specialServicesType As Integer, ByVal MAPpercentage As Decimal, ByVal taxTypeDescription As Integer, ByVal referenceNumber As String, ByVal taxAmount As Decimal, ByVal taxPercentage As Decimal, ByVal taxCategorySpecified As Boolean, ByVal taxCategory As Integer, ByVal TLAgrossAmount As Decimal, ByVal TLAnetAmount As Decimal)
        fe.LineItemDetallistaXML(number, gtin, IDType, IDText, LanguageSpecified, Language, longText, unitOfMeasure, QTYOfMeasure, aditionalQuantityValue, aditionalQuantityQTY, GPamount, NPamount, gln, referenceIdentification, alternatePartyIdentification, ReferenceDate, NameAndAddress, serialShippingContainerCode, serialShippingContainerValue, palletQuantity, palletInformation, methodOfPayment, productionDateEspecified, productionDate, allowanceChargeType, settlementType, sequenceNumber, specialServicesTypeSpecified, specialServicesType, MAPpercentage, taxTypeDescription, referenceNumber, taxAmount, taxPercentage, taxCategorySpecified, taxCategory, TLAgrossAmount, TLAnetAmount)
    End Sub

    ''' <summary>
    ''' Short form: it calls fe.LineItemDetallistaXML with only thirteen arguments, so it binds to a
    ''' different overload of fe's method than LineItemDetallistaXML above.
    ''' </summary>
    Public Sub LineITemDetallistaXML1(ByVal number As String, ByVal gtin As String, ByVal IDType As Integer, ByVal IDText As String, ByVal LanguageSpecified As Boolean, ByVal Language As Integer, ByVal longText As String, ByVal unitOfMeasure As String, ByVal QTYOfMeasure As String, ByVal GPamount As Decimal, ByVal NPamount As Decimal, ByVal TLAgrossAmount As Decimal, ByVal TLAnetAmount As Decimal)
        fe.LineItemDetallistaXML(number, gtin, IDType, IDText, LanguageSpecified, Language, longText, unitOfMeasure, QTYOfMeasure, GPamount, NPamount, TLAgrossAmount, TLAnetAmount)
    End Sub

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Sub TotalAmount(ByVal TotalAmount As Decimal)
        fe.TotalAmount(TotalAmount)
    End Sub

    ''' <summary>
    ''' Amount is passed as text while AmountSpecified says whether it applies.
    ''' </summary>
    Public Sub TotalAllowanceChargeDetallistaXML(ByVal allowanceOrChargeType As Integer, ByVal specialServicesTypeSpecified As Boolean, ByVal specialServicesType As Integer, ByVal AmountSpecified As Boolean, ByVal Amount As String)
        fe.TotalAllowanceChargeDetallistaXML(allowanceOrChargeType, specialServicesTypeSpecified, specialServicesType, AmountSpecified, Amount)
    End Sub

#End Region


#Region "Nomina"
    ''' <summary>
    ''' The dates are VB Date values and the days an Integer.
    ''' </summary>
    Public Sub creaNomina(ByVal TipoNomina As String, ByVal FechaPago As Date, ByVal FechaInicialPago As Date, ByVal FechaFinalPago As Date, ByVal NumDiasPagados As Integer)
        fe.creaNomina(TipoNomina, FechaPago, FechaInicialPago, FechaFinalPago, NumDiasPagados)
    End Sub

    Public Sub nominaEmisor(ByVal curp As String, ByVal RegistroPatronal As String, ByVal RFCPatronOrigen As String)
        ' Calls the same fe.nominaEmisor as nominaEmisorSNCF, filling the last two arguments with
        ' "" and 0.
        fe.nominaEmisor(curp, RegistroPatronal, RFCPatronOrigen, "", 0)
    End Sub

    ''' <summary>
    ''' Forwards the resource origin and amount that nominaEmisor leaves empty.
    ''' </summary>
    Public Sub nominaEmisorSNCF(ByVal curp As String, ByVal RegistroPatronal As String, ByVal RFCPatronOrigen As String, ByVal origenRecurso As String, ByVal montoRecursos As Double)
        fe.nominaEmisor(curp, RegistroPatronal, RFCPatronOrigen, origenRecurso, montoRecursos)
    End Sub

    ''' <summary>
    ''' Each optional item comes with a ...Specified flag placed right before it, and all
    ''' twenty-four arguments keep fe's order.
    ''' </summary>
    Public Sub nominaReceptor(ByVal curp As String, ByVal NumSeguridadSocial As String, ByVal FechaInicioRelLaboral As Date, ByVal antiguedad As String, ByVal tipocontrato As String, ByVal sindicalizadoSpecified As Boolean, ByVal sindicalizado As Boolean, ByVal TipoJornadaSpecified As Boolean, ByVal tipoJornada As String, ByVal tipoRegimen As String, ByVal numeroEmpleado As String, ByVal departamento As String, ByVal puesto As String, ByVal RiesgoPuestoSpecified As Boolean, ByVal riesgoPuesto As Integer, ByVal periodicidadPago As String, ByVal BancoSpecified As Boolean, ByVal banco As String, ByVal cuentaBancaria As String, ByVal SalarioBaseCotAporSpecified As Boolean, ByVal SalarioBaseCotApor As Double, ByVal SalarioDiarioIntegradoSpecified As Boolean, ByVal SalarioDiarioIntegrado As Double, ByVal claveEntFed As String)
        fe.nominaReceptor(curp, NumSeguridadSocial, FechaInicioRelLaboral, antiguedad, tipocontrato, sindicalizadoSpecified, sindicalizado, TipoJornadaSpecified, tipoJornada, tipoRegimen, numeroEmpleado, departamento, puesto, RiesgoPuestoSpecified, riesgoPuesto, periodicidadPago, BancoSpecified, banco, cuentaBancaria, SalarioBaseCotAporSpecified, SalarioBaseCotApor, SalarioDiarioIntegradoSpecified, SalarioDiarioIntegrado, claveEntFed)
    End Sub

    Public Sub nominaSubContratacion(ByVal RFCLabora As String, ByVal PorcentajeTiempo As String)
        fe.nominaSubContratacion(RFCLabora, PorcentajeTiempo)
    End Sub

    ''' <summary>
    ''' Returns the last index of Percepciones.Percepcion after the call, the value
    ''' nominaHorasExtras takes as nPercepcion.
    ''' </summary>
    Public Function nominaPercepcion(ByVal Clave As String, ByVal Concepto As String, ByVal ImporteExento As Double, ByVal ImporteGravado As Double, ByVal TipoPercepcion As String, ByVal TotalSeparacionIndemnizacion As Double, ByVal TotalJubilacionPensionRetiro As Double, ByVal IngresoAcumulable As Double, ByVal IngresoNoAcumulable As Double, ByVal MontoDiario As Double, ByVal TotalPagado As Double, ByVal NumAniosServicio As Integer, ByVal UltimoSueldoMensOrd As Double) As Integer
        fe.nominaPercepcion(Clave, Concepto, ImporteExento, ImporteGravado, TipoPercepcion, TotalSeparacionIndemnizacion, TotalJubilacionPensionRetiro, IngresoAcumulable, IngresoNoAcumulable, MontoDiario, TotalPagado, NumAniosServicio, UltimoSueldoMensOrd)
        ' Throws NullReferenceException if fe.nomina or its Percepciones is still Nothing.
        Return fe.nomina.Percepciones.Percepcion.Length - 1
    End Function

    ''' <summary>
    ''' Forwarded unchanged; unlike nominaPercepcion it returns no index.
    ''' </summary>
    Public Sub nominaDeduccion(ByVal Clave As String, ByVal Concepto As String, ByVal Importe As Double, ByVal TipoDeduccion As String, ByVal TotalImpuestosRetenidos As Double, ByVal TotalOtrasDeducciones As Double)
        fe.nominaDeduccion(Clave, Concepto, Importe, TipoDeduccion, TotalImpuestosRetenidos, TotalOtrasDeducciones)
    End Sub

    ''' <summary>
    ''' nPercepcion picks the perception that the overtime is added to; an out-of-range value throws
    ''' before fe is called.
    ''' </summary>
    Public Sub nominaHorasExtras(ByVal nPercepcion As Integer, ByVal Dias As Integer, ByVal cantHorasExtra As Integer, ByVal ImportePagado As Double, ByVal TipoHoras As String)
        fe.nominaHorasExtras(fe.nomina.Percepciones.Percepcion(nPercepcion), Dias, cantHorasExtra, ImportePagado, TipoHoras)
    End Sub

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Sub nominaIncapacidades(ByVal DiasIncapacidad As Integer, ByVal TipoIncapacidad As String, ByVal Importe As Double)
        fe.nominaIncapacidades(DiasIncapacidad, TipoIncapacidad, Importe)
    End Sub

    ''' <summary>
    ''' Anio is a Short, so values outside -32768 to 32767 fail when the COM argument is converted.
    ''' </summary>
    Public Sub nominaOtrosPagos(ByVal TipoOtroPago As String, ByVal Clave As String, ByVal Concepto As String, ByVal Importe As Double, ByVal SubsidioCausado As Double, ByVal Anio As Short, ByVal RemanenteSalFav As Double, ByVal SaldoAFavor As Double)
        fe.nominaOtrosPagos(TipoOtroPago, Clave, Concepto, Importe, SubsidioCausado, Anio, RemanenteSalFav, SaldoAFavor)
    End Sub

    ''' <summary>
    ''' No arguments, so it works only from the payroll data already held in fe.
    ''' </summary>
    Public Sub nominaTotales()
        fe.nominaTotales()
    End Sub

    ''' <summary>
    ''' Calls fe.creaNotario, which differs from this method's name only in case; adscripion
    ''' defaults to "".
    ''' </summary>
    Public Sub CreaNotario(ByVal CURP As String, ByVal notaria As Integer, ByVal entidad As String, Optional ByVal adscripion As String = "")
        fe.creaNotario(CURP, notaria, entidad, adscripion)
    End Sub

    ''' <summary>
    ''' Every optional address part defaults to "".
    ''' </summary>
    Public Sub NotarioInmueble(ByVal tipo As String, ByVal calle As String, ByVal cp As String, ByVal estado As String, ByVal municipio As String, ByVal pais As String, Optional ByVal noexterior As String = "", Optional ByVal nointerior As String = "", Optional ByVal colonia As String = "", Optional ByVal localidad As String = "", Optional ByVal referencia As String = "")
        fe.NotarioInmueble(tipo, calle, cp, estado, municipio, pais, noexterior, nointerior, colonia, localidad, referencia)
    End Sub

    ''' <summary>
    ''' Amounts are Decimal.
    ''' </summary>
    Public Sub NotarioOperacion(ByVal NumInstrumental As String, ByVal FechaNotarial As Date, ByVal MontoOperacion As Decimal, ByVal SubTotal As Decimal, ByVal IVA As Decimal)
        fe.NotarioOperacion(NumInstrumental, FechaNotarial, MontoOperacion, SubTotal, IVA)
    End Sub

    ''' <summary>
    ''' Optional name parts and CURP default to "" and the share porcentaje to 0.
    ''' </summary>
    Public Sub NotarioEnajenante(ByVal copropiedad As Boolean, ByVal nombre As String, ByVal rfc As String, Optional ByVal apaterno As String = "", Optional ByVal amaterno As String = "", Optional ByVal curp As String = "", Optional ByVal porcentaje As Decimal = 0)
        fe.NotarioEnajenante(copropiedad, nombre, rfc, apaterno, amaterno, curp, porcentaje)
    End Sub

    ''' <summary>
    ''' Same shape as NotarioEnajenante, forwarded to fe.NotarioAdquiriente.
    ''' </summary>
    Public Sub NotarioAdquiriente(ByVal copropiedad As Boolean, ByVal nombre As String, ByVal rfc As String, Optional ByVal apaterno As String = "", Optional ByVal amaterno As String = "", Optional ByVal curp As String = "", Optional ByVal porcentaje As Decimal = 0)
        fe.NotarioAdquiriente(copropiedad, nombre, rfc, apaterno, amaterno, curp, porcentaje)
    End Sub

    ''' <summary>
    ''' The two ...Specified arguments are Integer here, not Boolean, and are forwarded as they
    ''' arrive.
    ''' </summary>
    Public Sub creaINE(ByVal idContabilidad As Integer, ByVal TipoComite As Integer, ByVal TipoProceso As String, ByVal IdContabilidadSpecified As Integer, ByVal TipoComiteSpecified As Integer)
        fe.creaINE(idContabilidad, TipoComite, TipoProceso, IdContabilidadSpecified, TipoComiteSpecified)
    End Sub

    ''' <summary>
    ''' Unlike the other creators, returns fe's own result instead of an array length minus one.
    ''' </summary>
    Public Function INEEntidad(ByVal ambito As Integer, ByVal claveDeEntidad As String, ByVal AmbitoSpecified As Integer) As Integer
        Return fe.INEEntidad(ambito, claveDeEntidad, AmbitoSpecified)
    End Function

    ''' <summary>
    ''' nEntidad identifies the entity to which the accounting id is added; fe's result is returned
    ''' as it comes.
    ''' </summary>
    Public Function INEEntidadContabilidad(ByVal nEntidad As Integer, ByVal idContabilidad As Integer) As Integer
        Return fe.INEEntidadContabilidad(nEntidad, idContabilidad)
    End Function


#End Region

#Region "ComercioExterior"


    ''' <summary>
    ''' Each optional value is preceded by its ...Specified Boolean.
    ''' </summary>
    Public Sub CreaComercioExt(ByVal MotivoTraslado As String, ByVal ClavePedimentoSpecified As Boolean, ByVal CertificadoOrigenSpecified As Boolean, ByVal CertificadoOrigen As Integer, ByVal NumCertificadoOrigen As String, ByVal NumExpConfiable As String, ByVal IncotermSpecified As Boolean, ByVal Incoterm As Integer, ByVal SubdivisionSpecified As Boolean, ByVal Subdivision As Integer, ByVal Observaciones As String, ByVal tCambioUSDSpecified As Boolean, ByVal tCambioUSD As Double, ByVal TotalUSDSpecified As Boolean, ByVal TotalUSD As Double)
        fe.CreaComercioExt(MotivoTraslado, ClavePedimentoSpecified, CertificadoOrigenSpecified, CertificadoOrigen, NumCertificadoOrigen, NumExpConfiable, IncotermSpecified, Incoterm, SubdivisionSpecified, Subdivision, Observaciones, tCambioUSDSpecified, tCambioUSD, TotalUSDSpecified, TotalUSD)
    End Sub

    ''' <summary>
    ''' Optional address parts come with ColoniaSpecified, LocalidadSpecified and MunicipioSpecified
    ''' flags.
    ''' </summary>
    Public Sub ComExtEmisor(ByVal CURP As String, ByVal Calle As String, ByVal CodigoPostal As String, ByVal ColoniaSpecified As Boolean, ByVal Colonia As String, ByVal Estado As String, ByVal LocalidadSpecified As Boolean, ByVal Localidad As String, ByVal MunicipioSpecified As Boolean, ByVal Municipio As String, ByVal NumeroExterior As String, ByVal NumeroInterior As String, ByVal Pais As String, ByVal Referencia As String)
        fe.ComExtEmisor(CURP, Calle, CodigoPostal, ColoniaSpecified, Colonia, Estado, LocalidadSpecified, Localidad, MunicipioSpecified, Municipio, NumeroExterior, NumeroInterior, Pais, Referencia)
    End Sub

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Sub ComExtPropietario(ByVal NumReg As String, ByVal Residencia As String)
        fe.ComExtPropietario(NumReg, Residencia)
    End Sub

    ''' <summary>
    ''' All receiver address parts are plain strings, forwarded unchanged.
    ''' </summary>
    Public Sub ComExtReceptor(ByVal NumReg As String, ByVal Calle As String, ByVal CodigoPostal As String, ByVal Colonia As String, ByVal Estado As String, ByVal Localidad As String, ByVal Municipio As String, ByVal NumeroExterior As String, ByVal NumeroInterior As String, ByVal Pais As String, ByVal Referencia As String)
        fe.ComExtReceptor(NumReg, Calle, CodigoPostal, Colonia, Estado, Localidad, Municipio, NumeroExterior, NumeroInterior, Pais, Referencia)
    End Sub

    ''' <summary>
    ''' Same address shape as ComExtReceptor plus Nombre.
    ''' </summary>
    Public Sub ComExtDestinatario(ByVal NumReg As String, ByVal Nombre As String, ByVal Calle As String, ByVal CodigoPostal As String, ByVal Colonia As String, ByVal Estado As String, ByVal Localidad As String, ByVal Municipio As String, ByVal NumeroExterior As String, ByVal NumeroInterior As String, ByVal Pais As String, ByVal Referencia As String)
        fe.ComExtDestinatario(NumReg, Nombre, Calle, CodigoPostal, Colonia, Estado, Localidad, Municipio, NumeroExterior, NumeroInterior, Pais, Referencia)
    End Sub

    ''' <summary>
    ''' Returns the last index of ComercioExt.Mercancias, the value ComExtDescripEsp takes as
    ''' Concepto; e.g. 0 after the first good.
    ''' </summary>
    Public Function ComExtMercancias(ByVal noIdentificacion As String, ByVal ValorDolares As Double, ByVal CantAduanaSpecified As Boolean, ByVal CantidadAduana As Double, ByVal FraArancelariaSpecified As Boolean, ByVal FraccionArancelaria As String, ByVal UnAduanaSpecified As Boolean, ByVal UnidadAduana As String, ByVal ValUnAduanaSpecified As Boolean, ByVal ValorUnitarioAduana As Double) As Integer
        fe.ComExtMercancias(noIdentificacion, ValorDolares, CantAduanaSpecified, CantidadAduana, FraArancelariaSpecified, FraccionArancelaria, UnAduanaSpecified, UnidadAduana, ValUnAduanaSpecified, ValorUnitarioAduana)
        Return fe.ComercioExt.Mercancias.Length - 1
    End Function

    ''' <summary>
    ''' Concept indexes the foreign-trade goods array, not Comprobante.Conceptos.
    ''' </summary>
    Public Sub ComExtDescripEsp(ByVal Concepto As Integer, ByVal Marca As String, ByVal Modelo As String, ByVal Serie As String, ByVal SubModelo As String)
        fe.ComExtDescripEsp(fe.ComercioExt.Mercancias(Concepto), Marca, Modelo, Serie, SubModelo)
    End Sub

#End Region

#Region "Pagos"

    ''' <summary>
    ''' FechaPago arrives as text; CertPago and SelloPago arrive as base64 text and are decoded by
    ''' strToByteArray, so "" goes on as Nothing and non-base64 text throws before fe is called.
    ''' Returns the last index of fe.pagos.Pago.
    ''' </summary>
    Public Function creaPagos(ByVal FechaPago As String, ByVal formaDePago As String, ByVal MonedaP As String, ByVal TipoCambioP As Double, ByVal Monto As Double, ByVal NumOperacion As String, ByVal RfcEmisorCtaOrd As String, ByVal NomBancoOrdExt As String, ByVal CtaOrdenante As String, ByVal RfcEmisorCtaBen As String, ByVal CtaBeneficiario As String, Optional ByVal TipoCadPago As String = "", Optional ByVal CertPago As String = "", Optional ByVal CadPago As String = "", Optional ByVal SelloPago As String = "") As Integer
        fe.creaPagos(FechaPago, formaDePago, MonedaP, TipoCambioP, Monto, NumOperacion, RfcEmisorCtaOrd, NomBancoOrdExt, CtaOrdenante, RfcEmisorCtaBen, CtaBeneficiario, TipoCadPago, strToByteArray(CertPago), CadPago, strToByteArray(SelloPago))
        Return fe.pagos.Pago.Length - 1
    End Function

    ''' <summary>
    ''' nConcepto is the payment index from creaPagos; the result is the last index of that
    ''' payment's DoctoRelacionado, e.g. 1 after its second related document.
    ''' </summary>
    Public Function creaDoctoRelacionado(ByVal nConcepto As Integer, ByVal IdDocumento As String, ByVal Serie As String, ByVal Folio As String, ByVal MonedaDR As String, ByVal EquivalenciaDR As Decimal, ByVal NumParcialidad As Integer, ByVal ImpSaldoAnt As Decimal, ByVal ImpPagado As Decimal, ByVal ImpSaldoInsoluto As Decimal, ByVal ObjetoImpDR As String) As Long
        fe.creaDoctoRelacionado(fe.pagos.Pago(nConcepto), IdDocumento, Serie, Folio, MonedaDR, EquivalenciaDR, NumParcialidad, ImpSaldoAnt, ImpPagado, ImpSaldoInsoluto, ObjetoImpDR)
        Return fe.pagos.Pago(nConcepto).DoctoRelacionado.Length - 1
    End Function

    ''' <summary>
    ''' Two indexes: the payment from creaPagos, then the related document from
    ''' creaDoctoRelacionado.
    ''' </summary>
    Public Sub PagosImpuestosRetDR(ByVal nConceptoPago As Integer, ByVal nConceptoRel As Integer, ByVal BaseDR As Decimal, ByVal ImpuestoDR As String, ByVal TipoFactorDR As String, ByVal TasaOCuotaDR As String, ByVal ImporteDR As Decimal)
        fe.PagosImpuestosRetDR(fe.pagos.Pago(nConceptoPago).DoctoRelacionado(nConceptoRel), BaseDR, ImpuestoDR, TipoFactorDR, TasaOCuotaDR, ImporteDR)
    End Sub

    ''' <summary>
    ''' ImporteDRSpecified travels with ImporteDR; TasaOCuotaDR is passed as text.
    ''' </summary>
    Public Sub PagosImpuestosTraDR(ByVal nConceptoPago As Integer, ByVal nConceptoRel As Integer, ByVal BaseDR As Decimal, ByVal ImpuestoDR As String, ByVal TipoFactorDR As String, ByVal TasaOCuotaDR As String, ByVal ImporteDRSpecified As Boolean, ByVal ImporteDR As Decimal)
        fe.PagosImpuestosTraDR(fe.pagos.Pago(nConceptoPago).DoctoRelacionado(nConceptoRel), BaseDR, ImpuestoDR, TipoFactorDR, TasaOCuotaDR, ImporteDRSpecified, ImporteDR)
    End Sub

    ''' <summary>
    ''' Payment-level withholding: only the tax code and amount for payment nConcepto.
    ''' </summary>
    Public Sub PagosImpuestosPRet(ByVal nConcepto As Integer, ByVal ImpuestoP As String, ByVal ImporteP As Decimal)
        fe.PagosImpuestosPRet(fe.pagos.Pago(nConcepto), ImpuestoP, ImporteP)
    End Sub

    ''' <summary>
    ''' ImportePSpecified is forwarded with ImporteP; TasaOCuotaP is text.
    ''' </summary>
    Public Sub PagosImpuestosPTra(ByVal nConcepto As Integer, ByVal BaseP As Decimal, ByVal ImpuestoP As String, ByVal TipoFactorP As String, ByVal TasaOCuotaP As String, ByVal ImportePSpecified As Boolean, ByVal ImporteP As Decimal)
        fe.PagosImpuestosPTra(fe.pagos.Pago(nConcepto), BaseP, ImpuestoP, TipoFactorP, TasaOCuotaP, ImportePSpecified, ImporteP)
    End Sub

    ''' <summary>
    ''' All eleven totals are Decimal and are forwarded in the order fe declares them.
    ''' </summary>
    Public Sub PagosTotales(ByVal TotalRetencionesIVA As Decimal, ByVal TotalRetencionesISR As Decimal, ByVal TotalRetencionesIEPS As Decimal, ByVal TotalTrasladosBaseIVA16 As Decimal, ByVal TotalTrasladosImpuestoIVA16 As Decimal, ByVal TotalTrasladosBaseIVA8 As Decimal, ByVal TotalTrasladosImpuestoIVA8 As Decimal, ByVal TotalTrasladosBaseIVA0 As Decimal, ByVal TotalTrasladosImpuestoIVA0 As Decimal, ByVal TotalTrasladosBaseIVAExento As Decimal, ByVal MontoTotalPagos As Decimal)
        fe.PagosTotales(TotalRetencionesIVA, TotalRetencionesISR, TotalRetencionesIEPS, TotalTrasladosBaseIVA16, TotalTrasladosImpuestoIVA16, TotalTrasladosBaseIVA8, TotalTrasladosImpuestoIVA8, TotalTrasladosBaseIVA0, TotalTrasladosImpuestoIVA0, TotalTrasladosBaseIVAExento, MontoTotalPagos)
    End Sub

#End Region

#Region "CartaPorte"
    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Sub CreaCartaPorte(ByVal IdCCP As String, ByVal TranspInternac As String, ByVal RegimenAduanero As String, ByVal EntradaSalidaMerc As String, ByVal ViaEntradaSalida As String, ByVal PaisOrigenDestino As String, ByVal RegistroISTMO As String, ByVal UbicacionPoloOrigen As String, ByVal UbicacionPoloDestino As String)
        fe.CreaCartaPorte(IdCCP, TranspInternac, RegimenAduanero, EntradaSalidaMerc, ViaEntradaSalida, PaisOrigenDestino, RegistroISTMO, UbicacionPoloOrigen, UbicacionPoloDestino)
    End Sub
    ''' <summary>
    ''' Returns the last index of CartaPorte.Ubicaciones, which CartaPorteDomicilio takes as
    ''' Concepto.
    ''' </summary>
    Public Function CartaPorteUbicaciones(ByVal TipoUbicacion As String, ByVal IdUbicacion As String, ByVal RFCRemitenteDestinatario As String, ByVal NombreRemitenteDestinatario As String, ByVal RegTrib As String, ByVal ResidenciaFiscal As String, ByVal NumEstacion As String, ByVal NombreEstacion As String, ByVal NavegacionTrafico As String, ByVal FechaHoraSalidaLlegada As DateTime, ByVal TipoEstacion As String, ByVal DistanciaRecorrida As Double) As Long
        fe.CartaPorteUbicaciones(TipoUbicacion, IdUbicacion, RFCRemitenteDestinatario, NombreRemitenteDestinatario, RegTrib, ResidenciaFiscal, NumEstacion, NombreEstacion, NavegacionTrafico, FechaHoraSalidaLlegada, TipoEstacion, DistanciaRecorrida)
        Return fe.CartaPorte.Ubicaciones.Length - 1
    End Function
    ''' <summary>
    ''' Concept is the location index returned by CartaPorteUbicaciones.
    ''' </summary>
    Public Sub CartaPorteDomicilio(ByVal Concepto As Integer, ByVal Calle As String, ByVal NumExterior As String, ByVal NumInterior As String, ByVal Colonia As String, ByVal Localidad As String, ByVal Referencia As String, ByVal Municipio As String, ByVal Estado As String, ByVal Pais As String, ByVal CodigoPostal As String)
        fe.CartaPorteDomicilio(fe.CartaPorte.Ubicaciones(Concepto), Calle, NumExterior, NumInterior, Colonia, Localidad, Referencia, Municipio, Estado, Pais, CodigoPostal)
    End Sub
    ''' <summary>
    ''' Sets the goods header; it returns no index.
    ''' </summary>
    Public Sub CartaPorteMercancias(ByVal UnidadPeso As String, ByVal PesoNetoTotal As Double, ByVal CargoPorTasacion As Double, ByVal LogisticaInversaRecoleccionDevolucion As String)
        fe.CartaPorteMercancias(UnidadPeso, PesoNetoTotal, CargoPorTasacion, LogisticaInversaRecoleccionDevolucion)
    End Sub
    ''' <summary>
    ''' Returns the last index of CartaPorte.Mercancias.Mercancia, used by the three methods that
    ''' follow.
    ''' </summary>
    Public Function CartaPorteMercancia(ByVal BienesTransp As String, ByVal ClaveSTCC As String, ByVal Descripcion As String, ByVal Cantidad As Decimal, ByVal ClaveUnidad As String, ByVal Unidad As String, ByVal Dimensiones As String, ByVal MaterialPeligroso As String, ByVal CveMaterialPeligroso As String, ByVal Embalaje As String, ByVal DescripEmbalaje As String, ByVal SectorCOFEPRIS As String, ByVal NombreIngredienteActivo As String, ByVal NomQuimico As String, ByVal DenominacionGenericaProd As String, ByVal DenominacionDistintivaProd As String, ByVal Fabricante As String, ByVal FechaCaducidad As String, ByVal LoteMedicamento As String, ByVal FormaFarmaceutica As String, ByVal CondicionesEspTransp As String, ByVal RegistroSanitarioFolioAutorizacion As String, ByVal PermisoImportacion As String, ByVal FolioImpoVUCEM As String, ByVal NumCAS As String, ByVal RazonSocialEmpImp As String, ByVal NumRegSanPlagCOFEPRIS As String, ByVal DatosFabricante As String, ByVal DatosFormulador As String, ByVal DatosMaquilador As String, ByVal UsoAutorizado As String, ByVal PesoEnKg As Decimal, ByVal ValorMercancia As Decimal, ByVal Moneda As String, ByVal FraccionArancelaria As String, ByVal UUIDComercioExt As String, ByVal TipoMateria As String, ByVal DescripcionMateria As String) As Long
        fe.CartaPorteMercancia(BienesTransp, ClaveSTCC, Descripcion, Cantidad, ClaveUnidad, Unidad, Dimensiones, MaterialPeligroso, CveMaterialPeligroso, Embalaje, DescripEmbalaje, SectorCOFEPRIS, NombreIngredienteActivo, NomQuimico, DenominacionGenericaProd, DenominacionDistintivaProd, Fabricante, FechaCaducidad, LoteMedicamento, FormaFarmaceutica, CondicionesEspTransp, RegistroSanitarioFolioAutorizacion, PermisoImportacion, FolioImpoVUCEM, NumCAS, RazonSocialEmpImp, NumRegSanPlagCOFEPRIS, DatosFabricante, DatosFormulador, DatosMaquilador, UsoAutorizado, PesoEnKg, ValorMercancia, Moneda, FraccionArancelaria, UUIDComercioExt, TipoMateria, DescripcionMateria)
        Return fe.CartaPorte.Mercancias.Mercancia.Length - 1
    End Function
    ''' <summary>
    ''' Concept is the goods index from CartaPorteMercancia.
    ''' </summary>
    Public Sub CartaPorteMercanciaDocumentacionAduanera(ByVal Concepto As Integer, ByVal TipoDocumento As String, ByVal NumPedimento As String, ByVal IdentDocAduanero As String, ByVal RFCImpo As String)
        fe.CartaPorteMercanciaDocumentacionAduanera(fe.CartaPorte.Mercancias.Mercancia(Concepto), TipoDocumento, NumPedimento, IdentDocAduanero, RFCImpo)
    End Sub
    ''' <summary>
    ''' Concept is the goods index from CartaPorteMercancia; the weight is passed as text.
    ''' </summary>
    Public Sub CartaPorteMercanciaGuiasIdentifiacion(ByVal Concepto As Integer, ByVal NumeroGuiaIdentificacion As String, ByVal DescripGuiaIdentificacion As String, ByVal PesoGuiaIdentificacion As String)
        fe.CartaPorteMercanciaGuiasIdentifiacion(fe.CartaPorte.Mercancias.Mercancia(Concepto), NumeroGuiaIdentificacion, DescripGuiaIdentificacion, PesoGuiaIdentificacion)
    End Sub
    ''' <summary>
    ''' IDOrigen and IDDestino are location identifiers given as text, not array indexes.
    ''' </summary>
    Public Sub CartaPorteMercanciaCantTrans(ByVal Concepto As Integer, ByVal Cantidad As Decimal, ByVal IDOrigen As String, ByVal IDDestino As String, ByVal CvesTransporte As String)
        fe.CartaPorteMercanciaCantTrans(fe.CartaPorte.Mercancias.Mercancia(Concepto), Cantidad, IDOrigen, IDDestino, CvesTransporte)
    End Sub
    ''' <summary>
    ''' Forwards the weights of the goods at index Concept.
    ''' </summary>
    Public Sub CartaPorteMercanciaDetMercancia(ByVal Concepto As Integer, ByVal UnidadPeso As String, ByVal PesoBruto As Decimal, ByVal PesoNeto As Decimal, ByVal PesoTara As Decimal, ByVal NumPiezas As Integer)
        fe.CartaPorteMercanciaDetMercancia(fe.CartaPorte.Mercancias.Mercancia(Concepto), UnidadPeso, PesoBruto, PesoNeto, PesoTara, NumPiezas)
    End Sub
    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Sub CartaPorteAutotransporte(ByVal PermSCT As String, ByVal NumPermisoSCT As String)
        fe.CartaPorteAutotransporte(PermSCT, NumPermisoSCT)
    End Sub
    ''' <summary>
    ''' Forwarded unchanged; the model year travels as an Integer.
    ''' </summary>
    Public Sub CartaPorteAutotransporteIDVehicular(ByVal ConfigVehicular As String, ByVal PesoBrutoVehicular As Decimal, ByVal PlacaVM As String, ByVal AnioModeloVM As Integer)
        fe.CartaPorteAutotransporteIDVehicular(ConfigVehicular, PesoBrutoVehicular, PlacaVM, AnioModeloVM)
    End Sub
    ''' <summary>
    ''' Forwarded unchanged; the premium travels as a Decimal.
    ''' </summary>
    Public Sub CartaPorteAutotransporteSeguros(ByVal AseguraRespCivil As String, ByVal PolizaRespCivil As String, ByVal AseguraMedAmbiente As String, ByVal PolizaMedAmbiente As String, ByVal AseguraCarga As String, ByVal PolizaCarga As String, ByVal PrimaSeguro As Decimal)
        fe.CartaPorteAutotransporteSeguros(AseguraRespCivil, PolizaRespCivil, AseguraMedAmbiente, PolizaMedAmbiente, AseguraCarga, PolizaCarga, PrimaSeguro)
    End Sub
    ''' <summary>
    ''' Takes no index, so it cannot name which trailer list entry it changes; that is left to fe.
    ''' </summary>
    Public Sub CartaPorteAutotransporteRemolques(ByVal SubTipoRem As String, ByVal Placa As String)
        fe.CartaPorteAutotransporteRemolques(SubTipoRem, Placa)
    End Sub
    ''' <summary>
    ''' Twenty-two maritime values, forwarded in order.
    ''' </summary>
    Public Sub CartaPorteTransMaritimo(ByVal PermSCT As String, ByVal NumPermisoSCT As String, ByVal NombreAseg As String, ByVal NumPolizaSeguro As String, ByVal TipoEmbarcacion As String, ByVal Matricula As String, ByVal NumeroOMI As String, ByVal AnioEmbarcacion As Integer, ByVal NombreEmbarc As String, ByVal NacionalidadEmbarc As String, ByVal UnidadesDeArqBruto As Decimal, ByVal TipoCarga As String, ByVal Eslora As Decimal, ByVal Manga As Decimal, ByVal Calado As Decimal, ByVal Puntal As Decimal, ByVal LineaNaviera As String, ByVal NombreAgenteNaviero As String, ByVal NumAutorizacionNaviero As String, ByVal NumViaje As String, ByVal NumConocEmbarc As String, ByVal PermisoTempNavegacion As String)
        fe.CartaPorteTransMaritimo(PermSCT, NumPermisoSCT, NombreAseg, NumPolizaSeguro, TipoEmbarcacion, Matricula, NumeroOMI, AnioEmbarcacion, NombreEmbarc, NacionalidadEmbarc, UnidadesDeArqBruto, TipoCarga, Eslora, Manga, Calado, Puntal, LineaNaviera, NombreAgenteNaviero, NumAutorizacionNaviero, NumViaje, NumConocEmbarc, PermisoTempNavegacion)
    End Sub
    ''' <summary>
    ''' FechaCertificacionCCP is passed as text, not Date.
    ''' </summary>
    Public Sub CartaPorteTransMaritimoContenedor(ByVal TipoContenedor As String, ByVal MatriculaContenedor As String, ByVal NumPrecinto As String, ByVal IdCCPRelacionado As String, ByVal PlacaVMCCP As String, ByVal FechaCertificacionCCP As String)
        fe.CartaPorteTransMaritimoContenedor(TipoContenedor, MatriculaContenedor, NumPrecinto, IdCCPRelacionado, PlacaVMCCP, FechaCertificacionCCP)
    End Sub
    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Sub CartaPorteTransAereo(ByVal PermSCT As String, ByVal NumPermisoSCT As String, ByVal MatriculaAeronave As String, ByVal NombreAseg As String, ByVal NumPolizaSeguro As String, ByVal NumeroGuia As String, ByVal LugarContrato As String, ByVal CodigoTransportista As String, ByVal RFCEmbarcador As String, ByVal NumRegIdTribEmbarc As String, ByVal ResidenciaFiscalEmbarc As String, ByVal NombreEmbarcador As String)
        fe.CartaPorteTransAereo(PermSCT, NumPermisoSCT, MatriculaAeronave, NombreAseg, NumPolizaSeguro, NumeroGuia, LugarContrato, CodigoTransportista, RFCEmbarcador, NumRegIdTribEmbarc, ResidenciaFiscalEmbarc, NombreEmbarcador)
    End Sub
    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Sub CartaPorteTransFerroviario(ByVal TipoDeServicio As String, ByVal TipoDeTrafico As String, ByVal NombreAseg As String, ByVal NumPolizaSeguro As String)
        fe.CartaPorteTransFerroviario(TipoDeServicio, TipoDeTrafico, NombreAseg, NumPolizaSeguro)
    End Sub
    ''' <summary>
    ''' KilometrajePagado is Decimal.
    ''' </summary>
    Public Sub CartaPorteTransFerrDerecho(ByVal TipoDerechoDePaso As String, ByVal KilometrajePagado As Decimal)
        fe.CartaPorteTransFerrDerecho(TipoDerechoDePaso, KilometrajePagado)
    End Sub
    ''' <summary>
    ''' Returns the last index of TransporteFerroviario.Carro, which CartaPorteTransFerrCarroCont
    ''' takes as Concepto.
    ''' </summary>
    Public Function CartaPorteTransFerrCarro(ByVal TipoCarro As String, ByVal MatriculaCarro As String, ByVal GuiaCarro As String, ByVal ToneladasNetasCarro As Decimal) As Long
        fe.CartaPorteTransFerrCarro(TipoCarro, MatriculaCarro, GuiaCarro, ToneladasNetasCarro)
        Return fe.CartaPorte.Mercancias.TransporteFerroviario.Carro.Length - 1
    End Function

    ''' <summary>
    ''' Concept indexes the rail cars, not the goods.
    ''' </summary>
    Public Sub CartaPorteTransFerrCarroCont(ByVal Concepto As Integer, ByVal TipoContenedor As String, ByVal PesoContenedorVacio As Decimal, ByVal PesoNetoMercancia As Decimal)
        fe.CartaPorteTransFerrCarroCont(fe.CartaPorte.Mercancias.TransporteFerroviario.Carro(Concepto), TipoContenedor, PesoContenedorVacio, PesoNetoMercancia)
    End Sub

    ''' <summary>
    ''' Returns the last index of CartaPorte.FiguraTransporte, used as ConceptoFigura by the next
    ''' two methods.
    ''' </summary>
    Public Function CartaPorteTipoFigura(ByVal TipoFigura As String, ByVal RFCFigura As String, ByVal NumLicencia As String, ByVal NombreFigura As String, ByVal NumRegIdTribFigura As String, ByVal ResidenciaFiscalFigura As String) As Long
        fe.CartaPorteTipoFigura(TipoFigura, RFCFigura, NumLicencia, NombreFigura, NumRegIdTribFigura, ResidenciaFiscalFigura)
        Return fe.CartaPorte.FiguraTransporte.Length - 1
    End Function

    ''' <summary>
    ''' Returns an index inside the chosen figure's PartesTransporte, not across all figures.
    ''' </summary>
    Public Function CartaPorteTipFigPartTrans(ByVal ConceptoFigura As Integer, ByVal ParteTransporte As String) As Long
        fe.CartaPorteTipFigPartTrans(fe.CartaPorte.FiguraTransporte(ConceptoFigura), ParteTransporte)
        Return fe.CartaPorte.FiguraTransporte(ConceptoFigura).PartesTransporte.Length - 1
    End Function
    ''' <summary>
    ''' ConceptoFigura selects the transport figure whose address is passed on.
    ''' </summary>
    Public Sub CartaPorteTipFigDom(ByVal ConceptoFigura As Integer, ByVal Calle As String, ByVal NumeroExterior As String, ByVal NumeroInterior As String, ByVal Colonia As String, ByVal Localidad As String, ByVal Referencia As String, ByVal Municipio As String, ByVal Estado As String, ByVal Pais As String, ByVal CodigoPostal As String)
        fe.CartaPorteTipFigDom(fe.CartaPorte.FiguraTransporte(ConceptoFigura), Calle, NumeroExterior, NumeroInterior, Colonia, Localidad, Referencia, Municipio, Estado, Pais, CodigoPostal)
    End Sub
#End Region

#Region "Facturación"

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Sub leyendasFiscales(ByVal disposicionFiscal As String, ByVal norma As String, ByVal textoLeyenda As String)
        fe.leyendasFiscales(disposicionFiscal, norma, textoLeyenda)
    End Sub

    ''' <summary>
    ''' With no As clause the result is Object, so COM clients receive a Variant with whatever fe
    ''' returns.
    ''' </summary>
    Public Function salvaComprobante()
        Return fe.salvaComprobante()
    End Function

    ''' <summary>
    ''' Returns fe's seal text.
    ''' </summary>
    Public Function generaSello() As String
        Return fe.generaSello()
    End Function

    ''' <summary>
    ''' Returns Object; the defaults "", False and "" go to fe as they are.
    ''' </summary>
    Public Function xml2pdf(Optional ByVal ArchivoFormato As String = "", Optional ByVal Design As Boolean = False, Optional ByVal xmlFile As String = "")
        Return fe.xml2pdf(ArchivoFormato, Design, xmlFile)
    End Function

    ''' <summary>
    ''' Unlike xml2pdf, the XML file comes first and is required.
    ''' </summary>
    Public Function xml2pdfWithoutAddenda(ByVal xmlFile As String, Optional ByVal ArchivoFormato As String = "", Optional ByVal EditFormat As Boolean = False) As String
        Return fe.xml2pdfWithoutAddenda(xmlFile, ArchivoFormato, EditFormat)
    End Function

    ''' <summary>
    ''' Forwarded unchanged; fe's text result comes back as it is.
    ''' </summary>
    Public Function AgregaAddenda(ByVal sFile As String, ByVal sAddenda As String) As String
        Return fe.AgregaAddenda(sFile, sAddenda)
    End Function

    ''' <summary>
    ''' The only wrapper that traps exceptions: any failure inside fe comes back as text beginning
    ''' "Error: ", so callers must test that prefix, while other methods let exceptions reach the
    ''' COM client.
    ''' </summary>
    Public Function generaFacturaElectronica(Optional ByVal ArchivoFormato As String = "", Optional ByVal xmlString As String = "", Optional ByVal datosAdicionales As String = "", Optional ByVal correo As String = "", Optional ByVal ventas As String = "") As String
        Try
            Return fe.generaFacturaElectronica(ArchivoFormato, xmlString, datosAdicionales, correo, ventas)
        Catch ex As Exception
            ' ex.ToString() carries the exception type, message and stack trace, not just the
            ' message.
            Return "Error: " & ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Sub AddVariable(ByVal nombreDeVariable As String, ByVal Value As String)
        fe.AddVariable(nombreDeVariable, Value)
    End Sub
    ''' <summary>
    ''' Returns Object; reads the voucher back from a file path.
    ''' </summary>
    Public Function restauraComprobante(ByVal xmlFile As String)
        Return fe.restauraComprobante(xmlFile)
    End Function

    ''' <summary>
    ''' Same as restauraComprobante, but from XML text instead of a file.
    ''' </summary>
    Public Function restauraString(ByVal xmlData As String)
        Return fe.restauraString(xmlData)
    End Function

    ''' <summary>
    ''' Reads fe.xmlMain as it stands.
    ''' </summary>
    Public Function xmlMain() As String
        Return fe.xmlMain
    End Function

    ''' <summary>
    ''' Named Adenda here but calls fe.Addenda.
    ''' </summary>
    Public Function Adenda(ByVal sAdenda As String) As String
        Return fe.Addenda(sAdenda)
    End Function

    ''' <summary>
    ''' Reads Comprobante.Sello directly, so it throws if fe or fe.Comprobante is Nothing.
    ''' </summary>
    Public Function getSello() As String
        Return fe.Comprobante.Sello
    End Function

    ''' <summary>
    ''' Returns fe's UUID member; GetUUID at the end calls a separate fe method.
    ''' </summary>
    Public Function UUID() As String
        Return fe.UUID
    End Function

    ''' <summary>
    ''' Returns fe's FechaTimbrado text as it stands.
    ''' </summary>
    Public Function FechaTimbrado() As String
        Return fe.FechaTimbrado
    End Function

    ''' <summary>
    ''' Returns fe's RfcProvCertif text as it stands.
    ''' </summary>
    Public Function RfcProvCertif() As String
        Return fe.RfcProvCertif
    End Function


    ''' <summary>
    ''' Returns fe's SelloCFD text as it stands.
    ''' </summary>
    Public Function SelloCFD() As String
        Return fe.SelloCFD
    End Function


    ''' <summary>
    ''' Returns fe's NoCertificadoSAT text as it stands.
    ''' </summary>
    Public Function NoCertificadoSAT() As String
        Return fe.NoCertificadoSAT
    End Function

    ''' <summary>
    ''' Returns fe's SelloSAT text as it stands.
    ''' </summary>
    Public Function SelloSAT() As String
        Return fe.SelloSAT
    End Function

    ''' <summary>
    ''' Returns fe's ComprobanteXML text as it stands.
    ''' </summary>
    Public Function ComprobanteXML() As String
        Return fe.ComprobanteXML
    End Function

    ''' <summary>
    ''' FolioSustitucion defaults to "".
    ''' </summary>
    Public Function cancelaCFDI(ByVal cfdiXML As String, ByVal Motivo As String, Optional ByVal FolioSustitucion As String = "") As String
        Return fe.cancelaCFDI(cfdiXML, Motivo, FolioSustitucion)
    End Function

    ''' <summary>
    ''' Forwarded unchanged; fe's text result comes back as it is.
    ''' </summary>
    Public Function ConsultaEstadoCancelacion(ByVal cfdiXML As String, ByVal Id As String) As String
        Return fe.ConsultaEstadoCancelacion(cfdiXML, Id)
    End Function

    ''' <summary>
    ''' Returns Object, unlike the String result of ConsultaEstadoCancelacion.
    ''' </summary>
    Public Function ConsultaEstadoComprobante(ByVal cfdiXML As String)
        Return fe.ConsultaEstadoComprobante(cfdiXML)
    End Function

    ''' <summary>
    ''' Forwarded to fe with no arguments.
    ''' </summary>
    Public Sub DesigneON()
        fe.DesigneON()
    End Sub

    ''' <summary>
    ''' Forwarded to fe with no arguments.
    ''' </summary>
    Public Sub DesigneOff()
        fe.DesigneOff()
    End Sub

    ''' <summary>
    ''' Passes the printer name and dialog flag straight to fe.
    ''' </summary>
    Public Function imprimeDirecto(ByVal sPrinterName As String, ByVal ShowDialog As Boolean) As String
        Return fe.imprimeDirecto(sPrinterName, ShowDialog)
    End Function
#End Region

#Region "Funciones que dependen de la version de Office"

    ''' <summary>
    ''' strMoneda defaults to "".
    ''' </summary>
    Public Function PonLetra(ByVal Numero As Double, ByVal Leyenda As String, ByVal bolDecimales As Boolean, Optional ByVal strMoneda As String = "") As String
        Return fe.PonLetra(Numero, Leyenda, bolDecimales, strMoneda)
    End Function

    ''' <summary>
    ''' The password travels as a plain String here.
    ''' </summary>
    Public Function pruebaPassword(ByVal sArchivoDeLlavePrivada As String, ByVal sPassword As String) As String
        Return fe.pruebaPassword(sArchivoDeLlavePrivada, sPassword)
    End Function

#End Region

#Region "Funciones utilitarias"

    ''' <summary>
    ''' Needs fe like every instance method, even for this utility.
    ''' </summary>
    Public Function clEmpty(ByVal sData As String) As Boolean
        Return fe.clEmpty(sData)
    End Function

    ''' <summary>
    ''' nNumero is a Long and nCeros an Integer.
    ''' </summary>
    Public Function strCero(ByVal nNumero As Long, ByVal nCeros As Integer) As String
        Return fe.strCero(nNumero, nCeros)
    End Function

    ''' <summary>
    ''' A member named Trim takes precedence over the Microsoft.VisualBasic Trim inside this class,
    ''' so an unqualified Trim call here resolves to this method and to fe.
    ''' </summary>
    Public Function Trim(ByVal sData As String) As String
        Return fe.Trim(sData)
    End Function

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Sub logError(ByVal sData As String)
        fe.logError(sData)
    End Sub

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Function ToBase64(ByVal data() As Byte) As String
        Return fe.ToBase64(data)
    End Function

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Function FromBase64(ByVal base64 As String) As Byte()
        Return fe.FromBase64(base64)
    End Function

    ''' <summary>
    ''' Shared, so it works without fe; Process.Start with one string lets the shell open a program
    ''' or a document by its association, and the method does not wait for it to finish.
    ''' </summary>
    Public Shared Function Command(ByVal sCommand As String) As String
        Try
            System.Diagnostics.Process.Start(sCommand)
            ' "Ok." only means the start succeeded, not that the process ran to completion.
            Return "Ok."
        Catch ex As Exception
            ' Only the message goes back, unlike generaFacturaElectronica, which returns the full
            ' exception text.
            Return String.Format("Error: {0}", ex.Message)
        End Try
    End Function

#End Region

#Region "Consultas al SAT"

    ''' <summary>
    ''' Calls fe.rsBuscaCodigoSat, whose name differs from this method's.
    ''' </summary>
    Public Function buscaCodigoSat(ByVal ToSearch As String) As ADOR.Recordset
        Return fe.rsBuscaCodigoSat(ToSearch)
    End Function

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Function rsCatalogosSAT(ByVal Catalogo As String, ByVal Descripcion As String) As ADOR.Recordset
        Return fe.rsCatalogosSAT(Catalogo, Descripcion)
    End Function

#End Region

#Region "Utilitaras Nuevas"

    ''' <summary>
    ''' Turns the optional base64 arguments of creaPagos into bytes.
    ''' </summary>
    Private Function strToByteArray(ByVal str As String) As Byte()
        ' VB string equality treats Nothing and "" alike, so both an omitted optional argument and
        ' an explicit "" return Nothing instead of an empty array.
        If str = Nothing Then
            Return Nothing
        End If
        ' Any text that is not valid base64 throws a FormatException back to the creaPagos caller.
        Return Convert.FromBase64String(str)
    End Function

    ''' <summary>
    ''' Does not touch fe, so it works before any creator call; FileMode.Create overwrites an
    ''' existing file or creates a new one.
    ''' </summary>
    Public Sub SaveAsUTF8(ByVal sFile As String, ByVal sData As String)
        Using stream As New IO.FileStream(sFile, IO.FileMode.Create)
            ' GetBytes emits no byte order mark, so the file holds only the encoded text.
            Dim data() As Byte = New System.Text.UTF8Encoding().GetBytes(sData)
            stream.Write(data, 0, data.Length)
            stream.Close()
        End Using
    End Sub

#End Region

#Region "Utilerias del pac"

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Function ConsultaTimbres(ByVal RFC As String) As String
        Return fe.ConsultaTimbres(RFC)
    End Function

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Function ValidaCertificado(ByVal sCertificado As String) As String
        Return fe.ValidaCertificado(sCertificado)
    End Function

#End Region

#Region "Electronic Mail"

    ''' <summary>
    ''' Sends an e-mail through the given SMTP server.
    ''' </summary>
    ''' <param name="Server">SMTP server host name or IP.</param>
    ''' <param name="userName">Username for the server.</param>
    ''' <param name="password">Password for the server.</param>
    ''' <param name="fromAddress">The sender's email address.</param>
    ''' <param name="fromAddressName">The sender's name.</param>
    ''' <param name="toAddress">Recipient's email address.</param>
    ''' <param name="toAddressName">Recipient's name.</param>
    ''' <param name="Subject">Subject of Email Message</param>
    ''' <param name="Body">Message Body to be sent in Email</param>
    ''' <param name="Attach">Optional Parameter: Path to File for attaching to the mail. Defaults to "" for no attachment.</param>
    ''' <param name="alternate">Optional Parameter: Path to File for the alternate plain text view.</param>
    ''' <param name="Attach2">Optional Parameter: Second attachment. Defaults to "" for no second attachment.</param>
    ''' <param name="port">Optional Parameter SMTP Server Port. Defaults to 2527.</param>
    ''' <param name="useSSL">Optional Parameter. Defaults to 0.</param>
    ''' <returns>Result text of the send operation.</returns>
    Public Function SendEmail(ByVal Server As String, ByVal userName As String, ByVal password As String, ByVal fromAddress As String, ByVal fromAddressName As String, ByVal toAddress As String, ByVal toAddressName As String, ByVal Subject As String, ByVal Body As String, Optional ByVal Attach As String = "", Optional ByVal alternate As String = "", Optional ByVal Attach2 As String = "", Optional ByRef port As Integer = 2527, Optional ByRef useSSL As Integer = 0) As String
        ' port and useSSL are ByRef, so the caller's variables themselves are passed through to
        ' fe.SendEmail.
        Return fe.SendEmail(Server, userName, password, fromAddress, fromAddressName, toAddress, toAddressName, Subject, Body, Attach, alternate, Attach2, port, useSSL)
    End Function

#End Region

#Region "Funciones de Nueva Version"

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Function uuidSerieFolio(ByVal rfc As String, ByVal Serie As String, ByVal Folio As String) As String
        Return fe.uuidSerieFolio(rfc, Serie, Folio)
    End Function

    ''' <summary>
    ''' Returns Object, so COM sees a Variant.
    ''' </summary>
    Public Function obtieneString(ByVal container As String, ByVal file As String)
        Return fe.obtieneString(container, file)
    End Function

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Function ventaFacturada(ByVal rfc As String, ByVal GUIDVenta As String) As String
        Return fe.ventaFacturada(rfc, GUIDVenta)
    End Function

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Function obtieneFactura(ByVal rfc As String, ByVal UUID As String) As String
        Return fe.obtieneFactura(rfc, UUID)
    End Function


    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Function getGUIDVentaFromUUIDEgreso(ByVal cuenta As String, ByVal uuid As String) As String
        Return fe.getGUIDVentaFromUUIDEgreso(cuenta, uuid)
    End Function

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Function getGUIDVentaFromUUID(ByVal cuenta As String, ByVal uuid As String) As String
        Return fe.getGUIDVentaFromUUID(cuenta, uuid)
    End Function

    ''' <summary>
    ''' The second parameter is named uuid but is forwarded as the value fe.getUUIDFromGuidVenta
    ''' takes.
    ''' </summary>
    Public Function getUUIDFromGuidVenta(ByVal cuenta As String, ByVal uuid As String) As String
        Return fe.getUUIDFromGuidVenta(cuenta, uuid)
    End Function

    ''' <summary>
    ''' Dates travel as text; the result is an ADO recordset.
    ''' </summary>
    Public Function rsFacturasporFechaUUID(ByVal RFC As String, ByVal fInicial As String, ByVal fFinal As String) As ADOR.Recordset
        Return fe.rsFacturasporFechaUUID(RFC, fInicial, fFinal)
    End Function

    ''' <summary>
    ''' Uses fe.Round, not Math.Round, so the rounding rule is fe's.
    ''' </summary>
    Public Function Round(ByVal nDato As Double, ByVal nDigits As Integer) As Double
        Return fe.Round(nDato, nDigits)
    End Function

#End Region

#Region "Funciones necesarias para IEPS"

    ''' <summary>
    ''' nConcepto picks the concept; both percentages travel as Double and the rate as text.
    ''' </summary>
    Public Sub TrasladoIVACompuesto(ByVal nConcepto As Integer, ByVal pIEPS As Double, ByVal pIVA As Double, ByVal TasaCuota As String)
        fe.TrasladoIVACompuesto(fe.Comprobante.Conceptos(nConcepto), pIEPS, pIVA, TasaCuota)
    End Sub

#End Region

    ''' <summary>
    ''' Forwarded unchanged to fe.
    ''' </summary>
    Public Function ValidaDatosF(ByVal RFCZaldaTra As String, ByVal RFC As String, ByVal Nombre As String, ByVal CodigoPostal As String) As String
        Return fe.ValidaDatosF(RFCZaldaTra, RFC, Nombre, CodigoPostal)
    End Function

    ''' <summary>
    ''' Calls fe.GetUUID(), a method distinct from the fe.UUID member read by UUID().
    ''' </summary>
    Public Function GetUUID() As String
        Return fe.GetUUID()
    End Function

End Class

Imports System.Xml.Serialization

' Complemento Carta Porte, versión 3.0 (http://www.sat.gob.mx/CartaPorte30), with the members this
' library fills.

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
<XmlRoot([Namespace]:="http://www.sat.gob.mx/CartaPorte30", IsNullable:=False)>
Public Class CartaPorte
    ''' <summary>
    ''' Fields without XmlAttribute become child elements in declaration order, so Ubicaciones,
    ''' Mercancias and FiguraTransporte are written in that sequence. XmlArrayItem makes the
    ''' serializer write one wrapping Ubicaciones element with an Ubicacion child for each array
    ''' entry. A Nothing array writes no wrapper at all.
    ''' </summary>
    <XmlArrayItem("Ubicacion", IsNullable:=False)> Public Ubicaciones As CartaPorteUbicacion()
    ''' <summary>
    ''' A single child element, left out entirely while it is Nothing rather than written empty.
    ''' </summary>
    Public Mercancias As CartaPorteMercancias
    ''' <summary>
    ''' Wrapped like Ubicaciones: one FiguraTransporte element holding a TiposFigura child for each
    ''' entry.
    ''' </summary>
    <XmlArrayItem("TiposFigura", IsNullable:=False)> Public FiguraTransporte As CartaPorteTiposFigura()

    ''' <summary>
    ''' Because of the initializer, every new instance writes Version="3.0" without the caller
    ''' setting it. There is no Specified flag, so the attribute is written unless the field is set
    ''' to Nothing.
    ''' </summary>
    <XmlAttribute()> Public Version As String = "3.0"
    ''' <summary>
    ''' A string without a paired Specified flag is written whenever it is not Nothing, and an empty
    ''' string still produces an empty attribute.
    ''' </summary>
    <XmlAttribute()> Public IdCCP As String
    ''' <summary>
    ''' This enum has no Specified flag, so the attribute is always written. An instance that never
    ''' assigns it carries Sí, because Sí is the first member and has the value 0.
    ''' </summary>
    <XmlAttribute()> Public TranspInternac As CartaPorteTranspInternac
    ''' <summary>
    ''' This field and the next one follow XmlSerializer's Specified convention: the attribute is
    ''' written only when the matching Boolean is True, whatever the field holds. The flags are
    ''' XmlIgnore, so they never reach the XML. Setting a value without setting its flag silently
    ''' drops the value.
    ''' </summary>
    <XmlAttribute()> Public RegimenAduanero As String
    <XmlIgnore()> Public RegimenAduaneroSpecified As Boolean
    ''' <summary>
    ''' The default is the first member, Entrada, so setting the flag over an unassigned field
    ''' writes Entrada.
    ''' </summary>
    <XmlAttribute()> Public EntradaSalidaMerc As CartaPorteEntradaSalidaMerc
    <XmlIgnore()> Public EntradaSalidaMercSpecified As Boolean
    <XmlAttribute()> Public PaisOrigenDestino As String
    <XmlIgnore()> Public PaisOrigenDestinoSpecified As Boolean
    ''' <summary>
    ''' The text written here comes from the mapping of c_CveTransporte, and it appears only when
    ''' ViaEntradaSalidaSpecified is True.
    ''' </summary>
    <XmlAttribute()> Public ViaEntradaSalida As c_CveTransporte
    <XmlIgnore()> Public ViaEntradaSalidaSpecified As Boolean
    ''' <summary>
    ''' Decimals are written with invariant culture and keep the scale of the stored value: 120.5D
    ''' is written "120.5" while 120.50D is written "120.50". Callers control the digits by how they
    ''' build the Decimal.
    ''' </summary>
    <XmlAttribute()> Public TotalDistRec As Decimal
    <XmlIgnore()> Public TotalDistRecSpecified As Boolean
    ''' <summary>
    ''' The field's default of 0 is not a member of CartaPorteRegistroISTMO. Serializing an
    ''' undefined enum value fails, so RegistroISTMOSpecified must stay False until the field holds
    ''' Sí.
    ''' </summary>
    <XmlAttribute()> Public RegistroISTMO As CartaPorteRegistroISTMO
    <XmlIgnore()> Public RegistroISTMOSpecified As Boolean
    ''' <summary>
    ''' Both UbicacionPolo strings have flags, so they are omitted while their flags are False, even
    ''' when the strings hold text.
    ''' </summary>
    <XmlAttribute()> Public UbicacionPoloOrigen As String
    <XmlIgnore()> Public UbicacionPoloOrigenSpecified As Boolean
    <XmlAttribute()> Public UbicacionPoloDestino As String
    <XmlIgnore()> Public UbicacionPoloDestinoSpecified As Boolean
End Class

''' <summary>
''' Without XmlEnum entries the member names are the XML text, so the accented Sí is written exactly
''' as spelled here.
''' </summary>
<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Enum CartaPorteTranspInternac
    Sí
    No
End Enum

''' <summary>
''' The member names Entrada and Salida are written as they stand, since there is no XmlEnum
''' mapping.
''' </summary>
<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Enum CartaPorteEntradaSalidaMerc
    Entrada
    Salida
End Enum

''' <summary>
''' Its one value is "Sí". CreaCartaPorte stores CInt of the caller's text, so the member's value
''' is 1: "1" comes out as "Sí".
''' </summary>
<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Enum CartaPorteRegistroISTMO
    Sí = 1
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteUbicacion
    ''' <summary>
    ''' Domicilio is the only child element of a location and is written only when it is not
    ''' Nothing. Every other field of the location is an attribute.
    ''' </summary>
    Public Domicilio As CartaPorteUbicacionDomicilio
    ''' <summary>
    ''' There is no flag, so this is always written. An unassigned location reads Origen, because
    ''' Origen is member 0.
    ''' </summary>
    <XmlAttribute()> Public TipoUbicacion As CartaPorteUbicacionTipoUbicacion
    <XmlAttribute()> Public IDUbicacion As String
    <XmlAttribute()> Public RFCRemitenteDestinatario As String
    <XmlAttribute()> Public NombreRemitenteDestinatario As String
    <XmlAttribute()> Public NumRegIdTrib As String
    <XmlAttribute()> Public ResidenciaFiscal As String
    <XmlIgnore()> Public ResidenciaFiscalSpecified As Boolean
    ''' <summary>
    ''' NumEstacion needs its flag to appear, while NombreEstacion below is written whenever it is
    ''' not Nothing.
    ''' </summary>
    <XmlAttribute()> Public NumEstacion As String
    <XmlIgnore()> Public NumEstacionSpecified As Boolean
    <XmlAttribute()> Public NombreEstacion As String
    <XmlAttribute()> Public NavegacionTrafico As CartaPorteUbicacionNavegacionTrafico
    <XmlIgnore()> Public NavegacionTraficoSpecified As Boolean
    ''' <summary>
    ''' A Date with no Specified flag is always written. When it was never set, it carries
    ''' Date.MinValue. The serializer writes it in xs:dateTime form, and the text depends on the
    ''' value's Kind, for example whether a time zone offset is appended.
    ''' </summary>
    <XmlAttribute()> Public FechaHoraSalidaLlegada As Date
    ''' <summary>
    ''' XmlEnum on c_TipoEstacion maps Item01 to "01", so the attribute carries the catalog code
    ''' rather than the member name. It is written only with TipoEstacionSpecified.
    ''' </summary>
    <XmlAttribute()> Public TipoEstacion As c_TipoEstacion
    <XmlIgnore()> Public TipoEstacionSpecified As Boolean
    ''' <summary>
    ''' This is guarded by its flag like TotalDistRec and written with the Decimal's own scale.
    ''' </summary>
    <XmlAttribute()> Public DistanciaRecorrida As Decimal
    <XmlIgnore()> Public DistanciaRecorridaSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Enum CartaPorteUbicacionTipoUbicacion
    Origen
    Destino
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Enum CartaPorteUbicacionNavegacionTrafico
    Altura
    Cabotaje
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteUbicacionDomicilio
    ''' <summary>
    ''' Every address part is a plain string attribute with no flag. Each part is written when it is
    ''' not Nothing and left out when it is Nothing.
    ''' </summary>
    <XmlAttribute()> Public Calle As String
    <XmlAttribute()> Public NumeroExterior As String
    <XmlAttribute()> Public NumeroInterior As String
    <XmlAttribute()> Public Colonia As String
    <XmlAttribute()> Public Localidad As String
    <XmlAttribute()> Public Referencia As String
    <XmlAttribute()> Public Municipio As String
    <XmlAttribute()> Public Estado As String
    <XmlAttribute()> Public Pais As String
    <XmlAttribute()> Public CodigoPostal As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercancias
    ''' <summary>
    ''' XmlElement on an array writes one Mercancia element per entry directly under Mercancias,
    ''' with no wrapper, unlike Ubicaciones.
    ''' </summary>
    <XmlElement("Mercancia")> Public Mercancia As CartaPorteMercanciasMercancia()
    ''' <summary>
    ''' The four transport sections are optional child elements that follow the Mercancia entries in
    ''' this order. Each is written only when assigned.
    ''' </summary>
    Public Autotransporte As CartaPorteMercanciasAutotransporte
    Public TransporteMaritimo As CartaPorteMercanciasTransporteMaritimo
    Public TransporteAereo As CartaPorteMercanciasTransporteAereo
    Public TransporteFerroviario As CartaPorteMercanciasTransporteFerroviario

    ''' <summary>
    ''' PesoBrutoTotal and NumTotalMercancias have no flags and are written even when they are 0.
    ''' PesoNetoTotal and CargoPorTasacion depend on their flags.
    ''' </summary>
    <XmlAttribute()> Public PesoBrutoTotal As Decimal
    <XmlAttribute()> Public UnidadPeso As String
    <XmlAttribute()> Public PesoNetoTotal As Decimal
    <XmlIgnore()> Public PesoNetoTotalSpecified As Boolean
    <XmlAttribute()> Public NumTotalMercancias As Integer
    <XmlAttribute()> Public CargoPorTasacion As Decimal
    <XmlIgnore()> Public CargoPorTasacionSpecified As Boolean
    ''' <summary>
    ''' This is a string with a flag, so it is omitted while the flag is False even if it holds
    ''' text.
    ''' </summary>
    <XmlAttribute()> Public LogisticaInversaRecoleccionDevolucion As String
    <XmlIgnore()> Public LogisticaInversaRecoleccionDevolucionSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasMercancia
    ''' <summary>
    ''' The three arrays are XmlElement, so each entry is a repeated sibling element inside
    ''' Mercancia, written before DetalleMercancia. A Nothing array writes nothing.
    ''' </summary>
    <XmlElement("DocumentacionAduanera")> Public DocumentacionAduanera As CartaPorteMercanciasMercanciaDocumentacionAduanera()
    <XmlElement("GuiasIdentificacion")> Public GuiasIdentificacion As CartaPorteMercanciasMercanciaGuiasIdentificacion()
    <XmlElement("CantidadTransporta")> Public CantidadTransporta As CartaPorteMercanciasMercanciaCantidadTransporta()
    Public DetalleMercancia As CartaPorteMercanciasMercanciaDetalleMercancia

    <XmlAttribute()> Public BienesTransp As String
    <XmlAttribute()> Public ClaveSTCC As String
    <XmlAttribute()> Public Descripcion As String
    ''' <summary>
    ''' Cantidad and PesoEnKg have no flags and are always written, even when they are 0.
    ''' </summary>
    <XmlAttribute()> Public Cantidad As Decimal
    <XmlAttribute()> Public ClaveUnidad As String
    <XmlAttribute()> Public Unidad As String
    <XmlAttribute()> Public Dimensiones As String
    ''' <summary>
    ''' The default is Sí (member 0), so setting MaterialPeligrosoSpecified without assigning the
    ''' field writes Sí.
    ''' </summary>
    <XmlAttribute()> Public MaterialPeligroso As CartaPorteMercanciasMercanciaMaterialPeligroso
    <XmlIgnore()> Public MaterialPeligrosoSpecified As Boolean
    <XmlAttribute()> Public CveMaterialPeligroso As String
    <XmlIgnore()> Public CveMaterialPeligrosoSpecified As Boolean
    <XmlAttribute()> Public Embalaje As String
    <XmlIgnore()> Public EmbalajeSpecified As Boolean
    <XmlAttribute()> Public DescripEmbalaje As String
    <XmlAttribute()> Public SectorCOFEPRIS As String
    <XmlIgnore()> Public SectorCOFEPRISSpecified As Boolean
    <XmlAttribute()> Public NombreIngredienteActivo As String
    <XmlAttribute()> Public NomQuimico As String
    <XmlAttribute()> Public DenominacionGenericaProd As String
    <XmlAttribute()> Public DenominacionDistintivaProd As String
    <XmlAttribute()> Public Fabricante As String
    ''' <summary>
    ''' FechaCaducidad is held as a String, so the caller supplies the exact text and the serializer
    ''' applies no date formatting. It is written only when its flag is True.
    ''' </summary>
    <XmlAttribute()> Public FechaCaducidad As String
    <XmlIgnore()> Public FechaCaducidadSpecified As Boolean
    <XmlAttribute()> Public LoteMedicamento As String
    <XmlAttribute()> Public FormaFarmaceutica As String
    <XmlIgnore()> Public FormaFarmaceuticaSpecified As Boolean
    <XmlAttribute()> Public CondicionesEspTransp As String
    <XmlIgnore()> Public CondicionesEspTranspSpecified As Boolean
    <XmlAttribute()> Public RegistroSanitarioFolioAutorizacion As String
    <XmlAttribute()> Public PermisoImportacion As String
    <XmlAttribute()> Public FolioImpoVUCEM As String
    <XmlAttribute()> Public NumCAS As String
    <XmlAttribute()> Public RazonSocialEmpImp As String
    <XmlAttribute()> Public NumRegSanPlagCOFEPRIS As String
    <XmlAttribute()> Public DatosFabricante As String
    <XmlAttribute()> Public DatosFormulador As String
    <XmlAttribute()> Public DatosMaquilador As String
    <XmlAttribute()> Public UsoAutorizado As String
    <XmlAttribute()> Public PesoEnKg As Decimal
    ''' <summary>
    ''' ValorMercancia and Moneda each have their own flag, so either can appear without the other.
    ''' </summary>
    <XmlAttribute()> Public ValorMercancia As Decimal
    <XmlIgnore()> Public ValorMercanciaSpecified As Boolean
    <XmlAttribute()> Public Moneda As String
    <XmlIgnore()> Public MonedaSpecified As Boolean
    <XmlAttribute()> Public FraccionArancelaria As String
    <XmlIgnore()> Public FraccionArancelariaSpecified As Boolean
    <XmlAttribute()> Public UUIDComercioExt As String
    <XmlAttribute()> Public TipoMateria As String
    <XmlIgnore()> Public TipoMateriaSpecified As Boolean
    <XmlAttribute()> Public DescripcionMateria As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Enum CartaPorteMercanciasMercanciaMaterialPeligroso
    Sí
    No
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasMercanciaDocumentacionAduanera
    <XmlAttribute()> Public TipoDocumento As String
    <XmlAttribute()> Public NumPedimento As String
    <XmlAttribute()> Public IdentDocAduanero As String
    <XmlAttribute()> Public RFCImpo As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasMercanciaGuiasIdentificacion
    <XmlAttribute()> Public NumeroGuiaIdentificacion As String
    <XmlAttribute()> Public DescripGuiaIdentificacion As String
    ''' <summary>
    ''' This Decimal has no flag, so it is always written, even when it is 0.
    ''' </summary>
    <XmlAttribute()> Public PesoGuiaIdentificacion As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasMercanciaCantidadTransporta
    <XmlAttribute()> Public Cantidad As Decimal
    <XmlAttribute()> Public IDOrigen As String
    <XmlAttribute()> Public IDDestino As String
    ''' <summary>
    ''' This is written only with CvesTransporteSpecified, whereas Cantidad, IDOrigen and IDDestino
    ''' have no flags.
    ''' </summary>
    <XmlAttribute()> Public CvesTransporte As c_CveTransporte
    <XmlIgnore()> Public CvesTransporteSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasMercanciaDetalleMercancia
    <XmlAttribute()> Public UnidadPesoMerc As String
    ''' <summary>
    ''' The three weights are always written, while NumPiezas appears only with its flag.
    ''' </summary>
    <XmlAttribute()> Public PesoBruto As Decimal
    <XmlAttribute()> Public PesoNeto As Decimal
    <XmlAttribute()> Public PesoTara As Decimal
    <XmlAttribute()> Public NumPiezas As Integer
    <XmlIgnore()> Public NumPiezasSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasAutotransporte
    Public IdentificacionVehicular As CartaPorteMercanciasAutotransporteIdentificacionVehicular
    Public Seguros As CartaPorteMercanciasAutotransporteSeguros
    ''' <summary>
    ''' Remolques wraps its entries in a Remolques element with one Remolque child each, whereas the
    ''' arrays inside Mercancia are not wrapped.
    ''' </summary>
    <XmlArrayItem("Remolque", IsNullable:=False)> Public Remolques As CartaPorteMercanciasAutotransporteRemolque()
    <XmlAttribute()> Public PermSCT As String
    <XmlAttribute()> Public NumPermisoSCT As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasAutotransporteIdentificacionVehicular
    <XmlAttribute()> Public ConfigVehicular As String
    ''' <summary>
    ''' PesoBrutoVehicular and AnioModeloVM have no flags, so a vehicle that never assigns them
    ''' still writes 0 for both.
    ''' </summary>
    <XmlAttribute()> Public PesoBrutoVehicular As Decimal
    <XmlAttribute()> Public PlacaVM As String
    <XmlAttribute()> Public AnioModeloVM As Integer
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasAutotransporteSeguros
    <XmlAttribute()> Public AseguraRespCivil As String
    <XmlAttribute()> Public PolizaRespCivil As String
    <XmlAttribute()> Public AseguraMedAmbiente As String
    <XmlAttribute()> Public PolizaMedAmbiente As String
    <XmlAttribute()> Public AseguraCarga As String
    <XmlAttribute()> Public PolizaCarga As String
    ''' <summary>
    ''' Only PrimaSeguro is guarded by a flag. The insurer and policy strings are written whenever
    ''' they are not Nothing.
    ''' </summary>
    <XmlAttribute()> Public PrimaSeguro As Decimal
    <XmlIgnore()> Public PrimaSeguroSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasAutotransporteRemolque
    <XmlAttribute()> Public SubTipoRem As String
    <XmlAttribute()> Public Placa As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasTransporteMaritimo
    ''' <summary>
    ''' Contenedor entries repeat directly inside TransporteMaritimo, while RemolquesCCP gets a
    ''' wrapper with one RemolqueCCP child per entry.
    ''' </summary>
    <XmlElement("Contenedor")> Public Contenedor As CartaPorteMercanciasTransporteMaritimoContenedor()
    <XmlArrayItem("RemolqueCCP", IsNullable:=False)> Public RemolquesCCP As CartaPorteMercanciasTransporteMaritimoRemolqueCCP()

    ''' <summary>
    ''' Unlike PermSCT in the road and air sections, this one has a flag, so it is dropped while
    ''' PermSCTSpecified is False.
    ''' </summary>
    <XmlAttribute()> Public PermSCT As String
    <XmlIgnore()> Public PermSCTSpecified As Boolean
    <XmlAttribute()> Public NumPermisoSCT As String
    <XmlAttribute()> Public NombreAseg As String
    <XmlAttribute()> Public NumPolizaSeguro As String
    <XmlAttribute()> Public TipoEmbarcacion As String
    <XmlAttribute()> Public Matricula As String
    <XmlAttribute()> Public NumeroOMI As String
    <XmlAttribute()> Public AnioEmbarcacion As Integer
    <XmlIgnore()> Public AnioEmbarcacionSpecified As Boolean
    <XmlAttribute()> Public NombreEmbarc As String
    <XmlAttribute()> Public NacionalidadEmbarc As String
    ''' <summary>
    ''' UnidadesDeArqBruto has no flag and is always written. Eslora, Manga, Calado and Puntal each
    ''' have a separate flag.
    ''' </summary>
    <XmlAttribute()> Public UnidadesDeArqBruto As Decimal
    <XmlAttribute()> Public TipoCarga As String
    <XmlAttribute()> Public Eslora As Decimal
    <XmlIgnore()> Public EsloraSpecified As Boolean
    <XmlAttribute()> Public Manga As Decimal
    <XmlIgnore()> Public MangaSpecified As Boolean
    <XmlAttribute()> Public Calado As Decimal
    <XmlIgnore()> Public CaladoSpecified As Boolean
    <XmlAttribute()> Public Puntal As Decimal
    <XmlIgnore()> Public PuntalSpecified As Boolean
    <XmlAttribute()> Public LineaNaviera As String
    <XmlAttribute()> Public NombreAgenteNaviero As String
    <XmlAttribute()> Public NumAutorizacionNaviero As String
    <XmlAttribute()> Public NumViaje As String
    <XmlAttribute()> Public NumConocEmbarc As String
    <XmlAttribute()> Public PermisoTempNavegacion As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasTransporteMaritimoContenedor
    <XmlAttribute()> Public TipoContenedor As String
    <XmlAttribute()> Public MatriculaContenedor As String
    <XmlAttribute()> Public NumPrecinto As String
    <XmlAttribute()> Public IdCCPRelacionado As String
    <XmlAttribute()> Public PlacaVMCCP As String
    ''' <summary>
    ''' This is written in xs:dateTime form only when its flag is True, and the text depends on the
    ''' Date's Kind.
    ''' </summary>
    <XmlAttribute()> Public FechaCertificacionCCP As Date
    <XmlIgnore()> Public FechaCertificacionCCPSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasTransporteMaritimoRemolqueCCP
    <XmlAttribute()> Public SubTipoRemCCP As String
    <XmlAttribute()> Public PlacaCCP As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasTransporteAereo
    ''' <summary>
    ''' Only ResidenciaFiscalEmbarc has a flag in this section. Every other string is written
    ''' whenever it is not Nothing.
    ''' </summary>
    <XmlAttribute()> Public PermSCT As String
    <XmlAttribute()> Public NumPermisoSCT As String
    <XmlAttribute()> Public MatriculaAeronave As String
    <XmlAttribute()> Public NombreAseg As String
    <XmlAttribute()> Public NumPolizaSeguro As String
    <XmlAttribute()> Public NumeroGuia As String
    <XmlAttribute()> Public LugarContrato As String
    <XmlAttribute()> Public CodigoTransportista As String
    <XmlAttribute()> Public RFCEmbarcador As String
    <XmlAttribute()> Public NumRegIdTribEmbarc As String
    <XmlAttribute()> Public ResidenciaFiscalEmbarc As String
    <XmlIgnore()> Public ResidenciaFiscalEmbarcSpecified As Boolean
    <XmlAttribute()> Public NombreEmbarcador As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasTransporteFerroviario
    ''' <summary>
    ''' Both arrays repeat their elements directly inside TransporteFerroviario, with the
    ''' DerechosDePaso entries written before the Carro entries.
    ''' </summary>
    <XmlElement("DerechosDePaso")> Public DerechosDePaso As CartaPorteMercanciasTransporteFerroviarioDerechosDePaso()
    <XmlElement("Carro")> Public Carro As CartaPorteMercanciasTransporteFerroviarioCarro()
    <XmlAttribute()> Public TipoDeServicio As String
    <XmlAttribute()> Public TipoDeTrafico As String
    <XmlAttribute()> Public NombreAseg As String
    <XmlAttribute()> Public NumPolizaSeguro As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasTransporteFerroviarioDerechosDePaso
    <XmlAttribute()> Public TipoDerechoDePaso As String
    ''' <summary>
    ''' This is always written, with the Decimal's own scale.
    ''' </summary>
    <XmlAttribute()> Public KilometrajePagado As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasTransporteFerroviarioCarro
    ''' <summary>
    ''' Each Carro holds its own repeated Contenedor elements. This container type is separate from
    ''' the maritime one and carries weights rather than seal numbers.
    ''' </summary>
    <XmlElement("Contenedor")> Public Contenedor As CartaPorteMercanciasTransporteFerroviarioCarroContenedor()
    <XmlAttribute()> Public TipoCarro As String
    <XmlAttribute()> Public MatriculaCarro As String
    <XmlAttribute()> Public GuiaCarro As String
    <XmlAttribute()> Public ToneladasNetasCarro As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteMercanciasTransporteFerroviarioCarroContenedor
    <XmlAttribute()> Public TipoContenedor As String
    ''' <summary>
    ''' Both weights have no flags and are always written, even when they are 0.
    ''' </summary>
    <XmlAttribute()> Public PesoContenedorVacio As Decimal
    <XmlAttribute()> Public PesoNetoMercancia As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteTiposFigura
    ''' <summary>
    ''' PartesTransporte entries repeat directly inside the figure and are written before Domicilio.
    ''' </summary>
    <XmlElement("PartesTransporte")> Public PartesTransporte As CartaPorteTiposFiguraPartesTransporte()
    Public Domicilio As CartaPorteTiposFiguraDomicilio
    ''' <summary>
    ''' This is always written. Through XmlEnum, an unassigned value writes "01", the text of
    ''' Item01, which is member 0.
    ''' </summary>
    <XmlAttribute()> Public TipoFigura As c_FiguraTransporte
    <XmlAttribute()> Public RFCFigura As String
    <XmlAttribute()> Public NumLicencia As String
    <XmlAttribute()> Public NombreFigura As String
    <XmlAttribute()> Public NumRegIdTribFigura As String
    <XmlAttribute()> Public ResidenciaFiscalFigura As String
    <XmlIgnore()> Public ResidenciaFiscalFiguraSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteTiposFiguraPartesTransporte
    <XmlAttribute()> Public ParteTransporte As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte30")>
Public Class CartaPorteTiposFiguraDomicilio
    ''' <summary>
    ''' This has the same shape as the location address but is a separate type, so a change to one
    ''' does not carry over to the other.
    ''' </summary>
    <XmlAttribute()> Public Calle As String
    <XmlAttribute()> Public NumeroExterior As String
    <XmlAttribute()> Public NumeroInterior As String
    <XmlAttribute()> Public Colonia As String
    <XmlAttribute()> Public Localidad As String
    <XmlAttribute()> Public Referencia As String
    <XmlAttribute()> Public Municipio As String
    <XmlAttribute()> Public Estado As String
    <XmlAttribute()> Public Pais As String
    <XmlAttribute()> Public CodigoPostal As String
End Class

' Catálogos de Carta Porte (http://www.sat.gob.mx/sitio_internet/cfd/catalogos/CartaPorte), only the
' codes the library assigns; c_CveTransporte is in its own file.

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/CartaPorte")>
Public Enum c_TipoEstacion
    ''' <summary>
    ''' Each XmlEnum gives the catalog text that is written. Member order matters only for the
    ''' default value, which is Item01.
    ''' </summary>
    <XmlEnum("01")> Item01
    <XmlEnum("02")> Item02
    <XmlEnum("03")> Item03
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/CartaPorte")>
Public Enum c_FiguraTransporte
    <XmlEnum("01")> Item01
    <XmlEnum("02")> Item02
    <XmlEnum("03")> Item03
    <XmlEnum("04")> Item04
End Enum

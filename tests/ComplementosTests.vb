Imports System.Xml.Linq

''' <summary>
''' Builds each complement through CFDI40, saves the voucher and reads the file back. Each test
''' checks both the written XML and that the file restores into a fresh instance.
''' </summary>
Public Class ComplementosTests
    ''' <summary>
    ''' Used only to read xsi:schemaLocation, where each complement's namespace must be registered
    ''' next to its schema file.
    ''' </summary>
    Private Shared ReadOnly xsi As XNamespace = "http://www.w3.org/2001/XMLSchema-instance"
    ''' <summary>
    ''' Namespace of the voucher's own elements, used to find ComplementoConcepto, Addenda and
    ''' Emisor in the saved file.
    ''' </summary>
    Private Shared ReadOnly cfdi As XNamespace = "http://www.sat.gob.mx/cfd/4"

    ' Inserts the fragment as generaFacturaElectronica does, saves, and reads the file back.
    Private Shared Function Guarda(fe As CFDI.CFDI40, fragmento As String, ns As XNamespace, nombre As String, xsd As String) As XElement
        ' A Nothing fragment skips the insertion, for complements already on the voucher or for a
        ' second save of one inserted before. CFDI40 reports success as the text "Ok.", so any
        ' other message fails here.
        If fragmento IsNot Nothing Then Assert.Equal("Ok.", fe.InsertaComplementosinNS(fragmento))
        Assert.Equal("Ok.", fe.salvaComprobante())
        Return Lee(fe, ns, nombre, xsd)
    End Function

    ' Checks the namespace and the schema location of the saved file, loads it back and returns
    ' the complement element.
    Private Shared Function Lee(fe As CFDI.CFDI40, ns As XNamespace, nombre As String, xsd As String) As XElement
        ' xmlMain holds the path of the latest save, so Lee reads what the preceding
        ' salvaComprobante wrote.
        Dim doc As XDocument = XDocument.Load(fe.xmlMain)
        ' schemaLocation is a space-separated list of namespace and schema pairs. Finding the
        ' namespace, one space and the xsd together proves they were registered as a pair, not
        ' merely both present.
        Assert.Contains(ns.NamespaceName & " " & xsd, doc.Root.Attribute(xsi + "schemaLocation").Value)
        ' A separate CFDI40 restores the file, so the caller's instance keeps its state.
        Assert.Equal("Ok.", New CFDI.CFDI40().restauraComprobante(fe.xmlMain))
        ' Single fails both when the complement is missing and when it was written twice.
        Return doc.Descendants(ns + nombre).Single()
    End Function

    <Fact>
    Public Sub DetallistaConEncabezadoPartesPartidasYTotales()
        ' Every optional part is filled once so the schema's full child order can be checked. The
        ' second line item uses the short overload and shows which parts it leaves out.
        Dim fe = Factura()
        Dim d As XNamespace = "http://www.sat.gob.mx/detallista"
        fe.creaDetallista(0, 0, 116D)
        ' The assertions below expect index 3 to come out as the code ZZZ.
        fe.specialInstruccionDetallistaXML(3, "Entregar en almacen")
        ' The reference date is written as a plain yyyy-MM-dd value, with no time part.
        fe.orderIdentificationDetallistaXML("PO-1", True, New Date(2024, 3, 1))
        fe.AdditionalInformationDetallistaXML(5, "F-1")
        fe.BuyerDetallistaXML("0000000000001", "Compras")
        fe.SellerDetallistaXML("0000000000002", 1, "PROV-9")
        ' With these arguments the test expects currency MXN, function BILLING_CURRENCY and no
        ' rateOfChange element.
        fe.CurrencyDetallistaXML(0, 0, False, 1D)
        fe.PaymentTermsDetallistaXML(0, 0, True, 0, "30", 0, "2.5")
        fe.allowanceChargeDetallistaXML(0, 1, True, 26, 5D, "1")
        ' This line item fills customs, pallet, lot and tax data, so it has the longest child list
        ' checked below.
        fe.LineItemDetallistaXML("1", "7501000000001", 0, "SKU-1", True, 0, "Articulo", "H87", "2", 0, 2D, 50D, 50D,
                                 "0000000000003", "REF-1", "ADU-1", New Date(2024, 2, 1), "Aduana", 0, "SSCC-1",
                                 "1", 4, 0, True, New Date(2024, 1, 2), 0, 1, "1", True, 0, 5D, 1, "", 16D, 16D, True, 0, 100D, 95D)
        ' The short overload gives no customs or language, so the second line item must have no
        ' Customs element and no language attribute.
        fe.LineItemDetallistaXML("2", "7501000000002", 1, "SKU-2", False, 1, "Servicio", "E48", "1", 10D, 10D, 10D, 10D)
        ' 116 repeats the amount given to creaDetallista, so the header and the total agree.
        fe.TotalAmount(116D)
        fe.TotalAllowanceChargeDetallistaXML(0, True, 21, True, "5.00")

        ' The fragment carries no schema location of its own; Guarda checks that the save adds the
        ' namespace and its xsd to the root.
        Dim det = Guarda(fe, fe.DetallistasXML(), d, "detallista", "http://www.sat.gob.mx/sitio_internet/cfd/detallista/detallista.xsd")
        Assert.Equal("ORIGINAL", det.@documentStatus)
        Assert.Equal("AMC8.1", det.@documentStructureVersion)
        ' Children follow the schema's order.
        Assert.Equal({"requestForPaymentIdentification", "specialInstruction", "orderIdentification", "AdditionalInformation",
                      "buyer", "seller", "currency", "paymentTerms", "allowanceCharge", "lineItem", "lineItem",
                      "totalAmount", "TotalAllowanceCharge"}, det.Elements().Select(Function(e) e.Name.LocalName).ToArray())
        ' INVOICE is the entityType expected from creaDetallista's first argument 0.
        Assert.Equal("INVOICE", det.Element(d + "requestForPaymentIdentification").Element(d + "entityType").Value)
        Assert.Equal("ZZZ", det.Element(d + "specialInstruction").@code)
        Assert.Equal("2024-03-01", det.Element(d + "orderIdentification").Element(d + "ReferenceDate").Value)
        Assert.Equal("IV", det.Element(d + "AdditionalInformation").Element(d + "referenceIdentification").@type)
        Assert.Equal("SELLER_ASSIGNED_IDENTIFIER_FOR_A_PARTY", det.Element(d + "seller").Element(d + "alternatePartyIdentification").@type)
        Dim moneda = det.Element(d + "currency")
        Assert.Equal("MXN", moneda.@currencyISOCode)
        Assert.Equal("BILLING_CURRENCY", moneda.Element(d + "currencyFunction").Value)
        Assert.Null(moneda.Element(d + "rateOfChange"))
        Dim terminos = det.Element(d + "paymentTerms")
        Assert.Equal("REFERENCE_AFTER", terminos.@PaymentTermsRelationTime)
        Assert.Equal("30", terminos.Descendants(d + "value").Single().Value)
        Dim descuento = det.Element(d + "allowanceCharge")
        Assert.Equal("OFF_INVOICE", descuento.@settlementType)
        ' EAB appears twice in the schema's list; the second one is still written as EAB.
        Assert.Equal("EAB", descuento.Element(d + "specialServicesType").Value)
        ' Elements keeps document order, so index 0 is the full line item and index 1 the short
        ' one.
        Dim partidas = det.Elements(d + "lineItem").ToArray()
        Assert.Equal("2", partidas(0).Element(d + "aditionalQuantity").Value)
        Assert.Equal("BOX", partidas(0).Element(d + "palletInformation").Element(d + "description").@type)
        Assert.Equal("2024-01-02", partidas(0).Element(d + "extendedAttributes").Element(d + "lotNumber").@productionDate)
        ' A line item carries no allowance: the schema gives it only the line form, which this library doesn't build.
        Assert.Equal({"extendedAttributes", "tradeItemTaxInformation", "totalLineAmount"}, partidas(0).Elements().Skip(11).Select(Function(e) e.Name.LocalName).ToArray())
        ' 16D is written as "16", without trailing decimals.
        Assert.Equal("16", partidas(0).Element(d + "tradeItemTaxInformation").Element(d + "tradeItemTaxAmount").Element(d + "taxPercentage").Value)
        Assert.Null(partidas(1).Element(d + "Customs"))
        Assert.Null(partidas(1).Element(d + "tradeItemDescriptionInformation").@language)
        ' The total allowance list numbers its codes apart from the line item's: 21 is AJ here.
        Assert.Equal("AJ", det.Element(d + "TotalAllowanceCharge").Element(d + "specialServicesType").Value)
    End Sub

    <Fact>
    Public Sub DonatariaConSuAutorizacion()
        Dim fe = Factura()
        fe.datosDonataria(New Date(2023, 5, 10), "Donativo deducible", "400-01-01")
        ' The namespace is given as a string, which converts implicitly to XNamespace; the version
        ' 1.1 is supplied by the library.
        Dim donat = Guarda(fe, fe.donatariaXML(), "http://www.sat.gob.mx/donat", "Donatarias", "http://www.sat.gob.mx/sitio_internet/cfd/donat/donat11.xsd")
        Assert.Equal("1.1", donat.@version)
        Assert.Equal("2023-05-10", donat.@fechaAutorizacion)
        Assert.Equal("400-01-01", donat.@noAutorizacion)
    End Sub

    ' Seller and buyer each once as a single person and once in co-ownership.
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub NotarioConInmuebleOperacionEnajenanteYAdquiriente(copropiedad As Boolean)
        ' The first call for each party decides whether it is a single person or a co-ownership. A
        ' second call with True adds another co-owner to it.
        Dim fe = Factura()
        Dim n As XNamespace = "http://www.sat.gob.mx/notariospublicos"
        fe.creaNotario("AAAA010101HDFAAA01", 15, "09", "CDMX")
        fe.NotarioInmueble("03", "Reforma", "06600", "14", "Guadalajara", "MEX", "100")
        fe.NotarioOperacion("123", New Date(2024, 3, 1), 1000000D, 1000D, 160D)
        ' Skipped optional arguments keep their defaults. The sellers' 60 and 40 add up to 100, as
        ' do the buyers' 50 and 50.
        fe.NotarioEnajenante(copropiedad, "Ana", "AAAA010101AA1", "Lopez", , , 60D)
        If copropiedad Then fe.NotarioEnajenante(True, "Luis", "BBBB010101BB1", , , , 40D)
        fe.NotarioAdquiriente(Not copropiedad, "Eva", "CCCC010101CC1", , , , 50D)
        If Not copropiedad Then fe.NotarioAdquiriente(True, "Juan", "DDDD010101DD1", , , , 50D)

        ' Children come out in schema order, not call order: the notary data was given first but
        ' is written third.
        Dim np = Guarda(fe, fe.NotariosPublicosXML(), n, "NotariosPublicos", "http://www.sat.gob.mx/sitio_internet/cfd/notariospublicos/notariospublicos.xsd")
        Assert.Equal({"DescInmuebles", "DatosOperacion", "DatosNotario", "DatosEnajenante", "DatosAdquiriente"},
                     np.Elements().Select(Function(e) e.Name.LocalName).ToArray())
        ' The state codes are stored with CInt and must come out as the codes given.
        Assert.Equal("09", np.Element(n + "DatosNotario").@EntidadFederativa)
        Assert.Equal("14", np.Element(n + "DescInmuebles").Element(n + "DescInmueble").@Estado)
        Assert.Equal("2024-03-01", np.Element(n + "DatosOperacion").@FechaInstNotarial)
        Dim enajenante = np.Element(n + "DatosEnajenante")
        Dim adquiriente = np.Element(n + "DatosAdquiriente")
        If copropiedad Then
            Assert.Equal("Si", enajenante.@CoproSocConyugalE)
            ' Percentages are written without decimals, in the order the co-owners were added.
            Assert.Equal({"60", "40"}, enajenante.Element(n + "DatosEnajenantesCopSC").Elements(n + "DatosEnajenanteCopSC").Select(Function(e) e.@Porcentaje).ToArray())
            Assert.Equal("No", adquiriente.@CoproSocConyugalE)
            Assert.Equal("Eva", adquiriente.Element(n + "DatosUnAdquiriente").@Nombre)
        Else
            Assert.Equal("No", enajenante.@CoproSocConyugalE)
            Assert.Equal("Lopez", enajenante.Element(n + "DatosUnEnajenante").@ApellidoPaterno)
            Assert.Equal("Si", adquiriente.@CoproSocConyugalE)
            ' Both buyers given in this branch become co-owner elements.
            Assert.Equal(2, adquiriente.Element(n + "DatosAdquirientesCopSC").Elements().Count())
        End If
    End Sub

    <Fact>
    Public Sub INEConDosEntidadesYSusContabilidades()
        Dim fe = Factura()
        Dim i As XNamespace = "http://www.sat.gob.mx/ine"
        ' From these arguments the test expects TipoComite "Ejecutivo Nacional" and no
        ' IdContabilidad on the root.
        fe.creaINE(0, 0, "Ordinario", False, True)
        ' INEEntidad returns a handle to the new entity, which INEEntidadContabilidad needs to
        ' attach accounts to the right one.
        Dim jalisco As Integer = fe.INEEntidad(1, "JAL", True)
        fe.INEEntidadContabilidad(jalisco, 1001)
        ' The full state name is expected to become its key, QUE. This entity, created with False,
        ' is expected to have no Ambito.
        Dim queretaro As Integer = fe.INEEntidad(0, "QUERETARO", False)
        fe.INEEntidadContabilidad(queretaro, 2001)
        fe.INEEntidadContabilidad(queretaro, 2002)

        Dim ine = Guarda(fe, fe.ineXML(), i, "INE", "http://www.sat.gob.mx/sitio_internet/cfd/ine/ine11.xsd")
        Assert.Equal("1.1", ine.@Version)
        Assert.Equal("Ejecutivo Nacional", ine.@TipoComite)
        Assert.Null(ine.@IdContabilidad)
        Dim entidades = ine.Elements(i + "Entidad").ToArray()
        Assert.Equal({"JAL", "QUE"}, entidades.Select(Function(e) e.@ClaveEntidad).ToArray())
        Assert.Equal("Federal", entidades(0).@Ambito)
        Assert.Null(entidades(1).@Ambito)
        ' Accounts keep the order in which they were added.
        Assert.Equal({"2001", "2002"}, entidades(1).Elements(i + "Contabilidad").Select(Function(e) e.@IdContabilidad).ToArray())
    End Sub

    <Fact>
    Public Sub IEDUVaEnElComplementoDelConcepto()
        Dim fe = Factura()
        Dim iedu As XNamespace = "http://www.sat.gob.mx/iedu"
        ' IEDU attaches to the concept passed in, not to the voucher's Complemento. The level text
        ' is expected back with a space, as "Profesional técnico".
        Assert.Equal("Ok.", fe.IEDU(fe.Comprobante.Conceptos(0), "Alumno Uno", "AAAA010101HDFAAA01", "Profesionaltécnico", "RVOE-1", "XAXX010101000"))

        ' An IEPS credit on another concept gets its own schema location.
        Dim aieps As New XmlDocument()
        ' An XmlDocument element is built because ComplementoConcepto.Any takes XmlElement nodes
        ' directly.
        aieps.LoadXml("<aieps:acreditamientoIEPS xmlns:aieps=""http://www.sat.gob.mx/acreditamiento"" Version=""1.0"" TAR=""AAA""/>")
        ' ConceptoNuevo returns the new concept, so its complement is set without a library
        ' helper. The save must still register this namespace's schema.
        fe.ConceptoNuevo("15101505", "", 1, "LTR", "", "Diesel", 20, 0, "02").ComplementoConcepto = New CFDI.ComprobanteConceptoComplementoConcepto With {.Any = {aieps.DocumentElement}}
        ' Nothing is passed because both complements live inside concepts and there is no
        ' voucher-level fragment to insert.
        Dim inst = Guarda(fe, Nothing, iedu, "instEducativas", "http://www.sat.gob.mx/sitio_internet/cfd/iedu/iedu.xsd")
        ' Only Lee's schema check and restore matter here; its return value is discarded.
        Lee(fe, "http://www.sat.gob.mx/acreditamiento", "acreditamientoIEPS", "http://www.sat.gob.mx/sitio_internet/cfd/acreditamiento/AcreditamientoIEPS10.xsd")
        ' The parent must be the concept's ComplementoConcepto in the voucher namespace.
        Assert.Equal(cfdi + "ComplementoConcepto", inst.Parent.Name)
        Assert.Equal("Profesional técnico", inst.@nivelEducativo)
        Assert.Equal("AAAA010101HDFAAA01", inst.@CURP)
    End Sub

    <Fact>
    Public Sub ImpuestosLocalesSumanRedondeadosYCuentanEnElTotal()
        Dim fe = Factura()
        Dim l As XNamespace = "http://www.sat.gob.mx/implocal"
        ' 1.234 and 2.341 become 1.23 and 2.34, totalling 3.57. Summing first would give 3.575 and
        ' then 3.58.
        fe.trasladosLocales("ISH", 1.234D, 0.03D)
        fe.trasladosLocales("ISN", 2.341D, 0.02D)
        fe.retencionesLocales("CEDULAR", 1D, 0.01D)
        ' Each amount is rounded to 2 decimals before the total is summed.
        Assert.Equal(3.57D, fe.impLocal.TotaldeTraslados)

        ' generaFacturaElectronica computes the total, inserts the complement, saves and stamps.
        fe.sinPDF = True
        ' No fragment is inserted by hand here; generaFacturaElectronica does that itself.
        Assert.Equal("Ok.", fe.generaFacturaElectronica())
        ' The expected 118.57 equals 116 + 3.57 − 1.00: local transfers add to the total and local
        ' retentions subtract from it.
        Assert.Equal(118.57D, fe.Comprobante.Total)

        Dim imp = Lee(fe, l, "ImpuestosLocales", "http://www.sat.gob.mx/sitio_internet/cfd/implocal/implocal.xsd")
        ' Retentions come before transfers even though they were added last, so the order follows
        ' the complement's schema, not the calls.
        Assert.Equal({"RetencionesLocales", "TrasladosLocales", "TrasladosLocales"}, imp.Elements().Select(Function(e) e.Name.LocalName).ToArray())
        Assert.Equal("3.57", imp.@TotaldeTraslados)
        Assert.Equal("1.23", imp.Elements(l + "TrasladosLocales").First().@Importe)
    End Sub

    <Fact>
    Public Sub DosLeyendasFiscalesYUnaSolaUbicacionAlGuardarDosVeces()
        Dim fe = Factura()
        Dim lf As XNamespace = "http://www.sat.gob.mx/leyendasFiscales"
        ' An empty string leaves its attribute out, as the Null assertions below check.
        fe.leyendasFiscales("Art. 1", "", "Primera leyenda")
        fe.leyendasFiscales("", "NOM-1", "Segunda leyenda")
        Dim xsd = "http://www.sat.gob.mx/sitio_internet/cfd/leyendasFiscales/leyendasFisc.xsd"

        ' The first save inserts the complement; the second passes Nothing and only saves again.
        Guarda(fe, fe.leyendasFiscalesXML(), lf, "LeyendasFiscales", xsd)
        Dim leyendas = Guarda(fe, Nothing, lf, "LeyendasFiscales", xsd).Elements(lf + "Leyenda").ToArray()
        ' The schema path is used as a regular expression whose dots match any character. It still
        ' finds the literal text, and a count of one proves the re-save did not repeat it.
        Assert.Equal(1, System.Text.RegularExpressions.Regex.Matches(File.ReadAllText(fe.xmlMain), xsd).Count)
        Assert.Equal("Art. 1", leyendas(0).@disposicionFiscal)
        Assert.Null(leyendas(0).@norma)
        Assert.Null(leyendas(1).@disposicionFiscal)
        Assert.Equal("Segunda leyenda", leyendas(1).@textoLeyenda)
    End Sub

    <Fact>
    Public Sub AgregaAddendaAUnArchivoGuardado()
        Dim fe = Factura()
        fe.leyendasFiscales("", "", "Leyenda")
        ' The return message is not checked here; the later assertions show the complement was
        ' written.
        fe.InsertaComplementosinNS(fe.leyendasFiscalesXML())
        Assert.Equal("Ok.", fe.salvaComprobante())
        Dim archivo As String = fe.xmlMain
        ' A fresh instance with no voucher loaded shows that AgregaAddenda works from the file
        ' path alone.
        Dim otro As New CFDI.CFDI40()

        Dim antes As String = File.ReadAllText(archivo)
        ' An unclosed element must be refused with a non-empty message, leaving the file exactly
        ' as before.
        Dim mensaje As String = otro.AgregaAddenda(archivo, "<Proveedor numero=""7"">")
        Assert.NotEqual("Ok.", mensaje)
        Assert.NotEmpty(mensaje)
        Assert.Equal(antes, File.ReadAllText(archivo))
        ' A path that does not exist yields a message containing "no existe".
        Assert.Contains("no existe", otro.AgregaAddenda(archivo & ".no", "<Proveedor/>"))

        ' A well-formed fragment is appended under cfdi:Addenda. Its elements have no namespace,
        ' so they are read with plain names.
        Assert.Equal("Ok.", otro.AgregaAddenda(archivo, "<Proveedor numero=""7""><Pedido>55</Pedido></Proveedor>"))
        Dim doc As XDocument = XDocument.Load(archivo)
        Assert.Equal("7", doc.Root.Element(cfdi + "Addenda").Element("Proveedor").@numero)
        ' Adding the addenda keeps the earlier complement exactly once and leaves the emitter
        ' unchanged.
        Assert.Single(doc.Descendants(XName.Get("LeyendasFiscales", "http://www.sat.gob.mx/leyendasFiscales")))
        Assert.Equal("EPR010101AB1", doc.Root.Element(cfdi + "Emisor").@Rfc)
    End Sub

    <Fact>
    Public Sub AddendaSeGuardaYSeInsertaAlComprobante()
        Dim fe = Factura()
        ' With no addenda given, InsertAddenda still reports "Ok." and leaves Addenda as Nothing.
        Assert.Equal("Ok.", fe.InsertAddenda())
        Assert.Null(fe.Comprobante.Addenda)

        fe.Addenda("<Pedido>")
        ' Malformed text is refused and leaves Addenda untouched.
        Assert.NotEqual("Ok.", fe.InsertAddenda())
        Assert.Null(fe.Comprobante.Addenda)

        fe.Addenda("<Pedido folio=""9""/>")
        ' Once well-formed text is set, InsertAddenda puts it on the voucher, and the save writes
        ' it under cfdi:Addenda.
        Assert.Equal("Ok.", fe.InsertAddenda())
        Assert.Equal("Ok.", fe.salvaComprobante())
        Assert.Equal("9", XDocument.Load(fe.xmlMain).Root.Element(cfdi + "Addenda").Element("Pedido").@folio)
    End Sub
End Class

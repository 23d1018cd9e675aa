Imports System.Globalization

''' <summary>
''' Composes vouchers and saves them to a file and to text, then restores them. The tests check the
''' tax grouping, rounding and catalog mapping that CFDI40 applies.
''' </summary>
Public Class ComprobanteTests
    Private Shared ReadOnly NsCfdi As XNamespace = "http://www.sat.gob.mx/cfd/4"

    <Fact>
    Public Sub ComponerSalvarYRestaurarUnaFactura()
        Dim fe = Factura()
        ' A blank unit and an empty identifier are expected to leave Unidad and NoIdentificacion
        ' out of this exempt concept.
        Dim servicio = fe.ConceptoNuevo("01010101", "", 1, "E48", " ", "Servicio exento", 50, 0, "02")
        ' An exempt transfer has no rate or amount, so the document-level exempt entry has
        ' TipoFactor Exento and no Importe.
        fe.TrasladoImpuesto(servicio, 50, 0, "IVA", "Exento", 0)
        ' Grouping gives the document two transfers: the 16 percent IVA one and the exempt one.
        fe.calculaImpuestosTrasladosExento()
        fe.InformacionGlobal("01", "12", 2026)
        ' The UUID's surrounding spaces are trimmed before writing.
        fe.CFDIRelacionado(fe.TipoRelacion("04"), " 5FB2822E-396D-4725-8521-CDC4BDD20CCF ")
        Dim c = fe.Comprobante.Conceptos(0)
        fe.ACuentadeTerceros(c, "JUFA7608212V6", "ADRIANA JUAREZ FERNANDEZ", "601", "29133")
        fe.InformacionAduanera(c, "21  47  3807  8003832")
        fe.CuentaPredial(c, "15956011002")
        fe.ConceptoParte(c, "01010101", "P1", 1, "Pieza", "Parte", True, 10, False, 0, "21  47  3807  8003832")
        ' A 10 percent ISR retention on a base of 100 gives 10, which calculaImpuestosRetenidos
        ' totals into TotalImpuestosRetenidos.
        fe.RetencionImpuesto(c, 100, 10, "ISR", "Tasa", 0.1D)
        fe.calculaImpuestosRetenidos()

        Assert.Equal("Ok.", fe.salvaComprobante())
        ' The default name is CFDI-, the emitter Rfc, the Serie and the Folio, in the working
        ' directory.
        Dim archivo = fe.DirectorioDeTrabajo & "CFDI-EPR010101AB1-A-" & fe.Comprobante.Folio & ".xml"
        Dim doc = XDocument.Load(archivo)
        Dim raiz = doc.Root
        Assert.Equal(NsCfdi + "Comprobante", raiz.Name)
        Assert.Equal("cfdi", raiz.GetPrefixOfNamespace(NsCfdi))
        ' Namespace declarations are filtered out, so only the voucher's own attributes are
        ' compared, in written order.
        Dim nombres = raiz.Attributes().Where(Function(a) Not a.IsNamespaceDeclaration).Select(Function(a) a.Name.LocalName).ToArray()
        Assert.Equal({"schemaLocation", "Version", "Serie", "Folio", "Fecha", "FormaPago", "NoCertificado", "Certificado", "SubTotal", "Moneda", "Total", "TipoDeComprobante", "Exportacion", "MetodoPago", "LugarExpedicion"}, nombres)
        Assert.Equal("4.0", raiz.@Version)
        ' The date keeps its time of day, with no fraction or offset.
        Assert.Equal(Today.ToString("yyyy-MM-dd") & "T14:30:05", raiz.@Fecha)
        Assert.Equal("03", raiz.@FormaPago)
        ' Amounts are parsed with the invariant culture, so the check depends neither on the
        ' machine's decimal separator nor on trailing zeros.
        Assert.Equal(150D, Decimal.Parse(raiz.@SubTotal, CultureInfo.InvariantCulture))
        Assert.Equal({"InformacionGlobal", "CfdiRelacionados", "Emisor", "Receptor", "Conceptos", "Impuestos"}, raiz.Elements().Select(Function(e) e.Name.LocalName).ToArray())
        Assert.Equal("2026", raiz.Element(NsCfdi + "InformacionGlobal").Attribute("Año").Value)
        Assert.Equal("5FB2822E-396D-4725-8521-CDC4BDD20CCF", raiz.Element(NsCfdi + "CfdiRelacionados").Element(NsCfdi + "CfdiRelacionado").@UUID)
        Dim concepto = raiz.Element(NsCfdi + "Conceptos").Elements(NsCfdi + "Concepto").First()
        ' Within a concept, Impuestos comes first and the third-party, customs, property and part
        ' elements follow in schema order.
        Assert.Equal({"Impuestos", "ACuentaTerceros", "InformacionAduanera", "CuentaPredial", "Parte"}, concepto.Elements().Select(Function(e) e.Name.LocalName).ToArray())
        Assert.Equal("02", concepto.@ObjetoImp)
        Dim exento = raiz.Element(NsCfdi + "Conceptos").Elements(NsCfdi + "Concepto").Last()
        Assert.Null(exento.@Unidad)
        Assert.Null(exento.@NoIdentificacion)
        Dim traslados = raiz.Element(NsCfdi + "Impuestos").Element(NsCfdi + "Traslados").Elements().ToArray()
        Assert.Equal(2, traslados.Length)
        Assert.Equal("002", traslados(0).@Impuesto)
        ' Rates are written with six decimals.
        Assert.Equal("0.160000", traslados(0).@TasaOCuota)
        Assert.Equal(16D, Decimal.Parse(traslados(0).@Importe, CultureInfo.InvariantCulture))
        Assert.Equal("Exento", traslados(1).@TipoFactor)
        Assert.Null(traslados(1).@Importe)
        Dim impuestos = raiz.Element(NsCfdi + "Impuestos")
        Assert.Equal(10D, Decimal.Parse(impuestos.@TotalImpuestosRetenidos, CultureInfo.InvariantCulture))
        Assert.Equal(16D, Decimal.Parse(impuestos.@TotalImpuestosTrasladados, CultureInfo.InvariantCulture))

        Dim leida As New CFDI.CFDI40()
        ' Restoring parses catalog codes back into enum values, such as FormaPago 03 into Item03.
        Assert.Equal("Ok.", leida.restauraComprobante(archivo))
        Assert.Equal("EPR010101AB1", leida.Comprobante.Emisor.Rfc)
        Assert.Equal(2, leida.Comprobante.Conceptos.Length)
        Assert.Equal(CFDI.c_FormaPago.Item03, leida.Comprobante.FormaPago)
        Assert.Equal(16D, leida.Comprobante.Impuestos.TotalImpuestosTrasladados)
        Assert.Equal("JUFA7608212V6", leida.Comprobante.Conceptos(0).ACuentaTerceros.RfcACuentaTerceros)
    End Sub

    <Fact>
    Public Sub SalvarEnArchivoYEnTexto()
        Dim fe = Factura()
        ' An explicit path saves there instead of under the default name.
        Assert.Equal("Ok.", fe.salvaComprobante(fe.DirectorioDeTrabajo & "otra.xml"))
        Assert.True(File.Exists(fe.DirectorioDeTrabajo & "otra.xml"))
        ' Each save by Rfc, Serie and Folio reads back the file it wrote. One that fails before
        ' serializing leaves the file as it was.
        Assert.Equal("Ok.", fe.salvaComprobante())
        fe.Comprobante.Folio = "F2"
        Assert.Equal("Ok.", fe.salvaComprobante())
        ' Changing the Folio changes the default name, and xmlMain follows the latest save.
        Assert.Equal(fe.DirectorioDeTrabajo & "CFDI-EPR010101AB1-A-F2.xml", fe.xmlMain)
        Assert.Contains("Folio=""F2""", fe.ComprobanteXML)
        Dim guardado As String = File.ReadAllText(fe.xmlMain)
        Dim conceptos = fe.Comprobante.Conceptos
        ' Without concepts the save must fail with "Error: " without touching the file, which the
        ' next assertion checks.
        fe.Comprobante.Conceptos = Nothing
        Assert.StartsWith("Error: ", fe.salvaComprobante())
        Assert.Equal(guardado, File.ReadAllText(fe.xmlMain))
        ' The concepts are put back so the text save below can serialize.
        fe.Comprobante.Conceptos = conceptos
        ' salvaComprobanteString leaves the XML, with its utf-8 declaration, in ComprobanteXML.
        Assert.Equal("Ok.", fe.salvaComprobanteString())
        Assert.StartsWith("<?xml version=""1.0"" encoding=""utf-8""?>", fe.ComprobanteXML)
        Dim leida As New CFDI.CFDI40()
        Assert.Equal("Ok.", leida.restauraString(fe.ComprobanteXML))
        Assert.Single(leida.Comprobante.Conceptos)
        ' Truncated text is refused with an "Error: " message.
        Assert.StartsWith("Error: ", leida.restauraString("<cfdi:Comprobante"))
    End Sub

    <Fact>
    Public Sub RestaurarLeeLosDatosDelTimbre()
        Dim fe = Factura()
        Assert.Equal("Ok.", fe.salvaComprobante())
        ' XmlDocument is used so the stamp can be added with its own prefix and namespace.
        Dim doc As New XmlDocument()
        doc.Load(fe.xmlMain)
        Dim comp = doc.CreateElement("cfdi", "Complemento", "http://www.sat.gob.mx/cfd/4")
        Dim tfd = doc.CreateElement("tfd", "TimbreFiscalDigital", "http://www.sat.gob.mx/TimbreFiscalDigital")
        ' Each pair is split at the equal sign into attribute name and value; none of these values
        ' contains one.
        For Each par In {"Version=1.1", "UUID=6F3B9C1E-0000-4000-8000-000000000001", "FechaTimbrado=2026-12-01T14:31:00", "RfcProvCertif=SPR190613I52", "SelloCFD=abc", "NoCertificadoSAT=30001000000500003456", "SelloSAT=def"}
            Dim kv = par.Split("="c)
            tfd.SetAttribute(kv(0), kv(1))
        Next
        comp.AppendChild(tfd)
        ' Another complement after the stamp leaves the stamp's chain as found.
        comp.AppendChild(doc.CreateElement("leyendasFisc", "LeyendasFiscales", "http://www.sat.gob.mx/leyendasFiscales"))
        ' Inserting after the last child appends the Complemento at the end of the root.
        doc.DocumentElement.InsertAfter(comp, doc.DocumentElement.LastChild)
        doc.Save(fe.xmlMain)

        Dim leida As New CFDI.CFDI40()
        Assert.Equal("Ok.", leida.restauraComprobante(fe.xmlMain))
        Assert.Equal("6F3B9C1E-0000-4000-8000-000000000001", leida.UUID)
        Assert.Equal("2026-12-01T14:31:00", leida.FechaTimbrado)
        Assert.Equal("SPR190613I52", leida.RfcProvCertif)
        Assert.Equal("abc", leida.SelloCFD)
        Assert.Equal("30001000000500003456", leida.NoCertificadoSAT)
        Assert.Equal("def", leida.SelloSAT)
        ' The chain joins Version, UUID, FechaTimbrado, RfcProvCertif, SelloCFD and
        ' NoCertificadoSAT with single bars, with double bars at each end. SelloSAT is not part of
        ' it.
        Assert.Equal("||1.1|6F3B9C1E-0000-4000-8000-000000000001|2026-12-01T14:31:00|SPR190613I52|abc|30001000000500003456||", leida.cadenaOriginalTimbre())
        Dim otra As New CFDI.CFDI40()
        ' Restoring from text reads the same stamp as restoring from the file.
        Assert.Equal("Ok.", otra.restauraString(File.ReadAllText(fe.xmlMain)))
        Assert.Equal(leida.UUID, otra.UUID)
    End Sub

    <Fact>
    Public Sub ImpuestosSeAgrupanPorTasaYRedondeanLejosDeCero()
        Dim fe As New CFDI.CFDI40()
        fe.datosComprobante("", "1", Now, "01", "", "MXN", 1, "ingreso", "01", "PUE", "06700")
        ' Two concepts of 10 each at 16 percent carry 1.333 of tax each.
        For Each importe In {1.333D, 1.333D}
            Dim c = fe.ConceptoNuevo("01010101", "", 1, "H87", "", "x", 10, 0, "02")
            fe.TrasladoImpuesto(c, 10, importe, "IVA", "Tasa", 0.16D)
        Next
        Dim c8 = fe.ConceptoNuevo("01010101", "", 1, "H87", "", "x", 10, 0, "02")
        fe.TrasladoImpuesto(c8, 10, 0.8D, "IVA", "Tasa", 0.08D)
        ' Transfers are grouped by rate, and the 8 percent group comes first. The 16 percent group
        ' sums 1.333 + 1.333 = 2.666 and rounds to 2.67, where rounding each first would give
        ' 2.66. The total is 2.67 + 0.80 = 3.47.
        fe.calculaImpuestosTraslados()
        Dim t = fe.Comprobante.Impuestos.Traslados
        Assert.Equal(2, t.Length)
        Assert.Equal(0.08D, t(0).TasaOCuota)
        Assert.Equal(20D, t(1).Base)
        Assert.Equal(2.67D, t(1).Importe)
        Assert.Equal(3.47D, fe.Comprobante.Impuestos.TotalImpuestosTrasladados)
        ' Round goes away from zero at the midpoint: 2.345 gives 2.35 rather than the 2.34 of
        ' banker's rounding, and -2.345 gives -2.35.
        Assert.Equal(2.35D, fe.Round(2.345D, 2))
        Assert.Equal(-2.35D, fe.Round(-2.345D, 2))
    End Sub

    ' A per-litre IEPS counts in the SubTotal as in the concept's Importe; a per-unit IEPS (Cuota)
    ' keeps the document's transferred total when an exempt entry follows it.
    <Fact>
    Public Sub IepsPorLitroYPorCuotaCuentanEnLosTotales()
        Dim fe As New CFDI.CFDI40()
        fe.datosComprobante("", "1", Now, "01", "", "MXN", 1, "ingreso", "01", "PUE", "06700")
        ' Three litres at 10 plus 0.5 per litre give 3 × 10.5 = 31.5, for both Importe and
        ' SubTotal.
        Dim c = fe.ConceptoNuevo("15101505", "", 3, "LTR", "", "Diesel", 10, 0, "02", 0.5D)
        Assert.Equal(31.5D, c.Importe)
        Assert.Equal(31.5D, fe.Comprobante.SubTotal)
        ' A quota of 0.5 on a base of 30 gives 1.5.
        fe.Traslados(30, "IEPS", "Cuota", 0.5D, 1.5D)
        ' An exempt entry added afterward must leave TotalImpuestosTrasladados at 1.5 and still
        ' specified.
        fe.TrasladoExento(10)
        Assert.True(fe.Comprobante.Impuestos.TotalImpuestosTrasladadosSpecified)
        Assert.Equal(1.5D, fe.Comprobante.Impuestos.TotalImpuestosTrasladados)
    End Sub

    <Fact>
    Public Sub DatosComprobanteSegunMonedaTipoYCodigos()
        Dim fe As New CFDI.CFDI40()
        ' Code 77 is expected to come out as FormaPago 01, and 09 as Exportacion 01. A foreign
        ' currency sets TipoCambio.
        fe.datosComprobante("", "1", Now, "77", "", "USD", 17.5D, "ingreso", "09", "PPD", "06700")
        Assert.True(fe.Comprobante.TipoCambioSpecified)
        Assert.Equal(17.5D, fe.Comprobante.TipoCambio)
        Assert.Equal(CFDI.c_FormaPago.Item01, fe.Comprobante.FormaPago)
        Assert.Equal(CFDI.c_Exportacion.Item01, fe.Comprobante.Exportacion)
        Assert.Equal(CFDI.c_MetodoPago.PPD, fe.Comprobante.MetodoPago)

        fe = New CFDI.CFDI40()
        ' For a payroll voucher the exchange rate is not written even with USD, and the payment
        ' conditions are dropped.
        fe.datosComprobante("", "1", Now, "99", "Contado", "USD", 17.5D, "nomina", "01", "PUE", "06700")
        Assert.False(fe.Comprobante.TipoCambioSpecified)
        Assert.True(fe.Comprobante.FormaPagoSpecified)
        Assert.Null(fe.Comprobante.CondicionesDePago)
        Assert.Equal(CFDI.c_TipoDeComprobante.N, fe.Comprobante.TipoDeComprobante)

        fe = New CFDI.CFDI40()
        ' For a payment voucher, FormaPago, MetodoPago and TipoCambio are all left out, and MN
        ' becomes MXN.
        fe.datosComprobante("", "1", Now, "03", "Contado", "MN", 1, "pago", "01", "PUE", "06700")
        Assert.False(fe.Comprobante.TipoCambioSpecified)
        Assert.False(fe.Comprobante.FormaPagoSpecified)
        Assert.False(fe.Comprobante.MetodoPagoSpecified)
        Assert.Equal(CFDI.c_Moneda.MXN, fe.Comprobante.Moneda)

        ' ObjetoImp 99 is expected as 02. The expected discount of 20 is the quantity 2 times the
        ' 10 given.
        Dim c = fe.ConceptoNuevo("84111506", "", 2, "ACT", "", "Pago", 100, 10, "99")
        Assert.Equal(CFDI.c_ObjetoImp.Item02, c.ObjetoImp)
        Assert.True(c.DescuentoSpecified)
        Assert.Equal(20D, c.Descuento)

        ' Any other currency of the catalog is kept.
        fe.datosComprobante("", "1", Now, "03", "Contado", "CAD", 13.1D, "ingreso", "01", "PUE", "06700")
        Assert.Equal(CFDI.c_Moneda.CAD, fe.Comprobante.Moneda)
    End Sub
End Class

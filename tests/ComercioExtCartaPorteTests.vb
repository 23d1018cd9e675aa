''' <summary>
''' Builds CFDI40's foreign-trade and bill-of-lading complements through the library's own calls,
''' then checks the elements, attribute order and translated codes that come out. Guarda passes a
''' fragment through InsertaComplementosinNS and salvaComprobante and reloads the saved file with
''' prefixes bound to the three namespaces, so XPath runs against the whole voucher. Fragmento
''' instead parses a fragment on its own, for checks that need no saved voucher. Hijos turns child
''' order into one comma string, and Mercancia wraps the long CartaPorteMercancia call with every
''' optional argument empty.
''' </summary>
Public Class ComercioExtCartaPorteTests
    ''' <summary>
    ''' A fixed departure time shared by the tests, so FechaHoraSalidaLlegada can be compared as
    ''' exact text; later stops add hours or days to it.
    ''' </summary>
    Private Shared ReadOnly Salida As New Date(2024, 1, 15, 8, 0, 0)

    ' Inserts the fragment, saves with salvaComprobante and reads the saved file back.
    Private Shared Function Guarda(fe As CFDI.CFDI40, fragmento As String, ByRef ns As XmlNamespaceManager) As XmlDocument
        ' Both calls report success as the literal "Ok.", so asserting here stops a failed insert
        ' or save at its source rather than at a missing node further on.
        Assert.Equal("Ok.", fe.InsertaComplementosinNS(fragmento))
        Assert.Equal("Ok.", fe.salvaComprobante())
        Dim doc As New XmlDocument()
        doc.Load(fe.xmlMain)
        ' ns is ByRef so the caller gets a manager built on this document's name table; a prefix
        ' bound to a different URI would make every namespaced XPath below find nothing.
        ns = New XmlNamespaceManager(doc.NameTable)
        ns.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/4")
        ns.AddNamespace("cce11", "http://www.sat.gob.mx/ComercioExterior11")
        ns.AddNamespace("cartaporte30", "http://www.sat.gob.mx/CartaPorte30")
        Return doc
    End Function

    ''' <summary>
    ''' The parsed element comes with no namespace manager, so callers read it with GetAttribute by
    ''' local name, local-name() XPath, or a manager of their own.
    ''' </summary>
    Private Shared Function Fragmento(xml As String) As XmlElement
        Dim doc As New XmlDocument()
        doc.LoadXml(xml)
        Return doc.DocumentElement
    End Function

    ''' <summary>
    ''' Text and comment children would also be listed, as #text or #comment, so the expected
    ''' strings hold only while the output has none between elements.
    ''' </summary>
    Private Shared Function Hijos(el As XmlNode) As String
        Return String.Join(",", el.ChildNodes.Cast(Of XmlNode)().Select(Function(n) n.LocalName))
    End Function

    ''' <summary>
    ''' The returned element lets callers attach transport quantities, customs papers or detail; it
    ''' can also be dropped, since two bare calls still yield two Mercancia elements (see the rail
    ''' test).
    ''' </summary>
    Private Shared Function Mercancia(fe As CFDI.CFDI40, pesoEnKg As Decimal, peligroso As String, valor As Decimal) As CFDI.CartaPorteMercanciasMercancia
        Dim e As String = ""
        ' pesoEnKg and valor go by position near the end of the list; a valor of 0 leaves
        ' ValorMercancia out, while 250 keeps it.
        Return fe.CartaPorteMercancia("10101500", e, "Mercancia", 2, "H87", e, e, peligroso, e, e, e, e, e, e, e, e, e, e, e, e, e, e, e, e, e, e, e, e, e, e, e, pesoEnKg, valor, e, e, e, e, e)
    End Function

    <Fact>
    Public Sub FacturaDeExportacionLlevaElComercioExterior()
        Dim fe = Factura("ingreso", "USD", "02")
        ' Incoterm is passed as index 14 and comes out as FOB, and TotalUSD 1234.5678 comes out
        ' rounded to 1234.57.
        fe.CreaComercioExt("", True, True, 0, "", "", True, 14, True, 0, "", True, 17.5D, True, 1234.5678D)
        fe.ComExtEmisor("", "Av. Reforma", "64000", True, "0901", "NLE", True, "07", True, "039", "100", "", "MEX", "")
        fe.ComExtPropietario("123456789", "USA")
        fe.ComExtReceptor("987654321", "Main St", "78201", "", "TX", "", "", "10", "", "USA", "")
        fe.ComExtDestinatario("555666777", "Destino LLC", "Elm St", "75001", "", "TX", "", "", "5", "", "USA", "")
        ' m1 is kept to hang DescripcionesEspecificas on it; the second good passes False for
        ' every optional flag, so only NoIdentificacion and ValorDolares (534.57) are written.
        Dim m1 = fe.ComExtMercancias("P1", 700, True, 10, True, "8471300100", True, "06", True, 70)
        fe.ComExtDescripEsp(m1, "Marca", "Modelo", "S-1", "")
        fe.ComExtMercancias("P2", 534.5678D, False, 0, False, "", False, "", False, 0)
        Dim ns As XmlNamespaceManager = Nothing
        Dim doc = Guarda(fe, fe.ComercioExtXML(), ns)

        ' Saving must add the complement's namespace and schema pair to schemaLocation on the
        ' root.
        Assert.Contains("http://www.sat.gob.mx/ComercioExterior11 http://www.sat.gob.mx/sitio_internet/cfd/ComercioExterior11/ComercioExterior11.xsd", doc.DocumentElement.GetAttribute("schemaLocation", "http://www.w3.org/2001/XMLSchema-instance"))
        Dim cce = CType(doc.SelectSingleNode("/cfdi:Comprobante/cfdi:Complemento/cce11:ComercioExterior", ns), XmlElement)
        Assert.Equal("Emisor,Propietario,Receptor,Destinatario,Mercancias", Hijos(cce))
        ' MotivoTraslado was passed as an empty string, so it is absent rather than present and
        ' empty.
        Assert.Equal("1.1|2|A1|0|FOB|0|17.5|1234.57", String.Join("|", {"Version", "TipoOperacion", "ClaveDePedimento", "CertificadoOrigen", "Incoterm", "Subdivision", "TipoCambioUSD", "TotalUSD"}.Select(Function(a) cce.GetAttribute(a))))
        Assert.False(cce.HasAttribute("MotivoTraslado"))
        Dim dom = CType(cce.SelectSingleNode("cce11:Emisor/cce11:Domicilio", ns), XmlElement)
        ' The True flags before Colonia, Localidad and Municipio keep those codes; with False (as
        ' in the next test) they are left out.
        Assert.Equal("0901|07|039|NLE|MEX|64000", String.Join("|", {"Colonia", "Localidad", "Municipio", "Estado", "Pais", "CodigoPostal"}.Select(Function(a) dom.GetAttribute(a))))
        Assert.Equal("USA", cce.SelectSingleNode("cce11:Propietario/@ResidenciaFiscal", ns).Value)
        Assert.Equal("TX", cce.SelectSingleNode("cce11:Receptor[@NumRegIdTrib='987654321']/cce11:Domicilio/@Estado", ns).Value)
        Assert.Equal("Elm St", cce.SelectSingleNode("cce11:Destinatario[@Nombre='Destino LLC']/cce11:Domicilio/@Calle", ns).Value)
        Dim mercancias = cce.SelectNodes("cce11:Mercancias/cce11:Mercancia", ns)
        Assert.Equal(2, mercancias.Count)
        Assert.Equal("8471300100|10|06|70|700", String.Join("|", {"FraccionArancelaria", "CantidadAduana", "UnidadAduana", "ValorUnitarioAduana", "ValorDolares"}.Select(Function(a) CType(mercancias(0), XmlElement).GetAttribute(a))))
        Assert.Equal("S-1", mercancias(0).SelectSingleNode("cce11:DescripcionesEspecificas[@Marca='Marca']/@NumeroSerie", ns).Value)
        ' Attributes are read in document order, so this checks both the exact set and its order.
        Assert.Equal("NoIdentificacion=P2,ValorDolares=534.57", String.Join(",", mercancias(1).Attributes.Cast(Of XmlAttribute)().Select(Function(a) a.Name & "=" & a.Value)))
    End Sub

    <Fact>
    Public Sub ComercioExteriorOmiteLoNoIndicadoYTraduceSusClaves()
        Dim fe As New CFDI.CFDI40()
        ' Before CreaComercioExt, ComercioExtXML yields an empty string rather than an empty
        ' element.
        Assert.Equal("", fe.ComercioExtXML())
        ' With each optional flag False, ClaveDePedimento, Incoterm, Subdivision, TipoCambioUSD
        ' and TotalUSD are all omitted, and CertificadoOrigen 0 drops the certificate number.
        fe.CreaComercioExt("99", False, True, 0, "CO-1", "", False, 3, False, 1, "", False, 17, False, 10)
        fe.ComExtEmisor("", "Calle", "64000", False, "0901", "NLE", False, "07", False, "039", "1", Nothing, "MEX", "")
        Dim cce = Fragmento(fe.ComercioExtXML())
        ' The prefix filter drops prefixed attributes, namespace declarations among them, leaving
        ' only the complement's own fields.
        Assert.Equal("Version,MotivoTraslado,TipoOperacion,CertificadoOrigen", String.Join(",", cce.Attributes.Cast(Of XmlAttribute)().Where(Function(a) a.Prefix = "").Select(Function(a) a.Name)))
        Assert.Equal("99", cce.GetAttribute("MotivoTraslado"))
        ' NumeroExterior "1" is kept, the Nothing argument is left out like an empty one, and
        ' FirstChild.FirstChild is the issuer's Domicilio.
        Assert.Equal("Calle,NumeroExterior,Estado,Pais,CodigoPostal", String.Join(",", cce.FirstChild.FirstChild.Attributes.Cast(Of XmlAttribute)().Select(Function(a) a.Name)))

        ' The certificate number is kept only with CertificadoOrigen 1; Incoterm is a position.
        fe.CreaComercioExt("01", True, True, 1, "CO-1", "", True, 0, False, 1, "", False, 0, False, 0)
        ' Calling CreaComercioExt again on the same instance replaces the attributes: index 0 now
        ' gives CFR and the certificate number appears.
        cce = Fragmento(fe.ComercioExtXML())
        Assert.Equal("01|A1|CO-1|CFR", String.Join("|", {"MotivoTraslado", "ClaveDePedimento", "NumCertificadoOrigen", "Incoterm"}.Select(Function(a) cce.GetAttribute(a))))
    End Sub

    <Fact>
    Public Sub TrasladoConCartaPorteDeAutotransporte()
        Dim fe = Factura("traslado", "XXX")
        fe.CreaCartaPorte("CCC5ADB5-5B59-4C5A-9A45-2F8B2C1D3E4F", "No", "", "", "", "", "", "", "")
        Dim origen = fe.CartaPorteUbicaciones("Origen", "OR000001", "EKU9003173C9", "Almacen", "", "", "", "", "", Salida, "", 0)
        fe.CartaPorteDomicilio(origen, "Reforma", "100", "", "", "", "", "039", "NLE", "MEX", "64000")
        Dim destino = fe.CartaPorteUbicaciones("Destino", "DE000001", "URE180429TM6", "Cliente", "", "", "", "", "", Salida.AddHours(5), "", 120.5D)
        fe.CartaPorteDomicilio(destino, "Juarez", "5", "", "", "", "", "039", "JAL", "MEX", "44100")
        ' A new origin without distance keeps the total of the locations before it.
        fe.CartaPorteUbicaciones("Origen", "OR000002", "URE180429TM6", "Cliente", "", "", "", "", "", Salida.AddHours(6), "", 0)
        ' Weight and count are passed as 0; the results come from the goods, 100 + 50.5 = 150.5
        ' and NumTotalMercancias 2.
        fe.CartaPorteMercancias("KGM", 0, 0, "")
        For Each peso In {100D, 50.5D}
            ' A last argument of 0 leaves CvesTransporte out of CantidadTransporta.
            fe.CartaPorteMercanciaCantTrans(Mercancia(fe, peso, "", 0), 2, "OR000001", "DE000001", 0)
        Next
        fe.CartaPorteAutotransporte("TPAF01", "0X2XTXZ0X5X0X3X2X1X0")
        fe.CartaPorteAutotransporteIDVehicular("C2", 20, "ABC123", 2020)
        fe.CartaPorteAutotransporteSeguros("Seguros SA", "POL-1", "", "", "", "", 0)
        fe.CartaPorteAutotransporteRemolques("CTR004", "REM123")
        fe.CartaPorteTipoFigura("01", "VAAM130719H60", "LIC-1", "Juan Perez", "", "")
        Dim ns As XmlNamespaceManager = Nothing
        Dim doc = Guarda(fe, fe.CartaPorteXML(), ns)

        Assert.Contains("http://www.sat.gob.mx/CartaPorte30 http://www.sat.gob.mx/sitio_internet/cfd/CartaPorte/CartaPorte30.xsd", doc.DocumentElement.GetAttribute("schemaLocation", "http://www.w3.org/2001/XMLSchema-instance"))
        Dim cp = CType(doc.SelectSingleNode("/cfdi:Comprobante/cfdi:Complemento/cartaporte30:CartaPorte", ns), XmlElement)
        Assert.Equal("Ubicaciones,Mercancias,FiguraTransporte", Hijos(cp))
        ' With TranspInternac "No" none of the international attributes appear, and TotalDistRec
        ' follows the three base ones.
        Assert.Equal("Version,IdCCP,TranspInternac,TotalDistRec", String.Join(",", cp.Attributes.Cast(Of XmlAttribute)().Select(Function(a) a.Name)))
        Assert.Equal("3.0|No|120.5", cp.GetAttribute("Version") & "|" & cp.GetAttribute("TranspInternac") & "|" & cp.GetAttribute("TotalDistRec"))
        Dim ubicaciones = cp.SelectNodes("cartaporte30:Ubicaciones/cartaporte30:Ubicacion", ns)
        ' The origin's distance of 0 yields no DistanciaRecorrida attribute; GetAttribute returns
        ' "" for the missing one.
        Assert.Equal("Origen|2024-01-15T08:00:00|", ubicaciones(0).Attributes("TipoUbicacion").Value & "|" & ubicaciones(0).Attributes("FechaHoraSalidaLlegada").Value & "|" & CType(ubicaciones(0), XmlElement).GetAttribute("DistanciaRecorrida"))
        Assert.Equal("120.5|JAL", ubicaciones(1).Attributes("DistanciaRecorrida").Value & "|" & ubicaciones(1).SelectSingleNode("cartaporte30:Domicilio/@Estado", ns).Value)
        Dim merc = CType(cp.SelectSingleNode("cartaporte30:Mercancias", ns), XmlElement)
        ' The transport element comes after all goods, whatever order the calls were made in.
        Assert.Equal("Mercancia,Mercancia,Autotransporte", Hijos(merc))
        Assert.Equal("150.5|KGM|2", merc.GetAttribute("PesoBrutoTotal") & "|" & merc.GetAttribute("UnidadPeso") & "|" & merc.GetAttribute("NumTotalMercancias"))
        Assert.False(CType(merc.SelectSingleNode("cartaporte30:Mercancia/cartaporte30:CantidadTransporta", ns), XmlElement).HasAttribute("CvesTransporte"))
        Dim auto = merc.SelectSingleNode("cartaporte30:Autotransporte", ns)
        Assert.Equal("IdentificacionVehicular,Seguros,Remolques", Hijos(auto))
        Assert.Equal("2020", auto.SelectSingleNode("cartaporte30:IdentificacionVehicular[@PlacaVM='ABC123']/@AnioModeloVM", ns).Value)
        Assert.Equal("REM123", auto.SelectSingleNode("cartaporte30:Remolques/cartaporte30:Remolque[@SubTipoRem='CTR004']/@Placa", ns).Value)
        Assert.Equal("01", cp.SelectSingleNode("cartaporte30:FiguraTransporte/cartaporte30:TiposFigura[@NumLicencia='LIC-1']/@TipoFigura", ns).Value)
    End Sub

    <Fact>
    Public Sub ImportacionConCartaPorteMaritima()
        Dim fe = Factura("traslado", "XXX")
        ' "si" is written as "Sí" on output, and the customs regime, direction, route and country
        ' are kept because transport is international.
        fe.CreaCartaPorte("CCC5ADB5-5B59-4C5A-9A45-2F8B2C1D3E4F", "si", "IMD", "Entrada", "02", "USA", "", "", "")
        fe.CartaPorteUbicaciones("Origen", "OR000001", "XEXX010101000", "Shipper", "123456", "USA", "PM001", "Houston", "Altura", Salida, "02", 0)
        fe.CartaPorteUbicaciones("Destino", "DE000001", "EKU9003173C9", "", "", "", "PM049", "Veracruz", "Altura", Salida.AddDays(4), "03", 1500)
        fe.CartaPorteMercancias("KGM", 0, 0, "")
        Dim pesos = {1000D, 500.5D}
        For Each peso In pesos
            ' The good's own PesoEnKg is 10 less than the detail's gross weight, so the two totals
            ' can be told apart.
            Dim m = Mercancia(fe, peso - 10, "", 0)
            fe.CartaPorteMercanciaDocumentacionAduanera(m, "01", "24  47  3807  4000123", "", "")
            fe.CartaPorteMercanciaCantTrans(m, 2, "OR000001", "DE000001", 2)
            ' The total checked below is 1000 + 500.5 = 1500.5, not the 990 + 490.5 = 1480.5
            ' passed as PesoEnKg; the 0 pieces leave NumPiezas out.
            fe.CartaPorteMercanciaDetMercancia(m, "KGM", peso, peso - 10, 10, 0)
        Next
        ' Eslora 100 and Manga 20 are kept while Calado and Puntal at 0 are left out.
        fe.CartaPorteTransMaritimo("TPTM01", "PERM-1", "", "", "B01", "MAT-1", "IMO1234567", 2010, "Barco", "USA", 5000, "CGS", 100, 20, 0, 0, "", "Agente", "AUT-1", "", "", "")
        ' Empty trailing container fields are omitted, leaving three attributes.
        fe.CartaPorteTransMaritimoContenedor("CM011", "MSCU1234567", "PR1", "", "", "")
        fe.CartaPorteTransMaritimoRemolquesCCP("CTR004", "ABC12")
        Dim ns As XmlNamespaceManager = Nothing
        Dim doc = Guarda(fe, fe.CartaPorteXML(), ns)

        Dim cp = CType(doc.SelectSingleNode("//cartaporte30:CartaPorte", ns), XmlElement)
        ' "Entrada" and "02" pass through unchanged while "si" becomes "Sí".
        Assert.Equal("Sí|IMD|Entrada|USA|02", String.Join("|", {"TranspInternac", "RegimenAduanero", "EntradaSalidaMerc", "PaisOrigenDestino", "ViaEntradaSalida"}.Select(Function(a) cp.GetAttribute(a))))
        Dim origen = CType(cp.SelectSingleNode("cartaporte30:Ubicaciones/cartaporte30:Ubicacion", ns), XmlElement)
        Assert.Equal("123456|USA|PM001|Altura|02", String.Join("|", {"NumRegIdTrib", "ResidenciaFiscal", "NumEstacion", "NavegacionTrafico", "TipoEstacion"}.Select(Function(a) origen.GetAttribute(a))))
        Dim merc = CType(cp.SelectSingleNode("cartaporte30:Mercancias", ns), XmlElement)
        ' By sea the total is the sum of the detail's gross weights.
        Assert.Equal("1500.5", merc.GetAttribute("PesoBrutoTotal"))
        Dim m0 = merc.SelectSingleNode("cartaporte30:Mercancia", ns)
        Assert.Equal("DocumentacionAduanera,CantidadTransporta,DetalleMercancia", Hijos(m0))
        Assert.Equal("02", m0.SelectSingleNode("cartaporte30:CantidadTransporta/@CvesTransporte", ns).Value)
        Assert.Null(m0.SelectSingleNode("cartaporte30:DetalleMercancia/@NumPiezas", ns))
        Dim mar = CType(merc.SelectSingleNode("cartaporte30:TransporteMaritimo", ns), XmlElement)
        Assert.Equal("Contenedor,RemolquesCCP", Hijos(mar))
        Assert.Equal("TPTM01|100|20|||2010", String.Join("|", {"PermSCT", "Eslora", "Manga", "Calado", "Puntal", "AnioEmbarcacion"}.Select(Function(a) mar.GetAttribute(a))))
        Assert.Equal("TipoContenedor,MatriculaContenedor,NumPrecinto", String.Join(",", mar.FirstChild.Attributes.Cast(Of XmlAttribute)().Select(Function(a) a.Name)))
        Assert.Equal("ABC12", mar.SelectSingleNode("cartaporte30:RemolquesCCP/cartaporte30:RemolqueCCP[@SubTipoRemCCP='CTR004']/@PlacaCCP", ns).Value)
    End Sub

    <Fact>
    Public Sub CreaCartaPorteTraduceSusClaves()
        Dim fe As New CFDI.CFDI40()
        ' Before CreaCartaPorte, CartaPorteXML yields an empty string.
        Assert.Equal("", fe.CartaPorteXML())
        ' "01" to "05" come out as themselves; any other code as "01".
        fe.CreaCartaPorte("id", "SI", "", "salida", "05", "", "", "", "")
        Assert.Equal("05", Fragmento(fe.CartaPorteXML()).GetAttribute("ViaEntradaSalida"))
        ' On the same instance this call replaces the previous one: "09" becomes "01", "salida"
        ' becomes "Salida", RegistroISTMO "1" becomes "Sí", and the empty destination pole is left
        ' out.
        fe.CreaCartaPorte("id", "si", "", "salida", "09", "", "1", "01", "")
        Dim cp = Fragmento(fe.CartaPorteXML())
        Assert.Equal("Sí|Salida|01|Sí|01", String.Join("|", {"TranspInternac", "EntradaSalidaMerc", "ViaEntradaSalida", "RegistroISTMO", "UbicacionPoloOrigen"}.Select(Function(a) cp.GetAttribute(a))))
        Assert.False(cp.HasAttribute("UbicacionPoloDestino"))
        ' A fresh instance makes sure nothing from the calls above carries over.
        fe = New CFDI.CFDI40()
        fe.CreaCartaPorte("id", "no", "", "salida", "02", "", "", "01", "")
        cp = Fragmento(fe.CartaPorteXML())
        ' With "no" and no RegistroISTMO, the direction, route and pole codes passed are all
        ' dropped.
        Assert.Equal("Version,IdCCP,TranspInternac", String.Join(",", cp.Attributes.Cast(Of XmlAttribute)().Where(Function(a) a.Prefix = "").Select(Function(a) a.Name)))
    End Sub

    <Fact>
    Public Sub UbicacionesYMercanciasOmitenLoVacioYUsanSusValoresPorOmision()
        Dim fe As New CFDI.CFDI40()
        fe.CreaCartaPorte("id", "No", "", "", "", "", "", "", "")
        ' "otro" comes out as Origen, the empty ID is omitted, station type "09" becomes "01", and
        ' the zero distance leaves out both DistanciaRecorrida and TotalDistRec.
        fe.CartaPorteUbicaciones("otro", "", "EKU9003173C9", "", "", "", "", "", "", Salida, "09", 0)
        fe.CartaPorteMercancias("KGM", 10, 5, "Sí")
        ' CvesTransporte 5 is written as "05", while 6 on the next good is left out entirely.
        fe.CartaPorteMercanciaCantTrans(Mercancia(fe, 1, "si", 0), 1, "a", "b", 5)
        fe.CartaPorteMercanciaCantTrans(Mercancia(fe, 1, "no", 250), 1, "a", "b", 6)
        ' The figure type "07" is written as "01".
        fe.CartaPorteTipoFigura("07", "", "", "Juan", "", "")
        ' Fragmento gives no manager, so one is built here; only the URI bound to the prefix has
        ' to match.
        Dim ns As New XmlNamespaceManager(New NameTable())
        ns.AddNamespace("c", "http://www.sat.gob.mx/CartaPorte30")
        Dim cp = Fragmento(fe.CartaPorteXML())
        Assert.False(cp.HasAttribute("TotalDistRec"))
        Assert.Equal("TipoUbicacion=Origen,RFCRemitenteDestinatario=EKU9003173C9,FechaHoraSalidaLlegada=2024-01-15T08:00:00,TipoEstacion=01", String.Join(",", cp.SelectSingleNode("c:Ubicaciones/c:Ubicacion", ns).Attributes.Cast(Of XmlAttribute)().Select(Function(a) a.Name & "=" & a.Value)))
        ' Adding goods keeps PesoNetoTotal and CargoPorTasacion set before.
        Dim merc = CType(cp.SelectSingleNode("c:Mercancias", ns), XmlElement)
        Assert.Equal("PesoBrutoTotal,UnidadPeso,PesoNetoTotal,NumTotalMercancias,CargoPorTasacion,LogisticaInversaRecoleccionDevolucion", String.Join(",", merc.Attributes.Cast(Of XmlAttribute)().Select(Function(a) a.Name)))
        Dim m = merc.SelectNodes("c:Mercancia", ns)
        Assert.Equal("Sí||05", m(0).Attributes("MaterialPeligroso").Value & "|" & CType(m(0), XmlElement).GetAttribute("ValorMercancia") & "|" & m(0).SelectSingleNode("c:CantidadTransporta/@CvesTransporte", ns).Value)
        Assert.Equal("No|250|", m(1).Attributes("MaterialPeligroso").Value & "|" & CType(m(1), XmlElement).GetAttribute("ValorMercancia") & "|" & CType(m(1).FirstChild, XmlElement).GetAttribute("CvesTransporte"))
        Assert.Equal("01", cp.SelectSingleNode("c:FiguraTransporte/c:TiposFigura/@TipoFigura", ns).Value)
    End Sub

    <Fact>
    Public Sub AereoYFerroviarioSumanElPesoEnKgDeLasMercancias()
        Dim fe As New CFDI.CFDI40()
        fe.CreaCartaPorte("id", "No", "", "", "", "", "", "", "")
        fe.CartaPorteMercancias("KGM", 0, 0, "")
        Mercancia(fe, 10, "", 0)
        Mercancia(fe, 5, "", 0)
        ' Air transport fills PesoBrutoTotal from the goods' PesoEnKg, 10 + 5 = 15, even though
        ' Mercancias was given 0.
        fe.CartaPorteTransAereo("TPTA01", "P-1", "", "", "", "G-1", "", "CT001", "", "", "", "")
        Assert.Equal("15", Fragmento(fe.CartaPorteXML()).SelectSingleNode("*[local-name()='Mercancias']/@PesoBrutoTotal").Value)
        fe.CartaPorteTransFerroviario("TS01", "TT01", "", "")
        fe.CartaPorteTransFerrDerecho("CDP001", 100)
        ' CartaPorteTransFerrCarro returns the car element, which becomes the container's parent.
        fe.CartaPorteTransFerrCarroCont(fe.CartaPorteTransFerrCarro("TC01", "MC-1", "G-1", 20), "TC02", 2000, 18000)
        Dim merc = Fragmento(fe.CartaPorteXML()).SelectSingleNode("*[local-name()='Mercancias']")
        Assert.Equal("15", merc.Attributes("PesoBrutoTotal").Value)
        ' Adding rail does not replace the air element; both follow the goods, in call order.
        Assert.Equal("Mercancia,Mercancia,TransporteAereo,TransporteFerroviario", Hijos(merc))
        ' An empty ResidenciaFiscalEmbarc is omitted rather than written blank.
        Assert.False(CType(merc.ChildNodes(2), XmlElement).HasAttribute("ResidenciaFiscalEmbarc"))
        Dim fer = merc.LastChild
        Assert.Equal("DerechosDePaso,Carro", Hijos(fer))
        Assert.Equal("TC02|18000", fer.LastChild.FirstChild.Attributes("TipoContenedor").Value & "|" & fer.LastChild.FirstChild.Attributes("PesoNetoMercancia").Value)
        ' Each call sums the goods again from zero.
        fe.CartaPorteTransAereo("TPTA01", "P-1", "", "", "", "G-1", "", "CT001", "", "", "", "")
        ' A second air call gives 15 again, not 30, since the sum starts over.
        Assert.Equal("15", Fragmento(fe.CartaPorteXML()).SelectSingleNode("*[local-name()='Mercancias']/@PesoBrutoTotal").Value)
    End Sub
End Class

' Stamping at the PAC, cancelling and querying, and the after-stamp script, against the PAC
' stand-in that test.sh starts on 127.0.0.1:18080.
Public Class PacTests
    ''' <summary>
    ''' Issuer RFC shared by the last test's CFDISAT40 records and the egreso built by Factura, so
    ''' the lookups by Rfc, Serie and Folio find both invoices.
    ''' </summary>
    Private Const Rfc As String = "EPR010101AB1"

    ''' <summary>
    ''' Builds an invoice with Factura, turns off the PDF and stamps it, asserting "Ok." first, so
    ''' callers get an invoice that already holds its UUID and stamped XML.
    ''' </summary>
    Private Shared Function Timbrada(Optional tipo As String = "ingreso") As CFDI.CFDI40
        Dim cfdi As CFDI.CFDI40 = Factura(tipo)
        cfdi.sinPDF = True
        Assert.Equal("Ok.", cfdi.generaFacturaElectronica())
        Return cfdi
    End Function

    <Fact>
    Public Sub GeneraFacturaElectronicaTimbraGuardaCargaYCorreElScript()
        ' The PAC takes the seal only over the chain with the description's '>' and '<' as typed.
        Dim cfdi As CFDI.CFDI40 = Factura()
        ' GetUUID supplies a fresh GUID as the sale key; with sinPDF left off, stamping also
        ' writes the PDF beside xmlMain, as the last assert checks.
        Assert.Equal("Ok.", cfdi.generaFacturaElectronica(ventas:=cfdi.GetUUID()))
        Assert.Matches("^[0-9A-F]{8}-[0-9A-F]{4}-[0-9A-F]{4}-[0-9A-F]{4}-[0-9A-F]{12}$", cfdi.UUID)
        ' The PAC echoes back the seal the library put in Comprobante, so SelloCFD equals it.
        Assert.Equal(cfdi.Comprobante.Sello, cfdi.SelloCFD)
        Assert.NotEmpty(cfdi.SelloSAT)
        Assert.NotEmpty(cfdi.FechaTimbrado)
        ' Built with an empty command, the invoice reads "TELLARA" in Comando after a stamp; the
        ' rejection test shows it stays "" when nothing is loaded.
        Assert.Equal("TELLARA", cfdi.Comando)
        Assert.Contains("UUID=""" & cfdi.UUID & """", File.ReadAllText(cfdi.xmlMain))
        Assert.NotEmpty(cfdi.NoCertificadoSAT)
        Assert.True(File.Exists(Path.ChangeExtension(cfdi.xmlMain, ".PDF")))
    End Sub

    <Fact>
    Public Sub DesdeUnXmlSellaLoQueNoTieneSelloYConSinPDFLoDejaEnMemoria()
        Dim origen As CFDI.CFDI40 = Factura()
        ' No generaSello before saving, so ComprobanteXML carries no seal and stamping from it
        ' must seal it first.
        Assert.Equal("Ok.", origen.salvaComprobanteString())
        Dim cfdi As CFDI.CFDI40 = Factura()
        cfdi.sinPDF = True
        ' With xmlString the comprobante comes from that text, so the folio becomes the source's
        ' and not the one Factura drew.
        Assert.Equal("Ok.", cfdi.generaFacturaElectronica(xmlString:=origen.ComprobanteXML))
        Assert.Equal(origen.Comprobante.Folio, cfdi.Comprobante.Folio)
        Assert.NotEmpty(cfdi.Comprobante.Sello)
        Assert.Contains(cfdi.UUID, cfdi.ComprobanteXML)
        ' With sinPDF the stamped XML stays in ComprobanteXML, while the file at xmlMain never
        ' gets the TimbreFiscalDigital.
        Assert.DoesNotContain("TimbreFiscalDigital", File.ReadAllText(cfdi.xmlMain))
    End Sub

    <Fact>
    Public Sub UnRechazoDelPacRegresaSuTextoSinCargarNada()
        Dim origen As CFDI.CFDI40 = Factura()
        ' Sealed before saving, unlike the previous test, so the PAC checks this seal rather than
        ' making a new one.
        origen.generaSello()
        Assert.Equal("Ok.", origen.salvaComprobanteString())
        ' Sealed, then changed: the seal no longer matches the original chain.
        Dim alterada As String = origen.ComprobanteXML.Replace("PUBLICO EN GENERAL", "OTRO RECEPTOR")
        Dim cfdi As CFDI.CFDI40 = Factura()
        ' A rejection returns the PAC's ERROR text as the result string instead of throwing.
        Dim respuesta As String = cfdi.generaFacturaElectronica(xmlString:=alterada)
        Assert.Contains("</ERROR>", respuesta)
        Assert.Contains("sello", respuesta)
        Assert.Null(cfdi.UUID)
        Assert.Equal("", cfdi.Comando)
    End Sub

    <Fact>
    Public Sub ConComandoDistintoNoTimbraSoloCorreElScriptYTrasladoVaEnCeros()
        ' The command reaches the constructor through Factura; a traslado gets SubTotal and Total
        ' of zero though its concept is 2 x 50.
        Dim cfdi As CFDI.CFDI40 = Factura("traslado", comando:="SINTIMBRE")
        Assert.Equal("Ok.", cfdi.generaFacturaElectronica())
        Assert.Null(cfdi.UUID)
        Assert.Equal("SINTIMBRE", cfdi.Comando)
        Assert.Equal(0D, cfdi.Comprobante.SubTotal)
        Assert.Equal(0D, cfdi.Comprobante.Total)
    End Sub

    <Fact>
    Public Sub CompilaCodigoCorreElMainDelScriptOMuestraLosErrores()
        Dim cfdi As CFDI.CFDI40 = Factura()
        ' The script's ZaldaTra class gets this CFDI40 through its public MainCfdi field before
        ' Main runs, which is how the folio change shows up here.
        Assert.Equal("Ok.", cfdi.CompilaCodigo("Public Class ZaldaTra" & vbLf & "Public MainCfdi As Object" & vbLf &
            "Public Sub Main()" & vbLf & "MainCfdi.Comprobante.Folio = ""SCRIPT""" & vbLf & "End Sub" & vbLf & "End Class"))
        Assert.Equal("SCRIPT", cfdi.Comprobante.Folio)
        ' Lines are joined by vbLf, so the NoExiste call is on the third line and the error text
        ' gives "Línea:3" with the unknown name.
        Dim errores As String = cfdi.CompilaCodigo("Public Class ZaldaTra" & vbLf & "Public Sub Main()" & vbLf & "NoExiste()" & vbLf & "End Sub" & vbLf & "End Class")
        Assert.Contains("Línea:3", errores)
        Assert.Contains("NoExiste", errores)
    End Sub

    <Fact>
    Public Sub CancelaYConsultaLosEstados()
        Dim cfdi As CFDI.CFDI40 = Timbrada()
        Dim xml As String = cfdi.ComprobanteXML
        Assert.Equal("Vigente", cfdi.ConsultaEstadoComprobante(xml))
        Assert.Equal("Sin solicitud de cancelación", cfdi.ConsultaEstadoCancelacion(xml, cfdi.UUID))
        ' Reason "01" without a substitute UUID is rejected; once a second stamped invoice exists,
        ' its UUID makes the same cancel return status 201.
        Assert.Contains("</ERROR>", cfdi.cancelaCFDI(xml, "01"))
        Dim sustituta As CFDI.CFDI40 = Timbrada()
        Assert.Contains("<EstatusUUID>201</EstatusUUID>", cfdi.cancelaCFDI(xml, "01", sustituta.UUID))
        Assert.Equal("Cancelado", cfdi.ConsultaEstadoComprobante(xml))
        Assert.Equal("Cancelado sin aceptación", cfdi.ConsultaEstadoCancelacion(xml, cfdi.UUID))
        ' Reason "02" cancels with no substitute UUID.
        Assert.Contains("<EstatusUUID>201</EstatusUUID>", sustituta.cancelaCFDI(sustituta.ComprobanteXML, "02"))
    End Sub

    <Fact>
    Public Sub ConsultaTimbresCuentaLosDelRfcYValidaDatosFSeRechaza()
        ' An issuer no other test class stamps for, as those run alongside this one.
        Dim cfdi As CFDI.CFDI40 = Factura()
        cfdi.datosEmisor("EPA010101AB1", "EMPRESA DE PRUEBA", "601")
        cfdi.sinPDF = True
        ' ConsultaTimbres returns the count as text; one stamp for this RFC raises it by exactly
        ' one.
        Dim antes As Integer = CInt(cfdi.ConsultaTimbres("EPA010101AB1"))
        Assert.Equal("Ok.", cfdi.generaFacturaElectronica())
        Assert.Equal(antes + 1, CInt(cfdi.ConsultaTimbres("EPA010101AB1")))
        ' ValidaDatosF comes back as an ERROR that names the licence as invalid.
        Dim respuesta As String = cfdi.ValidaDatosF("ZAL010101AB1", "EPA010101AB1", "EMPRESA DE PRUEBA", "06000")
        Assert.Contains("Licencia no válida", respuesta)
        Assert.Contains("</ERROR>", respuesta)
    End Sub

    <Fact>
    Public Sub LosRegistrosDelPacYLaAdendaPorCFDISAT40()
        Dim sat As New CFDISAT.CFDISAT40()
        ' nuevaFacturaElectronica returns the CFDI40 that sat works on, so setting sinPDF on it
        ' also holds for sat's stamping.
        Dim fe As CFDI.CFDI40 = sat.nuevaFacturaElectronica(Nothing, Salida & "data/prueba.cer", Salida & "data/prueba.key", "12345678a", NuevoDirectorio(), Salida, "SHA256", "", UrlPac)
        fe.sinPDF = True
        Dim folio As String = NuevoFolio()
        sat.datosComprobante("B", folio, Now, "01", "", "MXN", 1, "ingreso", "01", "PUE", "06000")
        sat.datosEmisor(Rfc, "EMPRESA DE PRUEBA", "601")
        sat.datosReceptor("XAXX010101000", "PUBLICO EN GENERAL", "06000", "616", "S01")
        sat.ConceptoNuevo("01010101", "P1", 1, "H87", "Pieza", "Producto", 100, 0, "01")
        Dim venta As String = sat.GetUUID()
        ' Each GetUUID call yields a new value, so the sale key must be kept in a variable before
        ' stamping.
        Assert.NotEqual(venta, sat.GetUUID())
        sat.Adenda("<Pedido Numero=""P-77""/>")
        Assert.Equal("Ok.", sat.generaFacturaElectronica(ventas:=venta))
        Dim uuid As String = sat.UUID()
        ' The addenda lands as an Addenda element in the CFDI 4.0 namespace holding the Pedido
        ' element unchanged.
        Assert.Equal("P-77", XDocument.Parse(sat.ComprobanteXML()).Root.Element(XName.Get("Addenda", "http://www.sat.gob.mx/cfd/4")).Element("Pedido").@Numero)
        ' The answer is a string, "True" or "False"; a fresh GUID never stamped reads "False".
        Assert.Equal("True", sat.ventaFacturada(Rfc, venta))
        Assert.Equal("False", sat.ventaFacturada(Rfc, sat.GetUUID()))
        Assert.Equal(uuid, sat.uuidSerieFolio(Rfc, "B", folio))
        Assert.Equal(sat.ComprobanteXML(), sat.obtieneFactura(Rfc, uuid))
        Assert.Equal(sat.ComprobanteXML(), sat.obtieneString(Rfc, uuid & ".xml"))
        Assert.Equal(venta, sat.getGUIDVentaFromUUID(Rfc, uuid))
        Assert.Equal(uuid, sat.getUUIDFromGuidVenta(Rfc, venta))
        ' Both ends of the range are today as yyyy-MM-dd; the loop walks the recordset to the row
        ' of this UUID and takes its guid field.
        Dim rs As ADOR.Recordset = sat.rsFacturasporFechaUUID(Rfc, Today.ToString("yyyy-MM-dd"), Today.ToString("yyyy-MM-dd"))
        Dim ventaDeLaFactura As String = Nothing
        Do Until rs.EOF
            If rs.Fields("UUID").Value = uuid Then ventaDeLaFactura = rs.Fields("guid").Value
            rs.MoveNext()
        Loop
        Assert.Equal(venta, ventaDeLaFactura)

        Dim egreso As CFDI.CFDI40 = Factura("egreso")
        ' The egreso relates to the ingreso by type "01", so its own sale GUID is found through
        ' the ingreso's UUID.
        egreso.CFDIRelacionado(egreso.TipoRelacion("01"), uuid)
        egreso.sinPDF = True
        Dim devolucion As String = egreso.GetUUID()
        Assert.Equal("Ok.", egreso.generaFacturaElectronica(ventas:=devolucion))
        Assert.Equal(devolucion, sat.getGUIDVentaFromUUIDEgreso(Rfc, uuid))
    End Sub
End Class

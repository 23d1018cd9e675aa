''' <summary>
''' CFDISAT40 hands each argument to the CFDI40 parameter of the same meaning.
''' </summary>
Public Class FacadeTests

    <Fact>
    Public Sub DatosReceptorPoneResidenciaYNumRegIdTribEnSuLugar()
        Dim facade As New CFDISAT.CFDISAT40()
        ' nuevoDocumento returns the CFDI40 that the facade fills, so each facade call is checked
        ' on fe.
        Dim fe As CFDI.CFDI40 = facade.nuevoDocumento()
        ' The last two arguments land in NumRegIdTrib and ResidenciaFiscal respectively.
        facade.datosReceptor("XEXX010101000", "CLIENTE EXTRANJERO", "20000", "616", "S01", "123456789", "USA")
        Assert.Equal("USA", fe.Comprobante.Receptor.ResidenciaFiscal)
        Assert.Equal("123456789", fe.Comprobante.Receptor.NumRegIdTrib)
    End Sub

    ' Catalog codes reach CFDI40 as the text given, and a payment's certificate as the Base64 given.
    <Fact>
    Public Sub ClavesYBase64LleganComoSeDan()
        Dim facade As New CFDISAT.CFDISAT40()
        Dim fe As CFDI.CFDI40 = facade.nuevoDocumento()
        facade.ConceptoNuevo2("01010101", "", 1, "H87", "", "Articulo", 10, 0, "01")
        Assert.Equal(CFDI.c_ObjetoImp.Item01, fe.Comprobante.Conceptos(0).ObjetoImp)

        facade.CreaCartaPorte("id", "No", "", "", "", "", "", "", "")
        facade.CartaPorteMercancias("KGM", 0, 0, "")
        facade.CartaPorteTransFerroviario("TS01", "TT01", "", "")
        ' The car returned by CartaPorteTransFerrCarro is the one the container is added to.
        facade.CartaPorteTransFerrCarroCont(facade.CartaPorteTransFerrCarro("TC01", "MC-1", "G-1", 20), "TC02", 2000, 18000)
        Assert.Equal("TC02", fe.CartaPorte.Mercancias.TransporteFerroviario.Carro(0).Contenedor(0).TipoContenedor)

        facade.creaPagos("2024-05-30T10:15:00", "03", "MXN", 1, 100, "", "", "", "", "", "", "01", "MIIBCv8=", "||cadena||", "")
        Dim pago As XElement = XElement.Parse(fe.pagosXML()).Elements().Last()
        ' The certificate text is passed through as given; with the last argument empty, no
        ' SelloPago is written.
        Assert.Equal({"MIIBCv8=", Nothing}, {pago.@CertPago, pago.@SelloPago})
        ' strCero pads 5 with a leading zero to width 2.
        Assert.Equal("05", facade.strCero(5, 2))
    End Sub

End Class

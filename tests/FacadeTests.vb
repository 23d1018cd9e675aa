''' <summary>
''' CFDISAT40 hands each argument to the CFDI40 parameter of the same meaning.
''' </summary>
Public Class FacadeTests

    <Fact>
    Public Sub DatosReceptorPoneResidenciaYNumRegIdTribEnSuLugar()
        Dim facade As New CFDISAT.CFDISAT40()
        Dim fe As CFDI.CFDI40 = facade.nuevoDocumento()
        facade.datosReceptor("XEXX010101000", "CLIENTE EXTRANJERO", "20000", "616", "S01", "123456789", "USA")
        Assert.Equal("USA", fe.Comprobante.Receptor.ResidenciaFiscal)
        Assert.Equal("123456789", fe.Comprobante.Receptor.NumRegIdTrib)
    End Sub

End Class

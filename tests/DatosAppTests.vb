''' <summary>
''' Saves a DatosApp to a uniquely named temporary XML file with SalvaClase, reads it back with
''' restauraClase, and checks that Directorio and Formato survive.
''' </summary>
Public Class DatosAppTests
    <Fact>
    Public Sub SalvaClaseYRestauraClaseConservanLosDatos()
        Dim archivo As String = Path.Combine(Path.GetTempPath(), "datosapp-" & Guid.NewGuid().ToString() & ".xml")
        Dim datos As New ZaldaTra.DatosApp With {.Directorio = "/tmp/trabajo/", .Formato = "comprobanteCFDI.mrt"}
        datos.SalvaClase(archivo)
        Dim leidos As ZaldaTra.DatosApp = New ZaldaTra.DatosApp().restauraClase(archivo)
        Assert.Equal("/tmp/trabajo/", leidos.Directorio)
        Assert.Equal("comprobanteCFDI.mrt", leidos.Formato)
    End Sub
End Class

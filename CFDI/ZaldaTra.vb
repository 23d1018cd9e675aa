' Script that generaFacturaElectronica compiles and runs after stamping (archivoZaldaTra): CompilaCodigo
' sets MainCfdi to the CFDI40 instance that stamped the invoice and then calls Main.
Public Class ZaldaTra
    Public MainCfdi As Object

    Public Sub Main()
        'Genera el PDF del comprobante timbrado con el formato del comprobante
        Dim respuesta As String = MainCfdi.xml2pdf()
        If respuesta <> "Ok." Then
            Throw New System.Exception(respuesta)
        End If
    End Sub
End Class

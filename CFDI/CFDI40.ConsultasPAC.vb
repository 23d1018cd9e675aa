Partial Public Class CFDI40
    'Registros del PAC: cada funcion llama a la operacion del mismo nombre en el servicio de timbrado
    Private Function servicioTimbrado() As ObdeMex.ZaldaTra40
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Dim wsTimbrado As New ObdeMex.ZaldaTra40
        ' A blank UrlWebService keeps the proxy's address from My.Settings.
        If UrlWebService.Trim.Length > 0 Then
            wsTimbrado.Url = UrlWebService
        End If
        wsTimbrado.Timeout = 300000
        Return wsTimbrado
    End Function
    Public Function ventaFacturada(ByVal rfc As String, ByVal GUIDVenta As String) As String
        Return servicioTimbrado().ventaFacturada(rfc, GUIDVenta)
    End Function
    Public Function uuidSerieFolio(ByVal rfc As String, ByVal Serie As String, ByVal Folio As String) As String
        Return servicioTimbrado().uuidSerieFolio(rfc, Serie, Folio)
    End Function
    Public Function obtieneFactura(ByVal rfc As String, ByVal UUID As String) As String
        Return servicioTimbrado().obtieneFactura(rfc, UUID)
    End Function
    Public Function obtieneString(ByVal container As String, ByVal file As String) As String
        Return servicioTimbrado().obtieneString(container, file)
    End Function
    Public Function getGUIDVentaFromUUID(ByVal cuenta As String, ByVal uuid As String) As String
        Return servicioTimbrado().getGUIDVentaFromUUID(cuenta, uuid)
    End Function
    Public Function getGUIDVentaFromUUIDEgreso(ByVal cuenta As String, ByVal uuid As String) As String
        Return servicioTimbrado().getGUIDVentaFromUUIDEgreso(cuenta, uuid)
    End Function
    Public Function getUUIDFromGuidVenta(ByVal cuenta As String, ByVal GUIDVenta As String) As String
        Return servicioTimbrado().getUUIDFromGuidVenta(cuenta, GUIDVenta)
    End Function
    ''' <summary>
    ''' The stamping service's invoices of the RFC between the two dates, first table, as a
    ''' recordset.
    ''' </summary>
    Public Function rsFacturasporFechaUUID(ByVal RFC As String, ByVal fInicial As String, ByVal fFinal As String) As ADOR.Recordset
        Dim convierteRs As New productossat
        Dim dsFacturas As DataSet = servicioTimbrado().FacturasporFechaUUID(RFC, fInicial, fFinal)
        Return convierteRs.ConvertToRecordset(dsFacturas.Tables(0))
    End Function
    ''' <summary>
    ''' A new unique id as text, for the sale GUID that generaFacturaElectronica sends as ventas.
    ''' </summary>
    Public Function GetUUID() As String
        Return System.Guid.NewGuid().ToString().ToUpper()
    End Function
End Class

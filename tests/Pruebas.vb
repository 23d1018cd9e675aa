' One test at a time: Mono 6.8 at times crashes the test host when two tests load and compile the
' library's classes at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' What the tests share: their output folder (data/ holds the certificates and key made for them, see
' data/README), a new working folder, and one invoice as a host fills it. The PAC stand-in runs as
' test.sh starts it, on 127.0.0.1:18080.
Friend Module Pruebas
    Friend ReadOnly Salida As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c) & "/"
    Friend Const UrlPac As String = "http://127.0.0.1:18080/ZaldaTra40.asmx"
    Private folios As Integer = 0

    Friend Function NuevoDirectorio() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "cfdi-" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ' A folio no other invoice of the run has: the PAC finds invoices by Rfc, Serie and Folio.
    Friend Function NuevoFolio() As String
        Return Now.ToString("HHmmss") & Threading.Interlocked.Increment(folios).ToString()
    End Function

    ' A CFDI40 with the test certificate and key, in a new working folder, stamping at the stand-in.
    Friend Function NuevoCFDI(Optional certificado As String = "prueba.cer", Optional comando As String = "") As CFDI.CFDI40
        Return New CFDI.CFDI40(Nothing, Salida & "data/" & certificado, Salida & "data/prueba.key", "12345678a", NuevoDirectorio(), Salida, "SHA256", comando, UrlPac)
    End Function

    ' An invoice dated today at 14:30:05, with a new folio and one concept of 2 x 50 with its 16% VAT.
    ' The description's '>', '&' and '<' must reach the original chain as typed: the PAC computes it
    ' again and checks the seal against it.
    Friend Function Factura(Optional tipo As String = "ingreso", Optional moneda As String = "MXN", Optional exportacion As String = "01",
                            Optional certificado As String = "prueba.cer", Optional comando As String = "") As CFDI.CFDI40
        Dim fe As CFDI.CFDI40 = NuevoCFDI(certificado, comando)
        fe.datosComprobante("A", NuevoFolio(), Today.Add(New TimeSpan(14, 30, 5)), "03", "", moneda, 1, tipo, exportacion, "PUE", "06000")
        fe.datosEmisor("EPR010101AB1", "EMPRESA DE PRUEBA", "601")
        fe.datosReceptor("XAXX010101000", "PUBLICO EN GENERAL", "06000", "616", "S01")
        fe.TrasladoImpuesto(fe.ConceptoNuevo("01010101", "P1", 2, "H87", "Pieza", "Cable HDMI > 2 m & <adaptador>", 50, 0, "02"), 100, 16, "IVA", "Tasa", 0.16D)
        fe.calculaImpuestosTraslados()
        Return fe
    End Function
End Module

' Does a VB6 or ASP host's part: keeps its working directory and report template in a DatosApp
' file, creates CFDISAT40 late bound, fills an invoice and stamps it at the PAC.
' Arguments: certificate (.cer), private key (.key) and the key's password.
Module Ejemplo

    Function Main(ByVal args() As String) As Integer
        ' The CFDI part and its data files (xslv4\, comprobanteCFDI.mrt, ZaldaTra.vb) lie beside the exe.
        Dim MyDirectory As String = AppDomain.CurrentDomain.BaseDirectory
        Dim archivoDatos As String = MyDirectory & "DatosApp.xml"
        Dim datos As New ZaldaTra.DatosApp
        If IO.File.Exists(archivoDatos) Then
            datos = datos.restauraClase(archivoDatos)
        Else
            ' xml2pdf upper-cases the whole XML path to name the PDF, and Mono's file names are case
            ' sensitive: the working directory is relative to the exe's folder and in capitals.
            datos.Directorio = "COMPROBANTES/"
            datos.Formato = MyDirectory & "comprobanteCFDI.mrt"
            datos.SalvaClase(archivoDatos)
        End If
        Environment.CurrentDirectory = MyDirectory
        IO.Directory.CreateDirectory(datos.Directorio)

        Dim fe As Object = CreateObject("CFDISAT.CFDISAT40")
        fe.nuevaFacturaElectronica(Nothing, args(0), args(1), args(2), datos.Directorio, MyDirectory, "SHA256", "", "http://127.0.0.1:18080/ZaldaTra40.asmx", True)
        fe.datosComprobante("A", "1", Now, "01", "Contado", "MXN", 1, "ingreso", "01", "PUE", "20000")
        fe.datosEmisor("EPR010101AB1", "EMPRESA DE PRUEBA SA DE CV", "601")
        fe.datosReceptor("REC010101AB2", "RECEPTOR DE PRUEBA SA DE CV", "64000", "601", "G03")
        Dim n As Integer = fe.ConceptoNuevo("43211503", "LAP-01", 2, "H87", "Pieza", "Computadora portatil", 10000, 0, "02")
        fe.TrasladoImpuesto(n, 20000, 3200, "IVA", "Tasa", "0.160000")
        n = fe.ConceptoNuevo("81111500", "SRV-01", 1, "E48", "Servicio", "Instalacion de programas", 1500, 0, "02")
        fe.TrasladoImpuesto(n, 1500, 240, "IVA", "Tasa", "0.160000")
        fe.calculaImpuestosTraslados()

        Dim respuesta As String = fe.generaFacturaElectronica(datos.Formato)
        If respuesta <> "Ok." Then
            Console.Error.WriteLine(respuesta)
            Return 1
        End If
        Dim xml As String = IO.Path.GetFullPath(fe.xmlMain())
        Dim pdf As String = IO.Path.GetFullPath(fe.xmlMain().ToUpper.Replace(".XML", ".PDF"))
        Console.WriteLine("UUID: " & fe.UUID())
        Console.WriteLine("XML:  " & xml)
        Console.WriteLine("PDF:  " & pdf)
        Return 0
    End Function

End Module

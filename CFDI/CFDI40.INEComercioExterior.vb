' Builds two optional invoice complements: an INE entity list with nested accounting ids, and a
' ComercioExterior object that is filled in stages and serialized to XML. INEEntidad appends an
' entity and returns its index, which callers pass to INEEntidadContabilidad to attach accounting
' entries to that same entity. CreaComercioExt is the only method here that creates ComercioExt,
' so it must run before ComExtEmisor or ComExtPropietario, which dereference it directly.
' ComercioExtXML turns the accumulated object into a prefixed XML string. Every array grows by one
' element per call through ReDim Preserve.
Option Strict Off
Option Explicit On
Imports System.Xml.Serialization
Imports System.Xml
Imports System.IO

Partial Public Class CFDI40

    ''' <summary>
    ''' Appends an entity to ine.Entidad (ine must already exist) and returns its zero-based index.
    ''' For example, the first call finds Entidad Nothing and returns 0; the next finds Count 1,
    ''' grows the array to length 2 and returns 1. An ambito other than 0 or 1 leaves Ambito at its
    ''' default value.
    ''' </summary>
    Public Function INEEntidad(ambito As Integer, claveDeEntidad As String, AmbitoSpecified As Boolean) As Integer
        Dim i As Integer = 0
        If ine.Entidad Is Nothing Then
            i = 0
        Else
            i = ine.Entidad.Count
        End If

        ' ReDim Preserve sets the upper bound to i, so the length becomes i+1 and earlier entries
        ' are kept; the new slot stays Nothing until the next line fills it.
        ReDim Preserve ine.Entidad(i)
        ine.Entidad(i) = New INEEntidad
        ine.Entidad(i).AmbitoSpecified = AmbitoSpecified
        If ambito = 0 Then ine.Entidad(i).Ambito = INEEntidadAmbito.Local
        If ambito = 1 Then ine.Entidad(i).Ambito = INEEntidadAmbito.Federal

        ' String cases compare exactly under the default binary comparison, so "jal" or a trailing
        ' space matches nothing and ClaveEntidad keeps its default; "CDMX", "CIUDAD DE MEXICO" and
        ' "DF" all map to DIF.
        Select Case claveDeEntidad
            Case "AGU", "AGUASCALIENTES" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.AGU
            Case "BCN", "BAJA CALIFORNIA NORTE" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.BCN
            Case "BCS", "BAJA CALIFORNIA SUR" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.BCS
            Case "CAM", "CAMPECHE" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.CAM
            Case "CHH", "CHIHUAHUA" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.CHH
            Case "CHP", "CHIAPAS" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.CHP
            Case "COA", "COAHUILA" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.COA
            Case "COL", "COLIMA" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.COL
            Case "CDMX", "CIUDAD DE MEXICO", "DF" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.DIF
            Case "DUR", "DURANGO" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.DUR
            Case "GUA", "GUANAJUATO" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.GUA
            Case "GRO", "GUERRERO" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.GRO
            Case "HID", "HIDALGO" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.HID
            Case "JAL", "JALISCO" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.JAL
            Case "MEX", "ESTADO DE MEXICO" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.MEX
            Case "MIC", "MICHOACAN" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.MIC
            Case "MOR", "MORELOS" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.MOR
            Case "NAY", "NAYARIT" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.NAY
            Case "NLE", "NUEVO LEON" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.NLE
            Case "OAX", "OAXACA" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.OAX
            Case "PUE", "PUEBLA" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.PUE
            Case "QTO", "QUERETARO" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.QTO
            Case "ROO", "QUINTANA ROO" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.ROO
            Case "SLP", "SAN LUIS POTOSI" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.SLP
            Case "SIN", "SINALOA" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.SIN
            Case "SON", "SONORA" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.SON
            Case "TAB", "TABASCO" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.TAB
            Case "TAM", "TAMAULIPAS" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.TAM
            Case "TLA", "TLAXACALA", "TLAXCALA" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.TLA
            Case "VER", "VERACRUZ" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.VER
            Case "YUC", "YUCATAN" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.YUC
            Case "ZAC", "ZACATECAS" : ine.Entidad(i).ClaveEntidad = t_ClaveEntidad.ZAC
        End Select

        Return i

    End Function

    ''' <summary>
    ''' Adds an accounting entry to the entity at nEntidad, the index INEEntidad returned; an index
    ''' outside ine.Entidad throws. No return type is declared, so with Option Strict Off the new
    ''' entry's index comes back as Object.
    ''' </summary>
    Public Function INEEntidadContabilidad(nEntidad As Integer, idContabilidad As Integer)
        Dim i As Integer = 0

        If ine.Entidad(nEntidad).Contabilidad Is Nothing Then
            i = 0
        Else
            i = ine.Entidad(nEntidad).Contabilidad.Count
        End If

        ReDim Preserve ine.Entidad(nEntidad).Contabilidad(i)
        ine.Entidad(nEntidad).Contabilidad(i) = New INEEntidadContabilidad

        ine.Entidad(nEntidad).Contabilidad(i).IdContabilidad = idContabilidad
        Return i
    End Function


    ''' <summary>
    ''' Returns an empty string when CreaComercioExt has never run; otherwise it serializes the
    ''' whole ComercioExt tree in one unindented line.
    ''' </summary>
    Public Function ComercioExtXML() As String

        If ComercioExt Is Nothing Then Return ""

        Dim serializer As XmlSerializer

        serializer = New XmlSerializer(GetType(ComercioExterior))

        Dim sw As New StringWriter()
        Dim writer As XmlTextWriter = New XmlTextWriter(sw)

        Dim ns As XmlSerializerNamespaces = New XmlSerializerNamespaces
        ' Elements in this namespace are written with the cce11 prefix instead of one the
        ' serializer would generate.
        ns.Add("cce11", "http://www.sat.gob.mx/ComercioExterior11")

        writer.Formatting = Formatting.None
        serializer.Serialize(writer, ComercioExt, ns)
        Return sw.ToString()

    End Function

    ''' <summary>
    ''' Creates ComercioExt only when it is missing; later calls overwrite fields on the same
    ''' object, and empty optional strings leave earlier values in place instead of clearing them.
    ''' </summary>
    Public Sub CreaComercioExt(MotivoTraslado As String, ClavePedimentoSpecified As Boolean,
                               CertificadoOrigenSpecified As Boolean, CertificadoOrigen As Integer,
                               NumCertificadoOrigen As String, NumExpConfiable As String,
                               IncotermSpecified As Boolean, Incoterm As Integer,
                               SubdivisionSpecified As Boolean, Subdivision As Integer,
                               Observaciones As String, tCambioUSDSpecified As Boolean,
                               tCambioUSD As Decimal, TotalUSDSpecified As Boolean, TotalUSD As Decimal)

        If ComercioExt Is Nothing Then ComercioExt = New ComercioExterior

        If Not String.IsNullOrEmpty(MotivoTraslado) Then
            ComercioExt.MotivoTrasladoSpecified = True
            ' A non-empty code that matches none of these cases, such as "06", still sets
            ' MotivoTrasladoSpecified to True but leaves MotivoTraslado at its previous or default
            ' value.
            Select Case MotivoTraslado
                Case "01" : ComercioExt.MotivoTraslado = c_MotivoTraslado.Item01
                Case "02" : ComercioExt.MotivoTraslado = c_MotivoTraslado.Item02
                Case "03" : ComercioExt.MotivoTraslado = c_MotivoTraslado.Item03
                Case "04" : ComercioExt.MotivoTraslado = c_MotivoTraslado.Item04
                Case "05" : ComercioExt.MotivoTraslado = c_MotivoTraslado.Item05
                Case "99" : ComercioExt.MotivoTraslado = c_MotivoTraslado.Item99
            End Select
        Else
            ComercioExt.MotivoTrasladoSpecified = False
        End If

        ' TipoOperacion and ClaveDePedimento are fixed values whatever the arguments;
        ' ClavePedimentoSpecified only controls whether the pedimento key is emitted.
        ComercioExt.TipoOperacion = c_TipoOperacion.Item2

        ComercioExt.ClaveDePedimentoSpecified = ClavePedimentoSpecified
        ComercioExt.ClaveDePedimento = c_ClavePedimento.A1

        ComercioExt.CertificadoOrigenSpecified = CertificadoOrigenSpecified
        ComercioExt.CertificadoOrigen = CertificadoOrigen

        ' The certificate number is copied only when CertificadoOrigen is 1 and a number is given;
        ' otherwise any number set by an earlier call remains.
        If CertificadoOrigen = 1 Then
            If Not String.IsNullOrEmpty(NumCertificadoOrigen) Then
                ComercioExt.NumCertificadoOrigen = NumCertificadoOrigen
            End If
        End If

        If Not String.IsNullOrEmpty(NumExpConfiable) Then
            ComercioExt.NumeroExportadorConfiable = NumExpConfiable
        End If

        ComercioExt.IncotermSpecified = IncotermSpecified

        ' Incoterm is a positional index from 0 (CFR) to 14 (FOB); any other value leaves the
        ' previous or default Incoterm.
        Select Case Incoterm
            Case 0 : ComercioExt.Incoterm = c_INCOTERM.CFR
            Case 1 : ComercioExt.Incoterm = c_INCOTERM.CIF
            Case 2 : ComercioExt.Incoterm = c_INCOTERM.CPT
            Case 3 : ComercioExt.Incoterm = c_INCOTERM.CIP
            Case 4 : ComercioExt.Incoterm = c_INCOTERM.DAF
            Case 5 : ComercioExt.Incoterm = c_INCOTERM.DAP
            Case 6 : ComercioExt.Incoterm = c_INCOTERM.DAT
            Case 7 : ComercioExt.Incoterm = c_INCOTERM.DES
            Case 8 : ComercioExt.Incoterm = c_INCOTERM.DEQ
            Case 9 : ComercioExt.Incoterm = c_INCOTERM.DDU
            Case 10 : ComercioExt.Incoterm = c_INCOTERM.DDP
            Case 11 : ComercioExt.Incoterm = c_INCOTERM.EXW
            Case 12 : ComercioExt.Incoterm = c_INCOTERM.FCA
            Case 13 : ComercioExt.Incoterm = c_INCOTERM.FAS
            Case 14 : ComercioExt.Incoterm = c_INCOTERM.FOB
        End Select

        ComercioExt.SubdivisionSpecified = SubdivisionSpecified
        ComercioExt.Subdivision = Subdivision

        If Not String.IsNullOrEmpty(Observaciones) Then ComercioExt.Observaciones = Observaciones

        ComercioExt.TipoCambioUSDSpecified = tCambioUSDSpecified
        ComercioExt.TipoCambioUSD = tCambioUSD

        ComercioExt.TotalUSDSpecified = TotalUSDSpecified
        ' Rounds to DecSoporteMoneda places, then formats and parses back so the Decimal carries
        ' exactly that scale. With 2 places, 1234.5678 becomes 1234.57 and 10 becomes 10.00.
        ' FormatNumber and CDec both use the current culture, so group separators are parsed back
        ' consistently.
        ComercioExt.TotalUSD = CDec(FormatNumber(Round(TotalUSD, DecSoporteMoneda), DecSoporteMoneda))


    End Sub


    ''' <summary>
    ''' Needs ComercioExt from CreaComercioExt, or the first line throws NullReferenceException.
    ''' Existing Emisor and Domicilio objects are reused, so a second call overwrites the address.
    ''' Curp and Referencia keep their earlier values when passed empty; every other address field
    ''' is overwritten even with Nothing.
    ''' </summary>
    Public Sub ComExtEmisor(CURP As String, Calle As String, CodigoPostal As String,
                                ColoniaSpecified As Boolean, Colonia As String, Estado As String,
                                LocalidadSpecified As Boolean, Localidad As String, MunicipioSpecified As Boolean,
                                Municipio As String, NumeroExterior As String, NumeroInterior As String,
                                Pais As String, Referencia As String)

        If ComercioExt.Emisor Is Nothing Then ComercioExt.Emisor = New ComercioExteriorEmisor
        If Not String.IsNullOrEmpty(CURP) Then ComercioExt.Emisor.Curp = CURP

        If ComercioExt.Emisor.Domicilio Is Nothing Then ComercioExt.Emisor.Domicilio = New ComercioExteriorEmisorDomicilio
        ComercioExt.Emisor.Domicilio.Calle = Calle
        ComercioExt.Emisor.Domicilio.CodigoPostal = CodigoPostal
        ComercioExt.Emisor.Domicilio.ColoniaSpecified = ColoniaSpecified
        ComercioExt.Emisor.Domicilio.Colonia = Colonia
        ComercioExt.Emisor.Domicilio.Estado = Estado
        ComercioExt.Emisor.Domicilio.LocalidadSpecified = LocalidadSpecified
        ComercioExt.Emisor.Domicilio.Localidad = Localidad
        ComercioExt.Emisor.Domicilio.MunicipioSpecified = MunicipioSpecified
        ComercioExt.Emisor.Domicilio.Municipio = Municipio
        ComercioExt.Emisor.Domicilio.NumeroExterior = NumeroExterior
        ComercioExt.Emisor.Domicilio.NumeroInterior = NumeroInterior
        ComercioExt.Emisor.Domicilio.Pais = Pais
        If Not String.IsNullOrEmpty(Referencia) Then ComercioExt.Emisor.Domicilio.Referencia = Referencia

    End Sub

    ''' <summary>
    ''' Appends one owner per call with no duplicate check, so calling it twice with the same data
    ''' yields two entries; ComercioExt must already exist.
    ''' </summary>
    Public Sub ComExtPropietario(NumReg As String, Residencia As String)
        Dim i As Integer = 0

        If ComercioExt.Propietario Is Nothing Then
            i = 0
        Else
            i = ComercioExt.Propietario.Count
        End If

        ' Grows Propietario to length i+1 while keeping the owners already added, using the same
        ' growth pattern as the INE arrays.
        ReDim Preserve ComercioExt.Propietario(i)
        ComercioExt.Propietario(i) = New ComercioExteriorPropietario

        ComercioExt.Propietario(i).NumRegIdTrib = NumReg
        ComercioExt.Propietario(i).ResidenciaFiscal = Residencia
    End Sub

End Class

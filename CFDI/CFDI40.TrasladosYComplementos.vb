' Builds the tax and complement sections of the comprobante held in Me.Comprobante and in the
' class fields donataria, impLocal and Detallistas. The two calculation methods walk every
' concept's transferred taxes, total them, and hand each total to Traslados or TrasladoExento, so
' they read the concept list as it stands and should run once all concepts and their taxes are in
' place. The per-concept helpers append customs numbers, property accounts, parts or an education
' complement to the concept they are given, growing each array by one slot per call. The
' local-tax, donataria and detallista data are filled by their setter methods and turned into XML
' strings by the matching functions, which return an empty string while the field is still
' Nothing.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Xml.Schema
Partial Public Class CFDI40


    ''' <summary>
    ''' Totals every non-exempt transferred tax across all concepts, grouped by tax and rate, and
    ''' adds one Traslados row per group. A rate is recognised only when TasaOCuota equals one of
    ''' the listed rates, and any rate not listed is left out of the totals without notice. Amounts are summed before rounding, so two
    ''' lines of 1.333 give 2.666, which rounds to 2.67, not 1.33 + 1.33 = 2.66. Any exception is
    ''' logged and swallowed, and rows added before the failure stay on the comprobante.
    ''' </summary>
    Public Sub calculaImpuestosTraslados()
        ' For the zero rates the importe is always zero, so a separate flag records that at least
        ' one matching line was seen; a summed base of zero could not tell that apart from no
        ' lines at all.
        Dim applyIVA_0 As Decimal = 0
        Dim IVA_0_Base As Decimal = 0
        Dim IVA_8_Importe As Decimal = 0
        Dim IVA_8_Base As Decimal = 0
        Dim IVA_16_Importe As Decimal = 0
        Dim IVA_16_Base As Decimal = 0
        Dim applyIEPS_0 As Decimal = 0
        Dim IEPS_0_Base As Decimal = 0
        Dim IEPS_3_Importe As Decimal = 0
        Dim IEPS_3_Base As Decimal = 0
        Dim IEPS_6_Importe As Decimal = 0
        Dim IEPS_6_Base As Decimal = 0
        Dim IEPS_7_Importe As Decimal = 0
        Dim IEPS_7_Base As Decimal = 0
        Dim IEPS_8_Importe As Decimal = 0
        Dim IEPS_8_Base As Decimal = 0
        Dim IEPS_9_Importe As Decimal = 0
        Dim IEPS_9_Base As Decimal = 0
        Dim IEPS_10_Importe As Decimal = 0
        Dim IEPS_10_Base As Decimal = 0
        Dim IEPS_25_Importe As Decimal = 0
        Dim IEPS_25_Base As Decimal = 0
        Dim IEPS_26_5_Importe As Decimal = 0
        Dim IEPS_26_5_Base As Decimal = 0
        Dim IEPS_30_Importe As Decimal = 0
        Dim IEPS_30_Base As Decimal = 0
        Dim IEPS_30_4_Importe As Decimal = 0
        Dim IEPS_30_4_Base As Decimal = 0
        Dim IEPS_50_Importe As Decimal = 0
        Dim IEPS_50_Base As Decimal = 0
        Dim IEPS_53_Importe As Decimal = 0
        Dim IEPS_53_Base As Decimal = 0
        Dim IEPS_6_2_Importe As Decimal = 0
        Dim IEPS_6_2_Base As Decimal = 0
        Dim IEPS_8_7_Importe As Decimal = 0
        Dim IEPS_8_7_Base As Decimal = 0
        Dim IEPS_160_Importe As Decimal = 0
        Dim IEPS_160_Base As Decimal = 0
        Dim IEPS_10_92_Importe As Decimal = 0
        Dim IEPS_10_92_Base As Decimal = 0
        Dim IEPS_6_21_Importe As Decimal = 0
        Dim IEPS_6_21_Base As Decimal = 0
        Dim IEPS_6_27_Importe As Decimal = 0
        Dim IEPS_6_27_Base As Decimal = 0
        Dim IEPS_6_6_Importe As Decimal = 0
        Dim IEPS_6_6_Base As Decimal = 0
        Dim IEPS_6_93_Importe As Decimal = 0
        Dim IEPS_6_93_Base As Decimal = 0

        Try
            ' If Conceptos is Nothing, or a concept has Impuestos but a Nothing Traslados array,
            ' the loop throws, the Catch below logs it, and no rows from this call are added.
            For Each dato In Me.Comprobante.Conceptos
                If Not dato.Impuestos Is Nothing Then
                    For Each impuestosTraslado As ComprobanteConceptoImpuestosTraslado In dato.Impuestos.Traslados
                        ' TipoFactor is compared by its lower-cased text, so only the value whose
                        ' text is "exento" is skipped here; those lines are totalled by
                        ' calculaImpuestosTrasladosExento instead.
                        If Not impuestosTraslado.TipoFactor.ToString.ToLower = "exento" Then
                            ' The rate tests are independent If blocks compared as exact strings,
                            ' so TasaOCuota must carry six decimals: "0.16" would match nothing
                            ' and its line would drop out silently. Item002 lines are the ones
                            ' later written as "IVA".
                            If impuestosTraslado.Impuesto = c_Impuesto.Item002 And impuestosTraslado.TasaOCuota = "0.000000" Then
                                IVA_0_Base += impuestosTraslado.Base
                                applyIVA_0 = 1
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item002 And impuestosTraslado.TasaOCuota = "0.080000" Then
                                IVA_8_Base += impuestosTraslado.Base
                                IVA_8_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item002 And impuestosTraslado.TasaOCuota = "0.160000" Then
                                IVA_16_Importe += impuestosTraslado.Importe
                                IVA_16_Base += impuestosTraslado.Base
                            End If
                            ' Item003 lines are the ones later written as "IEPS"; the 0% case
                            ' again sets a flag because its importe adds nothing.
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.000000" Then
                                IEPS_0_Base += impuestosTraslado.Base
                                applyIEPS_0 = 1
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.030000" Then
                                IEPS_3_Base += impuestosTraslado.Base
                                IEPS_3_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.060000" Then
                                IEPS_6_Base += impuestosTraslado.Base
                                IEPS_6_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.070000" Then
                                IEPS_7_Base += impuestosTraslado.Base
                                IEPS_7_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.080000" Then
                                IEPS_8_Base += impuestosTraslado.Base
                                IEPS_8_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.090000" Then
                                IEPS_9_Base += impuestosTraslado.Base
                                IEPS_9_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.100000" Then
                                IEPS_10_Base += impuestosTraslado.Base
                                IEPS_10_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.250000" Then
                                IEPS_25_Base += impuestosTraslado.Base
                                IEPS_25_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.304000" Then
                                IEPS_30_4_Base += impuestosTraslado.Base
                                IEPS_30_4_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "1.600000" Then
                                IEPS_160_Base += impuestosTraslado.Base
                                IEPS_160_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.500000" Then
                                IEPS_50_Base += impuestosTraslado.Base
                                IEPS_50_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.530000" Then
                                IEPS_53_Base += impuestosTraslado.Base
                                IEPS_53_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.300000" Then
                                IEPS_30_Base += impuestosTraslado.Base
                                IEPS_30_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.062000" Then
                                IEPS_6_2_Base += impuestosTraslado.Base
                                IEPS_6_2_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.087000" Then
                                IEPS_8_7_Base += impuestosTraslado.Base
                                IEPS_8_7_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.265000" Then
                                IEPS_26_5_Base += impuestosTraslado.Base
                                IEPS_26_5_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.109200" Then
                                IEPS_10_92_Base += impuestosTraslado.Base
                                IEPS_10_92_Importe += impuestosTraslado.Importe
                            End If
                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.062100" Then
                                IEPS_6_21_Base += impuestosTraslado.Base
                                IEPS_6_21_Importe += impuestosTraslado.Importe
                            End If

                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.062700" Then
                                IEPS_6_27_Base += impuestosTraslado.Base
                                IEPS_6_27_Importe += impuestosTraslado.Importe
                            End If

                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.066000" Then
                                IEPS_6_6_Base += impuestosTraslado.Base
                                IEPS_6_6_Importe += impuestosTraslado.Importe
                            End If

                            If impuestosTraslado.Impuesto = c_Impuesto.Item003 And impuestosTraslado.TasaOCuota = "0.069300" Then
                                IEPS_6_93_Base += impuestosTraslado.Base
                                IEPS_6_93_Importe += impuestosTraslado.Importe
                            End If

                        End If
                    Next
                End If

            Next

            ' Rows are added in a fixed order: IVA 0, 8 and 16, then IEPS 0 and each IEPS rate.
            ' This sets the order of the Traslados rows on the comprobante, whatever the order of
            ' the concepts.
            If applyIVA_0 > 0 Then
                Traslados(IVA_0_Base, "IVA", "TASA", "0.000000", 0, 0)
            End If
            ' IVA rows at 8% and 16% are emitted when the summed base is positive, while the IEPS
            ' rows below test the summed importe instead. For example, an IEPS group whose lines
            ' all carry importe 0 produces no row even when its base is positive.
            If IVA_8_Base > 0 Then
                ' Only the importe is rounded, with DecSoporteMoneda; the base is passed as
                ' summed, and the final argument is always 0 in this method.
                Traslados(IVA_8_Base, "IVA", "TASA", "0.080000", Round(IVA_8_Importe, DecSoporteMoneda), 0)
            End If
            If IVA_16_Base > 0 Then
                Traslados(IVA_16_Base, "IVA", "TASA", "0.160000", Round(IVA_16_Importe, DecSoporteMoneda), 0)
            End If
            If applyIEPS_0 > 0 Then
                Traslados(IEPS_0_Base, "IEPS", "TASA", "0.000000", 0, 0)
            End If
            If IEPS_3_Importe > 0 Then
                Traslados(IEPS_3_Base, "IEPS", "TASA", "0.030000", Round(IEPS_3_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_6_Importe > 0 Then
                Traslados(IEPS_6_Base, "IEPS", "TASA", "0.060000", Round(IEPS_6_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_7_Importe > 0 Then
                Traslados(IEPS_7_Base, "IEPS", "TASA", "0.070000", Round(IEPS_7_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_8_Importe > 0 Then
                Traslados(IEPS_8_Base, "IEPS", "TASA", "0.080000", Round(IEPS_8_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_9_Importe > 0 Then
                Traslados(IEPS_9_Base, "IEPS", "TASA", "0.090000", Round(IEPS_9_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_10_Importe > 0 Then
                Traslados(IEPS_10_Base, "IEPS", "TASA", "0.100000", Round(IEPS_10_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_25_Importe > 0 Then
                Traslados(IEPS_25_Base, "IEPS", "TASA", "0.250000", Round(IEPS_25_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_30_4_Importe > 0 Then
                Traslados(IEPS_30_4_Base, "IEPS", "TASA", "0.304000", Round(IEPS_30_4_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_160_Importe > 0 Then
                Traslados(IEPS_160_Base, "IEPS", "TASA", "1.600000", Round(IEPS_160_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_50_Importe > 0 Then
                Traslados(IEPS_50_Base, "IEPS", "TASA", "0.500000", Round(IEPS_50_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_53_Importe > 0 Then
                Traslados(IEPS_53_Base, "IEPS", "TASA", "0.530000", Round(IEPS_53_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_30_Importe > 0 Then
                Traslados(IEPS_30_Base, "IEPS", "TASA", "0.300000", Round(IEPS_30_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_6_2_Importe > 0 Then
                Traslados(IEPS_6_2_Base, "IEPS", "TASA", "0.062000", Round(IEPS_6_2_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_8_7_Importe > 0 Then
                Traslados(IEPS_8_7_Base, "IEPS", "TASA", "0.087000", Round(IEPS_8_7_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_26_5_Importe > 0 Then
                Traslados(IEPS_26_5_Base, "IEPS", "TASA", "0.265000", Round(IEPS_26_5_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_10_92_Importe > 0 Then
                Traslados(IEPS_10_92_Base, "IEPS", "TASA", "0.109200", Round(IEPS_10_92_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_6_21_Importe > 0 Then
                Traslados(IEPS_6_21_Base, "IEPS", "TASA", "0.062100", Round(IEPS_6_21_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_6_27_Importe > 0 Then
                Traslados(IEPS_6_27_Base, "IEPS", "TASA", "0.062700", Round(IEPS_6_27_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_6_6_Importe > 0 Then
                Traslados(IEPS_6_6_Base, "IEPS", "TASA", "0.066000", Round(IEPS_6_6_Importe, DecSoporteMoneda), 0)
            End If
            If IEPS_6_93_Importe > 0 Then
                Traslados(IEPS_6_93_Base, "IEPS", "TASA", "0.069300", Round(IEPS_6_93_Importe, DecSoporteMoneda), 0)
            End If
        Catch ex As Exception
            ' The error is logged and not rethrown, so a caller cannot tell from this method that
            ' the totals are incomplete.
            logError($"Error CalculaImpuestosTraslado: {ex.ToString}")
        End Try


    End Sub


    ''' <summary>
    ''' Sums the base of every exempt IVA transfer across all concepts and reports it once through
    ''' TrasladoExento. Exempt lines of other taxes are ignored, and an exception while walking the
    ''' concepts is logged and swallowed, as in calculaImpuestosTraslados.
    ''' </summary>
    Public Sub calculaImpuestosTrasladosExento()
        ' Flag so that TrasladoExento is still called when exempt lines exist but their bases add
        ' up to zero.
        Dim applyIVA_EX As Decimal = 0
        Dim IVA_EX_Base As Decimal = 0

        Try
            For Each dato In Me.Comprobante.Conceptos
                If Not dato.Impuestos Is Nothing Then
                    For Each impuestosTraslado As ComprobanteConceptoImpuestosTraslado In dato.Impuestos.Traslados
                        ' This is the mirror of the test in calculaImpuestosTraslados, so each
                        ' transfer line is counted by exactly one of the two methods.
                        If impuestosTraslado.TipoFactor.ToString.ToLower = "exento" Then
                            If impuestosTraslado.Impuesto = c_Impuesto.Item002 Then
                                IVA_EX_Base += impuestosTraslado.Base
                                applyIVA_EX = 1
                            End If
                        End If

                    Next
                End If

            Next

            ' At most one exempt row is produced per call, with the combined base: two exempt
            ' lines with bases 100 and 50 give one call with 150.
            If applyIVA_EX > 0 Then
                TrasladoExento(IVA_EX_Base)
            End If

        Catch ex As Exception
            logError($"Error CalculaImpuestosTraslado: {ex.ToString}")
        End Try


    End Sub

    ''' <summary>
    ''' Sets the third-party data on the given concept, replacing any object already there, so
    ''' calling it twice keeps only the second set of values.
    ''' </summary>
    Public Sub ACuentadeTerceros(Concepto As ComprobanteConcepto, RFC As String, Nombre As String, Regimen As String, Domicilio As String)
        Dim ac As New ComprobanteConceptoACuentaTerceros
        ' Each value passes through Ad before it is stored.
        ac.RfcACuentaTerceros = Ad(RFC)
        ac.NombreACuentaTerceros = Ad(Nombre)
        ac.RegimenFiscalACuentaTerceros = Ad(Regimen)
        ac.DomicilioFiscalACuentaTerceros = Ad(Domicilio)
        Concepto.ACuentaTerceros = ac
    End Sub

    ''' <summary>
    ''' Appends one customs entry holding the given pedimento number to the concept, keeping any
    ''' entries already present.
    ''' </summary>
    Public Sub InformacionAduanera(Concepto As ComprobanteConcepto, Pedimento As String)
        Dim numReg As Integer
        If Concepto.InformacionAduanera Is Nothing Then
            numReg = 0
        Else
            ' Length is the count of existing entries, and ReDim Preserve to that upper bound adds
            ' exactly one slot at the end. With 2 entries, numReg is 2, the array grows to indexes
            ' 0..2, and the new entry lands at index 2.
            numReg = Concepto.InformacionAduanera.Length
        End If
        ReDim Preserve Concepto.InformacionAduanera(numReg)
        Concepto.InformacionAduanera(numReg) = New ComprobanteConceptoInformacionAduanera
        Concepto.InformacionAduanera(numReg).NumeroPedimento = Pedimento
    End Sub

    ''' <summary>
    ''' Appends one property account number to the concept, growing CuentaPredial by one slot as in
    ''' InformacionAduanera.
    ''' </summary>
    Public Sub CuentaPredial(Concepto As ComprobanteConcepto, CuentaPredial As String)
        Dim numReg As Integer
        If Concepto.CuentaPredial Is Nothing Then
            numReg = 0
        Else
            numReg = Concepto.CuentaPredial.Length
        End If
        ReDim Preserve Concepto.CuentaPredial(numReg)
        Concepto.CuentaPredial(numReg) = New ComprobanteConceptoCuentaPredial
        Concepto.CuentaPredial(numReg).Numero = CuentaPredial
    End Sub

    ''' <summary>
    ''' Builds an education complement from the given values, serializes it, and appends the
    ''' resulting XML element to the concept's ComplementoConcepto.Any array. It returns "Ok." on
    ''' success, or "Error: " followed by the exception text; it does not throw.
    ''' </summary>
    Public Function IEDU(ByRef Concepto As ComprobanteConcepto, ByVal nombreAlumno As String, ByVal CURB As String, ByVal nivelEducativo As String, ByVal autRVOE As String, ByVal rfcPago As String) As String
        Dim result As String
        Dim cuenta = 0

        Dim ssDoc As String = ""
        Dim xmlDoc As New XmlDocument
        Dim sWriter As New StringWriter()
        Dim sNameSpace As New XmlSerializerNamespaces()

        ' This runs before the Try, so a concept with no complement keeps the new empty
        ' ComplementoConcepto even when serialization later fails.
        If Concepto.ComplementoConcepto Is Nothing Then
            Concepto.ComplementoConcepto = New ComprobanteConceptoComplementoConcepto()
        ElseIf Concepto.ComplementoConcepto.Any IsNot Nothing Then
            ' cuenta becomes the index of the new element: with 1 existing element it is 1, and
            ' with a complement whose Any is Nothing it stays 0.
            cuenta = Concepto.ComplementoConcepto.Any.Count
        End If

        Try
            Dim instEdu As New CFDI.instEducativas

            ' The match is exact and case-sensitive. Any other text leaves nivelEducativo at the
            ' default value of a new instance without reporting an error.
            Select Case nivelEducativo
                Case "Bachilleratoosuequivalente"
                    instEdu.nivelEducativo = instEducativasNivelEducativo.Bachilleratoosuequivalente
                Case "Preescolar"
                    instEdu.nivelEducativo = instEducativasNivelEducativo.Preescolar
                Case "Primaria"
                    instEdu.nivelEducativo = instEducativasNivelEducativo.Primaria
                Case "Profesionaltécnico"
                    instEdu.nivelEducativo = instEducativasNivelEducativo.Profesionaltécnico
                Case "Secundaria"
                    instEdu.nivelEducativo = instEducativasNivelEducativo.Secundaria
            End Select

            instEdu.nombreAlumno = nombreAlumno

            instEdu.rfcPago = rfcPago

            instEdu.autRVOE = autRVOE

            ' The CURB parameter is stored in the CURP property.
            instEdu.CURP = CURB

            Dim serializador As New XmlSerializer(instEdu.GetType)
            ' Serializing with the "iedu" prefix makes the element names come out prefixed. The
            ' namespace declaration is then removed as text from the output.
            sNameSpace.Add("iedu", "http://www.sat.gob.mx/iedu")



            serializador.Serialize(sWriter, instEdu, sNameSpace)

            ' After this removal the prefix is no longer declared, so the reader below must run
            ' with Namespaces = False or Load would reject the undeclared prefix. The element kept
            ' in Any therefore carries the literal prefixed name without a bound namespace URI.
            ssDoc = sWriter.ToString().Replace("xmlns:iedu=""http://www.sat.gob.mx/iedu""", "")
            Dim sReader As StringReader = New StringReader(ssDoc)
            Dim xmlRead As XmlTextReader = New XmlTextReader(sReader)
            xmlRead.Namespaces = False
            xmlDoc.Load(xmlRead)

            ' ReDim Preserve to cuenta grows Any by one slot, or creates a one-slot array when it
            ' was Nothing, and the new element is placed at the end.
            ReDim Preserve Concepto.ComplementoConcepto.Any(cuenta)
            Concepto.ComplementoConcepto.Any(cuenta) = xmlDoc.DocumentElement

            result = "Ok."
        Catch ex As Exception
            result = "Error: " & ex.ToString
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Appends one Parte to the concept. The Spec flags set the matching ...Specified properties,
    ''' which by the XmlSerializer convention decide whether ValorUnitario and Importe are written
    ''' at all, whatever their values.
    ''' </summary>
    Public Sub ConceptoParte(Concepto As ComprobanteConcepto, ClaveProdServ As String, NoIdentificacion As String, Cantidad As Decimal, Unidad As String, Descripcion As String, ValorUnitarioSpec As Boolean, ValorUnitario As Decimal, ImporteSpec As Boolean, Importe As Decimal, InformacionAduanera As String)

        Dim cont = 0
        Dim li_Info As ComprobanteConceptoParteInformacionAduanera()

        If Concepto.Parte Is Nothing Then
            cont = 0
        Else
            ' cont is the current number of parts and therefore the index the new part gets after
            ' the ReDim below.
            cont = Concepto.Parte.Count
        End If
        Dim parte As ComprobanteConceptoParte = New ComprobanteConceptoParte()
        parte.ClaveProdServ = ClaveProdServ
        parte.NoIdentificacion = NoIdentificacion
        parte.Cantidad = Cantidad
        parte.Unidad = Unidad
        parte.Descripcion = Descripcion
        parte.ValorUnitarioSpecified = ValorUnitarioSpec
        parte.ValorUnitario = ValorUnitario
        parte.ImporteSpecified = ImporteSpec
        parte.Importe = Importe
        ' A Nothing or empty pedimento leaves the part without customs data. Otherwise a new
        ' one-element array is built, so each call attaches at most one pedimento to the part.
        If Not String.IsNullOrEmpty(InformacionAduanera) Then
            ReDim Preserve li_Info(0)
            li_Info(0) = New ComprobanteConceptoParteInformacionAduanera
            li_Info(0).NumeroPedimento = InformacionAduanera
            parte.InformacionAduanera = li_Info
        End If


        ' The part is added at the end, keeping earlier parts in order.
        ReDim Preserve Concepto.Parte(cont)
        Concepto.Parte(cont) = parte
    End Sub


    ''' <summary>
    ''' Serializes the donataria data as one unindented XML string using the "donat" prefix, or
    ''' returns an empty string when datosDonataria has never been called.
    ''' </summary>
    Public Function donatariaXML() As String
        If donataria Is Nothing Then
            Return ""
        Else
            Dim serDonataria As XmlSerializer = New XmlSerializer(GetType(Donatarias))
            Dim sWriter As New StringWriter()
            Dim xtWriter As New XmlTextWriter(sWriter)
            Dim sNameSpace As New XmlSerializerNamespaces()
            sNameSpace.Add("donat", "http://www.sat.gob.mx/donat")

            xtWriter.Formatting = Formatting.None
            serDonataria.Serialize(xtWriter, donataria, sNameSpace)
            Return sWriter.ToString
        End If
    End Function

    ''' <summary>
    ''' Creates the donataria object on the first call; later calls overwrite all three values on
    ''' the same object.
    ''' </summary>
    Public Sub datosDonataria(ByVal fechaAutorizacion As Date, ByVal leyenda As String, ByVal noAutorizacion As String)
        If donataria Is Nothing Then
            donataria = New Donatarias
        End If

        donataria.fechaAutorizacion = fechaAutorizacion
        donataria.leyenda = leyenda
        donataria.noAutorizacion = noAutorizacion
    End Sub

    ''' <summary>
    ''' Serializes the local-tax data built by trasladosLocales and retencionesLocales, or returns
    ''' an empty string when neither has been called.
    ''' </summary>
    Public Function impuestoLocalXML() As String
        If impLocal Is Nothing Then
            Return ""
        Else
            Dim serImpLocal As XmlSerializer = New XmlSerializer(GetType(ImpuestosLocales))
            Dim sWriter As New StringWriter()
            Dim xtWriter As New XmlTextWriter(sWriter)
            Dim sNameSpace As New XmlSerializerNamespaces()
            sNameSpace.Add("implocal", "http://www.sat.gob.mx/implocal")

            xtWriter.Formatting = Formatting.None
            serImpLocal.Serialize(xtWriter, impLocal, sNameSpace)
            Return sWriter.ToString
        End If
    End Function

    ''' <summary>
    ''' Appends one local transfer row and then recomputes TotaldeTraslados from all rows, so the
    ''' total always matches the rows even after repeated calls.
    ''' </summary>
    Public Sub trasladosLocales(ByVal ImpLocTrasladado As String, ByVal importe As Decimal, ByVal TasadeTraslado As Decimal)
        Dim cont = 0

        ' The shared impLocal object is created by whichever of the two local-tax methods runs
        ' first.
        If impLocal Is Nothing Then
            impLocal = New ImpuestosLocales
        End If

        If impLocal.TrasladosLocales Is Nothing Then
            cont = 0
        Else
            cont = impLocal.TrasladosLocales.Length
        End If

        ' Grows the array by one slot, or creates a one-slot array on the first call, and the new
        ' row goes at index cont.
        ReDim Preserve impLocal.TrasladosLocales(cont)
        impLocal.TrasladosLocales(cont) = New ImpuestosLocalesTrasladosLocales

        impLocal.TrasladosLocales(cont).ImpLocTrasladado = ImpLocTrasladado
        ' The row stores the importe rounded to 2 places with Round, and the total below is built
        ' from these stored values, not from the raw inputs.
        impLocal.TrasladosLocales(cont).Importe = Round(importe, 2)
        impLocal.TrasladosLocales(cont).TasadeTraslado = TasadeTraslado

        ' Summing every row, and not adding only the new one, keeps the total right however many
        ' calls came before. Stored rows of 10.13 and 5.00 give a TotaldeTraslados of 15.13.
        Dim SumaImporte As Decimal = 0
        For x As Integer = 0 To impLocal.TrasladosLocales.Length - 1
            SumaImporte = SumaImporte + impLocal.TrasladosLocales(x).Importe
        Next

        impLocal.TotaldeTraslados = Round(SumaImporte, 2)

    End Sub

    ''' <summary>
    ''' Appends one local withholding row and recomputes TotaldeRetenciones from all rows, in the
    ''' same way as trasladosLocales does for transfers. The TasaRetencion argument goes into
    ''' TasadeRetencion.
    ''' </summary>
    Public Sub retencionesLocales(ByVal ImpLocRetenido As String, ByVal importe As Decimal, ByVal TasaRetencion As Decimal)
        Dim cont = 0

        If impLocal Is Nothing Then
            impLocal = New ImpuestosLocales
        End If

        If impLocal.RetencionesLocales Is Nothing Then
            cont = 0
        Else
            cont = impLocal.RetencionesLocales.Length
        End If

        ReDim Preserve impLocal.RetencionesLocales(cont)
        impLocal.RetencionesLocales(cont) = New ImpuestosLocalesRetencionesLocales

        impLocal.RetencionesLocales(cont).ImpLocRetenido = ImpLocRetenido
        ' As with transfers, the stored importe is rounded to 2 places, and the total below is
        ' summed from the stored values.
        impLocal.RetencionesLocales(cont).Importe = Round(importe, 2)
        impLocal.RetencionesLocales(cont).TasadeRetencion = TasaRetencion

        Dim SumaImporte As Decimal = 0
        For x As Integer = 0 To impLocal.RetencionesLocales.Length - 1
            SumaImporte = SumaImporte + impLocal.RetencionesLocales(x).Importe
        Next

        ' The total is rounded again after summing. Every row already has two decimals, so this
        ' second rounding changes nothing for sums built only through this method.
        impLocal.TotaldeRetenciones = Round(SumaImporte, 2)

    End Sub

    ''' <summary>
    ''' Serializes the Detallistas field as one unindented XML string with the "detallista" prefix,
    ''' or returns an empty string when it is Nothing.
    ''' </summary>
    Public Function DetallistasXML() As String
        If Detallistas Is Nothing Then
            Return ""
        Else
            Dim serDetallista As XmlSerializer = New XmlSerializer(GetType(detallista))
            Dim sWriter As New StringWriter()
            Dim xtWriter As New XmlTextWriter(sWriter)
            Dim sNameSpace As New XmlSerializerNamespaces()
            sNameSpace.Add("detallista", "http://www.sat.gob.mx/detallista")

            xtWriter.Formatting = Formatting.None
            serDetallista.Serialize(xtWriter, Detallistas, sNameSpace)
            Return sWriter.ToString
        End If

    End Function

End Class

Imports System.Xml.Linq

''' <summary>
''' Payroll (nomina12) and payments (pago20) complements, built through CFDI40, inserted with
''' InsertaComplementosinNS, saved with salvaComprobante and loaded back.
''' </summary>
Public Class NominaPagosTests
    Private Shared ReadOnly cfdi As XNamespace = "http://www.sat.gob.mx/cfd/4"
    Private Shared ReadOnly nom As XNamespace = "http://www.sat.gob.mx/nomina12"
    Private Shared ReadOnly pag As XNamespace = "http://www.sat.gob.mx/Pagos20"

    ' Inserts the fragment, saves twice (the namespace and schema location must still appear once)
    ' and loads the file back.
    Private Shared Function GuardaYLee(fe As CFDI.CFDI40, fragmento As String, prefijo As String, ns As XNamespace, xsd As String) As XElement
        Assert.Equal("Ok.", fe.InsertaComplementosinNS(fragmento))
        Assert.Equal("Ok.", fe.salvaComprobante())
        ' The second save must not repeat the namespace declaration or the schema location.
        Assert.Equal("Ok.", fe.salvaComprobante())
        Dim texto As String = File.ReadAllText(fe.xmlMain)
        ' Splitting on the declaration text gives one more piece than there are occurrences, so
        ' exactly one declaration yields 1.
        Assert.Equal(1, texto.Split(New String() {"xmlns:" & prefijo & "="}, StringSplitOptions.None).Length - 1)
        Dim raiz As XElement = XDocument.Parse(texto).Root
        ' schemaLocation entries are split on spaces; exactly one may end in the complement's
        ' schema file.
        Assert.Equal(1, raiz.Attribute(XName.Get("schemaLocation", "http://www.w3.org/2001/XMLSchema-instance")).Value.Split(" "c).Count(Function(s) s.EndsWith("/" & xsd)))
        Dim otro As New CFDI.CFDI40()
        Assert.Equal("Ok.", otro.restauraComprobante(fe.xmlMain))
        ' The restored Complemento must hold this complement as its first element.
        Assert.Equal(ns.NamespaceName, otro.Comprobante.Complemento.Any(0).NamespaceURI)
        Return raiz
    End Function

    <Fact>
    Public Sub ReciboDeNominaSeGuardaConSusTotales()
        ' The argument selects a payroll voucher. The description "Nomina ordinaria" is expected
        ' to give TipoNomina O.
        Dim fe As CFDI.CFDI40 = Factura("nomina")
        fe.creaNomina("Nomina ordinaria", New Date(2024, 5, 31), New Date(2024, 5, 16), New Date(2024, 5, 31), 15)
        fe.nominaEmisor("", "B5510768108", "")
        ' From these arguments the test expects Sindicalizado No and RiesgoPuesto 1, with 500.123
        ' written as 500.12 and 520.5 as 520.50.
        fe.nominaReceptor("XOJI740919MDFDMN02", "12345678901", New Date(2015, 1, 1), "P487W", "01", True, False, True, "01",
                          "02", "120", "Ventas", "Gerente", True, 1, "04", True, "002", "1234567890", True, 500.123, True, 520.5, "DIF")
        ' The third amount is exempt and the fourth taxed. TotalGravado is 5000.456 + 500 =
        ' 5500.456, written 5500.46, and TotalExento is 0 + 1000 = 1000.
        fe.nominaPercepcion("001", "Sueldo", 0, 5000.456D, "001", 0, 0, 0, 0, 0, 0, 0, 0)
        ' Code 039 is a retirement line: its 1500 goes to TotalJubilacionPensionRetiro, not to
        ' TotalSueldos, which keeps only the 5000.46 of 001.
        fe.nominaPercepcion("039", "Pension", 1000, 500, "039", 0, 1500, 1500, 0, 0, 0, 0, 0)
        fe.nominaDeduccion("002", "ISR", 700, "002", 0, 0)
        fe.nominaOtrosPagos("002", "002", "Subsidio", 0.01D, 10, 0, 0, 0)
        ' nominaTotales carries the payroll into the voucher. SubTotal is 6500.46 + 0.01 =
        ' 6500.47, Descuento is the 700 deducted, and Total is 6500.47 − 700 = 5800.47.
        fe.nominaTotales()

        Dim raiz As XElement = GuardaYLee(fe, fe.nominaXML(), "nomina12", nom, "nomina12.xsd")
        Assert.Equal({"6500.47", "700.00", "5800.47"}, {raiz.@SubTotal, raiz.@Descuento, raiz.@Total})
        Dim concepto As XElement = raiz.Element(cfdi + "Conceptos").Elements().Single()
        ' A single concept with code 84111505 carries the same amount and discount as the voucher.
        Assert.Equal({"84111505", "6500.47", "700.00"}, {concepto.@ClaveProdServ, concepto.@Importe, concepto.@Descuento})

        Dim n As XElement = raiz.Element(cfdi + "Complemento").Element(nom + "Nomina")
        ' TotalPercepciones is 5000.46 + 1500 = 6500.46; the 0.01 of other payments is kept apart
        ' in TotalOtrosPagos.
        Assert.Equal({"1.2", "O", "2024-05-31", "2024-05-16", "15", "6500.46", "700.00", "0.01"},
                     {n.@Version, n.@TipoNomina, n.@FechaPago, n.@FechaInicialPago, n.@NumDiasPagados, n.@TotalPercepciones, n.@TotalDeducciones, n.@TotalOtrosPagos})
        Assert.Equal({"Emisor", "Receptor", "Percepciones", "Deducciones", "OtrosPagos"}, n.Elements().Select(Function(e) e.Name.LocalName).ToArray())
        Dim r As XElement = n.Element(nom + "Receptor")
        Assert.Equal({"2015-01-01", "P487W", "01", "No", "01", "02", "1", "04", "002", "500.12", "520.50", "DIF"},
                     {r.@FechaInicioRelLaboral, r.Attribute("Antigüedad").Value, r.@TipoContrato, r.@Sindicalizado, r.@TipoJornada, r.@TipoRegimen, r.@RiesgoPuesto, r.@PeriodicidadPago, r.@Banco, r.@SalarioBaseCotApor, r.@SalarioDiarioIntegrado, r.@ClaveEntFed})
        Dim p As XElement = n.Element(nom + "Percepciones")
        ' No severance was given, so TotalSeparacionIndemnizacion is absent.
        Assert.Equal({"5000.46", Nothing, "1500.00", "5500.46", "1000.00"},
                     {p.@TotalSueldos, p.@TotalSeparacionIndemnizacion, p.@TotalJubilacionPensionRetiro, p.@TotalGravado, p.@TotalExento})
        Assert.Equal({"001", "039"}, p.Elements(nom + "Percepcion").Select(Function(e) e.@TipoPercepcion).ToArray())
        Dim j As XElement = p.Element(nom + "JubilacionPensionRetiro")
        ' TotalParcialidad is left out, while the one-time and accumulable amounts are both 1500.
        Assert.Equal({"1500.00", Nothing, "1500.00"}, {j.@TotalUnaExhibicion, j.@TotalParcialidad, j.@IngresoAcumulable})
        Dim d As XElement = n.Element(nom + "Deducciones")
        ' An ISR deduction counts in TotalImpuestosRetenidos and leaves TotalOtrasDeducciones out.
        Assert.Equal({Nothing, "700.00", "002"}, {d.@TotalOtrasDeducciones, d.@TotalImpuestosRetenidos, d.Element(nom + "Deduccion").@TipoDeduccion})
        Dim o As XElement = n.Element(nom + "OtrosPagos").Element(nom + "OtroPago")
        Assert.Equal({"002", "0.01", "10.00"}, {o.@TipoOtroPago, o.@Importe, o.Element(nom + "SubsidioAlEmpleo").@SubsidioCausado})
    End Sub

    ' Severance and retirement totals stay written, and out of TotalSueldos, when an ordinary line
    ' follows them; a receiver without a contract type is refused.
    <Fact>
    Public Sub SeparacionYJubilacionSeguidasDeUnaPercepcionOrdinaria()
        Dim fe As CFDI.CFDI40 = Factura("nomina")
        fe.creaNomina("Nomina ordinaria", New Date(2024, 5, 31), New Date(2024, 5, 16), New Date(2024, 5, 31), 15)
        ' Severance comes first and retirement second, so their totals must still be written after
        ' the ordinary line added last.
        fe.nominaPercepcion("023", "Indemnizacion", 300, 0, "023", 300, 0, 0, 0, 0, 300, 5, 9000)
        fe.nominaPercepcion("039", "Pension", 1500, 0, "039", 0, 1500, 1500, 0, 0, 0, 0, 0)
        fe.nominaPercepcion("001", "Sueldo", 0, 1000, "001", 0, 0, 0, 0, 0, 0, 0, 0)
        Dim p As XElement = XElement.Parse(fe.nominaXML()).Element(nom + "Percepciones")
        ' TotalSueldos holds only the 1000 of code 001.
        Assert.Equal({"1000.00", "300.00", "1500.00"}, {p.@TotalSueldos, p.@TotalSeparacionIndemnizacion, p.@TotalJubilacionPensionRetiro})
        ' The test pins the exception type thrown when TipoContrato is Nothing.
        Assert.Throws(Of NullReferenceException)(Sub() fe.nominaReceptor("XOJI740919MDFDMN02", "", New Date(2015, 1, 1), "P487W", Nothing, False, True, False, "01",
                                                                         "02", "120", "", "", False, 1, "04", False, "002", "", False, 500, False, 520, "JAL"))
    End Sub

    <Fact>
    Public Sub ReciboDePagoSeGuardaConDocumentoImpuestosYTotales()
        ' A payment voucher is written with TipoDeComprobante P and a single concept, 84111506
        ' Pago, at a unit value of 0.
        Dim fe As CFDI.CFDI40 = Factura("pago", "XXX")
        ' creaPagos returns the payment, which creaDoctoRelacionado and the payment-level tax
        ' calls need as their owner.
        Dim pago As CFDI.PagosPago = fe.creaPagos("2024-05-30T10:15:00", "03", "MXN", 1, 1160, "", "", "", "", "", "")
        Dim doc As CFDI.PagosPagoDoctoRelacionado = fe.creaDoctoRelacionado(pago, "5FB2822E-396D-4725-8521-CDC4BDD20CCF", "A", "100", "MXN", 1, 1, 1160, 1160, 0, "02")
        ' Tax names are written as catalog codes: ISR as 001 and IVA as 002.
        fe.PagosImpuestosRetDR(doc, 1000, "ISR", "Tasa", "0.100000", 100)
        fe.PagosImpuestosTraDR(doc, 1000, "IVA", "Tasa", "0.160000", True, 160)
        fe.PagosImpuestosPRet(pago, "ISR", 100)
        fe.PagosImpuestosPTra(pago, 1000, "IVA", "Tasa", "0.160000", True, 160)
        ' -1 leaves a total out, while 0 writes it as 0.00, as the Totales assertion shows for the
        ' IVA retention and the exempt base.
        fe.PagosTotales(-1, 100, -1, 1000, 160, -1, -1, -1, -1, 0, 1160)

        Dim raiz As XElement = GuardaYLee(fe, fe.pagosXML(), "pago20", pag, "Pagos20.xsd")
        Assert.Equal("P", raiz.@TipoDeComprobante)
        Dim concepto As XElement = raiz.Element(cfdi + "Conceptos").Elements().Single()
        Assert.Equal({"84111506", "Pago", "0"}, {concepto.@ClaveProdServ, concepto.@Descripcion, concepto.@ValorUnitario})

        Dim ps As XElement = raiz.Element(cfdi + "Complemento").Element(pag + "Pagos")
        ' Totales comes before the Pago elements.
        Assert.Equal({"2.0", "Totales", "Pago"}, {ps.@Version, ps.Elements().First().Name.LocalName, ps.Elements().Last().Name.LocalName})
        Dim t As XElement = ps.Element(pag + "Totales")
        Assert.Equal({Nothing, "100.00", "1000.00", "160.00", Nothing, "0.00", "1160.00"},
                     {t.@TotalRetencionesIVA, t.@TotalRetencionesISR, t.@TotalTrasladosBaseIVA16, t.@TotalTrasladosImpuestoIVA16, t.@TotalTrasladosBaseIVA8, t.@TotalTrasladosBaseIVAExento, t.@MontoTotalPagos})
        Dim p As XElement = ps.Element(pag + "Pago")
        ' TipoCambioP 1 is written without decimals, and TipoCadPago is absent when no chain type
        ' is given.
        Assert.Equal({"2024-05-30T10:15:00", "03", "MXN", "1", "1160.00", Nothing},
                     {p.@FechaPago, p.@FormaDePagoP, p.@MonedaP, p.@TipoCambioP, p.@Monto, p.@TipoCadPago})
        Dim d As XElement = p.Element(pag + "DoctoRelacionado")
        Assert.Equal({"A", "100", "MXN", "1", "1", "1160.00", "0.00", "02"},
                     {d.@Serie, d.@Folio, d.@MonedaDR, d.@EquivalenciaDR, d.@NumParcialidad, d.@ImpPagado, d.@ImpSaldoInsoluto, d.@ObjetoImpDR})
        Dim ret As XElement = d.Element(pag + "ImpuestosDR").Element(pag + "RetencionesDR").Element(pag + "RetencionDR")
        Assert.Equal({"1000.00", "001", "Tasa", "0.100000", "100.00"}, {ret.@BaseDR, ret.@ImpuestoDR, ret.@TipoFactorDR, ret.@TasaOCuotaDR, ret.@ImporteDR})
        Dim tra As XElement = d.Element(pag + "ImpuestosDR").Element(pag + "TrasladosDR").Element(pag + "TrasladoDR")
        Assert.Equal({"002", "0.160000", "160.00"}, {tra.@ImpuestoDR, tra.@TasaOCuotaDR, tra.@ImporteDR})
        Dim ip As XElement = p.Element(pag + "ImpuestosP")
        Assert.Equal({"001", "100.00"}, {ip.Element(pag + "RetencionesP").Element(pag + "RetencionP").@ImpuestoP, ip.Element(pag + "RetencionesP").Element(pag + "RetencionP").@ImporteP})
        Assert.Equal("160.00", ip.Element(pag + "TrasladosP").Element(pag + "TrasladoP").@ImporteP)
    End Sub
    <Fact>
    Public Sub NominaSinDeduccionesNiOtrosPagosOmiteLoNoDado()
        Dim fe As CFDI.CFDI40 = Factura("nomina")
        ' This concept must not survive: the payroll totals leave one payroll concept in its
        ' place.
        fe.ConceptoNuevo("01010101", "", 1, "H87", "Pieza", "Previo", 20, 0, "02")
        fe.creaNomina("Nomina extraordinaria", New Date(2024, 5, 31), New Date(2024, 5, 16), New Date(2024, 5, 31), 15)
        ' The two extra arguments add EntidadSNCF with origin IM and own resources of 100.
        fe.nominaEmisor("", "B5510768108", "", "IM", 100)
        fe.nominaReceptor("XOJI740919MDFDMN02", "", New Date(2015, 1, 1), "P487W", "01", False, True, False, "01",
                          "02", "120", "", "", False, 1, "04", False, "002", "", False, 500, False, 520, "JAL")
        ' 100 exempt plus 900 taxed makes TotalPercepciones 1000. With no deductions no discount
        ' is set, so Total equals SubTotal.
        fe.nominaPercepcion("001", "Sueldo", 100, 900, "001", 0, 0, 0, 0, 0, 0, 0, 0)
        fe.nominaTotales()

        Assert.Single(fe.Comprobante.Conceptos)
        Assert.Equal("84111505", fe.Comprobante.Conceptos(0).ClaveProdServ)
        Assert.False(fe.Comprobante.DescuentoSpecified Or fe.Comprobante.Conceptos(0).DescuentoSpecified)
        Assert.Equal({1000D, 1000D}, {fe.Comprobante.SubTotal, fe.Comprobante.Total})

        Dim n As XElement = XElement.Parse(fe.nominaXML())
        ' TotalDeducciones is absent without deductions, but TotalOtrosPagos is still written, as
        ' 0.
        Assert.Equal({"E", "1000.00", Nothing, "0"}, {n.@TipoNomina, n.@TotalPercepciones, n.@TotalDeducciones, n.@TotalOtrosPagos})
        Dim e As XElement = n.Element(nom + "Emisor").Element(nom + "EntidadSNCF")
        Assert.Equal({"IM", "100"}, {e.@OrigenRecurso, e.@MontoRecursoPropio})
        Dim r As XElement = n.Element(nom + "Receptor")
        ' Empty and False arguments drop their attributes, leaving only these eight in this order.
        Assert.Equal({"Curp", "FechaInicioRelLaboral", "Antigüedad", "TipoContrato", "TipoRegimen", "NumEmpleado", "PeriodicidadPago", "ClaveEntFed"},
                     r.Attributes().Select(Function(a) a.Name.LocalName).ToArray())
        Dim p As XElement = n.Element(nom + "Percepciones")
        Assert.Equal({"1000.00", Nothing, Nothing}, {p.@TotalSueldos, p.@TotalSeparacionIndemnizacion, p.@TotalJubilacionPensionRetiro})
        Assert.Null(n.Element(nom + "Deducciones"))
    End Sub

    <Fact>
    Public Sub PagoDejaUnSoloConceptoYOmiteLoOpcionalNoDado()
        Dim fe As CFDI.CFDI40 = Factura("pago", "XXX")
        fe.ConceptoNuevo("01010101", "", 1, "H87", "Pieza", "Previo", 10, 0, "02")
        ' Byte arrays are written as Base64: {1, 2} gives AQI= and {3} gives Aw==. A rate of 0
        ' leaves TipoCambioP out.
        Dim p1 As CFDI.PagosPago = fe.creaPagos("2024-05-30T10:15:00", "99", "USD", 0, 50, "", "", "", "", "", "", "01", {1, 2}, "||cadena||", {3})
        ' An empty Serie is left out but an empty Folio is written as empty. An equivalence of 0
        ' leaves EquivalenciaDR out.
        Dim doc As CFDI.PagosPagoDoctoRelacionado = fe.creaDoctoRelacionado(p1, "5FB2822E-396D-4725-8521-CDC4BDD20CCF", "", "", "USD", 0, 2, 50, 50, 0, "02")
        ' An exempt transfer writes neither TasaOCuotaDR nor ImporteDR.
        fe.PagosImpuestosTraDR(doc, 50, "IVA", "Exento", "", False, 0)
        ' A second payment is added beside the first, with no chain type.
        fe.creaPagos("2024-05-31T09:00:00", "01", "MXN", 0, 10, "", "", "", "", "", "")

        Assert.Single(fe.Comprobante.Conceptos)
        Assert.Equal("84111506", fe.Comprobante.Conceptos(0).ClaveProdServ)
        Dim ps As XElement = XElement.Parse(fe.pagosXML())
        Assert.Equal(2, ps.Elements(pag + "Pago").Count())
        Dim p As XElement = ps.Element(pag + "Pago")
        Assert.Equal({"99", "USD", Nothing, "01", "AQI=", "||cadena||", "Aw=="}, {p.@FormaDePagoP, p.@MonedaP, p.@TipoCambioP, p.@TipoCadPago, p.@CertPago, p.@CadPago, p.@SelloPago})
        Assert.Null(ps.Elements(pag + "Pago").Last().@TipoCadPago)
        Dim d As XElement = p.Element(pag + "DoctoRelacionado")
        Assert.Equal({Nothing, "", Nothing}, {d.@Serie, d.@Folio, d.@EquivalenciaDR})
        Dim t As XElement = d.Element(pag + "ImpuestosDR").Element(pag + "TrasladosDR").Element(pag + "TrasladoDR")
        Assert.Equal({"Exento", Nothing, Nothing}, {t.@TipoFactorDR, t.@TasaOCuotaDR, t.@ImporteDR})

        ' Any other currency of the catalog is kept for the payment and the paid document.
        Dim p3 As CFDI.PagosPago = fe.creaPagos("2024-05-31T09:00:00", "03", "CAD", 13.1D, 20, "", "", "", "", "", "")
        ' The lowercase code is matched to the catalog, giving CAD.
        Dim d3 As CFDI.PagosPagoDoctoRelacionado = fe.creaDoctoRelacionado(p3, "5FB2822E-396D-4725-8521-CDC4BDD20CCF", "", "", "cad", 0, 3, 20, 20, 0, "01")
        Assert.Equal({"CAD", "CAD"}, {p3.MonedaP.ToString(), d3.MonedaDR.ToString()})
    End Sub
End Class

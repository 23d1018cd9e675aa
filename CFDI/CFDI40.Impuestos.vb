' Builds the tax sections of a CFDI 4.0 comprobante held in Me.Comprobante: per-concept
' transferred and withheld entries, plus document-level transferred and withheld entries with
' their totals. Every adder follows the same pattern. It creates the Impuestos container on
' demand, grows the target array by one with ReDim Preserve and writes the new entry at the end,
' so entries keep call order. Amounts are rounded to Presicion decimals, and document-level values
' are then formatted with DecSoporteMoneda decimals. The XxxSpecified flags decide whether
' XmlSerializer emits the optional Importe, TasaOCuota and total attributes, and calculaDescuento
' and calculaImpuestosRetenidos read the finished concepts to roll their data up to the document.
Imports System.Xml.Serialization
Imports System.Security.Cryptography

Partial Public Class CFDI40

    ''' <summary>
    ''' Función utilizada para permitir el traslado de impuestos como el IVA u otros
    '''
    ''' Para usar ImpuestoOtro, la Cuenta debe tener configurada la opción: habilitar impuesto 0
    ''' </summary>
    ''' <param name="concepto"></param>
    ''' <param name="nBase"></param>
    ''' <param name="tipoImpuesto"></param>
    ''' <param name="nImporte"></param>
    ''' <param name="nImpuestoOtro"></param>
    ''' <remarks></remarks>
    Public Sub TrasladoImpuesto(ByVal concepto As ComprobanteConcepto, ByVal nBase As Decimal,
                                ByVal nImporte As Decimal, ByVal tipoImpuesto As String, ByVal TipoFactor As String,
                                ByVal TasaCuota As Decimal, Optional ByVal nImpuestoOtro As Double = 0)
        ' Appends one transferred-tax entry to the concept using the caller's base and amount as
        ' given, only rounding them to Presicion decimals; nothing is computed from TasaCuota
        ' here.
        Dim i As Integer
        Dim neoBase As New ComprobanteConceptoImpuestosTraslado
        If nImpuestoOtro = 0 Then
            neoBase.Base = FormatNumber(Round(nBase, Me.Presicion), Me.Presicion)
        Else
            neoBase.Base = FormatNumber(Round(nBase, Me.Presicion), Me.Presicion)
        End If

        ' For Exento the Importe attribute is suppressed through ImporteSpecified, so nImporte is
        ' ignored; the comparison is case-insensitive.
        If TipoFactor.ToUpper <> "EXENTO" Then
            neoBase.ImporteSpecified = True
            If nImpuestoOtro = 0 Then
                neoBase.Importe = FormatNumber(Round(nImporte, Me.Presicion), Me.Presicion)
            Else
                neoBase.Importe = FormatNumber(Round(nImporte, Me.Presicion), Me.Presicion)
            End If
        Else
            neoBase.ImporteSpecified = False
        End If

        ' A name other than ISR, IVA or IEPS matches no case and leaves Impuesto at its default
        ' value, yet the entry is still appended; the same holds for an unknown TipoFactor below.
        Select Case tipoImpuesto.ToUpper
            Case "ISR"
                neoBase.Impuesto = c_Impuesto.Item001
            Case "IVA"
                neoBase.Impuesto = c_Impuesto.Item002
            Case "IEPS"
                neoBase.Impuesto = c_Impuesto.Item003
        End Select

        Select Case TipoFactor.ToUpper
            Case "TASA"
                neoBase.TipoFactor = c_TipoFactor.Tasa
            Case "CUOTA"
                neoBase.TipoFactor = c_TipoFactor.Cuota
            Case "EXENTO"
                neoBase.TipoFactor = c_TipoFactor.Exento
        End Select

        ' TasaOCuota stores TasaCuota exactly as passed, as a fraction such as 0.16, with no
        ' rounding.
        If TipoFactor.ToUpper <> "EXENTO" Then
            neoBase.TasaOCuotaSpecified = True
            neoBase.TasaOCuota = TasaCuota
        Else
            neoBase.TasaOCuotaSpecified = False
        End If

        i = 0

        ' The container is created on first use, so callers need not prepare concepto.Impuestos.
        If concepto.Impuestos Is Nothing Then concepto.Impuestos = New ComprobanteConceptoImpuestos

        If concepto.Impuestos.Traslados Is Nothing Then
            i = 0
        Else
            i = concepto.Impuestos.Traslados.Count
        End If

        ' ReDim Preserve to an upper bound equal to the old count adds exactly one slot and keeps
        ' existing entries. For example, an array of 2 becomes 3, with the new entry at index 2.
        ReDim Preserve concepto.Impuestos.Traslados(i)
        concepto.Impuestos.Traslados(i) = neoBase
    End Sub

    ''' <summary>
    ''' Traslado de impuestos, incluyendo el Monto de Base.
    ''' </summary>
    ''' <param name="Cantidad">Cantidad del producto</param>
    ''' <param name="valorUnitario">Valor unitario, sin impuestos, antes de descuento.</param>
    ''' <param name="Descuento">Descuento en porcentaje (ejemplo: 10, 20 , 30)</param>
    ''' <param name="vImpuesto">Porcentaje de impuesto (ejemplo: 16, 8)</param>
    ''' <param name="tipoImpuesto">Tipo de impuesto a Trasladar: ISR, IVA, IEPS</param>
    ''' <param name="TasaCuota">Indicar tasa (decimal) del impuesto, ejemplo IVA: 0.16, 0.08</param>
    ''' <remarks></remarks>
    Public Sub TrasladoImpuestoMB(ByVal concepto As ComprobanteConcepto, ByVal Cantidad As Decimal, ByVal valorUnitario As Decimal, ByVal Descuento As Decimal, ByVal vImpuesto As Decimal, ByVal tipoImpuesto As String, ByVal TipoFactor As String, ByVal TasaCuota As Decimal)
        ' Derives base and amount from quantity, unit price and a percentage discount instead of
        ' taking them from the caller. Example: valorUnitario 100, Cantidad 2, Descuento 10 and
        ' vImpuesto 16 give Base 100 × 2 × 0.9 = 180.00 and Importe 180 × 0.16 = 28.80.
        Dim i As Integer
        Dim neoBase As New ComprobanteConceptoImpuestosTraslado
        ' The unit price is rounded first, so both Base and Importe are built from the rounded
        ' price rather than the raw input.
        valorUnitario = Round(valorUnitario, Presicion)

        neoBase.Base = FormatNumber(Round(valorUnitario * Cantidad * (1 - Descuento / 100), Me.Presicion), Me.Presicion)

        If TipoFactor.ToUpper <> "EXENTO" Then
            neoBase.ImporteSpecified = True
            ' Importe is computed from the unrounded product, not from the already rounded Base,
            ' and treats vImpuesto as a percentage. TasaOCuota comes separately from TasaCuota, so
            ' the caller must keep vImpuesto and TasaCuota in agreement.
            neoBase.Importe = FormatNumber(Round(valorUnitario * Cantidad * (1 - Descuento / 100) * (vImpuesto / 100), Me.Presicion), Me.Presicion)
        Else
            neoBase.ImporteSpecified = False
        End If

        Select Case tipoImpuesto.ToUpper
            Case "ISR"
                neoBase.Impuesto = c_Impuesto.Item001
            Case "IVA"
                neoBase.Impuesto = c_Impuesto.Item002
            Case "IEPS"
                neoBase.Impuesto = c_Impuesto.Item003
        End Select

        Select Case TipoFactor.ToUpper
            Case "TASA"
                neoBase.TipoFactor = c_TipoFactor.Tasa
            Case "CUOTA"
                neoBase.TipoFactor = c_TipoFactor.Cuota
            Case "EXENTO"
                neoBase.TipoFactor = c_TipoFactor.Exento
        End Select

        If TipoFactor.ToUpper <> "EXENTO" Then
            neoBase.TasaOCuotaSpecified = True
            neoBase.TasaOCuota = TasaCuota
        Else
            neoBase.TasaOCuotaSpecified = False
        End If


        i = 0

        ' Same append-at-end step as TrasladoImpuesto: the container is created on demand and the
        ' array grows by one.
        If concepto.Impuestos Is Nothing Then concepto.Impuestos = New ComprobanteConceptoImpuestos

        If concepto.Impuestos.Traslados Is Nothing Then
            i = 0
        Else
            i = concepto.Impuestos.Traslados.Count
        End If

        ReDim Preserve concepto.Impuestos.Traslados(i)
        concepto.Impuestos.Traslados(i) = neoBase
    End Sub


    ''' <summary>
    '''  Traslado de IVA calculado con IEPS
    ''' </summary>
    ''' <param name="concepto">Concepto</param>
    ''' <param name="pIEPS">Porcentaje IEPS</param>
    ''' <param name="pIVA">Porcentaje IVA</param>
    ''' <param name="TasaCuota">Indicar tasa (decimal) del impuesto, ejemplo IVA: 0.16, 0.08</param>
    ''' <remarks>Impuesto IVA Series L</remarks>
    Public Sub TrasladoIVACompuesto(ByVal concepto As ComprobanteConcepto, ByVal pIEPS As Decimal, ByVal pIVA As Decimal, ByVal TasaCuota As Decimal)
        ' Adds an IVA entry whose base includes IEPS: Base = concepto.Importe × (1 + pIEPS).
        ' concepto.Importe must therefore be set before the call, and pIEPS is taken as a
        ' fraction. Example: Importe 100, pIEPS 0.08 and pIVA 0.16 give Base 108.00 and Importe
        ' 17.28.
        Dim i As Integer
        Dim neoIVA As New ComprobanteConceptoImpuestosTraslado

        neoIVA.Base = FormatNumber(Round(concepto.Importe * (1 + (pIEPS)), Me.Presicion), Me.Presicion)

        neoIVA.ImporteSpecified = True
        ' Importe is multiplied from the already rounded Base, so the amount follows the stored
        ' base. pIVA is a fraction here, while TasaOCuota is filled from TasaCuota.
        neoIVA.Importe = FormatNumber(Round(neoIVA.Base * pIVA, Me.Presicion), Me.Presicion)

        neoIVA.Impuesto = c_Impuesto.Item002
        ' Always IVA at Tasa with both optional attributes present; this method has no Exento
        ' path.
        neoIVA.TipoFactor = c_TipoFactor.Tasa

        neoIVA.TasaOCuotaSpecified = True
        neoIVA.TasaOCuota = TasaCuota

        i = 0

        If concepto.Impuestos Is Nothing Then concepto.Impuestos = New ComprobanteConceptoImpuestos

        If concepto.Impuestos.Traslados Is Nothing Then
            i = 0
        Else
            i = concepto.Impuestos.Traslados.Count
        End If

        ReDim Preserve concepto.Impuestos.Traslados(i)
        concepto.Impuestos.Traslados(i) = neoIVA
    End Sub


    ''' <summary>
    ''' Funcion que permite retener IVA, ISR, IEPS por concepto
    ''' </summary>
    ''' <param name="concepto">Parametro FacturaConcepto document</param>
    ''' <param name="nBase">Importe sin IVA, sin IEPS</param>
    ''' <param name="nImpuesto">Importe del impuesto</param>
    ''' <param name="tipoImpuesto">Cditd_impues</param>
    ''' <param name="TipoFactor">Cptd_tipo_factor</param>
    ''' <param name="TasaCuota">Cn_tasa_cuota</param>
    ''' <remarks>Usado cuando se factura GASTOS</remarks>
    Public Sub RetencionImpuesto(ByVal concepto As ComprobanteConcepto, ByVal nBase As Decimal, ByVal nImpuesto As Decimal, ByVal tipoImpuesto As String, ByVal TipoFactor As String, ByVal TasaCuota As Decimal)
        ' Appends one withholding entry to the concept, with base and amount rounded to Presicion
        ' decimals. Unlike the transferred adders, it fills Importe and TasaOCuota for every
        ' TipoFactor, Exento included, and sets no Specified flag.
        Dim i As Integer
        Dim neoBase As New ComprobanteConceptoImpuestosRetencion
        neoBase.Base = FormatNumber(Round(nBase, Me.Presicion), Me.Presicion)
        neoBase.Importe = FormatNumber(Round(nImpuesto, Me.Presicion), Me.Presicion)
        Select Case tipoImpuesto.ToUpper
            Case "ISR"
                neoBase.Impuesto = c_Impuesto.Item001
            Case "IVA"
                neoBase.Impuesto = c_Impuesto.Item002
            Case "IEPS"
                neoBase.Impuesto = c_Impuesto.Item003
        End Select

        Select Case TipoFactor.ToUpper
            Case "TASA"
                neoBase.TipoFactor = c_TipoFactor.Tasa
            Case "CUOTA"
                neoBase.TipoFactor = c_TipoFactor.Cuota
            Case "EXENTO"
                neoBase.TipoFactor = c_TipoFactor.Exento
        End Select

        neoBase.TasaOCuota = TasaCuota
        i = 0

        ' Withholdings use their own Retenciones array, grown in the same way as Traslados.
        If concepto.Impuestos Is Nothing Then concepto.Impuestos = New ComprobanteConceptoImpuestos

        If concepto.Impuestos.Retenciones Is Nothing Then
            i = 0
        Else
            i = concepto.Impuestos.Retenciones.Count
        End If

        ReDim Preserve concepto.Impuestos.Retenciones(i)
        concepto.Impuestos.Retenciones(i) = neoBase
    End Sub


    ''' <summary>
    ''' Traslados documento
    ''' </summary>
    ''' <param name="Impuesto">Impuesto a trasladar (IVA - IEPS)</param>
    ''' <param name="Importe">Importe a trasladar</param>
    ''' <remarks>La base debe de coincidir con los impuestos del documento</remarks>
    Public Sub Traslados(ByVal Base As Decimal, ByVal Impuesto As String, ByVal tipoFactor As String, ByVal tasaocuota As Decimal, ByVal Importe As Decimal, Optional ByVal ImpuestoOtro As Double = 0)
        ' Appends a document-level transferred entry and then recomputes TotalImpuestosTrasladados
        ' over every entry. Base and Importe are formatted with DecSoporteMoneda decimals, and
        ' Base is formatted without a prior Round.
        Dim i As Integer

        If Me.Comprobante.Impuestos Is Nothing Then Me.Comprobante.Impuestos = New ComprobanteImpuestos

        If Me.Comprobante.Impuestos.Traslados Is Nothing Then
            i = 0
        Else
            i = Me.Comprobante.Impuestos.Traslados.Length
        End If

        ReDim Preserve Me.Comprobante.Impuestos.Traslados(i)
        Me.Comprobante.Impuestos.Traslados(i) = New ComprobanteImpuestosTraslado

        ' tipoFactor is trimmed before matching, while Impuesto below is only upper-cased. An
        ' Impuesto other than IEPS or IVA leaves the new entry with only TipoFactor set.
        Select Case tipoFactor.Trim.ToUpper
            Case "TASA"
                Me.Comprobante.Impuestos.Traslados(i).TipoFactor = c_TipoFactor.Tasa
            Case "CUOTA"
                Me.Comprobante.Impuestos.Traslados(i).TipoFactor = c_TipoFactor.Cuota
            Case "EXENTO"
                Me.Comprobante.Impuestos.Traslados(i).TipoFactor = c_TipoFactor.Exento
        End Select

        ' The IEPS branch always writes Importe and TasaOCuota, whatever the tipoFactor.
        If Impuesto.ToUpper = "IEPS" Then
            Me.Comprobante.Impuestos.Traslados(i).Base = FormatNumber(Base, Me.DecSoporteMoneda)
            Me.Comprobante.Impuestos.Traslados(i).Impuesto = c_Impuesto.Item003
            ' A non-zero ImpuestoOtro replaces Importe exactly as given, with no rounding or
            ' formatting.
            If ImpuestoOtro = 0 Then
                Me.Comprobante.Impuestos.Traslados(i).ImporteSpecified = True
                Me.Comprobante.Impuestos.Traslados(i).Importe = FormatNumber(Round(Importe, Me.Presicion), Me.DecSoporteMoneda)
            Else
                Me.Comprobante.Impuestos.Traslados(i).ImporteSpecified = True
                Me.Comprobante.Impuestos.Traslados(i).Importe = ImpuestoOtro
            End If
            Me.Comprobante.Impuestos.Traslados(i).TasaOCuotaSpecified = True
            Me.Comprobante.Impuestos.Traslados(i).TasaOCuota = tasaocuota
        End If

        If Impuesto.ToUpper = "IVA" Then
            Me.Comprobante.Impuestos.Traslados(i).Base = FormatNumber(Base, Me.DecSoporteMoneda)
            Me.Comprobante.Impuestos.Traslados(i).Impuesto = c_Impuesto.Item002
            ' An IVA Exento entry keeps only Base, Impuesto and TipoFactor; both optional
            ' attributes are omitted.
            If tipoFactor.ToUpper = "EXENTO" Then
                Me.Comprobante.Impuestos.Traslados(i).TasaOCuotaSpecified = False
                Me.Comprobante.Impuestos.Traslados(i).ImporteSpecified = False
            Else
                If ImpuestoOtro = 0 Then
                    Me.Comprobante.Impuestos.Traslados(i).ImporteSpecified = True
                    Me.Comprobante.Impuestos.Traslados(i).Importe = FormatNumber(Round(Importe, Me.Presicion), Me.DecSoporteMoneda)
                Else
                    Me.Comprobante.Impuestos.Traslados(i).ImporteSpecified = True
                    Me.Comprobante.Impuestos.Traslados(i).Importe = ImpuestoOtro
                End If
                Me.Comprobante.Impuestos.Traslados(i).TasaOCuotaSpecified = True
                Me.Comprobante.Impuestos.Traslados(i).TasaOCuota = tasaocuota
            End If
        End If


        ' The total is rebuilt from all entries rather than incremented, so repeated calls stay
        ' consistent with the array. Entries whose Importe is not serialized still add whatever
        ' value Importe holds. Example: entries of 16.00 and 3.50 give 19.50.
        Dim sumaTraslados As Decimal = 0
        If Me.Comprobante.Impuestos.Traslados IsNot Nothing Then
            Me.Comprobante.Impuestos.TotalImpuestosTrasladadosSpecified = True
            For f As Integer = 0 To Me.Comprobante.Impuestos.Traslados.Length - 1
                sumaTraslados = sumaTraslados + Me.Comprobante.Impuestos.Traslados(f).Importe
            Next
            Me.Comprobante.Impuestos.TotalImpuestosTrasladados = FormatNumber(Round(sumaTraslados, Me.Presicion), Me.DecSoporteMoneda)
        Else
            Me.Comprobante.Impuestos.TotalImpuestosTrasladadosSpecified = False
        End If


    End Sub
    ''' <summary>
    ''' Genera los datos de exento para TRASLADOS
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub TrasladoExento(ByVal Base As Decimal)
        ' Appends a document-level IVA Exento entry that carries only the base, formatted to
        ' DecSoporteMoneda decimals without rounding, with Importe and TasaOCuota omitted.
        Dim i As Integer
        If Me.Comprobante.Impuestos Is Nothing Then Me.Comprobante.Impuestos = New ComprobanteImpuestos

        If Me.Comprobante.Impuestos.Traslados Is Nothing Then
            i = 0
        Else
            i = Me.Comprobante.Impuestos.Traslados.Length
        End If

        ReDim Preserve Me.Comprobante.Impuestos.Traslados(i)
        Me.Comprobante.Impuestos.Traslados(i) = New ComprobanteImpuestosTraslado

        Me.Comprobante.Impuestos.Traslados(i).TipoFactor = c_TipoFactor.Exento
        Me.Comprobante.Impuestos.Traslados(i).Base = FormatNumber(Base, Me.DecSoporteMoneda)
        Me.Comprobante.Impuestos.Traslados(i).Impuesto = c_Impuesto.Item002
        Me.Comprobante.Impuestos.Traslados(i).TasaOCuotaSpecified = False
        Me.Comprobante.Impuestos.Traslados(i).ImporteSpecified = False



        ' The transferred-total flag stays on only if some entry uses Tasa or Cuota; the GoTo
        ' jumps past the line that clears it. The total amount itself is not recomputed here.
        For y As Integer = 0 To Me.Comprobante.Impuestos.Traslados.Length - 1
            If Me.Comprobante.Impuestos.Traslados(y).TipoFactor <> c_TipoFactor.Exento Then
                Me.Comprobante.Impuestos.TotalImpuestosTrasladadosSpecified = True
                GoTo sigueEntonces
            End If
        Next
        Me.Comprobante.Impuestos.TotalImpuestosTrasladadosSpecified = False
sigueEntonces:

    End Sub

    ''' <summary>
    ''' Appends a document-level withheld entry and rebuilds TotalImpuestosRetenidos from every
    ''' entry. Only Impuesto and Importe are set; an unrecognized Impuesto name leaves Impuesto at
    ''' its default value.
    ''' </summary>
    Public Sub Retenciones(ByVal Impuesto As String, ByVal Importe As Decimal)
        Dim i As Integer
        If Me.Comprobante.Impuestos Is Nothing Then Me.Comprobante.Impuestos = New ComprobanteImpuestos

        If Me.Comprobante.Impuestos.Retenciones Is Nothing Then
            i = 0
        Else
            i = Me.Comprobante.Impuestos.Retenciones.Length
        End If

        ReDim Preserve Me.Comprobante.Impuestos.Retenciones(i)
        Me.Comprobante.Impuestos.Retenciones(i) = New ComprobanteImpuestosRetencion
        Me.Comprobante.Impuestos.Retenciones(i).Importe = FormatNumber(Round(Importe, Me.Presicion), Me.DecSoporteMoneda)

        Select Case Impuesto.Trim.ToUpper
            Case "ISR"
                Me.Comprobante.Impuestos.Retenciones(i).Impuesto = c_Impuesto.Item001
            Case "IVA"
                Me.Comprobante.Impuestos.Retenciones(i).Impuesto = c_Impuesto.Item002
            Case "IEPS"
                Me.Comprobante.Impuestos.Retenciones(i).Impuesto = c_Impuesto.Item003
        End Select

        Dim sumaRetenciones As Decimal = 0
        If Me.Comprobante.Impuestos.Retenciones IsNot Nothing Then
            Me.Comprobante.Impuestos.TotalImpuestosRetenidosSpecified = True
            ' i is reused as the loop counter because the index of the new entry is no longer
            ' needed. Example: withholdings of 16.00 and 10.00 give a total of 26.00.
            For i = 0 To Me.Comprobante.Impuestos.Retenciones.Length - 1
                sumaRetenciones = sumaRetenciones + Me.Comprobante.Impuestos.Retenciones(i).Importe
            Next
            Me.Comprobante.Impuestos.TotalImpuestosRetenidos = FormatNumber(Round(sumaRetenciones, Me.Presicion), Me.DecSoporteMoneda)
        Else
            Me.Comprobante.Impuestos.TotalImpuestosRetenidosSpecified = False
        End If

    End Sub

    'Funciones que deben de ejecutarse al final de cada facturacion
    Public Sub calculaDescuento()

        ' Sums each concept's Descuento into the document Descuento. The value is serialized only
        ' when the sum is above zero, so a zero or negative sum drops the attribute.
        Dim sumaDescuento As Decimal = 0
        ' Any exception, for example when Conceptos is Nothing, is caught and discarded, leaving
        ' Descuento and its flag as they were.
        Try
            For Each neoC As ComprobanteConcepto In Me.Comprobante.Conceptos
                sumaDescuento = sumaDescuento + neoC.Descuento
            Next
            If sumaDescuento > 0 Then
                Me.Comprobante.DescuentoSpecified = True
                Me.Comprobante.Descuento = FormatNumber(Round(sumaDescuento, Me.Presicion), Me.DecSoporteMoneda)
            Else
                Me.Comprobante.DescuentoSpecified = False
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Groups concept-level withholdings by tax and posts one document-level entry per tax through
    ''' Retenciones. Only IVA and ISR are grouped; IEPS withholdings are not carried up. Because
    ''' Retenciones appends, a second call adds the same entries again.
    ''' </summary>
    Public Sub calculaImpuestosRetenidos()
        Dim cantidadRetencionIVA As Integer = 0
        Dim cantidadRetencionISR As Integer = 0

        Dim ImporteRetencionIVA As Decimal = 0
        Dim ImporteRetencionISR As Decimal = 0

        Try
            ' Concepts without Impuestos or without Retenciones are skipped.
            For Each neoC As ComprobanteConcepto In Me.Comprobante.Conceptos
                If neoC.Impuestos IsNot Nothing Then
                    If neoC.Impuestos.Retenciones IsNot Nothing Then
                        For Each neoHija As ComprobanteConceptoImpuestosRetencion In neoC.Impuestos.Retenciones
                            If neoHija.Impuesto = c_Impuesto.Item002 Then
                                cantidadRetencionIVA = cantidadRetencionIVA + 1
                                ImporteRetencionIVA = ImporteRetencionIVA + neoHija.Importe
                            End If

                            If neoHija.Impuesto = c_Impuesto.Item001 Then
                                cantidadRetencionISR = cantidadRetencionISR + 1
                                ImporteRetencionISR = ImporteRetencionISR + neoHija.Importe
                            End If
                        Next
                    End If
                End If
            Next

            ' The counter, not the sum, decides whether an entry is posted: a single withholding
            ' of 0.00 still yields an entry of 0.00, while no withholding yields none. Example:
            ' IVA withholdings of 10.67 and 5.33 post one IVA entry of 16.00.
            If cantidadRetencionIVA > 0 Then
                If ImporteRetencionIVA >= 0 Then
                    Retenciones("IVA", FormatNumber(Round(ImporteRetencionIVA, Me.Presicion), Me.DecSoporteMoneda))
                End If
            End If

            If cantidadRetencionISR > 0 Then
                If ImporteRetencionISR >= 0 Then
                    Retenciones("ISR", FormatNumber(Round(ImporteRetencionISR, Me.Presicion), Me.DecSoporteMoneda))
                End If
            End If
        Catch ex As Exception
            ' The error is logged and swallowed, so any entry posted before the failure stays in
            ' the document.
            logError($"Error CalculaImpuestosRetenidos: {ex.ToString}")
        End Try
    End Sub

End Class

' Builds the payroll complement one entry at a time. Each call appends either a subcontracting
' record to the receiver or a perception line to the payroll's perceptions, growing the arrays on
' the nomina object by one slot. Perception calls also keep running totals on the perceptions node
' (exempt, taxed, severance, retirement and salaries), so after any call those totals cover every
' line added so far. The first perception call zeroes the comprobante's Total, SubTotal and
' Descuento, so anything written to those amounts before it is overwritten. nomina and
' nomina.Receptor must already exist, since neither method creates them.
Imports System.Xml.Serialization




Imports System
Partial Public Class CFDI40


#Region "Complemento Nomina"

    ''' <summary>
    ''' Appends one subcontracting entry to the receiver. PorcentajeTiempo arrives as text and is
    ''' converted with CDec under the current culture. A non-numeric string throws only after the
    ''' slot has been added, leaving a new entry in the array with just RfcLabora filled.
    ''' </summary>
    Public Sub nominaSubContratacion(ByVal RFCLabora As String, ByVal PorcentajeTiempo As String)

        ' A Nothing array means no entries yet. Otherwise the current length is the index of the
        ' next free slot; for example, two existing entries give Tam = 2.
        Dim Tam As Integer
        If nomina.Receptor.SubContratacion Is Nothing Then
            Tam = 0
        Else
            Tam = nomina.Receptor.SubContratacion.Count
        End If

        ' ReDim Preserve to upper bound Tam gives length Tam + 1, keeping the existing entries and
        ' adding an empty slot at index Tam. It also creates the array when it was Nothing.
        ReDim Preserve nomina.Receptor.SubContratacion(Tam)
        nomina.Receptor.SubContratacion(Tam) = New NominaReceptorSubContratacion
        nomina.Receptor.SubContratacion(Tam).RfcLabora = RFCLabora
        nomina.Receptor.SubContratacion(Tam).PorcentajeTiempo = CDec(PorcentajeTiempo)

    End Sub


    ''' <summary>
    ''' Appends one perception line, updates the perceptions totals and returns the new line.
    ''' Arguments that don't apply to the given type are ignored: TotalSeparacionIndemnizacion is
    ''' read only for 022, 023 and 025; TotalPagado, NumAniosServicio and UltimoSueldoMensOrd only
    ''' for 023 and 025; MontoDiario only for 044; and the two Ingreso arguments only for 023, 025,
    ''' 039 and 044.
    ''' </summary>
    Public Function nominaPercepcion(ByVal Clave As String, ByVal Concepto As String, ByVal ImporteExento As Decimal, ByVal ImporteGravado As Decimal, ByVal TipoPercepcion As String, ByVal TotalSeparacionIndemnizacion As Decimal, ByVal TotalJubilacionPensionRetiro As Decimal, ByVal IngresoAcumulable As Decimal, ByVal IngresoNoAcumulable As Decimal, ByVal MontoDiario As Decimal, ByVal TotalPagado As Decimal, ByVal NumAniosServicio As Integer, ByVal UltimoSueldoMensOrd As Decimal) As NominaPercepcionesPercepcion
        Dim Tam As Long
        ' The perceptions node is created on the first call, so its totals start from the property
        ' defaults of a new NominaPercepciones.
        If nomina.Percepciones Is Nothing Then
            nomina.Percepciones = New NominaPercepciones()
        End If

        ' An empty Percepcion array marks the first perception of this payroll. Only then are the
        ' comprobante's Total, SubTotal and Descuento reset to zero with Descuento flagged as
        ' present; later calls leave them untouched here.
        If nomina.Percepciones.Percepcion Is Nothing Then
            Comprobante.Total = 0
            Comprobante.SubTotal = 0
            Comprobante.DescuentoSpecified = True
            Comprobante.Descuento = 0
            Tam = 0
        Else
            ' Count on an existing array is both its length and the index the new line will take.
            Tam = nomina.Percepciones.Percepcion.Count
        End If

        ReDim Preserve nomina.Percepciones.Percepcion(Tam)
        nomina.Percepciones.Percepcion(Tam) = New NominaPercepcionesPercepcion
        ' Clave and Concepto go through Ad before being stored. The amounts below pass through
        ' FormatNumber with DecSoporteMoneda digits, which rounds them to that many decimals
        ' before storage.
        nomina.Percepciones.Percepcion(Tam).Clave = Ad(Clave)
        nomina.Percepciones.Percepcion(Tam).Concepto = Ad(Concepto)
        nomina.Percepciones.Percepcion(Tam).ImporteExento = FormatNumber(ImporteExento, DecSoporteMoneda)
        nomina.Percepciones.Percepcion(Tam).ImporteGravado = FormatNumber(ImporteGravado, DecSoporteMoneda)

        ' The code is matched after Trim and ToLower, so " 001 " matches Item001. A code outside
        ' this list, such as 007, sets nothing, and the line keeps whatever TipoPercepcion a new
        ' NominaPercepcionesPercepcion holds. A Nothing TipoPercepcion throws here, after the slot
        ' has already been added.
        If TipoPercepcion.Trim.ToLower = "001" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item001
        If TipoPercepcion.Trim.ToLower = "002" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item002
        If TipoPercepcion.Trim.ToLower = "003" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item003
        If TipoPercepcion.Trim.ToLower = "004" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item004
        If TipoPercepcion.Trim.ToLower = "005" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item005
        If TipoPercepcion.Trim.ToLower = "006" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item006
        If TipoPercepcion.Trim.ToLower = "009" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item009
        If TipoPercepcion.Trim.ToLower = "010" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item010
        If TipoPercepcion.Trim.ToLower = "011" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item011
        If TipoPercepcion.Trim.ToLower = "012" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item012
        If TipoPercepcion.Trim.ToLower = "013" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item013
        If TipoPercepcion.Trim.ToLower = "014" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item014
        If TipoPercepcion.Trim.ToLower = "015" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item015
        If TipoPercepcion.Trim.ToLower = "019" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item019
        If TipoPercepcion.Trim.ToLower = "020" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item020
        If TipoPercepcion.Trim.ToLower = "021" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item021
        If TipoPercepcion.Trim.ToLower = "022" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item022
        If TipoPercepcion.Trim.ToLower = "023" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item023
        If TipoPercepcion.Trim.ToLower = "024" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item024
        If TipoPercepcion.Trim.ToLower = "025" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item025
        If TipoPercepcion.Trim.ToLower = "026" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item026
        If TipoPercepcion.Trim.ToLower = "027" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item027
        If TipoPercepcion.Trim.ToLower = "028" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item028
        If TipoPercepcion.Trim.ToLower = "029" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item029
        If TipoPercepcion.Trim.ToLower = "030" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item030
        If TipoPercepcion.Trim.ToLower = "031" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item031
        If TipoPercepcion.Trim.ToLower = "032" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item032
        If TipoPercepcion.Trim.ToLower = "033" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item033
        If TipoPercepcion.Trim.ToLower = "034" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item034
        If TipoPercepcion.Trim.ToLower = "035" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item035
        If TipoPercepcion.Trim.ToLower = "036" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item036
        If TipoPercepcion.Trim.ToLower = "037" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item037
        If TipoPercepcion.Trim.ToLower = "038" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item038
        If TipoPercepcion.Trim.ToLower = "039" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item039
        If TipoPercepcion.Trim.ToLower = "044" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item044
        If TipoPercepcion.Trim.ToLower = "045" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item045
        If TipoPercepcion.Trim.ToLower = "046" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item046
        If TipoPercepcion.Trim.ToLower = "047" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item047
        If TipoPercepcion.Trim.ToLower = "048" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item048
        If TipoPercepcion.Trim.ToLower = "049" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item049
        If TipoPercepcion.Trim.ToLower = "050" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item050
        If TipoPercepcion.Trim.ToLower = "051" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item051
        If TipoPercepcion.Trim.ToLower = "052" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item052
        If TipoPercepcion.Trim.ToLower = "053" Then nomina.Percepciones.Percepcion(Tam).TipoPercepcion = c_TipoPercepcion.Item053


        ' Once a severance or retirement line sets its Specified flag, later lines of other types
        ' leave it set, with the accumulated total.
        If TipoPercepcion.Trim.ToLower = "022" Or TipoPercepcion.Trim.ToLower = "023" Or TipoPercepcion.Trim.ToLower = "025" Then
            ' Codes 022, 023 and 025 add this call's TotalSeparacionIndemnizacion to the running
            ' severance total, which is rounded again after each sum.
            nomina.Percepciones.TotalSeparacionIndemnizacionSpecified = True
            nomina.Percepciones.TotalSeparacionIndemnizacion = FormatNumber(nomina.Percepciones.TotalSeparacionIndemnizacion + TotalSeparacionIndemnizacion, DecSoporteMoneda)
        End If
        If TipoPercepcion.Trim.ToLower = "039" Or TipoPercepcion.Trim.ToLower = "044" Then
            ' Codes 039 and 044 add this call's TotalJubilacionPensionRetiro to the running
            ' retirement total, which is rounded again after each sum.
            nomina.Percepciones.TotalJubilacionPensionRetiroSpecified = True
            nomina.Percepciones.TotalJubilacionPensionRetiro = FormatNumber(nomina.Percepciones.TotalJubilacionPensionRetiro + TotalJubilacionPensionRetiro, DecSoporteMoneda)
        End If
        ' Each 039 or 044 line replaces the whole retirement block, so only the last such line's
        ' detail remains, except that 039's single payment is the retirement total so far. 039
        ' fills the single-payment fields and 044 the installment fields.
        If TipoPercepcion.Trim.ToLower = "039" Then
            nomina.Percepciones.JubilacionPensionRetiro = New NominaPercepcionesJubilacionPensionRetiro
            nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicionSpecified = True
            ' This reads the running total after the block above has added this call's amount.
            ' Moving this block ahead of that one would leave the current line out of
            ' TotalUnaExhibicion.
            nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion = nomina.Percepciones.TotalJubilacionPensionRetiro
            nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable = FormatNumber(IngresoAcumulable, DecSoporteMoneda)
            nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable = FormatNumber(IngresoNoAcumulable, DecSoporteMoneda)
        End If

        If TipoPercepcion.Trim.ToLower = "044" Then
            nomina.Percepciones.JubilacionPensionRetiro = New NominaPercepcionesJubilacionPensionRetiro
            nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidadSpecified = True
            ' Unlike 039, the installment total is only this call's argument, not the running
            ' total. For example, two 044 calls of 300 and 200 leave TotalJubilacionPensionRetiro
            ' at 500 but TotalParcialidad at 200.
            nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad = FormatNumber(TotalJubilacionPensionRetiro, DecSoporteMoneda)
            nomina.Percepciones.JubilacionPensionRetiro.MontoDiarioSpecified = True
            nomina.Percepciones.JubilacionPensionRetiro.MontoDiario = FormatNumber(MontoDiario, DecSoporteMoneda)
            nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable = FormatNumber(IngresoAcumulable, DecSoporteMoneda)
            nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable = FormatNumber(IngresoNoAcumulable, DecSoporteMoneda)
        End If
        ' Only 023 and 025 create the severance detail block, replacing any earlier one. A 022
        ' line adds to the severance total but leaves this block as it was, so a payroll with only
        ' 022 lines has the total flagged but no detail block.
        If TipoPercepcion.Trim.ToLower = "023" Or TipoPercepcion.Trim.ToLower = "025" Then
            nomina.Percepciones.SeparacionIndemnizacion = New NominaPercepcionesSeparacionIndemnizacion
            nomina.Percepciones.SeparacionIndemnizacion.TotalPagado = FormatNumber(TotalPagado, DecSoporteMoneda)
            nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio = NumAniosServicio
            nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd = FormatNumber(UltimoSueldoMensOrd, DecSoporteMoneda)
            nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable = FormatNumber(IngresoAcumulable, DecSoporteMoneda)
            nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable = FormatNumber(IngresoNoAcumulable, DecSoporteMoneda)
        End If
        ' Exempt and taxed totals accumulate for every line, whatever its type, including codes
        ' that matched no enum value.
        nomina.Percepciones.TotalExento = FormatNumber(nomina.Percepciones.TotalExento + ImporteExento, DecSoporteMoneda)
        nomina.Percepciones.TotalGravado = FormatNumber(nomina.Percepciones.TotalGravado + ImporteGravado, DecSoporteMoneda)

        ' Both branches compute the same TotalSueldos: all exempt plus taxed amounts minus the
        ' retirement and severance totals. For example, a 001 line of 100 exempt and 900 taxed
        ' gives 1000. Adding a 023 line of 5000 taxed with TotalSeparacionIndemnizacion 5000
        ' raises the sum to 6000 and the severance total to 5000, so TotalSueldos stays 1000.
        If TipoPercepcion.Trim.ToLower = "022" Or TipoPercepcion.Trim.ToLower = "023" Or TipoPercepcion.Trim.ToLower = "025" Or TipoPercepcion.Trim.ToLower = "039" Or TipoPercepcion.Trim.ToLower = "044" Then
            nomina.Percepciones.TotalSueldosSpecified = True
            nomina.Percepciones.TotalSueldos = FormatNumber(nomina.Percepciones.TotalExento + nomina.Percepciones.TotalGravado - nomina.Percepciones.TotalJubilacionPensionRetiro - nomina.Percepciones.TotalSeparacionIndemnizacion, DecSoporteMoneda)
        Else
            nomina.Percepciones.TotalSueldosSpecified = True
            ' The retirement and severance totals that earlier lines added are subtracted here too.
            nomina.Percepciones.TotalSueldos = FormatNumber(nomina.Percepciones.TotalExento + nomina.Percepciones.TotalGravado - nomina.Percepciones.TotalJubilacionPensionRetiro - nomina.Percepciones.TotalSeparacionIndemnizacion, DecSoporteMoneda)
        End If


        ' The returned element sits at slot Tam, the last one in the array after this call.
        Return nomina.Percepciones.Percepcion(Tam)

    End Function

#End Region

End Class

' Appends one deduction record per call to the Deducciones section of the shared nomina object and
' adds its amount to one of two running totals on that section. Control runs straight through
' nominaDeduccion: create the section if needed, grow the Deduccion array by one, fill the new
' record, map the three-digit type code to a c_TipoDeduccion member, then update the matching
' total. All state lives in nomina.Deducciones, so successive calls pile up entries and totals,
' and nothing here clears or removes them. The Imports supports the XmlSerializer convention
' behind the Specified flags, which decide whether each total is written.
Imports System.Xml.Serialization
Partial Public Class CFDI40
    ''' <summary>
    ''' Expects the nomina field to be non-Nothing already, because it is dereferenced on the first
    ''' line. Clave, Concepto, Importe and TipoDeduccion feed the new record. The
    ''' TotalImpuestosRetenidos and TotalOtrasDeducciones arguments are not read; the section totals
    ''' come only from summing Importe over calls. A Nothing TipoDeduccion throws at the first Trim,
    ''' after the new record has been appended and filled with Clave, Concepto and Importe but
    ''' before either total is touched.
    ''' </summary>
    Public Sub nominaDeduccion(ByVal Clave As String, ByVal Concepto As String, ByVal Importe As Decimal, ByVal TipoDeduccion As String, ByVal TotalImpuestosRetenidos As Decimal, ByVal TotalOtrasDeducciones As Decimal)
        ' Creates the section lazily, so the first deduction for a nomina sets it up and later
        ' calls reuse the same object and its totals.
        If nomina.Deducciones Is Nothing Then nomina.Deducciones = New NominaDeducciones
        ' Holds both the current number of records and the index of the slot about to be added,
        ' since arrays here are zero-based.
        Dim Numdeduccion As Long

        ' An array that has never been allocated is Nothing rather than empty, so it is treated as
        ' a count of zero instead of calling Count on it.
        If nomina.Deducciones.Deduccion Is Nothing Then Numdeduccion = 0 Else Numdeduccion = nomina.Deducciones.Deduccion.Count
        ' ReDim takes an upper bound, not a length, so passing the old count adds exactly one
        ' slot. With two existing records, Numdeduccion is 2 and the array becomes indices 0 to 2.
        ' On the first call, 0 gives a one-element array. Preserve copies the existing records
        ' into the new array, which happens on every call.
        ReDim Preserve nomina.Deducciones.Deduccion(Numdeduccion)
        ' The slot added by ReDim holds Nothing, so the record object must be created before any
        ' of its fields can be set.
        nomina.Deducciones.Deduccion(Numdeduccion) = New NominaDeduccionesDeduccion
        ' Clave and Concepto both pass through Ad before being stored; Importe and the type code
        ' do not.
        nomina.Deducciones.Deduccion(Numdeduccion).Clave = Ad(Clave)
        nomina.Deducciones.Deduccion(Numdeduccion).Concepto = Ad(Concepto)
        ' FormatNumber rounds Importe to DecSoporteMoneda decimal places, so with 2 places an
        ' Importe of 150.456 is stored as 150.46.
        nomina.Deducciones.Deduccion(Numdeduccion).Importe = FormatNumber(Importe, DecSoporteMoneda)
        ' Each line trims the input and lowercases it, then compares it to an exact three-digit
        ' string with leading zeros. ToLower has no effect on digits, so in practice only
        ' surrounding spaces are forgiven: " 007 " matches Item007, but "7" or "07" matches
        ' nothing. The codes are distinct, so at most one line assigns. Every line is still
        ' evaluated, and the normalization is repeated each time. When nothing matches,
        ' TipoDeduccion keeps whatever value the new record was constructed with, and no error is
        ' raised.
        If TipoDeduccion.Trim.ToLower = "001" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item001
        If TipoDeduccion.Trim.ToLower = "002" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item002
        If TipoDeduccion.Trim.ToLower = "003" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item003
        If TipoDeduccion.Trim.ToLower = "004" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item004
        If TipoDeduccion.Trim.ToLower = "005" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item005
        If TipoDeduccion.Trim.ToLower = "006" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item006
        If TipoDeduccion.Trim.ToLower = "007" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item007
        If TipoDeduccion.Trim.ToLower = "008" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item008
        If TipoDeduccion.Trim.ToLower = "009" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item009
        If TipoDeduccion.Trim.ToLower = "010" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item010
        If TipoDeduccion.Trim.ToLower = "011" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item011
        If TipoDeduccion.Trim.ToLower = "012" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item012
        If TipoDeduccion.Trim.ToLower = "013" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item013
        If TipoDeduccion.Trim.ToLower = "014" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item014
        If TipoDeduccion.Trim.ToLower = "015" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item015
        If TipoDeduccion.Trim.ToLower = "016" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item016
        If TipoDeduccion.Trim.ToLower = "017" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item017
        If TipoDeduccion.Trim.ToLower = "018" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item018
        If TipoDeduccion.Trim.ToLower = "019" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item019
        If TipoDeduccion.Trim.ToLower = "020" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item020
        If TipoDeduccion.Trim.ToLower = "021" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item021
        If TipoDeduccion.Trim.ToLower = "022" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item022
        If TipoDeduccion.Trim.ToLower = "023" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item023
        If TipoDeduccion.Trim.ToLower = "024" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item024
        If TipoDeduccion.Trim.ToLower = "025" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item025
        If TipoDeduccion.Trim.ToLower = "026" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item026
        If TipoDeduccion.Trim.ToLower = "027" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item027
        If TipoDeduccion.Trim.ToLower = "028" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item028
        If TipoDeduccion.Trim.ToLower = "029" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item029
        If TipoDeduccion.Trim.ToLower = "030" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item030
        If TipoDeduccion.Trim.ToLower = "031" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item031
        If TipoDeduccion.Trim.ToLower = "032" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item032
        If TipoDeduccion.Trim.ToLower = "033" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item033
        If TipoDeduccion.Trim.ToLower = "034" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item034
        If TipoDeduccion.Trim.ToLower = "035" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item035
        If TipoDeduccion.Trim.ToLower = "036" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item036
        If TipoDeduccion.Trim.ToLower = "037" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item037
        If TipoDeduccion.Trim.ToLower = "038" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item038
        If TipoDeduccion.Trim.ToLower = "039" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item039
        If TipoDeduccion.Trim.ToLower = "040" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item040
        If TipoDeduccion.Trim.ToLower = "041" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item041
        If TipoDeduccion.Trim.ToLower = "042" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item042
        If TipoDeduccion.Trim.ToLower = "043" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item043
        If TipoDeduccion.Trim.ToLower = "044" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item044
        If TipoDeduccion.Trim.ToLower = "045" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item045
        If TipoDeduccion.Trim.ToLower = "046" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item046
        If TipoDeduccion.Trim.ToLower = "047" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item047
        If TipoDeduccion.Trim.ToLower = "048" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item048
        If TipoDeduccion.Trim.ToLower = "049" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item049
        ' The same pattern continues without gaps. Each code string maps to the enum member whose
        ' name carries the same three digits.
        If TipoDeduccion.Trim.ToLower = "050" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item050
        If TipoDeduccion.Trim.ToLower = "051" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item051
        If TipoDeduccion.Trim.ToLower = "052" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item052
        If TipoDeduccion.Trim.ToLower = "053" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item053
        If TipoDeduccion.Trim.ToLower = "054" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item054
        If TipoDeduccion.Trim.ToLower = "055" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item055
        If TipoDeduccion.Trim.ToLower = "056" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item056
        If TipoDeduccion.Trim.ToLower = "057" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item057
        If TipoDeduccion.Trim.ToLower = "058" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item058
        If TipoDeduccion.Trim.ToLower = "059" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item059
        If TipoDeduccion.Trim.ToLower = "060" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item060
        If TipoDeduccion.Trim.ToLower = "061" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item061
        If TipoDeduccion.Trim.ToLower = "062" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item062
        If TipoDeduccion.Trim.ToLower = "063" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item063
        If TipoDeduccion.Trim.ToLower = "064" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item064
        If TipoDeduccion.Trim.ToLower = "065" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item065
        If TipoDeduccion.Trim.ToLower = "066" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item066
        If TipoDeduccion.Trim.ToLower = "067" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item067
        If TipoDeduccion.Trim.ToLower = "068" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item068
        If TipoDeduccion.Trim.ToLower = "069" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item069
        If TipoDeduccion.Trim.ToLower = "070" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item070
        If TipoDeduccion.Trim.ToLower = "071" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item071
        If TipoDeduccion.Trim.ToLower = "072" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item072
        If TipoDeduccion.Trim.ToLower = "073" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item073
        If TipoDeduccion.Trim.ToLower = "074" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item074
        If TipoDeduccion.Trim.ToLower = "075" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item075
        If TipoDeduccion.Trim.ToLower = "076" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item076
        If TipoDeduccion.Trim.ToLower = "077" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item077
        If TipoDeduccion.Trim.ToLower = "078" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item078
        If TipoDeduccion.Trim.ToLower = "079" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item079
        If TipoDeduccion.Trim.ToLower = "080" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item080
        If TipoDeduccion.Trim.ToLower = "081" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item081
        If TipoDeduccion.Trim.ToLower = "082" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item082
        If TipoDeduccion.Trim.ToLower = "083" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item083
        If TipoDeduccion.Trim.ToLower = "084" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item084
        If TipoDeduccion.Trim.ToLower = "085" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item085
        If TipoDeduccion.Trim.ToLower = "086" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item086
        If TipoDeduccion.Trim.ToLower = "087" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item087
        If TipoDeduccion.Trim.ToLower = "088" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item088
        If TipoDeduccion.Trim.ToLower = "089" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item089
        If TipoDeduccion.Trim.ToLower = "090" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item090
        If TipoDeduccion.Trim.ToLower = "091" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item091
        If TipoDeduccion.Trim.ToLower = "092" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item092
        If TipoDeduccion.Trim.ToLower = "093" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item093
        If TipoDeduccion.Trim.ToLower = "094" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item094
        If TipoDeduccion.Trim.ToLower = "095" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item095
        If TipoDeduccion.Trim.ToLower = "096" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item096
        If TipoDeduccion.Trim.ToLower = "097" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item097
        If TipoDeduccion.Trim.ToLower = "098" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item098
        If TipoDeduccion.Trim.ToLower = "099" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item099
        ' Codes 100 to 107 follow the same naming. 107 is the highest code recognized, so "108"
        ' and above fall through to the constructor value described earlier.
        If TipoDeduccion.Trim.ToLower = "100" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item100
        If TipoDeduccion.Trim.ToLower = "101" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item101
        If TipoDeduccion.Trim.ToLower = "102" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item102
        If TipoDeduccion.Trim.ToLower = "103" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item103
        If TipoDeduccion.Trim.ToLower = "104" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item104
        If TipoDeduccion.Trim.ToLower = "105" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item105
        If TipoDeduccion.Trim.ToLower = "106" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item106
        ' This is the last mapping line. Below it, the same normalized string decides which
        ' running total receives Importe.
        If TipoDeduccion.Trim.ToLower = "107" Then nomina.Deducciones.Deduccion(Numdeduccion).TipoDeduccion = c_TipoDeduccion.Item107
        ' Only code "002" counts toward TotalImpuestosRetenidos. This check and the one below are
        ' exact opposites, so each call updates exactly one total.
        If TipoDeduccion.Trim.ToLower = "002" Then
            ' Under the XmlSerializer convention, the Specified flag controls whether
            ' TotalImpuestosRetenidos is serialized. Nothing here sets it back to False, so the
            ' total appears as soon as one "002" deduction has been added and is omitted while
            ' there are none.
            nomina.Deducciones.TotalImpuestosRetenidosSpecified = True
            ' The running total is re-rounded after each addition. With 2 decimal places, a first
            ' "002" call with 150.456 gives 150.46, and a second with 100 gives 250.46. The sum
            ' starts from whatever value the section held when it was created.
            nomina.Deducciones.TotalImpuestosRetenidos = FormatNumber(nomina.Deducciones.TotalImpuestosRetenidos + Importe, DecSoporteMoneda)
        End If
        ' This branch covers every code other than "002". That includes strings that matched no
        ' enum member above, so an unrecognized code still adds its amount to
        ' TotalOtrasDeducciones.
        If TipoDeduccion.Trim.ToLower <> "002" Then
            ' Works like the flag for retained taxes: TotalOtrasDeducciones is serialized once any
            ' non-"002" deduction has been added.
            nomina.Deducciones.TotalOtrasDeduccionesSpecified = True
            ' Accumulates and rounds the same way. With 2 decimal places, "001" with 20 followed
            ' by "004" with 80.004 leaves 100.00.
            nomina.Deducciones.TotalOtrasDeducciones = FormatNumber(nomina.Deducciones.TotalOtrasDeducciones + Importe, DecSoporteMoneda)

        End If

    End Sub

End Class

Imports Reportes
Imports System.Math
Imports System.Web.Services
Imports System.Data.Sql
Imports System.Data.SqlClient
Partial Public Class CFDI40

   ''' <summary>
   ''' Fills nomina.Receptor from the arguments. Each catalog code is matched as text against a
   ''' fixed list. A code that matches nothing leaves that property as it was, so a bad code fails
   ''' silently here instead of raising.
   ''' </summary>
   Public Sub nominaReceptor(ByVal curp As String,
                            ByVal NumSeguridadSocial As String,
                            ByVal FechaInicioRelLaboral As Date,
                            ByVal antiguedad As String,
                            ByVal tipocontrato As String,
                            ByVal sindicalizadoSpecified As Boolean,
                            ByVal sindicalizado As Boolean,
                            ByVal TipoJornadaSpecified As Boolean,
                            ByVal tipoJornada As String,
                            ByVal tipoRegimen As String,
                            ByVal numeroEmpleado As String,
                            ByVal departamento As String,
                            ByVal puesto As String,
                            ByVal RiesgoPuestoSpecified As Boolean,
                            ByVal riesgoPuesto As Integer,
                            ByVal periodicidadPago As String,
                            ByVal BancoSpecified As Boolean,
                            ByVal banco As String,
                            ByVal cuentaBancaria As String,
                            ByVal SalarioBaseCotAporSpecified As Boolean,
                            ByVal SalarioBaseCotApor As Double,
                            ByVal SalarioDiarioIntegradoSpecified As Boolean,
                            ByVal SalarioDiarioIntegrado As Double,
                            ByVal claveEntFed As String)
      ' Any exception goes back to the caller. Fields assigned before the failing line keep their
      ' new values and later ones keep their old values. For example, passing Nothing for
      ' tipocontrato throws on ToLower, so everything from TipoContrato onward is left untouched.
      Try
         ' The existing Receptor is reused when present, so a second call overwrites it field by
         ' field. Any property whose code does not match keeps the value from the earlier call.
         If nomina.Receptor Is Nothing Then
            ' nomina itself has to exist before this call. If it is Nothing, reading
            ' nomina.Receptor throws a NullReferenceException, which the Catch rethrows before any
            ' field is written. A newly created NominaReceptor starts with every property at its
            ' type's default, and on a first call those defaults are what an unmatched code or a
            ' skipped block leaves behind.
            nomina.Receptor = New NominaReceptor
         End If

         ' Ad, ad and AD all name the same member, because Visual Basic identifiers are not
         ' case-sensitive. The value stored for Curp is whatever that call returns, and this
         ' method applies no length or format check of its own to the text.
         nomina.Receptor.Curp = Ad(curp)
         ' NumSeguridadSocial has no Specified flag in this method. It is assigned on every call
         ' that gets this far, including when the caller passes an empty string, so whatever Ad
         ' returns replaces any value from an earlier call.
         nomina.Receptor.NumSeguridadSocial = Ad(NumSeguridadSocial)

         ' The start date is always marked as present, whatever value was passed in.
         nomina.Receptor.FechaInicioRelLaboralSpecified = True
         ' The same Ad member is called here with a Date rather than a String. Date is a value
         ' type, so a caller passing Nothing gets Date's default, midnight on 1 January of year 1,
         ' which is still stored and flagged as present.
         nomina.Receptor.FechaInicioRelLaboral = ad(FechaInicioRelLaboral)
         ' Antigüedad arrives as ready-made text and is not computed from FechaInicioRelLaboral
         ' here. The method therefore does nothing to keep the two consistent; if they must agree,
         ' the caller has to make them agree.
         nomina.Receptor.Antigüedad = Ad(antiguedad)

         ' Codes are trimmed before matching, so " 01 " matches but "1" does not, because the
         ' leading zero is required. ToLower has no effect on digits. No Specified flag is set for
         ' TipoContrato, and an unknown code leaves the previous or default value in place.
         If tipocontrato.ToLower.Trim = "01" Then nomina.Receptor.TipoContrato = c_TipoContrato.Item01
         ' The chain has no ElseIf, so each line runs on every call and repeats ToLower and Trim.
         ' Because all the codes are different, at most one line can assign. A Nothing
         ' tipocontrato has already thrown on the first comparison before this line is reached.
         If tipocontrato.ToLower.Trim = "02" Then nomina.Receptor.TipoContrato = c_TipoContrato.Item02
         If tipocontrato.ToLower.Trim = "03" Then nomina.Receptor.TipoContrato = c_TipoContrato.Item03
         If tipocontrato.ToLower.Trim = "04" Then nomina.Receptor.TipoContrato = c_TipoContrato.Item04
         If tipocontrato.ToLower.Trim = "05" Then nomina.Receptor.TipoContrato = c_TipoContrato.Item05
         If tipocontrato.ToLower.Trim = "06" Then nomina.Receptor.TipoContrato = c_TipoContrato.Item06
         If tipocontrato.ToLower.Trim = "07" Then nomina.Receptor.TipoContrato = c_TipoContrato.Item07
         If tipocontrato.ToLower.Trim = "08" Then nomina.Receptor.TipoContrato = c_TipoContrato.Item08
         If tipocontrato.ToLower.Trim = "09" Then nomina.Receptor.TipoContrato = c_TipoContrato.Item09
         If tipocontrato.ToLower.Trim = "10" Then nomina.Receptor.TipoContrato = c_TipoContrato.Item10
         ' The recognised codes are 01 to 10 and 99. A code such as "11" or "00" passes through
         ' all eleven tests without assigning, and execution simply continues to the union flag
         ' below.
         If tipocontrato.ToLower.Trim = "99" Then nomina.Receptor.TipoContrato = c_TipoContrato.Item99

         ' The Specified flag decides whether the value is emitted. When the flag is False,
         ' Sindicalizado itself is not reset and keeps whatever it held.
         If sindicalizadoSpecified = True Then
            ' The Boolean argument maps straight onto the two members: True gives Sí and False
            ' gives No. Unlike the text codes, there is no unmatched case here, so Sindicalizado
            ' is always written whenever the flag is on.
            nomina.Receptor.SindicalizadoSpecified = True
            If sindicalizado Then nomina.Receptor.Sindicalizado = NominaReceptorSindicalizado.Sí Else nomina.Receptor.Sindicalizado = NominaReceptorSindicalizado.No
         Else
            ' Setting the flag to False matters when Receptor is reused. Without it, an earlier
            ' call that set SindicalizadoSpecified to True would still leave its old union value
            ' marked for output.
            nomina.Receptor.SindicalizadoSpecified = False
         End If

         ' The flag is set to True before the code is matched. An unknown tipoJornada therefore
         ' still marks the element as present, carrying the property's earlier or default value.
         If TipoJornadaSpecified = True Then
            ' tipoJornada is read only when this flag is True. With TipoJornadaSpecified False the
            ' text is never touched, so Nothing does not throw there. With the flag True, Nothing
            ' throws on ToLower, every assignment after this block is skipped, and the flag has
            ' already been set to True.
            nomina.Receptor.TipoJornadaSpecified = True
            If tipoJornada.ToLower.Trim = "01" Then nomina.Receptor.TipoJornada = c_TipoJornada.Item01
            If tipoJornada.ToLower.Trim = "02" Then nomina.Receptor.TipoJornada = c_TipoJornada.Item02
            If tipoJornada.ToLower.Trim = "03" Then nomina.Receptor.TipoJornada = c_TipoJornada.Item03
            If tipoJornada.ToLower.Trim = "04" Then nomina.Receptor.TipoJornada = c_TipoJornada.Item04
            If tipoJornada.ToLower.Trim = "05" Then nomina.Receptor.TipoJornada = c_TipoJornada.Item05
            If tipoJornada.ToLower.Trim = "06" Then nomina.Receptor.TipoJornada = c_TipoJornada.Item06
            If tipoJornada.ToLower.Trim = "07" Then nomina.Receptor.TipoJornada = c_TipoJornada.Item07
            If tipoJornada.ToLower.Trim = "08" Then nomina.Receptor.TipoJornada = c_TipoJornada.Item08
            ' The accepted codes are 01 to 08 and 99, so "09" and "10", which the contract and
            ' periodicity lists accept, do not match here. For example, tipoJornada "09" with the
            ' flag True ends with TipoJornadaSpecified True and TipoJornada unchanged.
            If tipoJornada.ToLower.Trim = "99" Then nomina.Receptor.TipoJornada = c_TipoJornada.Item99
         Else
            ' This also turns off a jornada flag left True by an earlier call on the same
            ' Receptor. The stored TipoJornada value itself stays as it was.
            nomina.Receptor.TipoJornadaSpecified = False
         End If

         ' Unlike the other codes, tipoRegimen is matched exactly, without Trim, so " 02" goes to
         ' Case Else. Every unknown or blank code becomes Item02. VB string comparison treats
         ' Nothing as an empty string, so Nothing also gives Item02 and does not throw.
         Select Case tipoRegimen
            ' Select Case stops at the first matching Case, so exactly one assignment runs per
            ' call, unlike the If chains. "01" is not listed and falls to Case Else. Likewise "3"
            ' without its leading zero becomes Item02 rather than Item03.
            Case "02" : nomina.Receptor.TipoRegimen = c_TipoRegimen.Item02
            Case "03" : nomina.Receptor.TipoRegimen = c_TipoRegimen.Item03
            Case "04" : nomina.Receptor.TipoRegimen = c_TipoRegimen.Item04
            Case "05" : nomina.Receptor.TipoRegimen = c_TipoRegimen.Item05
            Case "06" : nomina.Receptor.TipoRegimen = c_TipoRegimen.Item06
            Case "07" : nomina.Receptor.TipoRegimen = c_TipoRegimen.Item07
            Case "08" : nomina.Receptor.TipoRegimen = c_TipoRegimen.Item08
            Case "09" : nomina.Receptor.TipoRegimen = c_TipoRegimen.Item09
            Case "10" : nomina.Receptor.TipoRegimen = c_TipoRegimen.Item10
            Case "11" : nomina.Receptor.TipoRegimen = c_TipoRegimen.Item11
            Case "12" : nomina.Receptor.TipoRegimen = c_TipoRegimen.Item12
            Case "13" : nomina.Receptor.TipoRegimen = c_TipoRegimen.Item13
            ' "99" is also matched exactly here. "99 " with a trailing space, which the If chains
            ' would accept after Trim, becomes Item02 in this block.
            Case "99" : nomina.Receptor.TipoRegimen = c_TipoRegimen.Item99
            ' Because of this default branch, TipoRegimen is overwritten on every call that
            ' reaches it. Unlike the contract, jornada, periodicity, bank and state codes, it
            ' never keeps a value from an earlier call.
            Case Else : nomina.Receptor.TipoRegimen = c_TipoRegimen.Item02
         End Select

         ' Like Curp, these three fields have no Specified flag here and are written whenever
         ' execution reaches them. Passing an empty departamento on a second call therefore
         ' replaces the value from the first with whatever Ad returns for it.
         nomina.Receptor.NumEmpleado = Ad(numeroEmpleado)
         nomina.Receptor.Departamento = Ad(departamento)
         nomina.Receptor.Puesto = Ad(puesto)

         ' The risk level is an Integer, and only 1 to 5 and 99 are recognised. Other numbers,
         ' such as 0 or 6, leave RiesgoPuestoSpecified True with the earlier or default value.
         If RiesgoPuestoSpecified = True Then
            ' riesgoPuesto is an Integer, so this block cannot throw: the comparisons are numeric,
            ' with no Trim or ToLower. For example, riesgoPuesto 3 with the flag True sets Item3,
            ' while 3 with the flag False assigns no risk and only turns the flag off.
            nomina.Receptor.RiesgoPuestoSpecified = True
            If riesgoPuesto = 1 Then nomina.Receptor.RiesgoPuesto = c_RiesgoPuesto.Item1
            If riesgoPuesto = 2 Then nomina.Receptor.RiesgoPuesto = c_RiesgoPuesto.Item2
            If riesgoPuesto = 3 Then nomina.Receptor.RiesgoPuesto = c_RiesgoPuesto.Item3
            If riesgoPuesto = 4 Then nomina.Receptor.RiesgoPuesto = c_RiesgoPuesto.Item4
            If riesgoPuesto = 5 Then nomina.Receptor.RiesgoPuesto = c_RiesgoPuesto.Item5
            ' 99 is tested as the number 99, not the text "99", so a caller holding the code as
            ' text has to convert it first. "05" converted to Integer becomes 5 and matches Item5.
            If riesgoPuesto = 99 Then nomina.Receptor.RiesgoPuesto = c_RiesgoPuesto.Item99
         Else
            nomina.Receptor.RiesgoPuestoSpecified = False
         End If

         ' There is no Specified flag here, and an unknown periodicity leaves the previous or
         ' default value. Nothing for periodicidadPago throws on Trim and skips every field after
         ' this point.
         If periodicidadPago.Trim.ToLower = "01" Then nomina.Receptor.PeriodicidadPago = c_PeriodicidadPago.Item01
         ' Here Trim runs before ToLower, the reverse of the contract and jornada chains; for
         ' these digit codes the result is the same. The list covers 01 to 10 and 99, so "09"
         ' matches here even though the jornada list rejects it.
         If periodicidadPago.Trim.ToLower = "02" Then nomina.Receptor.PeriodicidadPago = c_PeriodicidadPago.Item02
         If periodicidadPago.Trim.ToLower = "03" Then nomina.Receptor.PeriodicidadPago = c_PeriodicidadPago.Item03
         If periodicidadPago.Trim.ToLower = "04" Then nomina.Receptor.PeriodicidadPago = c_PeriodicidadPago.Item04
         If periodicidadPago.Trim.ToLower = "05" Then nomina.Receptor.PeriodicidadPago = c_PeriodicidadPago.Item05
         If periodicidadPago.Trim.ToLower = "06" Then nomina.Receptor.PeriodicidadPago = c_PeriodicidadPago.Item06
         If periodicidadPago.Trim.ToLower = "07" Then nomina.Receptor.PeriodicidadPago = c_PeriodicidadPago.Item07
         If periodicidadPago.Trim.ToLower = "08" Then nomina.Receptor.PeriodicidadPago = c_PeriodicidadPago.Item08
         If periodicidadPago.Trim.ToLower = "09" Then nomina.Receptor.PeriodicidadPago = c_PeriodicidadPago.Item09
         If periodicidadPago.Trim.ToLower = "10" Then nomina.Receptor.PeriodicidadPago = c_PeriodicidadPago.Item10
         ' Trim removes white space at both ends, including tabs, so "04" followed by a tab still
         ' maps to Item04. An embedded space, as in "0 4", is not removed and matches nothing.
         If periodicidadPago.Trim.ToLower = "99" Then nomina.Receptor.PeriodicidadPago = c_PeriodicidadPago.Item99

         ' Bank codes must be three digits with leading zeros: "002" matches but "2" does not. As
         ' with the other flags, BancoSpecified is True before matching, so an unlisted code keeps
         ' the earlier or default bank. When BancoSpecified is True and banco is Nothing, Trim
         ' throws and the remaining fields are skipped.
         If BancoSpecified = True Then
            ' banco is read only when the flag is True, so a caller with no bank can pass Nothing
            ' together with BancoSpecified False without an exception. The chain holds 106 codes,
            ' each compared as text after Trim and ToLower. Every line runs on each call, and
            ' because the codes are distinct, at most one assigns.
            nomina.Receptor.BancoSpecified = True
            If banco.Trim.ToLower = "002" Then nomina.Receptor.Banco = c_Banco.Item002
            If banco.Trim.ToLower = "006" Then nomina.Receptor.Banco = c_Banco.Item006
            If banco.Trim.ToLower = "009" Then nomina.Receptor.Banco = c_Banco.Item009
            If banco.Trim.ToLower = "012" Then nomina.Receptor.Banco = c_Banco.Item012
            If banco.Trim.ToLower = "014" Then nomina.Receptor.Banco = c_Banco.Item014
            If banco.Trim.ToLower = "019" Then nomina.Receptor.Banco = c_Banco.Item019
            If banco.Trim.ToLower = "021" Then nomina.Receptor.Banco = c_Banco.Item021
            If banco.Trim.ToLower = "030" Then nomina.Receptor.Banco = c_Banco.Item030
            If banco.Trim.ToLower = "032" Then nomina.Receptor.Banco = c_Banco.Item032
            If banco.Trim.ToLower = "036" Then nomina.Receptor.Banco = c_Banco.Item036
            If banco.Trim.ToLower = "037" Then nomina.Receptor.Banco = c_Banco.Item037
            If banco.Trim.ToLower = "042" Then nomina.Receptor.Banco = c_Banco.Item042
            If banco.Trim.ToLower = "044" Then nomina.Receptor.Banco = c_Banco.Item044
            If banco.Trim.ToLower = "058" Then nomina.Receptor.Banco = c_Banco.Item058
            If banco.Trim.ToLower = "059" Then nomina.Receptor.Banco = c_Banco.Item059
            If banco.Trim.ToLower = "060" Then nomina.Receptor.Banco = c_Banco.Item060
            If banco.Trim.ToLower = "062" Then nomina.Receptor.Banco = c_Banco.Item062
            If banco.Trim.ToLower = "072" Then nomina.Receptor.Banco = c_Banco.Item072
            If banco.Trim.ToLower = "102" Then nomina.Receptor.Banco = c_Banco.Item102
            If banco.Trim.ToLower = "103" Then nomina.Receptor.Banco = c_Banco.Item103
            If banco.Trim.ToLower = "106" Then nomina.Receptor.Banco = c_Banco.Item106
            If banco.Trim.ToLower = "108" Then nomina.Receptor.Banco = c_Banco.Item108
            If banco.Trim.ToLower = "110" Then nomina.Receptor.Banco = c_Banco.Item110
            If banco.Trim.ToLower = "112" Then nomina.Receptor.Banco = c_Banco.Item112
            If banco.Trim.ToLower = "113" Then nomina.Receptor.Banco = c_Banco.Item113
            If banco.Trim.ToLower = "116" Then nomina.Receptor.Banco = c_Banco.Item116
            If banco.Trim.ToLower = "124" Then nomina.Receptor.Banco = c_Banco.Item124
            If banco.Trim.ToLower = "126" Then nomina.Receptor.Banco = c_Banco.Item126
            If banco.Trim.ToLower = "127" Then nomina.Receptor.Banco = c_Banco.Item127
            If banco.Trim.ToLower = "128" Then nomina.Receptor.Banco = c_Banco.Item128
            If banco.Trim.ToLower = "129" Then nomina.Receptor.Banco = c_Banco.Item129
            If banco.Trim.ToLower = "130" Then nomina.Receptor.Banco = c_Banco.Item130
            If banco.Trim.ToLower = "131" Then nomina.Receptor.Banco = c_Banco.Item131
            If banco.Trim.ToLower = "132" Then nomina.Receptor.Banco = c_Banco.Item132
            If banco.Trim.ToLower = "133" Then nomina.Receptor.Banco = c_Banco.Item133
            If banco.Trim.ToLower = "134" Then nomina.Receptor.Banco = c_Banco.Item134
            If banco.Trim.ToLower = "135" Then nomina.Receptor.Banco = c_Banco.Item135
            If banco.Trim.ToLower = "136" Then nomina.Receptor.Banco = c_Banco.Item136
            If banco.Trim.ToLower = "137" Then nomina.Receptor.Banco = c_Banco.Item137
            If banco.Trim.ToLower = "138" Then nomina.Receptor.Banco = c_Banco.Item138
            If banco.Trim.ToLower = "139" Then nomina.Receptor.Banco = c_Banco.Item139
            If banco.Trim.ToLower = "140" Then nomina.Receptor.Banco = c_Banco.Item140
            If banco.Trim.ToLower = "141" Then nomina.Receptor.Banco = c_Banco.Item141
            If banco.Trim.ToLower = "143" Then nomina.Receptor.Banco = c_Banco.Item143
            If banco.Trim.ToLower = "145" Then nomina.Receptor.Banco = c_Banco.Item145
            If banco.Trim.ToLower = "147" Then nomina.Receptor.Banco = c_Banco.Item147
            If banco.Trim.ToLower = "148" Then nomina.Receptor.Banco = c_Banco.Item148
            If banco.Trim.ToLower = "149" Then nomina.Receptor.Banco = c_Banco.Item149
            If banco.Trim.ToLower = "150" Then nomina.Receptor.Banco = c_Banco.Item150
            If banco.Trim.ToLower = "151" Then nomina.Receptor.Banco = c_Banco.Item151
            If banco.Trim.ToLower = "152" Then nomina.Receptor.Banco = c_Banco.Item152
            If banco.Trim.ToLower = "153" Then nomina.Receptor.Banco = c_Banco.Item153
            If banco.Trim.ToLower = "154" Then nomina.Receptor.Banco = c_Banco.Item154
            If banco.Trim.ToLower = "155" Then nomina.Receptor.Banco = c_Banco.Item155
            If banco.Trim.ToLower = "156" Then nomina.Receptor.Banco = c_Banco.Item156
            If banco.Trim.ToLower = "157" Then nomina.Receptor.Banco = c_Banco.Item157
            If banco.Trim.ToLower = "158" Then nomina.Receptor.Banco = c_Banco.Item158
            If banco.Trim.ToLower = "159" Then nomina.Receptor.Banco = c_Banco.Item159
            If banco.Trim.ToLower = "160" Then nomina.Receptor.Banco = c_Banco.Item160
            If banco.Trim.ToLower = "166" Then nomina.Receptor.Banco = c_Banco.Item166
            If banco.Trim.ToLower = "168" Then nomina.Receptor.Banco = c_Banco.Item168
            ' The list jumps from 168 to 600, so a three-digit code between them, such as "500",
            ' matches no line.
            If banco.Trim.ToLower = "600" Then nomina.Receptor.Banco = c_Banco.Item600
            If banco.Trim.ToLower = "601" Then nomina.Receptor.Banco = c_Banco.Item601
            If banco.Trim.ToLower = "602" Then nomina.Receptor.Banco = c_Banco.Item602
            If banco.Trim.ToLower = "605" Then nomina.Receptor.Banco = c_Banco.Item605
            If banco.Trim.ToLower = "606" Then nomina.Receptor.Banco = c_Banco.Item606
            If banco.Trim.ToLower = "607" Then nomina.Receptor.Banco = c_Banco.Item607
            If banco.Trim.ToLower = "608" Then nomina.Receptor.Banco = c_Banco.Item608
            If banco.Trim.ToLower = "610" Then nomina.Receptor.Banco = c_Banco.Item610
            If banco.Trim.ToLower = "614" Then nomina.Receptor.Banco = c_Banco.Item614
            If banco.Trim.ToLower = "615" Then nomina.Receptor.Banco = c_Banco.Item615
            If banco.Trim.ToLower = "616" Then nomina.Receptor.Banco = c_Banco.Item616
            If banco.Trim.ToLower = "617" Then nomina.Receptor.Banco = c_Banco.Item617
            If banco.Trim.ToLower = "618" Then nomina.Receptor.Banco = c_Banco.Item618
            If banco.Trim.ToLower = "619" Then nomina.Receptor.Banco = c_Banco.Item619
            If banco.Trim.ToLower = "620" Then nomina.Receptor.Banco = c_Banco.Item620
            If banco.Trim.ToLower = "621" Then nomina.Receptor.Banco = c_Banco.Item621
            If banco.Trim.ToLower = "622" Then nomina.Receptor.Banco = c_Banco.Item622
            If banco.Trim.ToLower = "623" Then nomina.Receptor.Banco = c_Banco.Item623
            If banco.Trim.ToLower = "626" Then nomina.Receptor.Banco = c_Banco.Item626
            If banco.Trim.ToLower = "627" Then nomina.Receptor.Banco = c_Banco.Item627
            If banco.Trim.ToLower = "628" Then nomina.Receptor.Banco = c_Banco.Item628
            If banco.Trim.ToLower = "629" Then nomina.Receptor.Banco = c_Banco.Item629
            If banco.Trim.ToLower = "630" Then nomina.Receptor.Banco = c_Banco.Item630
            If banco.Trim.ToLower = "631" Then nomina.Receptor.Banco = c_Banco.Item631
            If banco.Trim.ToLower = "632" Then nomina.Receptor.Banco = c_Banco.Item632
            If banco.Trim.ToLower = "633" Then nomina.Receptor.Banco = c_Banco.Item633
            If banco.Trim.ToLower = "634" Then nomina.Receptor.Banco = c_Banco.Item634
            If banco.Trim.ToLower = "636" Then nomina.Receptor.Banco = c_Banco.Item636
            If banco.Trim.ToLower = "637" Then nomina.Receptor.Banco = c_Banco.Item637
            If banco.Trim.ToLower = "638" Then nomina.Receptor.Banco = c_Banco.Item638
            If banco.Trim.ToLower = "640" Then nomina.Receptor.Banco = c_Banco.Item640
            If banco.Trim.ToLower = "642" Then nomina.Receptor.Banco = c_Banco.Item642
            If banco.Trim.ToLower = "646" Then nomina.Receptor.Banco = c_Banco.Item646
            If banco.Trim.ToLower = "647" Then nomina.Receptor.Banco = c_Banco.Item647
            If banco.Trim.ToLower = "648" Then nomina.Receptor.Banco = c_Banco.Item648
            If banco.Trim.ToLower = "649" Then nomina.Receptor.Banco = c_Banco.Item649
            If banco.Trim.ToLower = "651" Then nomina.Receptor.Banco = c_Banco.Item651
            If banco.Trim.ToLower = "652" Then nomina.Receptor.Banco = c_Banco.Item652
            If banco.Trim.ToLower = "653" Then nomina.Receptor.Banco = c_Banco.Item653
            If banco.Trim.ToLower = "655" Then nomina.Receptor.Banco = c_Banco.Item655
            If banco.Trim.ToLower = "656" Then nomina.Receptor.Banco = c_Banco.Item656
            If banco.Trim.ToLower = "659" Then nomina.Receptor.Banco = c_Banco.Item659
            If banco.Trim.ToLower = "670" Then nomina.Receptor.Banco = c_Banco.Item670
            If banco.Trim.ToLower = "901" Then nomina.Receptor.Banco = c_Banco.Item901
            If banco.Trim.ToLower = "902" Then nomina.Receptor.Banco = c_Banco.Item902
         Else
            ' Turning the flag off does not clear Banco. A bank stored by an earlier call remains
            ' in the object, only unflagged.
            nomina.Receptor.BancoSpecified = False
         End If

         ' The account is copied whether or not a bank was given.
         nomina.Receptor.CuentaBancaria = AD(cuentaBancaria)

         ' FormatNumber rounds to DecSoporteMoneda decimals and returns text, which is then
         ' converted back to the property's type. If DecSoporteMoneda is 2, for example, 1234.5678
         ' becomes "1,234.57" and then 1234.57. Both the formatting and the conversion back use
         ' the current culture's separators.
         If SalarioBaseCotAporSpecified Then
            ' Each flag is set before FormatNumber runs. If formatting or the conversion back were
            ' to throw, the exception would leave this flag True over the earlier value of the
            ' salary.
            nomina.Receptor.SalarioBaseCotAporSpecified = True
            ' The Double argument is never stored as it is; it always passes through FormatNumber
            ' first. With DecSoporteMoneda 0, 1234.5678 becomes "1,235" and is stored as 1235, so
            ' the number of decimals kept depends entirely on that member.
            nomina.Receptor.SalarioBaseCotApor = FormatNumber(SalarioBaseCotApor, DecSoporteMoneda)
         Else
            ' When the flag is False, the SalarioBaseCotApor argument is ignored, so any number
            ' passed, including 0, has no effect. A value stored by an earlier call stays in the
            ' object behind a False flag.
            nomina.Receptor.SalarioBaseCotAporSpecified = False
         End If

         ' Same rounding through formatted text as SalarioBaseCotApor above, under the same
         ' culture dependence.
         If SalarioDiarioIntegradoSpecified Then
            nomina.Receptor.SalarioDiarioIntegradoSpecified = True
            ' With DecSoporteMoneda 2, an integrated daily salary of 345.678 becomes "345.68" and
            ' is stored as 345.68. A value of 0.004 becomes "0.00" and is stored as 0, yet the
            ' flag stays True, so a zero can be flagged as present.
            nomina.Receptor.SalarioDiarioIntegrado = FormatNumber(SalarioDiarioIntegrado, DecSoporteMoneda)
         Else
            nomina.Receptor.SalarioDiarioIntegradoSpecified = False
         End If
         ' State codes are trimmed and lower-cased before matching, so "AGU", " agu" and "Agu" all
         ' map to AGU. Mexican codes have three letters. The US and Canadian codes below have two
         ' letters and do not overlap one another, so at most one line matches. Nothing for
         ' claveEntFed throws on Trim, and an unknown code leaves ClaveEntFed unchanged.
         If claveEntFed.Trim.ToLower = "agu" Then nomina.Receptor.ClaveEntFed = c_Estado.AGU
         ' The Mexican entries are tested first, then the US ones, then the Canadian ones. The
         ' order has no effect on the result, because no code appears twice. A three-letter input
         ' such as "bcn" can never equal the two-letter "bc", and after Trim "col " becomes "col",
         ' which maps to COL rather than the two-letter CO.
         If claveEntFed.Trim.ToLower = "bcn" Then nomina.Receptor.ClaveEntFed = c_Estado.BCN
         If claveEntFed.Trim.ToLower = "bcs" Then nomina.Receptor.ClaveEntFed = c_Estado.BCS
         If claveEntFed.Trim.ToLower = "cam" Then nomina.Receptor.ClaveEntFed = c_Estado.CAM
         If claveEntFed.Trim.ToLower = "chp" Then nomina.Receptor.ClaveEntFed = c_Estado.CHP
         If claveEntFed.Trim.ToLower = "chh" Then nomina.Receptor.ClaveEntFed = c_Estado.CHH
         If claveEntFed.Trim.ToLower = "coa" Then nomina.Receptor.ClaveEntFed = c_Estado.COA
         If claveEntFed.Trim.ToLower = "col" Then nomina.Receptor.ClaveEntFed = c_Estado.COL
         If claveEntFed.Trim.ToLower = "dif" Then nomina.Receptor.ClaveEntFed = c_Estado.DIF
         If claveEntFed.Trim.ToLower = "dur" Then nomina.Receptor.ClaveEntFed = c_Estado.DUR
         If claveEntFed.Trim.ToLower = "gua" Then nomina.Receptor.ClaveEntFed = c_Estado.GUA
         If claveEntFed.Trim.ToLower = "gro" Then nomina.Receptor.ClaveEntFed = c_Estado.GRO
         If claveEntFed.Trim.ToLower = "hid" Then nomina.Receptor.ClaveEntFed = c_Estado.HID
         If claveEntFed.Trim.ToLower = "jal" Then nomina.Receptor.ClaveEntFed = c_Estado.JAL
         ' "mex" maps to MEX, while "ME" in any case maps to the US member ME further down,
         ' because the lengths differ.
         If claveEntFed.Trim.ToLower = "mex" Then nomina.Receptor.ClaveEntFed = c_Estado.MEX
         If claveEntFed.Trim.ToLower = "mic" Then nomina.Receptor.ClaveEntFed = c_Estado.MIC
         If claveEntFed.Trim.ToLower = "mor" Then nomina.Receptor.ClaveEntFed = c_Estado.MOR
         If claveEntFed.Trim.ToLower = "nay" Then nomina.Receptor.ClaveEntFed = c_Estado.NAY
         If claveEntFed.Trim.ToLower = "nle" Then nomina.Receptor.ClaveEntFed = c_Estado.NLE
         If claveEntFed.Trim.ToLower = "oax" Then nomina.Receptor.ClaveEntFed = c_Estado.OAX
         If claveEntFed.Trim.ToLower = "pue" Then nomina.Receptor.ClaveEntFed = c_Estado.PUE
         If claveEntFed.Trim.ToLower = "que" Then nomina.Receptor.ClaveEntFed = c_Estado.QUE
         If claveEntFed.Trim.ToLower = "roo" Then nomina.Receptor.ClaveEntFed = c_Estado.ROO
         If claveEntFed.Trim.ToLower = "slp" Then nomina.Receptor.ClaveEntFed = c_Estado.SLP
         If claveEntFed.Trim.ToLower = "sin" Then nomina.Receptor.ClaveEntFed = c_Estado.SIN
         If claveEntFed.Trim.ToLower = "son" Then nomina.Receptor.ClaveEntFed = c_Estado.SON
         If claveEntFed.Trim.ToLower = "tab" Then nomina.Receptor.ClaveEntFed = c_Estado.TAB
         If claveEntFed.Trim.ToLower = "tam" Then nomina.Receptor.ClaveEntFed = c_Estado.TAM
         If claveEntFed.Trim.ToLower = "tla" Then nomina.Receptor.ClaveEntFed = c_Estado.TLA
         If claveEntFed.Trim.ToLower = "ver" Then nomina.Receptor.ClaveEntFed = c_Estado.VER
         If claveEntFed.Trim.ToLower = "yuc" Then nomina.Receptor.ClaveEntFed = c_Estado.YUC
         ' These 32 three-letter codes are the only ones accepted on the Mexican side. Any other
         ' three-letter input also passes through every two-letter test below without matching, so
         ' ClaveEntFed keeps its earlier value.
         If claveEntFed.Trim.ToLower = "zac" Then nomina.Receptor.ClaveEntFed = c_Estado.ZAC

         ' USA States
         If claveEntFed.Trim.ToLower = "al" Then nomina.Receptor.ClaveEntFed = c_Estado.AL
         If claveEntFed.Trim.ToLower = "ak" Then nomina.Receptor.ClaveEntFed = c_Estado.AK
         If claveEntFed.Trim.ToLower = "az" Then nomina.Receptor.ClaveEntFed = c_Estado.AZ
         If claveEntFed.Trim.ToLower = "ar" Then nomina.Receptor.ClaveEntFed = c_Estado.AR
         If claveEntFed.Trim.ToLower = "ca" Then nomina.Receptor.ClaveEntFed = c_Estado.CA
         If claveEntFed.Trim.ToLower = "nc" Then nomina.Receptor.ClaveEntFed = c_Estado.NC
         If claveEntFed.Trim.ToLower = "sc" Then nomina.Receptor.ClaveEntFed = c_Estado.SC
         If claveEntFed.Trim.ToLower = "co" Then nomina.Receptor.ClaveEntFed = c_Estado.CO
         If claveEntFed.Trim.ToLower = "ct" Then nomina.Receptor.ClaveEntFed = c_Estado.CT
         If claveEntFed.Trim.ToLower = "nd" Then nomina.Receptor.ClaveEntFed = c_Estado.ND
         If claveEntFed.Trim.ToLower = "sd" Then nomina.Receptor.ClaveEntFed = c_Estado.SD
         If claveEntFed.Trim.ToLower = "de" Then nomina.Receptor.ClaveEntFed = c_Estado.DE
         If claveEntFed.Trim.ToLower = "fl" Then nomina.Receptor.ClaveEntFed = c_Estado.FL
         If claveEntFed.Trim.ToLower = "ga" Then nomina.Receptor.ClaveEntFed = c_Estado.GA
         If claveEntFed.Trim.ToLower = "hi" Then nomina.Receptor.ClaveEntFed = c_Estado.HI
         If claveEntFed.Trim.ToLower = "id" Then nomina.Receptor.ClaveEntFed = c_Estado.ID
         If claveEntFed.Trim.ToLower = "il" Then nomina.Receptor.ClaveEntFed = c_Estado.IL
         ' "in" is matched here and "un" in the Canadian block. Both have two letters but differ,
         ' so "IN" maps to the US member IN and "UN" to UN, never to each other.
         If claveEntFed.Trim.ToLower = "in" Then nomina.Receptor.ClaveEntFed = c_Estado.IN
         If claveEntFed.Trim.ToLower = "ia" Then nomina.Receptor.ClaveEntFed = c_Estado.IA
         If claveEntFed.Trim.ToLower = "ks" Then nomina.Receptor.ClaveEntFed = c_Estado.KS
         If claveEntFed.Trim.ToLower = "ky" Then nomina.Receptor.ClaveEntFed = c_Estado.KY
         If claveEntFed.Trim.ToLower = "la" Then nomina.Receptor.ClaveEntFed = c_Estado.LA
         If claveEntFed.Trim.ToLower = "me" Then nomina.Receptor.ClaveEntFed = c_Estado.ME
         If claveEntFed.Trim.ToLower = "md" Then nomina.Receptor.ClaveEntFed = c_Estado.MD
         If claveEntFed.Trim.ToLower = "ma" Then nomina.Receptor.ClaveEntFed = c_Estado.MA
         If claveEntFed.Trim.ToLower = "mi" Then nomina.Receptor.ClaveEntFed = c_Estado.MI
         If claveEntFed.Trim.ToLower = "mn" Then nomina.Receptor.ClaveEntFed = c_Estado.MN
         If claveEntFed.Trim.ToLower = "ms" Then nomina.Receptor.ClaveEntFed = c_Estado.MS
         If claveEntFed.Trim.ToLower = "mo" Then nomina.Receptor.ClaveEntFed = c_Estado.MO
         If claveEntFed.Trim.ToLower = "mt" Then nomina.Receptor.ClaveEntFed = c_Estado.MT
         If claveEntFed.Trim.ToLower = "ne" Then nomina.Receptor.ClaveEntFed = c_Estado.NE
         If claveEntFed.Trim.ToLower = "nv" Then nomina.Receptor.ClaveEntFed = c_Estado.NV
         If claveEntFed.Trim.ToLower = "nj" Then nomina.Receptor.ClaveEntFed = c_Estado.NJ
         If claveEntFed.Trim.ToLower = "ny" Then nomina.Receptor.ClaveEntFed = c_Estado.NY
         If claveEntFed.Trim.ToLower = "nh" Then nomina.Receptor.ClaveEntFed = c_Estado.NH
         If claveEntFed.Trim.ToLower = "nm" Then nomina.Receptor.ClaveEntFed = c_Estado.NM
         If claveEntFed.Trim.ToLower = "oh" Then nomina.Receptor.ClaveEntFed = c_Estado.OH
         If claveEntFed.Trim.ToLower = "ok" Then nomina.Receptor.ClaveEntFed = c_Estado.OK
         If claveEntFed.Trim.ToLower = "or" Then nomina.Receptor.ClaveEntFed = c_Estado.OR
         If claveEntFed.Trim.ToLower = "pa" Then nomina.Receptor.ClaveEntFed = c_Estado.PA
         If claveEntFed.Trim.ToLower = "ri" Then nomina.Receptor.ClaveEntFed = c_Estado.RI
         If claveEntFed.Trim.ToLower = "tn" Then nomina.Receptor.ClaveEntFed = c_Estado.TN
         If claveEntFed.Trim.ToLower = "tx" Then nomina.Receptor.ClaveEntFed = c_Estado.TX
         If claveEntFed.Trim.ToLower = "ut" Then nomina.Receptor.ClaveEntFed = c_Estado.UT
         If claveEntFed.Trim.ToLower = "vt" Then nomina.Receptor.ClaveEntFed = c_Estado.VT
         If claveEntFed.Trim.ToLower = "va" Then nomina.Receptor.ClaveEntFed = c_Estado.VA
         If claveEntFed.Trim.ToLower = "wv" Then nomina.Receptor.ClaveEntFed = c_Estado.WV
         If claveEntFed.Trim.ToLower = "wa" Then nomina.Receptor.ClaveEntFed = c_Estado.WA
         If claveEntFed.Trim.ToLower = "wi" Then nomina.Receptor.ClaveEntFed = c_Estado.WI
         ' The US list runs from "al" to "wy". An input that already matched a Mexican code still
         ' passes through every one of these tests without assigning, because none of them can
         ' equal a three-letter string.
         If claveEntFed.Trim.ToLower = "wy" Then nomina.Receptor.ClaveEntFed = c_Estado.WY

         ' Canada States
         If claveEntFed.Trim.ToLower = "on" Then nomina.Receptor.ClaveEntFed = c_Estado.ON
         ' The Canadian codes have two letters like the US ones but repeat none of them. "ns" and
         ' "nb" here, for instance, differ from "nc", "nd" and "ne" above.
         If claveEntFed.Trim.ToLower = "qc" Then nomina.Receptor.ClaveEntFed = c_Estado.QC
         If claveEntFed.Trim.ToLower = "ns" Then nomina.Receptor.ClaveEntFed = c_Estado.NS
         If claveEntFed.Trim.ToLower = "nb" Then nomina.Receptor.ClaveEntFed = c_Estado.NB
         If claveEntFed.Trim.ToLower = "mb" Then nomina.Receptor.ClaveEntFed = c_Estado.MB
         If claveEntFed.Trim.ToLower = "bc" Then nomina.Receptor.ClaveEntFed = c_Estado.BC
         If claveEntFed.Trim.ToLower = "pe" Then nomina.Receptor.ClaveEntFed = c_Estado.PE
         If claveEntFed.Trim.ToLower = "sk" Then nomina.Receptor.ClaveEntFed = c_Estado.SK
         If claveEntFed.Trim.ToLower = "ab" Then nomina.Receptor.ClaveEntFed = c_Estado.AB
         If claveEntFed.Trim.ToLower = "nl" Then nomina.Receptor.ClaveEntFed = c_Estado.NL
         If claveEntFed.Trim.ToLower = "nt" Then nomina.Receptor.ClaveEntFed = c_Estado.NT
         If claveEntFed.Trim.ToLower = "yt" Then nomina.Receptor.ClaveEntFed = c_Estado.YT
         ' After this last test, execution leaves the Try block normally. The Sub returns no
         ' value; the caller reads the result from nomina.Receptor, which has been filled in
         ' place.
         If claveEntFed.Trim.ToLower = "un" Then nomina.Receptor.ClaveEntFed = c_Estado.UN

      Catch ex As Exception
         ' Throw with no operand rethrows the caught exception object unchanged, keeping its type
         ' and original stack trace. Callers therefore see, for example, the
         ' NullReferenceException from a Nothing code exactly as raised, with every field written
         ' before it still in the object.
         Throw
      End Try
   End Sub

End Class

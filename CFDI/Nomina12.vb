Imports System.Xml.Serialization

''' <summary>
''' Payroll complement 1.2 (nomina12:Nomina), in SAT's schema order. Data are attributes,
''' containers are elements; optional value types are written only when their …Specified flag is
''' True.
''' </summary>
<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
<XmlRoot([Namespace]:="http://www.sat.gob.mx/nomina12", IsNullable:=False)>
Public Class Nomina
    ''' <summary>
    ''' With no XmlElement attribute, each of these four fields becomes a child element named after
    ''' the field, in declaration order. A Nothing reference omits the element entirely, so
    ''' Percepciones and Deducciones appear only when assigned.
    ''' </summary>
    Public Emisor As NominaEmisor
    Public Receptor As NominaReceptor
    Public Percepciones As NominaPercepciones
    Public Deducciones As NominaDeducciones
    ''' <summary>
    ''' XmlArrayItem adds a wrapper: a two-item array writes an OtrosPagos element holding two
    ''' OtroPago children. Nothing omits the wrapper, while an empty array still writes an empty
    ''' OtrosPagos element.
    ''' </summary>
    <XmlArrayItem("OtroPago", IsNullable:=False)> Public OtrosPagos() As NominaOtroPago
    <XmlArrayItem("Incapacidad", IsNullable:=False)> Public Incapacidades() As NominaIncapacidad
    ''' <summary>
    ''' Preset to "1.2"; a read without Version keeps this value rather than failing.
    ''' </summary>
    <XmlAttribute()> Public Version As String = "1.2"
    ''' <summary>
    ''' There is no Specified flag, so TipoNomina is always written; left unset it goes out as O,
    ''' the first member.
    ''' </summary>
    <XmlAttribute()> Public TipoNomina As c_TipoNomina
    ''' <summary>
    ''' All three dates use the date DataType, so only the calendar day in yyyy-MM-dd form is
    ''' written and the time of day is discarded. With no flags, an unset field writes the calendar
    ''' day of Date.MinValue.
    ''' </summary>
    <XmlAttribute(DataType:="date")> Public FechaPago As Date
    <XmlAttribute(DataType:="date")> Public FechaInicialPago As Date
    <XmlAttribute(DataType:="date")> Public FechaFinalPago As Date
    ''' <summary>
    ''' NumDiasPagados is a Decimal, so fractional days such as 15.5 pass through. Its text keeps
    ''' the value's scale: 15D is written "15" and 15.000D is written "15.000".
    ''' </summary>
    <XmlAttribute()> Public NumDiasPagados As Decimal
    ''' <summary>
    ''' These totals are stored, not computed; nothing here sums Percepciones, Deducciones or
    ''' OtrosPagos into them. Setting TotalPercepciones without also setting
    ''' TotalPercepcionesSpecified = True leaves it out of the XML.
    ''' </summary>
    <XmlAttribute()> Public TotalPercepciones As Decimal
    <XmlIgnore()> Public TotalPercepcionesSpecified As Boolean
    <XmlAttribute()> Public TotalDeducciones As Decimal
    <XmlIgnore()> Public TotalDeduccionesSpecified As Boolean
    <XmlAttribute()> Public TotalOtrosPagos As Decimal
    <XmlIgnore()> Public TotalOtrosPagosSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaEmisor
    ''' <summary>
    ''' Written as a child element only when non-Nothing; once present, its OrigenRecurso attribute
    ''' always appears and defaults to IF.
    ''' </summary>
    Public EntidadSNCF As NominaEmisorEntidadSNCF
    ''' <summary>
    ''' Strings are omitted while Nothing, but an empty string still writes the attribute with empty
    ''' text.
    ''' </summary>
    <XmlAttribute()> Public Curp As String
    <XmlAttribute()> Public RegistroPatronal As String
    <XmlAttribute()> Public RfcPatronOrigen As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaEmisorEntidadSNCF
    <XmlAttribute()> Public OrigenRecurso As c_OrigenRecurso
    ''' <summary>
    ''' MontoRecursoPropio appears only with its flag set, so a genuine 0 needs
    ''' MontoRecursoPropioSpecified = True to be written.
    ''' </summary>
    <XmlAttribute()> Public MontoRecursoPropio As Decimal
    <XmlIgnore()> Public MontoRecursoPropioSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaReceptor
    ''' <summary>
    ''' Repeated SubContratacion elements sit directly under Receptor with no wrapper, unlike
    ''' OtrosPagos on Nomina.
    ''' </summary>
    <XmlElement("SubContratacion")> Public SubContratacion() As NominaReceptorSubContratacion
    <XmlAttribute()> Public Curp As String
    <XmlAttribute()> Public NumSeguridadSocial As String
    ''' <summary>
    ''' With the flag False, FechaInicioRelLaboral is omitted even when a date is assigned. With the
    ''' flag True and no date assigned, Date.MinValue's day is written.
    ''' </summary>
    <XmlAttribute(DataType:="date")> Public FechaInicioRelLaboral As Date
    <XmlIgnore()> Public FechaInicioRelLaboralSpecified As Boolean
    ''' <summary>
    ''' Antigüedad is free text; nothing here derives it from FechaInicioRelLaboral or checks its
    ''' form. The attribute name keeps the ü.
    ''' </summary>
    <XmlAttribute()> Public Antigüedad As String
    ''' <summary>
    ''' TipoContrato, TipoRegimen, PeriodicidadPago and ClaveEntFed have no flags and are always
    ''' written. Unset, they go out as the first member of their enum: "01", "02", "01" and AGU.
    ''' </summary>
    <XmlAttribute()> Public TipoContrato As c_TipoContrato
    ''' <summary>
    ''' Sindicalizado serializes as "Sí" or "No", and only when SindicalizadoSpecified is True.
    ''' </summary>
    <XmlAttribute()> Public Sindicalizado As NominaReceptorSindicalizado
    <XmlIgnore()> Public SindicalizadoSpecified As Boolean
    <XmlAttribute()> Public TipoJornada As c_TipoJornada
    <XmlIgnore()> Public TipoJornadaSpecified As Boolean
    <XmlAttribute()> Public TipoRegimen As c_TipoRegimen
    <XmlAttribute()> Public NumEmpleado As String
    <XmlAttribute()> Public Departamento As String
    <XmlAttribute()> Public Puesto As String
    <XmlAttribute()> Public RiesgoPuesto As c_RiesgoPuesto
    <XmlIgnore()> Public RiesgoPuestoSpecified As Boolean
    <XmlAttribute()> Public PeriodicidadPago As c_PeriodicidadPago
    ''' <summary>
    ''' Banco depends on BancoSpecified, while CuentaBancaria, a string, depends only on being
    ''' Nothing or not, so the two can appear independently.
    ''' </summary>
    <XmlAttribute()> Public Banco As c_Banco
    <XmlIgnore()> Public BancoSpecified As Boolean
    <XmlAttribute()> Public CuentaBancaria As String
    ''' <summary>
    ''' Both salary figures are Decimals with their own flags, so a zero salary is written only if
    ''' its flag is True.
    ''' </summary>
    <XmlAttribute()> Public SalarioBaseCotApor As Decimal
    <XmlIgnore()> Public SalarioBaseCotAporSpecified As Boolean
    <XmlAttribute()> Public SalarioDiarioIntegrado As Decimal
    <XmlIgnore()> Public SalarioDiarioIntegradoSpecified As Boolean
    <XmlAttribute()> Public ClaveEntFed As c_Estado
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaReceptorSubContratacion
    <XmlAttribute()> Public RfcLabora As String
    ''' <summary>
    ''' No range is enforced on PorcentajeTiempo; 50.5D is written as "50.5".
    ''' </summary>
    <XmlAttribute()> Public PorcentajeTiempo As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Enum NominaReceptorSindicalizado
    ''' <summary>
    ''' XmlEnum pins the written text to "Sí" with its accent; No uses the member name.
    ''' </summary>
    <XmlEnum("Sí")> Sí
    No
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaPercepciones
    ''' <summary>
    ''' Percepcion items repeat directly under Percepciones; JubilacionPensionRetiro and
    ''' SeparacionIndemnizacion follow as single children, each written only when assigned.
    ''' </summary>
    <XmlElement("Percepcion")> Public Percepcion() As NominaPercepcionesPercepcion
    Public JubilacionPensionRetiro As NominaPercepcionesJubilacionPensionRetiro
    Public SeparacionIndemnizacion As NominaPercepcionesSeparacionIndemnizacion
    ''' <summary>
    ''' The first three subtotals carry flags. TotalGravado and TotalExento do not, so they are
    ''' always written, as "0" when unset.
    ''' </summary>
    <XmlAttribute()> Public TotalSueldos As Decimal
    <XmlIgnore()> Public TotalSueldosSpecified As Boolean
    <XmlAttribute()> Public TotalSeparacionIndemnizacion As Decimal
    <XmlIgnore()> Public TotalSeparacionIndemnizacionSpecified As Boolean
    <XmlAttribute()> Public TotalJubilacionPensionRetiro As Decimal
    <XmlIgnore()> Public TotalJubilacionPensionRetiroSpecified As Boolean
    <XmlAttribute()> Public TotalGravado As Decimal
    <XmlAttribute()> Public TotalExento As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaPercepcionesPercepcion
    ''' <summary>
    ''' HorasExtra names both this repeated child element and an Integer attribute inside the item
    ''' class; the two live in different types and do not clash.
    ''' </summary>
    <XmlElement("HorasExtra")> Public HorasExtra() As NominaPercepcionesPercepcionHorasExtra
    <XmlAttribute()> Public TipoPercepcion As c_TipoPercepcion
    <XmlAttribute()> Public Clave As String
    <XmlAttribute()> Public Concepto As String
    ''' <summary>
    ''' ImporteGravado and ImporteExento are always written per item; nothing here rolls them up
    ''' into TotalGravado or TotalExento.
    ''' </summary>
    <XmlAttribute()> Public ImporteGravado As Decimal
    <XmlAttribute()> Public ImporteExento As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaPercepcionesPercepcionHorasExtra
    ''' <summary>
    ''' Dias and HorasExtra are Integers, so fractional values cannot be held. TipoHoras defaults to
    ''' "01", and ImportePagado is always written.
    ''' </summary>
    <XmlAttribute()> Public Dias As Integer
    <XmlAttribute()> Public TipoHoras As c_TipoHoras
    <XmlAttribute()> Public HorasExtra As Integer
    <XmlAttribute()> Public ImportePagado As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaPercepcionesJubilacionPensionRetiro
    ''' <summary>
    ''' The first three amounts are optional through their flags, while the two Ingreso values are
    ''' always written, zeros included.
    ''' </summary>
    <XmlAttribute()> Public TotalUnaExhibicion As Decimal
    <XmlIgnore()> Public TotalUnaExhibicionSpecified As Boolean
    <XmlAttribute()> Public TotalParcialidad As Decimal
    <XmlIgnore()> Public TotalParcialidadSpecified As Boolean
    <XmlAttribute()> Public MontoDiario As Decimal
    <XmlIgnore()> Public MontoDiarioSpecified As Boolean
    <XmlAttribute()> Public IngresoAcumulable As Decimal
    <XmlAttribute()> Public IngresoNoAcumulable As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaPercepcionesSeparacionIndemnizacion
    <XmlAttribute()> Public TotalPagado As Decimal
    ''' <summary>
    ''' The XML name keeps the ñ; every field of this class is always written, zeros included.
    ''' </summary>
    <XmlAttribute()> Public NumAñosServicio As Integer
    <XmlAttribute()> Public UltimoSueldoMensOrd As Decimal
    <XmlAttribute()> Public IngresoAcumulable As Decimal
    <XmlAttribute()> Public IngresoNoAcumulable As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaDeducciones
    ''' <summary>
    ''' Deduccion items repeat directly under Deducciones. Both totals are optional, so leaving
    ''' their flags False omits them whatever their values.
    ''' </summary>
    <XmlElement("Deduccion")> Public Deduccion() As NominaDeduccionesDeduccion
    <XmlAttribute()> Public TotalOtrasDeducciones As Decimal
    <XmlIgnore()> Public TotalOtrasDeduccionesSpecified As Boolean
    <XmlAttribute()> Public TotalImpuestosRetenidos As Decimal
    <XmlIgnore()> Public TotalImpuestosRetenidosSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaDeduccionesDeduccion
    ''' <summary>
    ''' TipoDeduccion is written as the catalog text, for example Item002 as "002", never as its
    ''' underlying value 1.
    ''' </summary>
    <XmlAttribute()> Public TipoDeduccion As c_TipoDeduccion
    <XmlAttribute()> Public Clave As String
    <XmlAttribute()> Public Concepto As String
    <XmlAttribute()> Public Importe As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaOtroPago
    ''' <summary>
    ''' Each child object is written only when assigned; the code does not tie either one to the
    ''' TipoOtroPago value.
    ''' </summary>
    Public SubsidioAlEmpleo As NominaOtroPagoSubsidioAlEmpleo
    Public CompensacionSaldosAFavor As NominaOtroPagoCompensacionSaldosAFavor
    <XmlAttribute()> Public TipoOtroPago As c_TipoOtroPago
    <XmlAttribute()> Public Clave As String
    <XmlAttribute()> Public Concepto As String
    <XmlAttribute()> Public Importe As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaOtroPagoSubsidioAlEmpleo
    ''' <summary>
    ''' Written whenever the parent SubsidioAlEmpleo element exists, including 0.
    ''' </summary>
    <XmlAttribute()> Public SubsidioCausado As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaOtroPagoCompensacionSaldosAFavor
    <XmlAttribute()> Public SaldoAFavor As Decimal
    ''' <summary>
    ''' Año is a Short, so the year must fit -32768..32767, and it is written without padding.
    ''' </summary>
    <XmlAttribute()> Public Año As Short
    <XmlAttribute()> Public RemanenteSalFav As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaIncapacidad
    ''' <summary>
    ''' DiasIncapacidad and TipoIncapacidad are always written; only ImporteMonetario depends on a
    ''' flag.
    ''' </summary>
    <XmlAttribute()> Public DiasIncapacidad As Integer
    <XmlAttribute()> Public TipoIncapacidad As c_TipoIncapacidad
    <XmlAttribute()> Public ImporteMonetario As Decimal
    <XmlIgnore()> Public ImporteMonetarioSpecified As Boolean
End Class

''' <summary>
''' The catalog enums carry the catalogos namespace, but their values are written as attribute text,
''' so that namespace never appears in the document; only the XmlEnum text or the member name does.
''' </summary>
<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/Nomina")>
Public Enum c_TipoNomina
    O
    E
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/Nomina")>
Public Enum c_OrigenRecurso
    ''' <summary>
    ''' The brackets escape a VB keyword; the XML text is plain IF.
    ''' </summary>
    [IF]
    IM
    IP
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/Nomina")>
Public Enum c_TipoContrato
    ''' <summary>
    ''' Underlying values are the implicit 0, 1, 2 and so on, not the catalog codes. Item01 is 0 and
    ''' Item99 is 10, so CType(10, c_TipoContrato) gives Item99, while 99 names no member at all.
    ''' </summary>
    <XmlEnum("01")> Item01
    <XmlEnum("02")> Item02
    <XmlEnum("03")> Item03
    <XmlEnum("04")> Item04
    <XmlEnum("05")> Item05
    <XmlEnum("06")> Item06
    <XmlEnum("07")> Item07
    <XmlEnum("08")> Item08
    <XmlEnum("09")> Item09
    <XmlEnum("10")> Item10
    <XmlEnum("99")> Item99
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/Nomina")>
Public Enum c_TipoJornada
    <XmlEnum("01")> Item01
    <XmlEnum("02")> Item02
    <XmlEnum("03")> Item03
    <XmlEnum("04")> Item04
    <XmlEnum("05")> Item05
    <XmlEnum("06")> Item06
    <XmlEnum("07")> Item07
    <XmlEnum("08")> Item08
    <XmlEnum("99")> Item99
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/Nomina")>
Public Enum c_TipoRegimen
    ''' <summary>
    ''' The codes start at "02", so Item02 has underlying value 0 and the default member writes
    ''' "02".
    ''' </summary>
    <XmlEnum("02")> Item02
    <XmlEnum("03")> Item03
    <XmlEnum("04")> Item04
    <XmlEnum("05")> Item05
    <XmlEnum("06")> Item06
    <XmlEnum("07")> Item07
    <XmlEnum("08")> Item08
    <XmlEnum("09")> Item09
    <XmlEnum("10")> Item10
    <XmlEnum("11")> Item11
    <XmlEnum("12")> Item12
    <XmlEnum("13")> Item13
    <XmlEnum("99")> Item99
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/Nomina")>
Public Enum c_RiesgoPuesto
    ''' <summary>
    ''' These codes are unpadded: Item1 writes "1", not "01".
    ''' </summary>
    <XmlEnum("1")> Item1
    <XmlEnum("2")> Item2
    <XmlEnum("3")> Item3
    <XmlEnum("4")> Item4
    <XmlEnum("5")> Item5
    <XmlEnum("99")> Item99
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/Nomina")>
Public Enum c_PeriodicidadPago
    <XmlEnum("01")> Item01
    <XmlEnum("02")> Item02
    <XmlEnum("03")> Item03
    <XmlEnum("04")> Item04
    <XmlEnum("05")> Item05
    <XmlEnum("06")> Item06
    <XmlEnum("07")> Item07
    <XmlEnum("08")> Item08
    <XmlEnum("09")> Item09
    <XmlEnum("10")> Item10
    <XmlEnum("99")> Item99
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/Nomina")>
Public Enum c_Banco
    ''' <summary>
    ''' Gaps in the codes do not leave gaps in the values. Item002 is 0, Item006 is 1 and Item009 is
    ''' 2, so CType(9, c_Banco) is Item036.
    ''' </summary>
    <XmlEnum("002")> Item002
    <XmlEnum("006")> Item006
    <XmlEnum("009")> Item009
    <XmlEnum("012")> Item012
    <XmlEnum("014")> Item014
    <XmlEnum("019")> Item019
    <XmlEnum("021")> Item021
    <XmlEnum("030")> Item030
    <XmlEnum("032")> Item032
    <XmlEnum("036")> Item036
    <XmlEnum("037")> Item037
    <XmlEnum("042")> Item042
    <XmlEnum("044")> Item044
    <XmlEnum("058")> Item058
    <XmlEnum("059")> Item059
    <XmlEnum("060")> Item060
    <XmlEnum("062")> Item062
    <XmlEnum("072")> Item072
    <XmlEnum("102")> Item102
    <XmlEnum("103")> Item103
    <XmlEnum("106")> Item106
    <XmlEnum("108")> Item108
    <XmlEnum("110")> Item110
    <XmlEnum("112")> Item112
    <XmlEnum("113")> Item113
    <XmlEnum("116")> Item116
    <XmlEnum("124")> Item124
    <XmlEnum("126")> Item126
    <XmlEnum("127")> Item127
    <XmlEnum("128")> Item128
    <XmlEnum("129")> Item129
    <XmlEnum("130")> Item130
    <XmlEnum("131")> Item131
    <XmlEnum("132")> Item132
    <XmlEnum("133")> Item133
    <XmlEnum("134")> Item134
    <XmlEnum("135")> Item135
    <XmlEnum("136")> Item136
    <XmlEnum("137")> Item137
    <XmlEnum("138")> Item138
    <XmlEnum("139")> Item139
    <XmlEnum("140")> Item140
    <XmlEnum("141")> Item141
    <XmlEnum("143")> Item143
    <XmlEnum("145")> Item145
    <XmlEnum("147")> Item147
    <XmlEnum("148")> Item148
    <XmlEnum("149")> Item149
    <XmlEnum("150")> Item150
    <XmlEnum("151")> Item151
    <XmlEnum("152")> Item152
    <XmlEnum("153")> Item153
    <XmlEnum("154")> Item154
    <XmlEnum("155")> Item155
    <XmlEnum("156")> Item156
    <XmlEnum("157")> Item157
    <XmlEnum("158")> Item158
    <XmlEnum("159")> Item159
    <XmlEnum("160")> Item160
    <XmlEnum("166")> Item166
    <XmlEnum("168")> Item168
    <XmlEnum("600")> Item600
    <XmlEnum("601")> Item601
    <XmlEnum("602")> Item602
    <XmlEnum("605")> Item605
    <XmlEnum("606")> Item606
    <XmlEnum("607")> Item607
    <XmlEnum("608")> Item608
    <XmlEnum("610")> Item610
    <XmlEnum("614")> Item614
    <XmlEnum("615")> Item615
    <XmlEnum("616")> Item616
    <XmlEnum("617")> Item617
    <XmlEnum("618")> Item618
    <XmlEnum("619")> Item619
    <XmlEnum("620")> Item620
    <XmlEnum("621")> Item621
    <XmlEnum("622")> Item622
    <XmlEnum("623")> Item623
    <XmlEnum("626")> Item626
    <XmlEnum("627")> Item627
    <XmlEnum("628")> Item628
    <XmlEnum("629")> Item629
    <XmlEnum("630")> Item630
    <XmlEnum("631")> Item631
    <XmlEnum("632")> Item632
    <XmlEnum("633")> Item633
    <XmlEnum("634")> Item634
    <XmlEnum("636")> Item636
    <XmlEnum("637")> Item637
    <XmlEnum("638")> Item638
    <XmlEnum("640")> Item640
    <XmlEnum("642")> Item642
    <XmlEnum("646")> Item646
    <XmlEnum("647")> Item647
    <XmlEnum("648")> Item648
    <XmlEnum("649")> Item649
    <XmlEnum("651")> Item651
    <XmlEnum("652")> Item652
    <XmlEnum("653")> Item653
    <XmlEnum("655")> Item655
    <XmlEnum("656")> Item656
    <XmlEnum("659")> Item659
    <XmlEnum("670")> Item670
    ''' <summary>
    ''' Reading a Banco text outside this list, such as "003", makes Deserialize throw rather than
    ''' store an unknown code.
    ''' </summary>
    <XmlEnum("901")> Item901
    <XmlEnum("902")> Item902
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/Nomina")>
Public Enum c_Estado
    ''' <summary>
    ''' The first 32 members match t_ClaveEntidad in order, so their underlying values line up (QUE
    ''' here and QTO there are both 21). Converting by name with Enum.Parse fails for QTO, though.
    ''' </summary>
    AGU
    BCN
    BCS
    CAM
    CHP
    CHH
    COA
    COL
    DIF
    DUR
    GUA
    GRO
    HID
    JAL
    MEX
    MIC
    MOR
    NAY
    NLE
    OAX
    PUE
    QUE
    ROO
    SLP
    SIN
    SON
    TAB
    TAM
    TLA
    VER
    YUC
    ZAC
    AL
    AK
    AZ
    AR
    CA
    NC
    SC
    CO
    CT
    ND
    SD
    DE
    FL
    GA
    HI
    ID
    IL
    ''' <summary>
    ''' The brackets only let these keyword-like names compile; together with [ME], [OR] and [ON],
    ''' they serialize as IN, ME, OR and ON.
    ''' </summary>
    [IN]
    IA
    KS
    KY
    LA
    [ME]
    MD
    MA
    MI
    MN
    MS
    MO
    MT
    NE
    NV
    NJ
    NY
    NH
    NM
    OH
    OK
    [OR]
    PA
    RI
    TN
    TX
    UT
    VT
    VA
    WV
    WA
    WI
    WY
    [ON]
    QC
    NS
    NB
    MB
    BC
    PE
    SK
    AB
    NL
    NT
    YT
    UN
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/Nomina")>
Public Enum c_TipoPercepcion
    ''' <summary>
    ''' The codes skip 007, 008, 016 to 018 and 040 to 043, so a value in those gaps cannot be held,
    ''' and reading one throws.
    ''' </summary>
    <XmlEnum("001")> Item001
    <XmlEnum("002")> Item002
    <XmlEnum("003")> Item003
    <XmlEnum("004")> Item004
    <XmlEnum("005")> Item005
    <XmlEnum("006")> Item006
    <XmlEnum("009")> Item009
    <XmlEnum("010")> Item010
    <XmlEnum("011")> Item011
    <XmlEnum("012")> Item012
    <XmlEnum("013")> Item013
    <XmlEnum("014")> Item014
    <XmlEnum("015")> Item015
    <XmlEnum("019")> Item019
    <XmlEnum("020")> Item020
    <XmlEnum("021")> Item021
    <XmlEnum("022")> Item022
    <XmlEnum("023")> Item023
    <XmlEnum("024")> Item024
    <XmlEnum("025")> Item025
    <XmlEnum("026")> Item026
    <XmlEnum("027")> Item027
    <XmlEnum("028")> Item028
    <XmlEnum("029")> Item029
    <XmlEnum("030")> Item030
    <XmlEnum("031")> Item031
    <XmlEnum("032")> Item032
    <XmlEnum("033")> Item033
    <XmlEnum("034")> Item034
    <XmlEnum("035")> Item035
    <XmlEnum("036")> Item036
    <XmlEnum("037")> Item037
    <XmlEnum("038")> Item038
    <XmlEnum("039")> Item039
    <XmlEnum("044")> Item044
    <XmlEnum("045")> Item045
    <XmlEnum("046")> Item046
    <XmlEnum("047")> Item047
    <XmlEnum("048")> Item048
    <XmlEnum("049")> Item049
    <XmlEnum("050")> Item050
    <XmlEnum("051")> Item051
    <XmlEnum("052")> Item052
    <XmlEnum("053")> Item053
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/Nomina")>
Public Enum c_TipoDeduccion
    ''' <summary>
    ''' Deduction codes run from 001 to 107 without gaps, so each underlying value is simply one
    ''' less than its code: Item050 is 49.
    ''' </summary>
    <XmlEnum("001")> Item001
    <XmlEnum("002")> Item002
    <XmlEnum("003")> Item003
    <XmlEnum("004")> Item004
    <XmlEnum("005")> Item005
    <XmlEnum("006")> Item006
    <XmlEnum("007")> Item007
    <XmlEnum("008")> Item008
    <XmlEnum("009")> Item009
    <XmlEnum("010")> Item010
    <XmlEnum("011")> Item011
    <XmlEnum("012")> Item012
    <XmlEnum("013")> Item013
    <XmlEnum("014")> Item014
    <XmlEnum("015")> Item015
    <XmlEnum("016")> Item016
    <XmlEnum("017")> Item017
    <XmlEnum("018")> Item018
    <XmlEnum("019")> Item019
    <XmlEnum("020")> Item020
    <XmlEnum("021")> Item021
    <XmlEnum("022")> Item022
    <XmlEnum("023")> Item023
    <XmlEnum("024")> Item024
    <XmlEnum("025")> Item025
    <XmlEnum("026")> Item026
    <XmlEnum("027")> Item027
    <XmlEnum("028")> Item028
    <XmlEnum("029")> Item029
    <XmlEnum("030")> Item030
    <XmlEnum("031")> Item031
    <XmlEnum("032")> Item032
    <XmlEnum("033")> Item033
    <XmlEnum("034")> Item034
    <XmlEnum("035")> Item035
    <XmlEnum("036")> Item036
    <XmlEnum("037")> Item037
    <XmlEnum("038")> Item038
    <XmlEnum("039")> Item039
    <XmlEnum("040")> Item040
    <XmlEnum("041")> Item041
    <XmlEnum("042")> Item042
    <XmlEnum("043")> Item043
    <XmlEnum("044")> Item044
    <XmlEnum("045")> Item045
    <XmlEnum("046")> Item046
    <XmlEnum("047")> Item047
    <XmlEnum("048")> Item048
    <XmlEnum("049")> Item049
    <XmlEnum("050")> Item050
    <XmlEnum("051")> Item051
    <XmlEnum("052")> Item052
    <XmlEnum("053")> Item053
    <XmlEnum("054")> Item054
    <XmlEnum("055")> Item055
    <XmlEnum("056")> Item056
    <XmlEnum("057")> Item057
    <XmlEnum("058")> Item058
    <XmlEnum("059")> Item059
    <XmlEnum("060")> Item060
    <XmlEnum("061")> Item061
    <XmlEnum("062")> Item062
    <XmlEnum("063")> Item063
    <XmlEnum("064")> Item064
    <XmlEnum("065")> Item065
    <XmlEnum("066")> Item066
    <XmlEnum("067")> Item067
    <XmlEnum("068")> Item068
    <XmlEnum("069")> Item069
    <XmlEnum("070")> Item070
    <XmlEnum("071")> Item071
    <XmlEnum("072")> Item072
    <XmlEnum("073")> Item073
    <XmlEnum("074")> Item074
    <XmlEnum("075")> Item075
    <XmlEnum("076")> Item076
    <XmlEnum("077")> Item077
    <XmlEnum("078")> Item078
    <XmlEnum("079")> Item079
    <XmlEnum("080")> Item080
    <XmlEnum("081")> Item081
    <XmlEnum("082")> Item082
    <XmlEnum("083")> Item083
    <XmlEnum("084")> Item084
    <XmlEnum("085")> Item085
    <XmlEnum("086")> Item086
    <XmlEnum("087")> Item087
    <XmlEnum("088")> Item088
    <XmlEnum("089")> Item089
    <XmlEnum("090")> Item090
    <XmlEnum("091")> Item091
    <XmlEnum("092")> Item092
    <XmlEnum("093")> Item093
    <XmlEnum("094")> Item094
    <XmlEnum("095")> Item095
    <XmlEnum("096")> Item096
    <XmlEnum("097")> Item097
    <XmlEnum("098")> Item098
    <XmlEnum("099")> Item099
    <XmlEnum("100")> Item100
    <XmlEnum("101")> Item101
    <XmlEnum("102")> Item102
    <XmlEnum("103")> Item103
    <XmlEnum("104")> Item104
    <XmlEnum("105")> Item105
    <XmlEnum("106")> Item106
    <XmlEnum("107")> Item107
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/Nomina")>
Public Enum c_TipoHoras
    ''' <summary>
    ''' A new HorasExtra item defaults to Item01, written "01".
    ''' </summary>
    <XmlEnum("01")> Item01
    <XmlEnum("02")> Item02
    <XmlEnum("03")> Item03
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/Nomina")>
Public Enum c_TipoIncapacidad
    ''' <summary>
    ''' An unset TipoIncapacidad writes "01".
    ''' </summary>
    <XmlEnum("01")> Item01
    <XmlEnum("02")> Item02
    <XmlEnum("03")> Item03
    <XmlEnum("04")> Item04
End Enum

<XmlType([Namespace]:="http://www.sat.gob.mx/sitio_internet/cfd/catalogos/Nomina")>
Public Enum c_TipoOtroPago
    <XmlEnum("001")> Item001
    <XmlEnum("002")> Item002
    <XmlEnum("003")> Item003
    <XmlEnum("004")> Item004
    <XmlEnum("005")> Item005
    <XmlEnum("006")> Item006
    <XmlEnum("007")> Item007
    <XmlEnum("008")> Item008
    <XmlEnum("009")> Item009
    ''' <summary>
    ''' Item999 follows Item009, so its underlying value is 9, not 999.
    ''' </summary>
    <XmlEnum("999")> Item999
End Enum

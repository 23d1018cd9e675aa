' Fills the shared Detallistas object graph one section per public method, turning small integer
' codes from the caller into the matching enumeration values. Of these methods, only
' creaDetallista creates Detallistas when it is missing; every other method dereferences it
' directly, so creaDetallista must run first or those calls raise a NullReferenceException. Some
' sections hold lists: special instructions, order references, additional information, currencies,
' and allowances or charges. Each call to one of their methods adds one entry through ReDim
' Preserve. The remaining sections are replaced wholesale, so calling their method twice keeps
' only the last values. No method validates its codes: a number outside the listed cases matches
' no Case and leaves that field as it was.
Imports System.Xml.Serialization
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports SSLMain
Imports NumeroaLetra
Imports System.ServiceModel
Imports Newtonsoft.Json
Imports System.Security.Cryptography.Xml
Imports System.Data.SqlClient

Partial Public Class CFDI40

    ''' <summary>
    ''' Creates the root and its payment-identification and total-amount children only when they are
    ''' missing. Repeated calls therefore update status, entity type and amount in place, and
    ''' sections already added by the other methods survive.
    ''' </summary>
    Public Sub creaDetallista(ByVal Status As Integer, ByVal Identification As Integer, ByVal totalAmount As Decimal)

        If Detallistas Is Nothing Then
            Detallistas = New detallista

        End If

        ' With no Case Else, a Status outside 0 to 3 leaves documentStatus at its previous value,
        ' or at the enumeration default on a freshly created object.
        Select Case Status
            Case 0
                Detallistas.documentStatus = detallistaDocumentStatus.ORIGINAL
            Case 1
                Detallistas.documentStatus = detallistaDocumentStatus.COPY
            Case 2
                Detallistas.documentStatus = detallistaDocumentStatus.REEMPLAZA
            Case 3
                Detallistas.documentStatus = detallistaDocumentStatus.DELETE
        End Select

        If Detallistas.requestForPaymentIdentification Is Nothing Then
            Detallistas.requestForPaymentIdentification = New detallistaRequestForPaymentIdentification

        End If

        ' Identification follows the enumeration order 0 to 7. For example, 5 selects
        ' PARTIAL_INVOICE, while 8 or -1 changes nothing and keeps the earlier entity type.
        Select Case Identification
            Case 0
                Detallistas.requestForPaymentIdentification.entityType = detallistaRequestForPaymentIdentificationEntityType.INVOICE
            Case 1
                Detallistas.requestForPaymentIdentification.entityType = detallistaRequestForPaymentIdentificationEntityType.DEBIT_NOTE
            Case 2
                Detallistas.requestForPaymentIdentification.entityType = detallistaRequestForPaymentIdentificationEntityType.CREDIT_NOTE
            Case 3
                Detallistas.requestForPaymentIdentification.entityType = detallistaRequestForPaymentIdentificationEntityType.LEASE_RECEIPT
            Case 4
                Detallistas.requestForPaymentIdentification.entityType = detallistaRequestForPaymentIdentificationEntityType.HONORARY_RECEIPT
            Case 5
                Detallistas.requestForPaymentIdentification.entityType = detallistaRequestForPaymentIdentificationEntityType.PARTIAL_INVOICE
            Case 6
                Detallistas.requestForPaymentIdentification.entityType = detallistaRequestForPaymentIdentificationEntityType.TRANSPORT_DOCUMENT
            Case 7
                Detallistas.requestForPaymentIdentification.entityType = detallistaRequestForPaymentIdentificationEntityType.AUTO_INVOICE
        End Select

        ' totalAmount is reused when present, so only Amount is overwritten. Calling again with
        ' 1500.50 replaces the earlier amount on the same object.
        If Detallistas.totalAmount Is Nothing Then
            Detallistas.totalAmount = New detallistaTotalAmount

        End If

        Detallistas.totalAmount.Amount = totalAmount
    End Sub
    ''' <summary>
    ''' Appends one special instruction per call, each carrying one code and one text line.
    ''' Detallistas is used without a null check, so it must already exist.
    ''' </summary>
    Public Sub specialInstruccionDetallistaXML(ByVal Code As Integer, ByVal Text As String)
        Dim Numero As Integer = 0
        Dim Linea As Integer = 0

        ' Numero is the current element count, which is also the index just past the last element.
        ' With two instructions already stored, Numero is 2.
        If Detallistas.specialInstruction Is Nothing Then Numero = 0 Else Numero = Detallistas.specialInstruction.Count

        ' ReDim Preserve to upper bound Numero grows the array by exactly one slot and keeps
        ' existing entries; with Numero 2 the length becomes 3. On a Nothing array it produces a
        ' one-element array, so the first call needs no special case.
        ReDim Preserve Detallistas.specialInstruction(Numero)

        ' The new slot starts as Nothing, so an instance must be placed in it before any member is
        ' set.
        Detallistas.specialInstruction(Numero) = New detallistaSpecialInstruction

        ' Codes 0 to 3 map to AAB, DUT, PUR and ZZZ in that order. Any other code leaves code at
        ' the default of the new instance, and the text is still stored.
        Select Case Code
            Case 0
                Detallistas.specialInstruction(Numero).code = detallistaSpecialInstructionCode.AAB
            Case 1
                Detallistas.specialInstruction(Numero).code = detallistaSpecialInstructionCode.DUT
            Case 2
                Detallistas.specialInstruction(Numero).code = detallistaSpecialInstructionCode.PUR
            Case 3
                Detallistas.specialInstruction(Numero).code = detallistaSpecialInstructionCode.ZZZ
        End Select

        ' The instruction was created just above, so text is always Nothing here and Linea is
        ' always 0. Each call yields a new instruction with exactly one text line.
        If Detallistas.specialInstruction(Numero).text Is Nothing Then Linea = 0 Else Linea = Detallistas.specialInstruction(Numero).text.Count

        ReDim Preserve Detallistas.specialInstruction(Numero).text(Linea)

        Detallistas.specialInstruction(Numero).text(Linea) = Text
    End Sub
    ''' <summary>
    ''' Adds one order reference per call to an orderIdentification container that is created on
    ''' first use and kept afterwards. Every reference gets type ON; only its Value comes from the
    ''' caller.
    ''' </summary>
    Public Sub orderIdentificationDetallistaXML(ByVal Value As String, ByVal Specified As Boolean, ByVal Fecha As Date)
        Dim Numero As Integer = 0

        If Detallistas.orderIdentification Is Nothing Then

            Detallistas.orderIdentification = New detallistaOrderIdentification

        End If

        ' Same grow-by-one pattern: the count of existing references becomes the index of the new
        ' one.
        If Detallistas.orderIdentification.referenceIdentification Is Nothing Then Numero = 0 Else Numero = Detallistas.orderIdentification.referenceIdentification.Count

        ReDim Preserve Detallistas.orderIdentification.referenceIdentification(Numero)

        Detallistas.orderIdentification.referenceIdentification(Numero) = New detallistaOrderIdentificationReferenceIdentification

        Detallistas.orderIdentification.referenceIdentification(Numero).type = detallistaOrderIdentificationReferenceIdentificationType.ON
        Detallistas.orderIdentification.referenceIdentification(Numero).Value = Value
        ' The date and its Specified flag live on the container, not on each reference. Every call
        ' therefore overwrites them, and the last call's date applies to all stored references.
        ' Following the XmlSerializer Specified pattern, False keeps ReferenceDate out of the
        ' serialized XML even though Fecha is assigned.
        Detallistas.orderIdentification.ReferenceDateSpecified = Specified
        Detallistas.orderIdentification.ReferenceDate = Fecha

    End Sub
    ''' <summary>
    ''' Appends one additional reference per call. It measures the array with Length, which gives
    ''' the same number as Count does for an array, so the index logic matches the other list
    ''' sections.
    ''' </summary>
    Public Sub AdditionalInformationDetallistaXML(ByVal type As Integer, ByVal value As String)
        Dim Numero As Integer = 0

        If Detallistas.AdditionalInformation Is Nothing Then Numero = 0 Else Numero = Detallistas.AdditionalInformation.Length

        ReDim Preserve Detallistas.AdditionalInformation(Numero)

        Detallistas.AdditionalInformation(Numero) = New detallistaReferenceIdentification

        ' type 0 to 7 maps to AAE, CK, ACE, ATZ, DQ, IV, ON and AWR. For example, type 5 stores
        ' IV, and an unlisted type keeps the default while the value is still stored.
        Select Case type
            Case 0
                Detallistas.AdditionalInformation(Numero).type = detallistaReferenceIdentificationType.AAE
            Case 1
                Detallistas.AdditionalInformation(Numero).type = detallistaReferenceIdentificationType.CK
            Case 2
                Detallistas.AdditionalInformation(Numero).type = detallistaReferenceIdentificationType.ACE
            Case 3
                Detallistas.AdditionalInformation(Numero).type = detallistaReferenceIdentificationType.ATZ
            Case 4
                Detallistas.AdditionalInformation(Numero).type = detallistaReferenceIdentificationType.DQ
            Case 5
                Detallistas.AdditionalInformation(Numero).type = detallistaReferenceIdentificationType.IV
            Case 6
                Detallistas.AdditionalInformation(Numero).type = detallistaReferenceIdentificationType.ON
            Case 7
                Detallistas.AdditionalInformation(Numero).type = detallistaReferenceIdentificationType.AWR
        End Select

        Detallistas.AdditionalInformation(Numero).Value = value

    End Sub
    ''' <summary>
    ''' Replaces any previous delivery note with a new one holding exactly one reference. A second
    ''' call therefore discards the first note instead of adding to it.
    ''' </summary>
    Public Sub deliveryNoteDetallistaXML(ByVal Referencia As String, ByVal Specified As Boolean, ByVal Fecha As Date)
        Detallistas.DeliveryNote = New detallistaDeliveryNote

        ' ReDim Preserve to upper bound 0 always leaves a one-element array, whatever the new
        ' instance started with.
        ReDim Preserve Detallistas.DeliveryNote.referenceIdentification(0)

        Detallistas.DeliveryNote.referenceIdentification(0) = Referencia
        ' As with order identification, the Specified flag decides whether the date is written,
        ' and Fecha is stored either way.
        Detallistas.DeliveryNote.ReferenceDateSpecified = Specified
        Detallistas.DeliveryNote.ReferenceDate = Fecha

    End Sub
    ''' <summary>
    ''' Replaces the buyer on each call. The contact name sits two objects deep, and both levels are
    ''' created here so that setting text never hits Nothing.
    ''' </summary>
    Public Sub BuyerDetallistaXML(ByVal gln As String, ByVal Contacto As String)
        Detallistas.buyer = New detallistaBuyer

        Detallistas.buyer.gln = gln
        Detallistas.buyer.contactInformation = New detallistaBuyerContactInformation
        Detallistas.buyer.contactInformation.personOrDepartmentName = New detallistaBuyerContactInformationPersonOrDepartmentName
        Detallistas.buyer.contactInformation.personOrDepartmentName.text = Contacto
    End Sub
    ''' <summary>
    ''' Replaces the seller on each call. Type 0 gives IEPS_REFERENCE and 1 gives
    ''' SELLER_ASSIGNED_IDENTIFIER_FOR_A_PARTY. Any other value leaves the default of the new
    ''' alternatePartyIdentification, while Value is still stored.
    ''' </summary>
    Public Sub SellerDetallistaXML(ByVal gln As String, ByVal Type As Integer, ByVal Value As String)
        Detallistas.seller = New detallistaSeller

        Detallistas.seller.gln = gln
        Detallistas.seller.alternatePartyIdentification = New detallistaSellerAlternatePartyIdentification

        Select Case Type
            Case 0
                Detallistas.seller.alternatePartyIdentification.type = detallistaSellerAlternatePartyIdentificationType.IEPS_REFERENCE
            Case 1
                Detallistas.seller.alternatePartyIdentification.type = detallistaSellerAlternatePartyIdentificationType.SELLER_ASSIGNED_IDENTIFIER_FOR_A_PARTY
        End Select

        Detallistas.seller.alternatePartyIdentification.Value = Value

    End Sub
    ''' <summary>
    ''' Builds the ship-to address in a local object and attaches it at the end, so
    ''' shipTo.nameAndAddress is assigned only after all four parts are set. The previous shipTo is
    ''' discarded.
    ''' </summary>
    Public Sub shipToDetallistaXML(ByVal gln As String, ByVal name As String, ByVal street As String, ByVal city As String, ByVal postal As String)
        Detallistas.shipTo = New detallistaShipTo

        Detallistas.shipTo.gln = gln

        Dim nombre As New detallistaShipToNameAndAddress

        ' Each address part is an array in this type, so each is sized to one element and filled
        ' at index 0. This method cannot add further lines to a part.
        ReDim Preserve nombre.name(0)
        nombre.name(0) = name

        ReDim Preserve nombre.streetAddressOne(0)
        nombre.streetAddressOne(0) = street

        ReDim Preserve nombre.city(0)
        nombre.city(0) = city

        ReDim Preserve nombre.postalCode(0)
        nombre.postalCode(0) = postal

        Detallistas.shipTo.nameAndAddress = nombre

    End Sub
    ''' <summary>
    ''' Replaces the invoice creator on each call. Unlike shipTo, its nameAndAddress members take
    ''' plain strings, so no arrays are sized.
    ''' </summary>
    Public Sub InvoiceCreatorDetallistaXML(ByVal gln As String,
                                           ByVal type As Integer, ByVal value As String,
                                           ByVal name As String, ByVal address As String,
                                           ByVal city As String, ByVal postal As String)


        Detallistas.InvoiceCreator = New detallistaInvoiceCreator
        Detallistas.InvoiceCreator.gln = gln

        Detallistas.InvoiceCreator.alternatePartyIdentification = New detallistaInvoiceCreatorAlternatePartyIdentification
        ' type 0 stores VA and 1 stores IA. Other values keep the new object's default, and value
        ' is still assigned.
        Select Case type
            Case 0
                Detallistas.InvoiceCreator.alternatePartyIdentification.type = detallistaInvoiceCreatorAlternatePartyIdentificationType.VA
            Case 1
                Detallistas.InvoiceCreator.alternatePartyIdentification.type = detallistaInvoiceCreatorAlternatePartyIdentificationType.IA
        End Select

        Detallistas.InvoiceCreator.alternatePartyIdentification.Value = value

        Detallistas.InvoiceCreator.nameAndAddress = New detallistaInvoiceCreatorNameAndAddress
        Detallistas.InvoiceCreator.nameAndAddress.name = name
        Detallistas.InvoiceCreator.nameAndAddress.streetAddressOne = address
        Detallistas.InvoiceCreator.nameAndAddress.city = city
        Detallistas.InvoiceCreator.nameAndAddress.postalCode = postal


    End Sub
    ''' <summary>
    ''' Sets Customs to a fresh one-element array on each call, so earlier customs entries are
    ''' dropped rather than appended to, unlike the currency list.
    ''' </summary>
    Public Sub CustomsDetallistaXML(ByVal gln As String)
        Dim Temporal(0) As detallistaCustoms

        Temporal(0) = New detallistaCustoms

        Temporal(0).gln = gln

        Detallistas.Customs = Temporal

    End Sub
    ''' <summary>
    ''' Appends one currency entry per call, using the same count-then-grow pattern as the other
    ''' list sections.
    ''' </summary>
    Public Sub CurrencyDetallistaXML(ByVal moneda As Integer, ByVal Funcion As Integer,
                               ByVal Specified As Boolean, ByVal Tipo As Decimal)
        Dim Numero As Integer = 0

        If Detallistas.currency Is Nothing Then Numero = 0 Else Numero = Detallistas.currency.Count

        ReDim Preserve Detallistas.currency(Numero)

        Detallistas.currency(Numero) = New detallistaCurrency

        ' moneda 0, 1 and 2 select MXN, XEU and USD. Any other value keeps the new entry's default
        ' code.
        Select Case moneda
            Case 0
                Detallistas.currency(Numero).currencyISOCode = detallistaCurrencyCurrencyISOCode.MXN
            Case 1
                Detallistas.currency(Numero).currencyISOCode = detallistaCurrencyCurrencyISOCode.XEU
            Case 2
                Detallistas.currency(Numero).currencyISOCode = detallistaCurrencyCurrencyISOCode.USD
        End Select

        ' currencyFunction is an array but always receives a single element at index 0. Funcion 0
        ' to 2 chooses billing, price or payment currency.
        ReDim Preserve Detallistas.currency(Numero).currencyFunction(0)

        Select Case Funcion
            Case 0
                Detallistas.currency(Numero).currencyFunction(0) = detallistaCurrencyCurrencyFunction.BILLING_CURRENCY
            Case 1
                Detallistas.currency(Numero).currencyFunction(0) = detallistaCurrencyCurrencyFunction.PRICE_CURRENCY
            Case 2
                Detallistas.currency(Numero).currencyFunction(0) = detallistaCurrencyCurrencyFunction.PAYMENT_CURRENCY
        End Select

        ' rateOfChange is assigned even when Specified is False; the flag alone decides whether it
        ' is written.
        Detallistas.currency(Numero).rateOfChangeSpecified = Specified
        Detallistas.currency(Numero).rateOfChange = Tipo

    End Sub
    ''' <summary>
    ''' Replaces any earlier payment terms with a complete new structure: event, relation time, net
    ''' payment period and discount. Nothing from a previous call is kept.
    ''' </summary>
    Public Sub PaymentTermsDetallistaXML(ByVal TermsEvent As Integer,
                                         ByVal RelationTime As Integer,
                                         ByVal RelationTimeSpecified As Boolean,
                                         ByVal NetPayment As Integer,
                                         ByVal Period As String,
                                         ByVal Discount As Integer,
                                         ByVal Percentage As String)

        Detallistas.paymentTerms = New detallistaPaymentTerms

        Select Case TermsEvent
            Case 0
                Detallistas.paymentTerms.paymentTermsEvent = detallistaPaymentTermsPaymentTermsEvent.DATE_OF_INVOICE
            Case 1
                Detallistas.paymentTerms.paymentTermsEvent = detallistaPaymentTermsPaymentTermsEvent.EFFECTIVE_DATE
        End Select

        Detallistas.paymentTerms.PaymentTermsRelationTimeSpecified = RelationTimeSpecified
        ' The relation time value is fixed to REFERENCE_AFTER; only its Specified flag comes from
        ' the caller.
        Detallistas.paymentTerms.PaymentTermsRelationTime = detallistaPaymentTermsPaymentTermsRelationTime.REFERENCE_AFTER

        Detallistas.paymentTerms.netPayment = New detallistaPaymentTermsNetPayment
        Select Case NetPayment
            Case 0
                Detallistas.paymentTerms.netPayment.netPaymentTermsType = detallistaPaymentTermsNetPaymentNetPaymentTermsType.BASIC_NET
            Case 1
                Detallistas.paymentTerms.netPayment.netPaymentTermsType = detallistaPaymentTermsNetPaymentNetPaymentTermsType.END_OF_MONTH
            Case 2
                Detallistas.paymentTerms.netPayment.netPaymentTermsType = detallistaPaymentTermsNetPaymentNetPaymentTermsType.BASIC_DISCOUNT_OFFERED
        End Select

        ' The period chain is created level by level before its leaf is set, since each level
        ' starts as Nothing. The unit is always DAYS, and Period is stored as text, for example
        ' "30" for thirty days.
        Detallistas.paymentTerms.netPayment.paymentTimePeriod = New detallistaPaymentTermsNetPaymentPaymentTimePeriod
        Detallistas.paymentTerms.netPayment.paymentTimePeriod.timePeriodDue = New detallistaPaymentTermsNetPaymentPaymentTimePeriodTimePeriodDue
        Detallistas.paymentTerms.netPayment.paymentTimePeriod.timePeriodDue.timePeriod = detallistaPaymentTermsNetPaymentPaymentTimePeriodTimePeriodDueTimePeriod.DAYS
        Detallistas.paymentTerms.netPayment.paymentTimePeriod.timePeriodDue.value = Period

        ' Discount 0 is an allowance for payment on time and 1 is a sanction. Percentage is stored
        ' as given, with no numeric check.
        Detallistas.paymentTerms.discountPayment = New detallistaPaymentTermsDiscountPayment
        Select Case Discount
            Case 0
                Detallistas.paymentTerms.discountPayment.discountType = detallistaPaymentTermsDiscountPaymentDiscountType.ALLOWANCE_BY_PAYMENT_ON_TIME
            Case 1
                Detallistas.paymentTerms.discountPayment.discountType = detallistaPaymentTermsDiscountPaymentDiscountType.SANCTION
        End Select

        Detallistas.paymentTerms.discountPayment.percentage = Percentage

    End Sub
    ''' <summary>
    ''' Replaces shipmentDetail with an empty instance; no members are set here.
    ''' </summary>
    Public Sub shipmentDetailDetallistaXML()
        Detallistas.shipmentDetail = New detallistaShipmentDetail

    End Sub



    ''' <summary>
    ''' Appends one global allowance or charge per call. The optional sequenceNumber defaults to an
    ''' empty string, which means it is not set.
    ''' </summary>
    Public Sub allowanceChargeDetallistaXML(ByVal ChargeType As Integer, ByVal settlementType As Integer, ByVal TypeSpecified As Boolean, ByVal Type As Integer, ByVal percentage As Decimal, Optional ByVal sequenceNumber As String = "")
        Dim Numero As Integer

        If Detallistas.allowanceCharge Is Nothing Then
            Numero = 0

        Else
            Numero = Detallistas.allowanceCharge.Count

        End If

        ' Grows the array by one while keeping the earlier allowances. With three entries stored,
        ' Numero is 3 and the new item lands at index 3.
        ReDim Preserve Detallistas.allowanceCharge(Numero)

        Detallistas.allowanceCharge(Numero) = New detallistaAllowanceCharge

        ' ChargeType 0 is a global allowance and 1 a global charge. settlementType 0 is BILL_BACK
        ' and 1 is OFF_INVOICE.
        Select Case ChargeType
            Case 0
                Detallistas.allowanceCharge(Numero).allowanceChargeType = detallistaAllowanceChargeAllowanceChargeType.ALLOWANCE_GLOBAL
            Case 1
                Detallistas.allowanceCharge(Numero).allowanceChargeType = detallistaAllowanceChargeAllowanceChargeType.CHARGE_GLOBAL
        End Select

        Select Case settlementType
            Case 0
                Detallistas.allowanceCharge(Numero).settlementType = detallistaAllowanceChargeSettlementType.BILL_BACK
            Case 1
                Detallistas.allowanceCharge(Numero).settlementType = detallistaAllowanceChargeSettlementType.OFF_INVOICE
        End Select

        ' An empty or Nothing sequenceNumber leaves the field at the new instance's default
        ' instead of storing an empty string.
        If Not String.IsNullOrEmpty(sequenceNumber) Then
            Detallistas.allowanceCharge(Numero).sequenceNumber = sequenceNumber
        End If

        ' Type runs 0 to 30 in the enumeration order below; for example, 26 selects EAB1 and 30
        ' selects QD. With no Case Else, 31 or more leaves the default in place while the
        ' Specified flag is still applied.
        Detallistas.allowanceCharge(Numero).specialServicesTypeSpecified = TypeSpecified
        Select Case Type
            Case 0
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.AA
            Case 1
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.AJ
            Case 2
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.ADO
            Case 3
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.ADT
            Case 4
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.ADS
            Case 5
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.ABZ
            Case 6
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.DA
            Case 7
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.EAA
            Case 8
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.EAB
            Case 9
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.PI
            Case 10
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.TAE
            Case 11
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.SAB
            Case 12
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.RAA
            Case 13
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.PAD
            Case 14
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.FG
            Case 15
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.FA
            Case 16
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.TD
            Case 17
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.TS
            Case 18
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.TX
            Case 19
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.TZ
            Case 20
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.ZZZ
            Case 21
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.VAB
            Case 22
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.UM
            Case 23
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.DI
            Case 24
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.CAC
            Case 25
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.COD
            Case 26
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.EAB1
            Case 27
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.FC
            Case 28
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.FI
            Case 29
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.HD
            Case 30
                Detallistas.allowanceCharge(Numero).specialServicesType = detallistaAllowanceChargeSpecialServicesType.QD
        End Select

        ' The amount is always expressed as a rate whose base is INVOICE_VALUE, with the caller's
        ' percentage stored unchanged. Both nested objects are created first so the assignments do
        ' not hit Nothing.
        Detallistas.allowanceCharge(Numero).monetaryAmountOrPercentage = New detallistaAllowanceChargeMonetaryAmountOrPercentage
        Detallistas.allowanceCharge(Numero).monetaryAmountOrPercentage.rate = New detallistaAllowanceChargeMonetaryAmountOrPercentageRate
        Detallistas.allowanceCharge(Numero).monetaryAmountOrPercentage.rate.base = detallistaAllowanceChargeMonetaryAmountOrPercentageRateBase.INVOICE_VALUE
        Detallistas.allowanceCharge(Numero).monetaryAmountOrPercentage.rate.percentage = percentage
    End Sub

End Class

Imports System.Xml.Serialization

' Complemento detallista (http://www.sat.gob.mx/detallista), with the members this library fills.

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
<XmlRoot([Namespace]:="http://www.sat.gob.mx/detallista", IsNullable:=False)>
Public Class detallista
    ''' <summary>
    ''' Elements are written in field declaration order, and their names copy the field names
    ''' exactly. That includes the capitalised AdditionalInformation, DeliveryNote, InvoiceCreator,
    ''' Customs and TotalAllowanceCharge, so renaming a field renames its element.
    ''' </summary>
    Public requestForPaymentIdentification As detallistaRequestForPaymentIdentification
    ''' <summary>
    ''' specialInstruction, Customs, currency, allowanceCharge, lineItem and TotalAllowanceCharge
    ''' are repeated directly under detallista, one element per array entry, with no wrapper.
    ''' </summary>
    <XmlElement("specialInstruction")> Public specialInstruction As detallistaSpecialInstruction()
    Public orderIdentification As detallistaOrderIdentification
    ''' <summary>
    ''' AdditionalInformation is the exception among the arrays. It writes one wrapper element
    ''' holding a referenceIdentification child per entry.
    ''' </summary>
    <XmlArrayItem("referenceIdentification", IsNullable:=False)> Public AdditionalInformation As detallistaReferenceIdentification()
    Public DeliveryNote As detallistaDeliveryNote
    Public buyer As detallistaBuyer
    Public seller As detallistaSeller
    Public shipTo As detallistaShipTo
    Public InvoiceCreator As detallistaInvoiceCreator
    <XmlElement("Customs")> Public Customs As detallistaCustoms()
    <XmlElement("currency")> Public currency As detallistaCurrency()
    Public paymentTerms As detallistaPaymentTerms
    Public shipmentDetail As detallistaShipmentDetail
    <XmlElement("allowanceCharge")> Public allowanceCharge As detallistaAllowanceCharge()
    <XmlElement("lineItem")> Public lineItem As detallistaLineItem()
    Public totalAmount As detallistaTotalAmount
    <XmlElement("TotalAllowanceCharge")> Public TotalAllowanceCharge As detallistaTotalAllowanceCharge()

    ''' <summary>
    ''' The initializers fix these three attributes on each new instance. documentStatus has no
    ''' Specified flag, so it is always written, defaulting to ORIGINAL.
    ''' </summary>
    <XmlAttribute()> Public type As String = "SimpleInvoiceType"
    <XmlAttribute()> Public contentVersion As String = "1.3.1"
    <XmlAttribute()> Public documentStructureVersion As String = "AMC8.1"
    <XmlAttribute()> Public documentStatus As detallistaDocumentStatus
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaRequestForPaymentIdentification
    ''' <summary>
    ''' entityType is a child element, not an attribute. Once requestForPaymentIdentification is set
    ''' it is always written, as INVOICE if never assigned.
    ''' </summary>
    Public entityType As detallistaRequestForPaymentIdentificationEntityType
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaSpecialInstruction
    ''' <summary>
    ''' Each string becomes its own text element. The code attribute is always written and falls
    ''' back to AAB.
    ''' </summary>
    <XmlElement("text")> Public text As String()
    <XmlAttribute()> Public code As detallistaSpecialInstructionCode
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaOrderIdentification
    ''' <summary>
    ''' DataType date writes only the date part, so any time of day is dropped. The element appears
    ''' only when ReferenceDateSpecified is True, and reading it sets the flag.
    ''' </summary>
    <XmlElement("referenceIdentification")> Public referenceIdentification As detallistaOrderIdentificationReferenceIdentification()
    <XmlElement(DataType:="date")> Public ReferenceDate As Date
    <XmlIgnore()> Public ReferenceDateSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaOrderIdentificationReferenceIdentification
    <XmlAttribute()> Public type As detallistaOrderIdentificationReferenceIdentificationType
    ''' <summary>
    ''' XmlText makes Value the element's content, next to the type attribute. Type ON with Value
    ''' 123 gives a referenceIdentification element with type="ON" and content 123.
    ''' </summary>
    <XmlText()> Public Value As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaReferenceIdentification
    <XmlAttribute()> Public type As detallistaReferenceIdentificationType
    <XmlText()> Public Value As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaDeliveryNote
    ''' <summary>
    ''' In DeliveryNote, references are bare strings without a type attribute, unlike those in
    ''' orderIdentification.
    ''' </summary>
    <XmlElement("referenceIdentification")> Public referenceIdentification As String()
    <XmlElement(DataType:="date")> Public ReferenceDate As Date
    <XmlIgnore()> Public ReferenceDateSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaBuyer
    ''' <summary>
    ''' The contact name is nested three levels deep: contactInformation, then
    ''' personOrDepartmentName, then a text element. Any level left Nothing cuts off everything
    ''' below it.
    ''' </summary>
    Public gln As String
    Public contactInformation As detallistaBuyerContactInformation
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaBuyerContactInformation
    Public personOrDepartmentName As detallistaBuyerContactInformationPersonOrDepartmentName
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaBuyerContactInformationPersonOrDepartmentName
    Public text As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaSeller
    Public gln As String
    Public alternatePartyIdentification As detallistaSellerAlternatePartyIdentification
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaSellerAlternatePartyIdentification
    ''' <summary>
    ''' The type attribute is always written and defaults to SELLER_ASSIGNED_IDENTIFIER_FOR_A_PARTY.
    ''' </summary>
    <XmlAttribute()> Public type As detallistaSellerAlternatePartyIdentificationType
    <XmlText()> Public Value As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaShipTo
    Public gln As String
    Public nameAndAddress As detallistaShipToNameAndAddress
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaShipToNameAndAddress
    ''' <summary>
    ''' shipTo takes each address part as a String array that repeats its element. The
    ''' InvoiceCreator address below holds single strings instead.
    ''' </summary>
    <XmlElement("name")> Public name As String()
    <XmlElement("streetAddressOne")> Public streetAddressOne As String()
    <XmlElement("city")> Public city As String()
    <XmlElement("postalCode")> Public postalCode As String()
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaInvoiceCreator
    Public gln As String
    Public alternatePartyIdentification As detallistaInvoiceCreatorAlternatePartyIdentification
    Public nameAndAddress As detallistaInvoiceCreatorNameAndAddress
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaInvoiceCreatorAlternatePartyIdentification
    <XmlAttribute()> Public type As detallistaInvoiceCreatorAlternatePartyIdentificationType
    <XmlText()> Public Value As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaInvoiceCreatorNameAndAddress
    ''' <summary>
    ''' Each part left Nothing is omitted, so a partial address is written without empty elements.
    ''' </summary>
    Public name As String
    Public streetAddressOne As String
    Public city As String
    Public postalCode As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaCustoms
    Public gln As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaCurrency
    ''' <summary>
    ''' currencyFunction repeats once per entry, and rateOfChange appears only when its flag is
    ''' True. currencyISOCode is always written, and because XEU is the first member, an unassigned
    ''' code becomes XEU rather than MXN.
    ''' </summary>
    <XmlElement("currencyFunction")> Public currencyFunction As detallistaCurrencyCurrencyFunction()
    Public rateOfChange As Decimal
    <XmlIgnore()> Public rateOfChangeSpecified As Boolean
    <XmlAttribute()> Public currencyISOCode As detallistaCurrencyCurrencyISOCode
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaPaymentTerms
    Public netPayment As detallistaPaymentTermsNetPayment
    Public discountPayment As detallistaPaymentTermsDiscountPayment
    ''' <summary>
    ''' paymentTermsEvent is always written, as DATE_OF_INVOICE by default. The capitalised
    ''' PaymentTermsRelationTime attribute appears only when its flag is True.
    ''' </summary>
    <XmlAttribute()> Public paymentTermsEvent As detallistaPaymentTermsPaymentTermsEvent
    <XmlAttribute()> Public PaymentTermsRelationTime As detallistaPaymentTermsPaymentTermsRelationTime
    <XmlIgnore()> Public PaymentTermsRelationTimeSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaPaymentTermsNetPayment
    Public paymentTimePeriod As detallistaPaymentTermsNetPaymentPaymentTimePeriod
    <XmlAttribute()> Public netPaymentTermsType As detallistaPaymentTermsNetPaymentNetPaymentTermsType
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaPaymentTermsNetPaymentPaymentTimePeriod
    ''' <summary>
    ''' The due period becomes a timePeriodDue element with a timePeriod attribute and a child value
    ''' element. A value of 30 gives timePeriod="DAYS" with 30 inside value.
    ''' </summary>
    Public timePeriodDue As detallistaPaymentTermsNetPaymentPaymentTimePeriodTimePeriodDue
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaPaymentTermsNetPaymentPaymentTimePeriodTimePeriodDue
    Public value As String
    <XmlAttribute()> Public timePeriod As detallistaPaymentTermsNetPaymentPaymentTimePeriodTimePeriodDueTimePeriod
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaPaymentTermsDiscountPayment
    ''' <summary>
    ''' percentage is a String element and is omitted when Nothing. discountType is always written,
    ''' as ALLOWANCE_BY_PAYMENT_ON_TIME by default.
    ''' </summary>
    Public percentage As String
    <XmlAttribute()> Public discountType As detallistaPaymentTermsDiscountPaymentDiscountType
End Class

''' <summary>
''' This class has no members, so a set shipmentDetail serializes as an empty element. When reading,
''' nothing inside it is kept.
''' </summary>
<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaShipmentDetail
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaAllowanceCharge
    ''' <summary>
    ''' specialServicesType is written only when its flag is True. The two enum attributes are
    ''' always written, defaulting to ALLOWANCE_GLOBAL and OFF_INVOICE, and sequenceNumber is
    ''' dropped when Nothing.
    ''' </summary>
    Public specialServicesType As detallistaAllowanceChargeSpecialServicesType
    <XmlIgnore()> Public specialServicesTypeSpecified As Boolean
    Public monetaryAmountOrPercentage As detallistaAllowanceChargeMonetaryAmountOrPercentage
    <XmlAttribute()> Public allowanceChargeType As detallistaAllowanceChargeAllowanceChargeType
    <XmlAttribute()> Public settlementType As detallistaAllowanceChargeSettlementType
    <XmlAttribute()> Public sequenceNumber As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaAllowanceChargeMonetaryAmountOrPercentage
    Public rate As detallistaAllowanceChargeMonetaryAmountOrPercentageRate
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaAllowanceChargeMonetaryAmountOrPercentageRate
    ''' <summary>
    ''' percentage is always written. Its only possible base is INVOICE_VALUE, so that is the base
    ''' every written rate carries.
    ''' </summary>
    Public percentage As Decimal
    <XmlAttribute()> Public base As detallistaAllowanceChargeMonetaryAmountOrPercentageRateBase
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItem
    ''' <summary>
    ''' Line item children follow this declaration order, and each element name copies the field
    ''' name, including aditionalQuantity.
    ''' </summary>
    Public tradeItemIdentification As detallistaLineItemTradeItemIdentification
    <XmlElement("alternateTradeItemIdentification")> Public alternateTradeItemIdentification As detallistaLineItemAlternateTradeItemIdentification()
    Public tradeItemDescriptionInformation As detallistaLineItemTradeItemDescriptionInformation
    Public invoicedQuantity As detallistaLineItemInvoicedQuantity
    <XmlElement("aditionalQuantity")> Public aditionalQuantity As detallistaLineItemAditionalQuantity()
    Public grossPrice As detallistaLineItemGrossPrice
    Public netPrice As detallistaLineItemNetPrice
    Public AdditionalInformation As detallistaLineItemAdditionalInformation
    <XmlElement("Customs")> Public Customs As detallistaLineItemCustoms()
    Public LogisticUnits As detallistaLineItemLogisticUnits
    Public palletInformation As detallistaLineItemPalletInformation
    ''' <summary>
    ''' extendedAttributes writes a wrapper element containing one lotNumber child per entry.
    ''' </summary>
    <XmlArrayItem("lotNumber", IsNullable:=False)> Public extendedAttributes As detallistaLineItemLotNumber()
    <XmlElement("tradeItemTaxInformation")> Public tradeItemTaxInformation As detallistaLineItemTradeItemTaxInformation()
    Public totalLineAmount As detallistaLineItemTotalLineAmount

    ''' <summary>
    ''' type and number are String attributes, left out when Nothing.
    ''' </summary>
    <XmlAttribute()> Public type As String
    <XmlAttribute()> Public number As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemTradeItemIdentification
    Public gtin As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemAlternateTradeItemIdentification
    <XmlAttribute()> Public type As detallistaLineItemAlternateTradeItemIdentificationType
    ''' <summary>
    ''' XmlText on a String array writes the strings one after another as the element's content, so
    ''' entries 12 and 34 come out as 1234.
    ''' </summary>
    <XmlText()> Public Text As String()
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemTradeItemDescriptionInformation
    Public longText As String
    ''' <summary>
    ''' language is written only when its flag is True. Otherwise no language attribute appears,
    ''' even though ES is the zero value.
    ''' </summary>
    <XmlAttribute()> Public language As detallistaLineItemTradeItemDescriptionInformationLanguage
    <XmlIgnore()> Public languageSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemInvoicedQuantity
    <XmlAttribute()> Public unitOfMeasure As String
    <XmlText()> Public Text As String()
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemAditionalQuantity
    <XmlAttribute()> Public QuantityType As detallistaLineItemAditionalQuantityQuantityType
    <XmlText()> Public Text As String()
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemGrossPrice
    ''' <summary>
    ''' Amount is always written as a child element, as 0 when unset, keeping the Decimal's scale.
    ''' </summary>
    Public Amount As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemNetPrice
    Public Amount As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemAdditionalInformation
    ''' <summary>
    ''' At line level, a single referenceIdentification sits directly inside AdditionalInformation,
    ''' and its type can only be ON.
    ''' </summary>
    Public referenceIdentification As detallistaLineItemAdditionalInformationReferenceIdentification
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemAdditionalInformationReferenceIdentification
    <XmlAttribute()> Public type As detallistaLineItemAdditionalInformationReferenceIdentificationType
    <XmlText()> Public Value As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemCustoms
    Public gln As String
    Public alternatePartyIdentification As detallistaLineItemCustomsAlternatePartyIdentification
    ''' <summary>
    ''' This ReferenceDate has no Specified flag, so every Customs entry writes it. If it is never
    ''' set, Date's default gives 0001-01-01.
    ''' </summary>
    <XmlElement(DataType:="date")> Public ReferenceDate As Date
    Public nameAndAddress As detallistaLineItemCustomsNameAndAddress
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemCustomsAlternatePartyIdentification
    <XmlAttribute()> Public type As detallistaLineItemCustomsAlternatePartyIdentificationType
    <XmlText()> Public Value As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemCustomsNameAndAddress
    Public name As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemLogisticUnits
    Public serialShippingContainerCode As detallistaLineItemLogisticUnitsSerialShippingContainerCode
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemLogisticUnitsSerialShippingContainerCode
    ''' <summary>
    ''' The type attribute is always written, as BJ when not assigned.
    ''' </summary>
    <XmlAttribute()> Public type As detallistaLineItemLogisticUnitsSerialShippingContainerCodeType
    <XmlText()> Public Value As String
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemPalletInformation
    ''' <summary>
    ''' description carries only a type attribute, so it serializes as an empty element with that
    ''' attribute. transport wraps a methodOfPayment element.
    ''' </summary>
    Public palletQuantity As String
    Public description As detallistaLineItemPalletInformationDescription
    Public transport As detallistaLineItemPalletInformationTransport
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemPalletInformationDescription
    <XmlAttribute()> Public type As detallistaLineItemPalletInformationDescriptionType
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemPalletInformationTransport
    Public methodOfPayment As detallistaLineItemPalletInformationTransportMethodOfPayment
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemLotNumber
    ''' <summary>
    ''' productionDate is written as a date-only attribute, and only when productionDateSpecified is
    ''' True.
    ''' </summary>
    <XmlAttribute(DataType:="date")> Public productionDate As Date
    <XmlIgnore()> Public productionDateSpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemTradeItemTaxInformation
    ''' <summary>
    ''' taxTypeDescription is always written, as GST by default. taxCategory appears only with its
    ''' flag, and both amounts inside tradeItemTaxAmount are always written.
    ''' </summary>
    Public taxTypeDescription As detallistaLineItemTradeItemTaxInformationTaxTypeDescription
    Public referenceNumber As String
    Public tradeItemTaxAmount As detallistaLineItemTradeItemTaxInformationTradeItemTaxAmount
    Public taxCategory As detallistaLineItemTradeItemTaxInformationTaxCategory
    <XmlIgnore()> Public taxCategorySpecified As Boolean
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemTradeItemTaxInformationTradeItemTaxAmount
    Public taxPercentage As Decimal
    Public taxAmount As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemTotalLineAmount
    ''' <summary>
    ''' Gross and net totals each wrap their own Amount element, so setting one of them writes only
    ''' that wrapper.
    ''' </summary>
    Public grossAmount As detallistaLineItemTotalLineAmountGrossAmount
    Public netAmount As detallistaLineItemTotalLineAmountNetAmount
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemTotalLineAmountGrossAmount
    Public Amount As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaLineItemTotalLineAmountNetAmount
    Public Amount As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaTotalAmount
    Public Amount As Decimal
End Class

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Class detallistaTotalAllowanceCharge
    Public specialServicesType As detallistaTotalAllowanceChargeSpecialServicesType
    <XmlIgnore()> Public specialServicesTypeSpecified As Boolean
    ''' <summary>
    ''' Amount is a String, yet it is still gated by AmountSpecified, like the flags on the value
    ''' types. allowanceOrChargeType is always written, as ALLOWANCE by default.
    ''' </summary>
    Public Amount As String
    <XmlIgnore()> Public AmountSpecified As Boolean
    <XmlAttribute()> Public allowanceOrChargeType As detallistaTotalAllowanceChargeAllowanceOrChargeType
End Class

' The detallista code lists, only the codes the library assigns (each by name).

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaDocumentStatus
    ''' <summary>
    ''' Because documentStatus has no Specified flag, ORIGINAL, the zero member, is what an
    ''' untouched document carries.
    ''' </summary>
    ORIGINAL
    COPY
    REEMPLAZA
    DELETE
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaRequestForPaymentIdentificationEntityType
    ''' <summary>
    ''' The names are written verbatim, underscores included, as the entityType text.
    ''' </summary>
    INVOICE
    DEBIT_NOTE
    CREDIT_NOTE
    LEASE_RECEIPT
    HONORARY_RECEIPT
    PARTIAL_INVOICE
    TRANSPORT_DOCUMENT
    AUTO_INVOICE
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaSpecialInstructionCode
    AAB
    DUT
    PUR
    ZZZ
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaOrderIdentificationReferenceIdentificationType
    ''' <summary>
    ''' The brackets only escape the VB keyword ON, so this member serializes as ON; the same holds
    ''' for the other [ON] members.
    ''' </summary>
    [ON]
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaReferenceIdentificationType
    AAE
    CK
    ACE
    ATZ
    DQ
    IV
    [ON]
    AWR
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaSellerAlternatePartyIdentificationType
    SELLER_ASSIGNED_IDENTIFIER_FOR_A_PARTY
    IEPS_REFERENCE
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaInvoiceCreatorAlternatePartyIdentificationType
    VA
    IA
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaCurrencyCurrencyISOCode
    ''' <summary>
    ''' XEU comes first, so it is the currency code of any detallistaCurrency whose code is never
    ''' assigned.
    ''' </summary>
    XEU
    USD
    MXN
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaCurrencyCurrencyFunction
    BILLING_CURRENCY
    PRICE_CURRENCY
    PAYMENT_CURRENCY
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaPaymentTermsPaymentTermsEvent
    DATE_OF_INVOICE
    EFFECTIVE_DATE
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaPaymentTermsPaymentTermsRelationTime
    REFERENCE_AFTER
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaPaymentTermsNetPaymentNetPaymentTermsType
    BASIC_NET
    END_OF_MONTH
    BASIC_DISCOUNT_OFFERED
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaPaymentTermsNetPaymentPaymentTimePeriodTimePeriodDueTimePeriod
    DAYS
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaPaymentTermsDiscountPaymentDiscountType
    ALLOWANCE_BY_PAYMENT_ON_TIME
    SANCTION
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaAllowanceChargeAllowanceChargeType
    ALLOWANCE_GLOBAL
    CHARGE_GLOBAL
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaAllowanceChargeSettlementType
    OFF_INVOICE
    BILL_BACK
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaAllowanceChargeSpecialServicesType
    ''' <summary>
    ''' Member order fixes the underlying integers. Here AA is 0 and ADS is 4, which differs from
    ''' the total-level list below.
    ''' </summary>
    AA
    AJ
    ADO
    ADT
    ADS
    ABZ
    DA
    EAA
    EAB
    PI
    TAE
    SAB
    RAA
    PAD
    FG
    FA
    TD
    TS
    TX
    TZ
    ZZZ
    VAB
    UM
    DI
    CAC
    COD
    ' The schema lists EAB twice; the second one keeps its code.
    <XmlEnum("EAB")> EAB1
    FC
    FI
    HD
    QD
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaAllowanceChargeMonetaryAmountOrPercentageRateBase
    INVOICE_VALUE
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaLineItemAlternateTradeItemIdentificationType
    BUYER_ASSIGNED
    SUPPLIER_ASSIGNED
    SERIAL_NUMBER
    GLOBAL_TRADE_ITEM_IDENTIFICATION
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaLineItemTradeItemDescriptionInformationLanguage
    ES
    EN
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaLineItemAditionalQuantityQuantityType
    NUM_CONSUMER_UNITS
    FREE_GOODS
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaLineItemAdditionalInformationReferenceIdentificationType
    [ON]
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaLineItemCustomsAlternatePartyIdentificationType
    TN
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaLineItemLogisticUnitsSerialShippingContainerCodeType
    BJ
    SRV
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaLineItemPalletInformationDescriptionType
    EXCHANGE_PALLETS
    RETURN_PALLETS
    ''' <summary>
    ''' Written by name exactly as spelled, including the lowercase x.
    ''' </summary>
    PALLET_80x100
    ''' <summary>
    ''' The brackets only escape the VB keyword Case, so this member serializes as CASE.
    ''' </summary>
    [CASE]
    BOX
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaLineItemPalletInformationTransportMethodOfPayment
    PREPAID_BY_SELLER
    PAID_BY_BUYER
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaLineItemTradeItemTaxInformationTaxTypeDescription
    GST
    VAT
    LAC
    AAA
    ADD
    FRE
    LOC
    STT
    OTH
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaLineItemTradeItemTaxInformationTaxCategory
    ''' <summary>
    ''' TRANSFERIDO is the zero member, but it is written only when taxCategorySpecified is True.
    ''' </summary>
    TRANSFERIDO
    RETENIDO
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaTotalAllowanceChargeAllowanceOrChargeType
    ALLOWANCE
    CHARGE
End Enum

<XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/detallista")>
Public Enum detallistaTotalAllowanceChargeSpecialServicesType
    ''' <summary>
    ''' This list shares codes with detallistaAllowanceChargeSpecialServicesType but in a different
    ''' order, so ADS is 1 here and 4 there. Casting one enum to the other would change the code, so
    ''' map between them by name.
    ''' </summary>
    AA
    ADS
    ADO
    ABZ
    DA
    EAA
    PI
    TAE
    SAB
    RAA
    PAD
    FG
    FA
    TD
    TS
    TX
    ZZZ
    VAB
    UM
    DI
    ADT
    AJ
    CAC
    COD
    EAB
    FC
    FI
    HD
    QD
End Enum

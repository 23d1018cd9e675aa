Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.Xml
Imports System.IO
Partial Public Class CFDI40

#Region "Variables para generar xml"

#End Region

#Region "Métodos para generacion del XML"

#Region "Complemento Detallista"

    ''' <summary>
    ''' Appends one line item to Detallistas.lineItem per call. The integer arguments are indexes
    ''' into the enum mappings below, and each section built here receives exactly one element.
    ''' </summary>
    Public Sub LineItemDetallistaXML(ByVal number As String, ByVal gtin As String, ByVal IDType As Integer, ByVal IDText As String,
                                     ByVal LanguageSpecified As Boolean, ByVal Language As Integer, ByVal longText As String,
                                     ByVal unitOfMeasure As String, ByVal QTYOfMeasure As String, ByVal aditionalQuantityValue As Integer, ByVal aditionalQuantityQTY As Decimal, ByVal GPamount As Decimal, ByVal NPamount As Decimal,
                                     ByVal gln As String, ByVal referenceIdentification As String, ByVal alternatePartyIdentification As String, ByVal ReferenceDate As DateTime,
                                     ByVal NameAndAddress As String, ByVal serialShippingContainerCode As Integer, ByVal serialShippingContainerValue As String,
                                     ByVal palletQuantity As String, ByVal palletInformation As Integer, ByVal methodOfPayment As Integer,
                                     ByVal productionDateEspecified As Boolean, ByVal productionDate As DateTime,
                                     ByVal allowanceChargeType As Integer, ByVal settlementType As Integer, ByVal sequenceNumber As String,
                                     ByVal specialServicesTypeSpecified As Boolean, ByVal specialServicesType As Integer, ByVal MAPpercentage As Decimal,
                                     ByVal taxTypeDescription As Integer, ByVal referenceNumber As String, ByVal taxAmount As Decimal,
                                     ByVal taxPercentage As Decimal, ByVal taxCategorySpecified As Boolean, ByVal taxCategory As Integer,
                                     ByVal TLAgrossAmount As Decimal, ByVal TLAnetAmount As Decimal)


        ' Detallistas must already be set, and only the lineItem array is created on demand. With
        ' two items present, size is 2, the array is grown to bounds 0..2 and the new item lands
        ' at index 2. Earlier items keep their positions. With no array yet, size 0 gives a single
        ' slot.
        Dim size As Integer
        ' The Nothing test is needed because Count cannot be read from a missing array. The first
        ' call takes the size 0 branch. Every later call reads the current element count, which
        ' for a zero-based array is one more than the highest index and so names the first free
        ' slot.
        If (Detallistas.lineItem Is Nothing) Then
            size = 0
        Else
            ' Count is read before the ReDim below, so it still holds the old length. Read after
            ' the resize, it would point one past the new last slot, and the assignments that
            ' follow would go out of range.
            size = Detallistas.lineItem.Count
        End If

        'agregando tamaño
        ReDim Preserve Detallistas.lineItem(size)



        ' ReDim Preserve copies the old items across but leaves the new slot holding Nothing. The
        ' item object has to be created here, before any of the member assignments below touch it.
        Detallistas.lineItem(size) = New detallistaLineItem


        'número de la partida
        Detallistas.lineItem(size).type = "SimpleInvoiceLineItemType"
        ' The number is stored exactly as passed. Nothing here compares it with the numbers of
        ' items already in the array, so two calls with the same number produce two items that
        ' carry it.
        Detallistas.lineItem(size).number = number

        'tradeItemIdentification
        Detallistas.lineItem(size).tradeItemIdentification = New detallistaLineItemTradeItemIdentification()
        ' The GTIN is copied in as given. No length or check-digit test is made here.
        Detallistas.lineItem(size).tradeItemIdentification.gtin = gtin

        ' A fresh single-element array per call, so a line item carries exactly one alternate
        ' identification.
        Dim altraiden(0) As detallistaLineItemAlternateTradeItemIdentification


        ' A local array element starts as Nothing, like the new line item slot, so it is
        ' constructed before its type and text are set. The array is filled locally and handed to
        ' the item only once complete.
        altraiden(0) = New detallistaLineItemAlternateTradeItemIdentification()

        'AlternateTradeItemIdentification
        Select Case IDType
            ' IDType 0 to 3 picks the identification type. Any other number matches no case and
            ' leaves type as constructed.
            Case 0
                ' Tracing IDType 2: cases 0 and 1 fail, case 2 matches and the identification is
                ' marked SERIAL_NUMBER. The text set below is stored the same way whichever type
                ' is chosen.
                altraiden(0).type = detallistaLineItemAlternateTradeItemIdentificationType.BUYER_ASSIGNED
            Case 1
                altraiden(0).type = detallistaLineItemAlternateTradeItemIdentificationType.SUPPLIER_ASSIGNED
            Case 2
                altraiden(0).type = detallistaLineItemAlternateTradeItemIdentificationType.SERIAL_NUMBER
            Case 3
                altraiden(0).type = detallistaLineItemAlternateTradeItemIdentificationType.GLOBAL_TRADE_ITEM_IDENTIFICATION
        End Select

        'ID de la partida
        ReDim Preserve altraiden(0).Text(0)
        ' Whatever Text held before, the ReDim above leaves it with exactly one slot at index 0,
        ' and that slot receives the caller's identifier. A longer array would be cut back to one
        ' element, so only one text value per identification survives.
        altraiden(0).Text(0) = IDText

        ' The element is complete here, so the line item is given an alternate identification
        ' built entirely by this call.
        Detallistas.lineItem(size).alternateTradeItemIdentification = altraiden

        ' TradeItemDescriptionInformation
        Detallistas.lineItem(size).tradeItemDescriptionInformation = New detallistaLineItemTradeItemDescriptionInformation()
        ' XmlSerializer writes language only when languageSpecified is True. With False, the
        ' Language argument has no effect on the output.
        Detallistas.lineItem(size).tradeItemDescriptionInformation.languageSpecified = LanguageSpecified
        'idioma
        Select Case Language
            ' Language 0 gives ES and 1 gives EN. Any other value leaves the constructed language
            ' in place, and if LanguageSpecified is True, that constructed value is the one
            ' written.
            Case 0
                Detallistas.lineItem(size).tradeItemDescriptionInformation.language = detallistaLineItemTradeItemDescriptionInformationLanguage.ES
            Case 1
                Detallistas.lineItem(size).tradeItemDescriptionInformation.language = detallistaLineItemTradeItemDescriptionInformationLanguage.EN
        End Select

        'descripcion de la partida
        Detallistas.lineItem(size).tradeItemDescriptionInformation.longText = longText

        ' InvoicedQuantity
        Detallistas.lineItem(size).invoicedQuantity = New detallistaLineItemInvoicedQuantity()

        'unidad de medida
        ReDim Preserve Detallistas.lineItem(size).invoicedQuantity.Text(0)

        ' The unit goes into unitOfMeasure and the quantity into the single text slot sized above.
        ' The quantity stays a string, so no numeric parsing, rounding or sign check happens here.
        Detallistas.lineItem(size).invoicedQuantity.unitOfMeasure = unitOfMeasure
        Detallistas.lineItem(size).invoicedQuantity.Text(0) = QTYOfMeasure


        'AditionalQuantity
        Dim aditquan(0) As detallistaLineItemAditionalQuantity

        ' This follows the same pattern as the alternate identification: a one-element local
        ' array, a new object in slot 0, then the whole array assigned to the item.
        aditquan(0) = New detallistaLineItemAditionalQuantity()

        ' aditionalQuantityValue 0 marks the quantity as NUM_CONSUMER_UNITS and 1 as FREE_GOODS.
        ' Any other value matches no case, and the constructed QuantityType stays.
        Select Case aditionalQuantityValue
            Case 0
                aditquan(0).QuantityType = detallistaLineItemAditionalQuantityQuantityType.NUM_CONSUMER_UNITS
            Case 1
                aditquan(0).QuantityType = detallistaLineItemAditionalQuantityQuantityType.FREE_GOODS
        End Select

        ReDim Preserve aditquan(0).Text(0)
        ' Unlike the invoiced quantity, this one arrives as a Decimal. It is placed in the
        ' one-slot Text array made by the ReDim just above.
        aditquan(0).Text(0) = aditionalQuantityQTY

        ' The local array replaces any additional quantity already on the item, so each item ends
        ' with this single entry.
        Detallistas.lineItem(size).aditionalQuantity = aditquan

        'grossPrice
        Detallistas.lineItem(size).grossPrice = New detallistaLineItemGrossPrice()
        ' Gross and net unit prices are stored separately as given. Nothing checks that net is at
        ' most gross or that either is positive, and neither is derived from the quantity.
        Detallistas.lineItem(size).grossPrice.Amount = GPamount

        'netPrice
        Detallistas.lineItem(size).netPrice = New detallistaLineItemNetPrice()
        Detallistas.lineItem(size).netPrice.Amount = NPamount

        'AdditionalInformation
        Detallistas.lineItem(size).AdditionalInformation = New detallistaLineItemAdditionalInformation()
        ' Each nested object must exist before its type and Value can be set, which is why every
        ' level of this block is constructed before it is filled.
        Detallistas.lineItem(size).AdditionalInformation.referenceIdentification = New detallistaLineItemAdditionalInformationReferenceIdentification()
        ' The reference type is always ON; only the value comes from the caller.
        Detallistas.lineItem(size).AdditionalInformation.referenceIdentification.type = detallistaLineItemAdditionalInformationReferenceIdentificationType.ON
        ' The reference value is stored without trimming or a length check.
        Detallistas.lineItem(size).AdditionalInformation.referenceIdentification.Value = referenceIdentification

        'Customs
        Dim customs(0) As detallistaLineItemCustoms

        customs(0) = New detallistaLineItemCustoms()
        ' Each customs entry carries the GLN passed for this item. Since an item holds one entry,
        ' different customs data needs a separate line item call.
        customs(0).gln = gln

        customs(0).alternatePartyIdentification = New detallistaLineItemCustomsAlternatePartyIdentification
        ' The alternate party type is always TN; only the value comes from the caller.
        customs(0).alternatePartyIdentification.type = detallistaLineItemCustomsAlternatePartyIdentificationType.TN
        customs(0).alternatePartyIdentification.Value = alternatePartyIdentification
        ' The DateTime is assigned as given, with no conversion or truncation in this method.
        customs(0).ReferenceDate = ReferenceDate

        customs(0).nameAndAddress = New detallistaLineItemCustomsNameAndAddress
        ' Only the name member of nameAndAddress is filled, and it receives the NameAndAddress
        ' argument.
        customs(0).nameAndAddress.name = NameAndAddress

        ' Assigning replaces the array, so each line item has a single customs entry.
        Detallistas.lineItem(size).Customs = customs


        'LogisticUnits
        Detallistas.lineItem(size).LogisticUnits = New detallistaLineItemLogisticUnits()

        'serialShippingcontainer
        Detallistas.lineItem(size).LogisticUnits.serialShippingContainerCode = New detallistaLineItemLogisticUnitsSerialShippingContainerCode()

        ' 0 selects BJ and 1 SRV. The value below is set whatever the code, and another code
        ' leaves type as constructed.
        Select Case serialShippingContainerCode
            Case 0
                Detallistas.lineItem(size).LogisticUnits.serialShippingContainerCode.type = detallistaLineItemLogisticUnitsSerialShippingContainerCodeType.BJ
            Case 1
                Detallistas.lineItem(size).LogisticUnits.serialShippingContainerCode.type = detallistaLineItemLogisticUnitsSerialShippingContainerCodeType.SRV
        End Select
        ' The container value is taken from the caller unchanged. A code and a value that do not
        ' belong together are not caught here.
        Detallistas.lineItem(size).LogisticUnits.serialShippingContainerCode.Value = serialShippingContainerValue

        Detallistas.lineItem(size).palletInformation = New detallistaLineItemPalletInformation
        ' palletQuantity is a string and is kept as given, without parsing or a range check.
        Detallistas.lineItem(size).palletInformation.palletQuantity = palletQuantity
        'descripcion
        Detallistas.lineItem(size).palletInformation.description = New detallistaLineItemPalletInformationDescription
        ' Codes 0 to 4 are mapped; any other value leaves the description type as constructed.
        Select Case palletInformation
            ' Tracing palletInformation 2: cases 0 and 1 fail, case 2 matches and the description
            ' type becomes PALLET_80x100.
            Case 0
                Detallistas.lineItem(size).palletInformation.description.type = detallistaLineItemPalletInformationDescriptionType.EXCHANGE_PALLETS
            Case 1
                Detallistas.lineItem(size).palletInformation.description.type = detallistaLineItemPalletInformationDescriptionType.RETURN_PALLETS
            Case 2
                Detallistas.lineItem(size).palletInformation.description.type = detallistaLineItemPalletInformationDescriptionType.PALLET_80x100
            Case 3
                Detallistas.lineItem(size).palletInformation.description.type = detallistaLineItemPalletInformationDescriptionType.CASE
            Case 4
                Detallistas.lineItem(size).palletInformation.description.type = detallistaLineItemPalletInformationDescriptionType.BOX
        End Select

        'transport
        Detallistas.lineItem(size).palletInformation.transport = New detallistaLineItemPalletInformationTransport
        ' This fills the pallet transport payment method, not an invoice payment field.
        Select Case methodOfPayment
            ' 0 maps to PREPAID_BY_SELLER and 1 to PAID_BY_BUYER. Another code leaves the
            ' constructed method in place.
            Case 0
                Detallistas.lineItem(size).palletInformation.transport.methodOfPayment = detallistaLineItemPalletInformationTransportMethodOfPayment.PREPAID_BY_SELLER
            Case 1
                Detallistas.lineItem(size).palletInformation.transport.methodOfPayment = detallistaLineItemPalletInformationTransportMethodOfPayment.PAID_BY_BUYER
        End Select

        'lineItem
        'lotNumber = productionDate
        ReDim Preserve Detallistas.lineItem(size).extendedAttributes(0)
        ' The ReDim gives extendedAttributes exactly one slot, and this line puts a lot number
        ' object in it. Only its production date and that date's flag are filled below.
        Detallistas.lineItem(size).extendedAttributes(0) = New detallistaLineItemLotNumber()
        ' With productionDateEspecified False, XmlSerializer leaves productionDate out, whatever
        ' date is passed.
        Detallistas.lineItem(size).extendedAttributes(0).productionDateSpecified = productionDateEspecified
        Detallistas.lineItem(size).extendedAttributes(0).productionDate = productionDate

        'AllowanceCharge
        Dim allowancecharge(0) As detallistaAllowanceCharge

        allowancecharge(0) = New detallistaAllowanceCharge()

        Select Case allowanceChargeType
            Case 0
                allowancecharge(0).allowanceChargeType = detallistaAllowanceChargeAllowanceChargeType.ALLOWANCE_GLOBAL
            Case 1
                allowancecharge(0).allowanceChargeType = detallistaAllowanceChargeAllowanceChargeType.CHARGE_GLOBAL
        End Select

        Select Case settlementType
            Case 0
                allowancecharge(0).settlementType = detallistaAllowanceChargeSettlementType.BILL_BACK
            Case 1
                allowancecharge(0).settlementType = detallistaAllowanceChargeSettlementType.OFF_INVOICE
        End Select

        allowancecharge(0).sequenceNumber = sequenceNumber
        allowancecharge(0).specialServicesTypeSpecified = specialServicesTypeSpecified

        'specialServicesType
        Select Case specialServicesType

            Case 0
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.AA
            Case 1
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.AJ
            Case 2
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.ADO
            Case 3
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.ADT
            Case 4
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.ADS
            Case 5
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.ABZ
            Case 6
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.DA
            Case 7
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.EAA
            Case 8
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.EAB
            Case 9
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.PI
            Case 10
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.TAE
            Case 11
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.SAB
            Case 12
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.RAA
            Case 13
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.PAD
            Case 14
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.FG
            Case 15
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.FA
            Case 16
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.TD
            Case 17
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.TS
            Case 18
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.TX
            Case 19
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.TZ
            Case 20
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.ZZZ
            Case 21
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.VAB
            Case 22
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.UM
            Case 23
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.DI
            Case 24
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.CAC
            Case 25
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.COD
            Case 26
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.EAB1
            Case 27
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.FC
            Case 28
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.FI
            Case 29
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.HD
            Case 30
                allowancecharge(0).specialServicesType = detallistaAllowanceChargeSpecialServicesType.QD
        End Select

        'MonetaryAmountOrPercentage
        allowancecharge(0).monetaryAmountOrPercentage = New detallistaAllowanceChargeMonetaryAmountOrPercentage

        allowancecharge(0).monetaryAmountOrPercentage.rate = New detallistaAllowanceChargeMonetaryAmountOrPercentageRate
        allowancecharge(0).monetaryAmountOrPercentage.rate.base = detallistaAllowanceChargeMonetaryAmountOrPercentageRateBase.INVOICE_VALUE
        allowancecharge(0).monetaryAmountOrPercentage.rate.percentage = MAPpercentage


        'taxinformation
        Dim taxInfo(0) As detallistaLineItemTradeItemTaxInformation

        ' Tax information uses the same one-element local array pattern and is attached to the
        ' item only at the end of this block.
        taxInfo(0) = New detallistaLineItemTradeItemTaxInformation()

        ' Codes 0 to 8 run GST, VAT, LAC, AAA, ADD, FRE, LOC, STT, OTH in that order, so 1 records
        ' VAT. A value below 0 or above 8 leaves the constructed value.
        Select Case taxTypeDescription
            Case 0
                taxInfo(0).taxTypeDescription = detallistaLineItemTradeItemTaxInformationTaxTypeDescription.GST
            Case 1
                taxInfo(0).taxTypeDescription = detallistaLineItemTradeItemTaxInformationTaxTypeDescription.VAT
            Case 2
                taxInfo(0).taxTypeDescription = detallistaLineItemTradeItemTaxInformationTaxTypeDescription.LAC
            Case 3
                taxInfo(0).taxTypeDescription = detallistaLineItemTradeItemTaxInformationTaxTypeDescription.AAA
            Case 4
                taxInfo(0).taxTypeDescription = detallistaLineItemTradeItemTaxInformationTaxTypeDescription.ADD
            Case 5
                taxInfo(0).taxTypeDescription = detallistaLineItemTradeItemTaxInformationTaxTypeDescription.FRE
            Case 6
                taxInfo(0).taxTypeDescription = detallistaLineItemTradeItemTaxInformationTaxTypeDescription.LOC
            Case 7
                taxInfo(0).taxTypeDescription = detallistaLineItemTradeItemTaxInformationTaxTypeDescription.STT
            Case 8
                taxInfo(0).taxTypeDescription = detallistaLineItemTradeItemTaxInformationTaxTypeDescription.OTH
        End Select

        ' referenceNumber is a free string stored unchanged.
        taxInfo(0).referenceNumber = referenceNumber

        'taxAmount
        taxInfo(0).tradeItemTaxAmount = New detallistaLineItemTradeItemTaxInformationTradeItemTaxAmount
        ' Amount and percentage are stored independently. The method does not derive the amount
        ' from the percentage and a price, so keeping them consistent is the caller's job.
        taxInfo(0).tradeItemTaxAmount.taxAmount = taxAmount

        'taxPercentage
        taxInfo(0).tradeItemTaxAmount.taxPercentage = taxPercentage
        ' With taxCategorySpecified False, the category chosen below is left out of the serialized
        ' XML. With True, a taxCategory outside 0 and 1 writes the constructed value.
        taxInfo(0).taxCategorySpecified = taxCategorySpecified

        Select Case taxCategory
            Case 0
                taxInfo(0).taxCategory = detallistaLineItemTradeItemTaxInformationTaxCategory.TRANSFERIDO
            Case 1
                taxInfo(0).taxCategory = detallistaLineItemTradeItemTaxInformationTaxCategory.RETENIDO
        End Select
        ' Assigning the array replaces any earlier tax information on this item, leaving exactly
        ' one tax entry.
        Detallistas.lineItem(size).tradeItemTaxInformation = taxInfo

        'totalLineAmount
        Detallistas.lineItem(size).totalLineAmount = New detallistaLineItemTotalLineAmount

        Detallistas.lineItem(size).totalLineAmount.grossAmount = New detallistaLineItemTotalLineAmountGrossAmount
        ' Line totals come straight from the arguments rather than from quantity times price. A
        ' quantity of 3 at a net price of 10 does not force a net line amount of 30; whatever
        ' TLAnetAmount says is stored.
        Detallistas.lineItem(size).totalLineAmount.grossAmount.Amount = TLAgrossAmount
        Detallistas.lineItem(size).totalLineAmount.netAmount = New detallistaLineItemTotalLineAmountNetAmount
        Detallistas.lineItem(size).totalLineAmount.netAmount.Amount = TLAnetAmount
    End Sub

    ''' <summary>
    ''' Short overload: fills only identification, description, invoiced quantity, prices and line
    ''' totals. Additional quantity, customs, logistic units, pallet information and extended
    ''' attributes are never created here and stay Nothing.
    ''' </summary>
    Public Sub LineItemDetallistaXML(ByVal number As String, ByVal gtin As String, ByVal IDType As Integer, ByVal IDText As String,
                                     ByVal LanguageSpecified As Boolean, ByVal Language As Integer, ByVal longText As String,
                                     ByVal unitOfMeasure As String, ByVal QTYOfMeasure As String, ByVal GPamount As Decimal, ByVal NPamount As Decimal,
                                     ByVal TLAgrossAmount As Decimal, ByVal TLAnetAmount As Decimal)

        ' Same append rule as the full overload: the new item always goes after the existing ones.
        Dim size As Integer
        ' Both overloads append to the same lineItem array, so full and short items can be mixed,
        ' and they keep the order in which the calls were made.
        If (Detallistas.lineItem Is Nothing) Then
            size = 0
        Else
            size = Detallistas.lineItem.Count
        End If

        'agregando tamaño
        ReDim Preserve Detallistas.lineItem(size)
        ' As in the full overload, the new slot holds Nothing until this line creates the item.
        Detallistas.lineItem(size) = New detallistaLineItem

        'número de la partida
        Detallistas.lineItem(size).number = number
        ' Setting number before type here, the reverse of the full overload, changes nothing in
        ' the output, because XmlSerializer orders members by the type's declaration, not by the
        ' order of assignment.
        Detallistas.lineItem(size).type = "SimpleInvoiceLineItemType"

        'tradeItemIdentification
        Detallistas.lineItem(size).tradeItemIdentification = New detallistaLineItemTradeItemIdentification()
        Detallistas.lineItem(size).tradeItemIdentification.gtin = gtin

        Dim altraiden(0) As detallistaLineItemAlternateTradeItemIdentification


        altraiden(0) = New detallistaLineItemAlternateTradeItemIdentification()

        'AlternateTradeItemIdentification
        Select Case IDType
            ' The IDType codes map exactly as in the full overload, so a caller can switch
            ' overloads without renumbering.
            Case 0
                altraiden(0).type = detallistaLineItemAlternateTradeItemIdentificationType.BUYER_ASSIGNED
            Case 1
                altraiden(0).type = detallistaLineItemAlternateTradeItemIdentificationType.SUPPLIER_ASSIGNED
            Case 2
                altraiden(0).type = detallistaLineItemAlternateTradeItemIdentificationType.SERIAL_NUMBER
            Case 3
                altraiden(0).type = detallistaLineItemAlternateTradeItemIdentificationType.GLOBAL_TRADE_ITEM_IDENTIFICATION
        End Select

        'ID de la partida
        ReDim Preserve altraiden(0).Text(0)
        ' The ReDim above leaves Text with a single slot, so only this one identifier is kept.
        altraiden(0).Text(0) = IDText
        Detallistas.lineItem(size).alternateTradeItemIdentification = altraiden

        ' TradeItemDescriptionInformation
        Detallistas.lineItem(size).tradeItemDescriptionInformation = New detallistaLineItemTradeItemDescriptionInformation()
        Detallistas.lineItem(size).tradeItemDescriptionInformation.languageSpecified = LanguageSpecified

        'idioma
        Select Case Language
            ' 0 is ES and 1 is EN. Other codes keep the constructed language.
            Case 0
                Detallistas.lineItem(size).tradeItemDescriptionInformation.language = detallistaLineItemTradeItemDescriptionInformationLanguage.ES
            Case 1
                Detallistas.lineItem(size).tradeItemDescriptionInformation.language = detallistaLineItemTradeItemDescriptionInformationLanguage.EN
        End Select

        'descripcion de la partida
        Detallistas.lineItem(size).tradeItemDescriptionInformation.longText = longText

        ' InvoicedQuantity
        Detallistas.lineItem(size).invoicedQuantity = New detallistaLineItemInvoicedQuantity()

        'unidad de medida
        ReDim Preserve Detallistas.lineItem(size).invoicedQuantity.Text(0)

        ' The quantity is stored as a string, unparsed, in the one slot made by the ReDim above.
        Detallistas.lineItem(size).invoicedQuantity.unitOfMeasure = unitOfMeasure
        Detallistas.lineItem(size).invoicedQuantity.Text(0) = QTYOfMeasure

        'grossPrice
        Detallistas.lineItem(size).grossPrice = New detallistaLineItemGrossPrice()
        ' Prices and totals are taken as given. None is computed from another, just as in the full
        ' overload.
        Detallistas.lineItem(size).grossPrice.Amount = GPamount

        'netPrice
        Detallistas.lineItem(size).netPrice = New detallistaLineItemNetPrice()
        Detallistas.lineItem(size).netPrice.Amount = NPamount

        ' This overload does not set tax information either, so tradeItemTaxInformation is not
        ' filled on items it creates.
        Detallistas.lineItem(size).totalLineAmount = New detallistaLineItemTotalLineAmount
        Detallistas.lineItem(size).totalLineAmount.grossAmount = New detallistaLineItemTotalLineAmountGrossAmount
        Detallistas.lineItem(size).totalLineAmount.grossAmount.Amount = TLAgrossAmount
        Detallistas.lineItem(size).totalLineAmount.netAmount = New detallistaLineItemTotalLineAmountNetAmount
        Detallistas.lineItem(size).totalLineAmount.netAmount.Amount = TLAnetAmount
    End Sub

    ''' <summary>
    ''' Replaces any earlier total with a new object, so only the last call counts.
    ''' </summary>
    Public Sub TotalAmount(ByVal totalAmount As Decimal)
        Detallistas.totalAmount = New detallistaTotalAmount()
        ' Any Decimal is accepted, including zero or a negative value. Nothing compares it with
        ' the line totals added by LineItemDetallistaXML.
        Detallistas.totalAmount.Amount = totalAmount
    End Sub


    ''' <summary>
    ''' Appends one total allowance or charge per call, growing the array the same way as line
    ''' items. With one entry present, the new one goes at index 1. Detallistas must already be set.
    ''' </summary>
    Public Sub TotalAllowanceChargeDetallistaXML(ByVal allowanceOrChargeType As Integer, ByVal specialServicesTypeSpecified As Boolean, ByVal specialServicesType As Integer,
                                                 ByVal AmountSpecified As Boolean, ByVal Amount As String)

        Dim size As Integer

        ' An absent array gives size 0, so the first entry goes to index 0, and the ReDim below
        ' creates the array from nothing.
        If (Detallistas.TotalAllowanceCharge Is Nothing) Then
            size = 0
        Else
            ' With three entries present, size becomes 3, the array grows to bounds 0..3, and
            ' entries 0 to 2 stay untouched.
            size = Detallistas.TotalAllowanceCharge.Count
        End If

        'increase length in the array
        ReDim Preserve Detallistas.TotalAllowanceCharge(size)

        'create an object in the new space
        Detallistas.TotalAllowanceCharge(size) = New detallistaTotalAllowanceCharge

        'allowanceOrChargeType
        Select Case allowanceOrChargeType
            ' Only 0 and 1 are mapped; any other value leaves allowanceOrChargeType as
            ' constructed.
            Case 0
                ' For example, 1 stores CHARGE. The special services flag and code below are set
                ' independently of this choice.
                Detallistas.TotalAllowanceCharge(size).allowanceOrChargeType = detallistaTotalAllowanceChargeAllowanceOrChargeType.ALLOWANCE
            Case 1
                Detallistas.TotalAllowanceCharge(size).allowanceOrChargeType = detallistaTotalAllowanceChargeAllowanceOrChargeType.CHARGE
        End Select

        'specialServicesType
        Detallistas.TotalAllowanceCharge(size).specialServicesTypeSpecified = specialServicesTypeSpecified
        ' These codes are numbered differently from the special services codes in
        ' LineItemDetallistaXML. Here 1 maps to ADS and 21 to AJ, while there 1 maps to AJ. A
        ' value outside 0 to 28 matches no case and leaves the field as constructed.
        Select Case specialServicesType
            ' Tracing 20: every case up to 19 fails, and case 20 records ADT.
            Case 0
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.AA
            Case 1
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.ADS
            Case 2
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.ADO
            Case 3
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.ABZ
            Case 4
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.DA
            Case 5
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.EAA
            Case 6
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.PI
            Case 7
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.TAE
            Case 8
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.SAB
            Case 9
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.RAA
            Case 10
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.PAD
            Case 11
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.FG
            Case 12
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.FA
            Case 13
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.TD
            Case 14
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.TS
            Case 15
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.TX
            Case 16
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.ZZZ
            Case 17
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.VAB
            Case 18
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.UM
            Case 19
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.DI
            Case 20
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.ADT
            Case 21
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.AJ
            Case 22
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.CAC
            Case 23
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.COD
            Case 24
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.EAB
            Case 25
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.FC
            Case 26
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.FI
            Case 27
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.HD
            Case 28
                ' 28 is the last mapped code, so codes in this list run from 0 to 28 with no gaps.
                Detallistas.TotalAllowanceCharge(size).specialServicesType = detallistaTotalAllowanceChargeSpecialServicesType.QD
        End Select

        'amount
        Detallistas.TotalAllowanceCharge(size).AmountSpecified = AmountSpecified
        ' Amount is stored as the caller's string, with no formatting or range check here. With
        ' AmountSpecified False, XmlSerializer leaves it out.
        Detallistas.TotalAllowanceCharge(size).Amount = Amount
    End Sub
#End Region

#Region "Complemento Nomina"

    ''' <summary>
    ''' An absent payroll complement yields an empty string rather than an error.
    ''' </summary>
    Public Function nominaXML() As String
        ' The early return happens before any serializer is built, so a caller can test for an
        ' empty result instead of handling an exception.
        If nomina Is Nothing Then Return ""

        ' An XmlSerializer built from a type alone reuses the serialization code generated for
        ' that type within the process, so constructing one on every call does not rebuild that
        ' code each time.
        Dim xmlSerializer As New XmlSerializer(GetType(Nomina))
        ' The StringWriter collects the markup in memory. The XmlTextWriter wrapped around it is
        ' what the serializer writes to, and the text is read back from the StringWriter at the
        ' end.
        Dim writer As New StringWriter()
        Dim xmlWriter As XmlTextWriter = New XmlTextWriter(writer)
        ' Passing this namespace set makes XmlSerializer declare only the nomina12 prefix for the
        ' payroll namespace, instead of its default xsi and xsd declarations.
        Dim namespa As New XmlSerializerNamespaces
        ' An element or attribute is written with the nomina12 prefix only where its namespace
        ' equals this URI exactly.
        namespa.Add("nomina12", "http://www.sat.gob.mx/nomina12")

        ' No indentation or line breaks are added, so the complement comes out as one line of
        ' markup.
        xmlWriter.Formatting = Formatting.None

        ' Serialization reads the current state of nomina, so everything set by creaNomina or
        ' other assignments must be done before this call. Later changes do not appear in the
        ' returned string.
        xmlSerializer.Serialize(xmlWriter, nomina, namespa)
        Return writer.ToString
    End Function

    ''' <summary>
    ''' Calling again reuses the existing complement and overwrites its dates and day count. A
    ''' TipoNomina that matches neither text keeps the type already stored.
    ''' </summary>
    Public Sub creaNomina(ByVal TipoNomina As String, ByVal FechaPago As Date, ByVal FechaInicialPago As Date, ByVal FechaFinalPago As Date, ByVal NumDiasPagados As Integer)
        ' Creating the complement only when absent lets repeated calls update a single object.
        ' Members set on it earlier outside this method are kept.
        If nomina Is Nothing Then nomina = New Nomina
        ' Matching ignores case and surrounding spaces but not accents, so "Nómina ordinaria"
        ' matches neither branch. Any unmatched text leaves TipoNomina as it was. A Nothing
        ' TipoNomina throws here, after nomina has already been created.
        If TipoNomina.Trim.ToLower = "nomina ordinaria" Then nomina.TipoNomina = c_TipoNomina.O
        ' Example: "  nomina Extraordinaria " trims and lowercases to "nomina extraordinaria",
        ' fails the first test and sets E here.
        If TipoNomina.Trim.ToLower = "nomina extraordinaria" Then nomina.TipoNomina = c_TipoNomina.E

        ' The three dates are stored as given. Nothing checks that the start precedes the end or
        ' how the payment date relates to the period.
        nomina.FechaPago = FechaPago
        nomina.FechaInicialPago = FechaInicialPago
        nomina.FechaFinalPago = FechaFinalPago
        ' The day count is stored as given, without comparing it to the span between
        ' FechaInicialPago and FechaFinalPago.
        nomina.NumDiasPagados = NumDiasPagados
    End Sub


#End Region


#End Region


End Class

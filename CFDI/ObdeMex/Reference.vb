' Declares the XML-serializable record types and the asynchronous completion argument types used
' for calls to a web service in namespace ObdeMex. TableEntity carries four key and versioning
' values, and Facturasporfecha extends it with one invoice's values held as text. XmlSerializer
' maps both to and from elements in the namespace named by their XmlType attributes, taking each
' element name from the property name. Each CompletedEventArgs class wraps an object array of
' results alongside the error, cancellation flag and user state kept by AsyncCompletedEventArgs.
' Its Result property first rethrows any recorded error or cancellation and only then reads
' element zero as the type that operation returns.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ObdeMex
    
    ''' <summary>
    ''' A class with no members. Inside namespace ObdeMex, the bare name DateTimeOffset resolves to
    ''' this class ahead of System.DateTimeOffset, even though System is imported, so Timestamp
    ''' below is of this type. With no properties, XmlSerializer fills none of its state: child
    ''' content of a Timestamp element is not read into it, and writing a non-Nothing instance
    ''' produces an empty element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://cfdi40.example/")>  _
    Public Class DateTimeOffset
    End Class
    
    ''' <summary>
    ''' Base record keyed by PartitionKey and RowKey. The XmlInclude attribute lets XmlSerializer
    ''' accept and emit a Facturasporfecha wherever TableEntity is declared, marking it with
    ''' xsi:type. Any further derived record type needs its own XmlInclude here, or serializing it
    ''' through a TableEntity reference throws InvalidOperationException.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://cfdi40.example/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Facturasporfecha))>  _
    Public Class TableEntity
        
        ''' <summary>
        ''' These backing fields start as Nothing and stay so until set. No property checks or trims
        ''' what it stores, so empty or Nothing keys pass through unchanged.
        ''' </summary>
        Private partitionKeyField As String
        
        Private rowKeyField As String
        
        ''' <summary>
        ''' Holds the namespace's own empty DateTimeOffset, not the System structure, so it can be
        ''' Nothing and carries no date or time value.
        ''' </summary>
        Private timestampField As DateTimeOffset
        
        ''' <summary>
        ''' Kept as plain text; nothing in this class compares it or updates it when other
        ''' properties change.
        ''' </summary>
        Private eTagField As String
        
        '''<remarks/>
        Public Property PartitionKey() As String
            Get
                Return Me.partitionKeyField
            End Get
            Set
                ' Stores the value as given, including Nothing. Because string properties here are
                ' not marked nullable, XmlSerializer omits the PartitionKey element on output when
                ' the value is Nothing.
                Me.partitionKeyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RowKey() As String
            Get
                Return Me.rowKeyField
            End Get
            Set
                Me.rowKeyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Timestamp() As DateTimeOffset
            Get
                Return Me.timestampField
            End Get
            Set
                ' Assigns the reference only, so the DateTimeOffset instance passed in is shared
                ' with the caller rather than copied.
                Me.timestampField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ETag() As String
            Get
                Return Me.eTagField
            End Get
            Set
                Me.eTagField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://cfdi40.example/")>  _
    Public Class Facturasporfecha
        Inherits TableEntity
        
        ''' <summary>
        ''' Every invoice value, amounts and dates included, is held as a String. XmlSerializer
        ''' therefore copies element text as-is, with no number or date parsing, and malformed text
        ''' only fails where a caller parses importe, total, fechaTimbrado and the like.
        ''' </summary>
        Private mensajeField As String
        
        ''' <summary>
        ''' With no XmlElement attribute to rename it, the property name ContinuationTockenString is
        ''' also the XML element name. Its spelling must match the element exchanged with the
        ''' service, or the value stays Nothing.
        ''' </summary>
        Private continuationTockenStringField As String
        
        Private correoField As String
        
        ''' <summary>
        ''' Element order on output follows the order of the public properties, not these private
        ''' fields. The inherited four come first, so reordering the properties below changes the
        ''' XML that XmlSerializer writes.
        ''' </summary>
        Private folioField As String
        
        Private serieField As String
        
        Private rfcEmisorField As String
        
        Private nombreEmisorField As String
        
        Private rfcReceptorField As String
        
        Private nombreReceptorField As String
        
        Private fechaTimbradoField As String
        
        Private fechaFacturaField As String
        
        Private pACField As String
        
        Private estadoField As String
        
        Private tipoField As String
        
        Private importeField As String
        
        Private impuestoField As String
        
        Private totalField As String
        
        Private monedaField As String
        
        Private tipoDeCambioField As String
        
        ''' <summary>
        ''' Stored separately from the inherited RowKey; setting either one leaves the other
        ''' unchanged.
        ''' </summary>
        Private rowKeyBaseField As String
        
        Private correoenviadoField As String
        
        Private metodoPagoField As String
        
        Private sucursalField As String
        
        Private fechaventaField As String
        
        ''' <summary>
        ''' Held as text rather than System.Guid, so no format check happens when it is set or
        ''' deserialized.
        ''' </summary>
        Private guidField As String
        
        Private uuidreferenciaField As String
        
        '''<remarks/>
        Public Property Mensaje() As String
            Get
                Return Me.mensajeField
            End Get
            Set
                Me.mensajeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ContinuationTockenString() As String
            Get
                Return Me.continuationTockenStringField
            End Get
            Set
                Me.continuationTockenStringField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Correo() As String
            Get
                Return Me.correoField
            End Get
            Set
                Me.correoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Folio() As String
            Get
                Return Me.folioField
            End Get
            Set
                Me.folioField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Serie() As String
            Get
                Return Me.serieField
            End Get
            Set
                Me.serieField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property rfcEmisor() As String
            Get
                ' Property names are case-sensitive XML element names. Renaming rfcEmisor to
                ' RfcEmisor would make XmlSerializer stop matching the incoming element, and the
                ' value would stay Nothing.
                Return Me.rfcEmisorField
            End Get
            Set
                Me.rfcEmisorField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property NombreEmisor() As String
            Get
                Return Me.nombreEmisorField
            End Get
            Set
                Me.nombreEmisorField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property rfcReceptor() As String
            Get
                Return Me.rfcReceptorField
            End Get
            Set
                Me.rfcReceptorField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property NombreReceptor() As String
            Get
                Return Me.nombreReceptorField
            End Get
            Set
                Me.nombreReceptorField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property fechaTimbrado() As String
            Get
                Return Me.fechaTimbradoField
            End Get
            Set
                Me.fechaTimbradoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property fechaFactura() As String
            Get
                Return Me.fechaFacturaField
            End Get
            Set
                Me.fechaFacturaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PAC() As String
            Get
                Return Me.pACField
            End Get
            Set
                Me.pACField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Estado() As String
            Get
                Return Me.estadoField
            End Get
            Set
                Me.estadoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property tipo() As String
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property importe() As String
            Get
                ' Returns the text exactly as stored; for example 1500.00 stays a string, so
                ' adding it to impuesto needs an explicit parse first.
                Return Me.importeField
            End Get
            Set
                Me.importeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property impuesto() As String
            Get
                Return Me.impuestoField
            End Get
            Set
                Me.impuestoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property total() As String
            Get
                Return Me.totalField
            End Get
            Set
                Me.totalField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property moneda() As String
            Get
                Return Me.monedaField
            End Get
            Set
                Me.monedaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property tipoDeCambio() As String
            Get
                ' Nothing when the element was absent from the XML, so code converting this to a
                ' number must handle Nothing before parsing.
                Return Me.tipoDeCambioField
            End Get
            Set
                Me.tipoDeCambioField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RowKeyBase() As String
            Get
                Return Me.rowKeyBaseField
            End Get
            Set
                Me.rowKeyBaseField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property correoenviado() As String
            Get
                Return Me.correoenviadoField
            End Get
            Set
                Me.correoenviadoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property metodoPago() As String
            Get
                Return Me.metodoPagoField
            End Get
            Set
                Me.metodoPagoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property sucursal() As String
            Get
                Return Me.sucursalField
            End Get
            Set
                Me.sucursalField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property fechaventa() As String
            Get
                Return Me.fechaventaField
            End Get
            Set
                Me.fechaventaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property guid() As String
            Get
                ' Visual Basic names are case-insensitive and members are found before imported
                ' types. Inside this class the bare name Guid therefore means this String
                ' property, so added code here must write System.Guid to reach the structure.
                Return Me.guidField
            End Get
            Set
                Me.guidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property uuidreferencia() As String
            Get
                Return Me.uuidreferenciaField
            End Get
            Set
                Me.uuidreferenciaField = value
            End Set
        End Property
    End Class
    
End Namespace

Namespace ObdeMex
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    
    ''' <summary>
    ''' Carries the outcome of one asynchronous call. results holds the returned values, and the
    ''' base class keeps the exception, the cancellation flag and the caller's user state. Every
    ''' CompletedEventArgs class below repeats this shape; only the type of Result changes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the array reference passed to the constructor, not a copy. Later changes to that
        ''' array by its owner show through Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend limits construction to code in this assembly. Result reads index zero, so results
        ''' needs at least one element whenever exception is Nothing and cancelled is False.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base constructor records the error, the cancellation flag and userState, which
            ' RaiseExceptionIfNecessary and UserState read later.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws TargetInvocationException wrapping Error when an error was recorded, or
                ' InvalidOperationException when the call was cancelled. A handler must check
                ' Error or Cancelled before touching Result.
                Me.RaiseExceptionIfNecessary
                ' CType uses Visual Basic string conversion: a String element comes back unchanged
                ' and Nothing stays Nothing. A Nothing or zero-length results array throws
                ' NullReferenceException or IndexOutOfRangeException here.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub TimbreCFDI40CompletedEventHandler(ByVal sender As Object, ByVal e As TimbreCFDI40CompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TimbreCFDI40CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same reference semantics as the results field of HelloWorldCompletedEventArgs.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Takes the same four arguments in the same order as the other CompletedEventArgs
        ''' constructors, so they can be built interchangeably apart from the result type.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' The check runs on every read, so reading Result twice after a failure throws
                ' twice; the recorded error is never cleared.
                Me.RaiseExceptionIfNecessary
                ' With Option Strict Off, a non-String element is converted rather than rejected;
                ' for example an Integer 5 comes back as the text 5.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ConsultaTimbresCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaTimbresCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConsultaTimbresCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Requires the same non-empty results array as the other constructors whenever the call
        ''' succeeded.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' The error check must precede indexing. Otherwise a failed call with a
                ' zero-length results array would surface as IndexOutOfRangeException instead of
                ' the real error.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub cancelaFacturaCompletedEventHandler(ByVal sender As Object, ByVal e As cancelaFacturaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class cancelaFacturaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' userState comes back unchanged through the inherited UserState property, so a handler
        ''' can match this completion to the state object it supplied.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' A cancelled call throws here even if results happens to hold a value, because
                ' cancellation is checked first.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ConsultaEstadoCancelacionCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaEstadoCancelacionCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConsultaEstadoCancelacionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Unlike most of the classes here, the stored element is later returned without any cast.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Object
            Get
                ' Failure and cancellation are still raised before the raw value is exposed.
                Me.RaiseExceptionIfNecessary
                ' Returns element zero with no conversion, so the caller must cast it; its runtime
                ' type is whatever object the constructor's array holds.
                Return Me.results(0)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ValidaDatosFiscalesCompletedEventHandler(ByVal sender As Object, ByVal e As ValidaDatosFiscalesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ValidaDatosFiscalesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing element yields Nothing rather than an exception, so callers need to
                ' test for Nothing before using the string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ventaFacturadaCompletedEventHandler(ByVal sender As Object, ByVal e As ventaFacturadaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ventaFacturadaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Built like the others; results must hold the returned string at index zero.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws instead of returning, so Result alone never yields a value for a failed
                ' or cancelled call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub FacturasporFechaCompletedEventHandler(ByVal sender As Object, ByVal e As FacturasporFechaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FacturasporFechaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element zero is read as an array of Facturasporfecha, each carrying the inherited key
        ''' fields plus the invoice text fields.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Facturasporfecha()
            Get
                ' Must run before the cast so a recorded error is reported as itself, not as a
                ' cast or index failure.
                Me.RaiseExceptionIfNecessary
                ' CType to an array type is a reference cast: a Facturasporfecha array or Nothing
                ' passes through, and any other object, even a TableEntity array, throws
                ' InvalidCastException. The stored array itself is returned, so edits to its
                ' elements change what later reads see.
                Return CType(Me.results(0),Facturasporfecha())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub FacturasporFechaUUIDCompletedEventHandler(ByVal sender As Object, ByVal e As FacturasporFechaUUIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FacturasporFechaUUIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' results(0) is expected to hold a System.Data.DataSet, or Nothing.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                ' A cast, not a copy: every read returns the same DataSet instance, so changes to
                ' its tables persist across reads of Result.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ConsultaEstadoComprobanteCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultaEstadoComprobanteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConsultaEstadoComprobanteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Stores the array unchanged; nothing here inspects or validates its contents.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Object
            Get
                Me.RaiseExceptionIfNecessary
                ' Hands back the raw element, like ConsultaEstadoCancelacionCompletedEventArgs. A
                ' caller casting it to the wrong type gets InvalidCastException at its own cast,
                ' not here.
                Return Me.results(0)
            End Get
        End Property
    End Class
    
End Namespace

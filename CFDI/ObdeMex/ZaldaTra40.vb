Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ObdeMex
    
    ''' <summary>
    ''' SOAP client for the stamping service. Each operation has a blocking method and two Async
    ''' overloads that report back through a Completed event. If started on the Windows Forms UI
    ''' thread, the event is raised back on that thread.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ZaldaTra40Soap", [Namespace]:="http://facturacion.example/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TableEntity))>  _
    Public Class ZaldaTra40
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One cached completion callback per operation, filled in lazily by the matching Async
        ''' method.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Stays Nothing until the first TimbreCFDI40Async call. The blocking TimbreCFDI40 never
        ''' reads it.
        ''' </summary>
        Private TimbreCFDI40OperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultaTimbresOperationCompleted As System.Threading.SendOrPostCallback
        
        Private cancelaFacturaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultaEstadoCancelacionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidaDatosFiscalesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ventaFacturadaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private FacturasporFechaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private FacturasporFechaUUIDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the last callback field. The record operations after ConsultaEstadoComprobante
        ''' have no Async form, so they need none.
        ''' </summary>
        Private ConsultaEstadoComprobanteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether a caller has assigned UseDefaultCredentials. Url changes consult it
        ''' before switching credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Construction reads the endpoint from application settings and picks the starting
        ''' credential mode. Every later Url assignment is judged against the flag set here.
        ''' </summary>
        Public Sub New()
            ' The SoapHttpClientProtocol constructor runs first, so the base Url and
            ' UseDefaultCredentials hold their defaults before the shadowed members below touch
            ' them.
            MyBase.New
            ' This assignment goes through the shadowed Url setter. At this point MyBase.Url is
            ' still Nothing, so the setter's credential check cannot fire.
            Me.Url = My.MySettings.Default.CFDI40_ObdeMex_MiriVik
            ' A local address gets default Windows credentials, and the flag stays False so a
            ' later move to a non-local Url can switch them off again. For any other address the
            ' flag is set to True, so later Url changes never alter the credential setting.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed UseDefaultCredentials setter, which
                ' sets the flag to True as a side effect. That is why the next line must come
                ' after it.
                Me.UseDefaultCredentials = true
                ' Undoes the flag the setter just raised, marking the credentials as switched on
                ' by the constructor rather than by a caller. Swapping these two lines would leave
                ' the flag True, and the Url setter would then never drop the credentials.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' UseDefaultCredentials keeps its base default here; only the flag changes.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Declared with Shadows, not Overrides, so this setter runs only when the object is used
        ''' through a ZaldaTra40 reference. Code holding it as SoapHttpClientProtocol sets the base
        ''' Url directly and skips the credential check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reads straight from the base class. The shadow adds behaviour to the setter
                ' only.
                Return MyBase.Url
            End Get
            Set
                ' This test reads the current MyBase.Url, so it has to run before the assignment
                ' below. Default credentials are dropped only when all three hold: they were
                ' switched on because the old address was local, the caller never set them, and
                ' the new address is not local.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly, not Me.UseDefaultCredentials, so the flag
                    ' stays False. Going through the shadowed setter would mark the change as the
                    ' caller's. Example: the proxy is built with a localhost address on port 8080,
                    ' so credentials are True. Setting Url to a remote address turns them False.
                    ' Setting a localhost address again leaves them False, because the old address
                    ' is no longer local.
                    MyBase.UseDefaultCredentials = false
                End If
                ' When the old address is local and the flag is False, the new value is parsed as
                ' a System.Uri. A relative or malformed string then throws before this line runs,
                ' and the old Url stays in place.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed like Url, so only assignments made through a ZaldaTra40 reference raise the
        ''' flag.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' The flag plays no part in reading; the base value is returned as is.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base value is stored first. The flag is then raised whether or not the value
                ' actually changed.
                MyBase.UseDefaultCredentials = value
                ' Any explicit assignment, even False, marks the setting as chosen by the caller.
                ' From then on, Url changes leave it untouched.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' VB backs each event with a hidden delegate field named after it plus Event, such as
        ''' HelloWorldCompletedEvent. The On...OperationCompleted methods test that field to see
        ''' whether any handler is attached.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        ''' <summary>
        ''' Raised only from OnTimbreCFDI40OperationCompleted, once a TimbreCFDI40Async call
        ''' finishes, fails or is cancelled.
        ''' </summary>
        Public Event TimbreCFDI40Completed As TimbreCFDI40CompletedEventHandler
        
        Public Event ConsultaTimbresCompleted As ConsultaTimbresCompletedEventHandler
        
        Public Event cancelaFacturaCompleted As cancelaFacturaCompletedEventHandler
        
        Public Event ConsultaEstadoCancelacionCompleted As ConsultaEstadoCancelacionCompletedEventHandler
        
        Public Event ValidaDatosFiscalesCompleted As ValidaDatosFiscalesCompletedEventHandler
        
        Public Event ventaFacturadaCompleted As ventaFacturadaCompletedEventHandler
        
        Public Event FacturasporFechaCompleted As FacturasporFechaCompletedEventHandler
        
        Public Event FacturasporFechaUUIDCompleted As FacturasporFechaUUIDCompletedEventHandler
        
        ''' <summary>
        ''' The ten events pair one-to-one with the ten Async operations. The record operations
        ''' further down raise none.
        ''' </summary>
        Public Event ConsultaEstadoComprobanteCompleted As ConsultaEstadoComprobanteCompletedEventHandler
        
        ''' <summary>
        ''' The SOAPAction and the request and response namespaces must match the service binding,
        ''' or the server rejects the call or returns an element that deserializes to Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/HelloWorld", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is a zero-length array, because HelloWorld takes no parameters.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' Invoke returns the deserialized return value at index 0. With Option Strict Off,
            ' this CType converts at run time. A SOAP fault is not returned here; it surfaces as a
            ' SoapException thrown from Invoke.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Fills in Nothing for userState and hands over to the overload below, so the completed
        ''' event reports a Nothing UserState.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is handed back in the completed event and identifies this call to CancelAsync.
        ''' The overload without it passes Nothing.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' The completion delegate is created once, on the first async call, and reused by
            ' every later call to this operation.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' InvokeAsync returns at once. The request runs in the background, and the cached
            ' delegate is called when it ends with the InvokeCompletedEventArgs as its argument.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once for each HelloWorldAsync call, whether it completed, failed or was cancelled.
        ''' A failure arrives in the Error value instead of being thrown here.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' The event is raised only when a handler is attached. With no handler, the result and
            ' any error of the async call are dropped silently.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' The arg passed back by InvokeAsync is always the InvokeCompletedEventArgs for
                ' this call. Results, Error, Cancelled and UserState are copied into the typed
                ' args, which expose the single result.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Me is passed as the sender, so one handler attached to several proxies can tell
                ' which one finished.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' With the Wrapped style, each parameter becomes a child element of one TimbreCFDI40
        ''' request element, named after the VB parameter. Renaming a parameter here changes the
        ''' element the service receives. Test, the only Boolean, is written as the text true or
        ''' false.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/TimbreCFDI40", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TimbreCFDI40(ByVal RFC As String, ByVal Nombre As String, ByVal rfcReceptor As String, ByVal nombreReceptor As String, ByVal Serie As String, ByVal Folio As String, ByVal xmlString As String, ByVal Test As Boolean, ByVal Addenda As String, ByVal datosAdicionales As String, ByVal Correo As String, ByVal Ventas As String, ByVal Var1 As String, ByVal Var2 As String, ByVal Var3 As String, ByVal Var4 As String, ByVal Var5 As String) As String
            ' Invoke finds the method by the name "TimbreCFDI40" on this class. It serializes this
            ' array by position against that method's declared parameters, so the name and the
            ' order of all 17 values must match the signature exactly.
            Dim results() As Object = Me.Invoke("TimbreCFDI40", New Object() {RFC, Nombre, rfcReceptor, nombreReceptor, Serie, Folio, xmlString, Test, Addenda, datosAdicionales, Correo, Ventas, Var1, Var2, Var3, Var4, Var5})
            ' The reply is a single string, and any structure inside it is left for the caller to
            ' parse.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState and delegates to the full overload, which alone touches the
        ''' cached callback.
        ''' </summary>
        Public Overloads Sub TimbreCFDI40Async(ByVal RFC As String, ByVal Nombre As String, ByVal rfcReceptor As String, ByVal nombreReceptor As String, ByVal Serie As String, ByVal Folio As String, ByVal xmlString As String, ByVal Test As Boolean, ByVal Addenda As String, ByVal datosAdicionales As String, ByVal Correo As String, ByVal Ventas As String, ByVal Var1 As String, ByVal Var2 As String, ByVal Var3 As String, ByVal Var4 As String, ByVal Var5 As String)
            Me.TimbreCFDI40Async(RFC, Nombre, rfcReceptor, nombreReceptor, Serie, Folio, xmlString, Test, Addenda, datosAdicionales, Correo, Ventas, Var1, Var2, Var3, Var4, Var5, Nothing)
        End Sub
        
        Public Overloads Sub TimbreCFDI40Async(ByVal RFC As String, ByVal Nombre As String, ByVal rfcReceptor As String, ByVal nombreReceptor As String, ByVal Serie As String, ByVal Folio As String, ByVal xmlString As String, ByVal Test As Boolean, ByVal Addenda As String, ByVal datosAdicionales As String, ByVal Correo As String, ByVal Ventas As String, ByVal Var1 As String, ByVal Var2 As String, ByVal Var3 As String, ByVal Var4 As String, ByVal Var5 As String, ByVal userState As Object)
            ' Checked on every call, but only the first finds Nothing. From then on, the delegate
            ' lives as long as this proxy instance.
            If (Me.TimbreCFDI40OperationCompleted Is Nothing) Then
                Me.TimbreCFDI40OperationCompleted = AddressOf Me.OnTimbreCFDI40OperationCompleted
            End If
            ' The argument list must repeat the same 17 values in the same order as the
            ' synchronous call. A mismatch sends wrong fields without any compile-time error.
            Me.InvokeAsync("TimbreCFDI40", New Object() {RFC, Nombre, rfcReceptor, nombreReceptor, Serie, Folio, xmlString, Test, Addenda, datosAdicionales, Correo, Ventas, Var1, Var2, Var3, Var4, Var5}, Me.TimbreCFDI40OperationCompleted, userState)
        End Sub
        
        Private Sub OnTimbreCFDI40OperationCompleted(ByVal arg As Object)
            ' Not binds more loosely than Is, so this reads Not (TimbreCFDI40CompletedEvent Is
            ' Nothing) and is True only when a handler is attached.
            If (Not (Me.TimbreCFDI40CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array from the call is handed to the typed args, with the
                ' stamping reply at index 0.
                RaiseEvent TimbreCFDI40Completed(Me, New TimbreCFDI40CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Two string parameters, RFC then trick, sent as elements with exactly those names because
        ''' of the Wrapped style.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/ConsultaTimbres", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaTimbres(ByVal RFC As String, ByVal trick As String) As String
            ' Blocks the calling thread until the response arrives or the proxy's Timeout elapses.
            ' A timeout surfaces as a WebException.
            Dim results() As Object = Me.Invoke("ConsultaTimbres", New Object() {RFC, trick})
            ' If the response carries no value, CType of Nothing yields Nothing rather than
            ' throwing, so callers must handle a Nothing string.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConsultaTimbresAsync(ByVal RFC As String, ByVal trick As String)
            Me.ConsultaTimbresAsync(RFC, trick, Nothing)
        End Sub
        
        Public Overloads Sub ConsultaTimbresAsync(ByVal RFC As String, ByVal trick As String, ByVal userState As Object)
            If (Me.ConsultaTimbresOperationCompleted Is Nothing) Then
                Me.ConsultaTimbresOperationCompleted = AddressOf Me.OnConsultaTimbresOperationCompleted
            End If
            ' The operation name string is looked up on this class. Renaming the ConsultaTimbres
            ' method without changing this string makes the call fail at run time.
            Me.InvokeAsync("ConsultaTimbres", New Object() {RFC, trick}, Me.ConsultaTimbresOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Reached for failures and cancellations too. Nothing is thrown back into the caller of
        ''' ConsultaTimbresAsync.
        ''' </summary>
        Private Sub OnConsultaTimbresOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultaTimbresCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaTimbresCompleted(Me, New ConsultaTimbresCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The whole comprobante XML travels as a plain string. The serializer escapes its markup
        ''' as text inside the cfdiXML element instead of embedding it as XML.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/cancelaFactura", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function cancelaFactura(ByVal cfdiXML As String, ByVal Motivo As String, ByVal FolioSustitucion As String) As String
            ' Motivo and FolioSustitucion are passed through unchecked. Nothing is serialized as a
            ' missing element rather than an empty string.
            Dim results() As Object = Me.Invoke("cancelaFactura", New Object() {cfdiXML, Motivo, FolioSustitucion})
            ' The reply is returned as one string without any parsing here.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub cancelaFacturaAsync(ByVal cfdiXML As String, ByVal Motivo As String, ByVal FolioSustitucion As String)
            Me.cancelaFacturaAsync(cfdiXML, Motivo, FolioSustitucion, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegate has to exist before InvokeAsync runs, because InvokeAsync takes the value
        ''' of the field at that moment.
        ''' </summary>
        Public Overloads Sub cancelaFacturaAsync(ByVal cfdiXML As String, ByVal Motivo As String, ByVal FolioSustitucion As String, ByVal userState As Object)
            If (Me.cancelaFacturaOperationCompleted Is Nothing) Then
                Me.cancelaFacturaOperationCompleted = AddressOf Me.OncancelaFacturaOperationCompleted
            End If
            Me.InvokeAsync("cancelaFactura", New Object() {cfdiXML, Motivo, FolioSustitucion}, Me.cancelaFacturaOperationCompleted, userState)
        End Sub
        
        Private Sub OncancelaFacturaOperationCompleted(ByVal arg As Object)
            If (Not (Me.cancelaFacturaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent cancelaFacturaCompleted(Me, New cancelaFacturaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/ConsultaEstadoCancelacion", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaEstadoCancelacion(ByVal cfdiXML As String, ByVal Id As String) As Object
            Dim results() As Object = Me.Invoke("ConsultaEstadoCancelacion", New Object() {cfdiXML, Id})
            ' The caller gets whatever object the deserializer built for the response element and
            ' must test its type before use.
            Return results(0)
        End Function
        
        Public Overloads Sub ConsultaEstadoCancelacionAsync(ByVal cfdiXML As String, ByVal Id As String)
            Me.ConsultaEstadoCancelacionAsync(cfdiXML, Id, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same cache-then-invoke order as the other operations, with cfdiXML and Id passed in the
        ''' same order as the blocking call.
        ''' </summary>
        Public Overloads Sub ConsultaEstadoCancelacionAsync(ByVal cfdiXML As String, ByVal Id As String, ByVal userState As Object)
            If (Me.ConsultaEstadoCancelacionOperationCompleted Is Nothing) Then
                Me.ConsultaEstadoCancelacionOperationCompleted = AddressOf Me.OnConsultaEstadoCancelacionOperationCompleted
            End If
            Me.InvokeAsync("ConsultaEstadoCancelacion", New Object() {cfdiXML, Id}, Me.ConsultaEstadoCancelacionOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultaEstadoCancelacionOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultaEstadoCancelacionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaEstadoCancelacionCompleted(Me, New ConsultaEstadoCancelacionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/ValidaDatosFiscales", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidaDatosFiscales(ByVal Trick As String, ByVal RFCZaldaTra As String, ByVal RFC As String, ByVal Nombre As String, ByVal CodigoPostal As String) As String
            ' The argument order is Trick, RFCZaldaTra, RFC, Nombre, CodigoPostal. This matches the
            ' declared parameters, which Invoke relies on.
            Dim results() As Object = Me.Invoke("ValidaDatosFiscales", New Object() {Trick, RFCZaldaTra, RFC, Nombre, CodigoPostal})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ValidaDatosFiscalesAsync(ByVal Trick As String, ByVal RFCZaldaTra As String, ByVal RFC As String, ByVal Nombre As String, ByVal CodigoPostal As String)
            Me.ValidaDatosFiscalesAsync(Trick, RFCZaldaTra, RFC, Nombre, CodigoPostal, Nothing)
        End Sub
        
        Public Overloads Sub ValidaDatosFiscalesAsync(ByVal Trick As String, ByVal RFCZaldaTra As String, ByVal RFC As String, ByVal Nombre As String, ByVal CodigoPostal As String, ByVal userState As Object)
            If (Me.ValidaDatosFiscalesOperationCompleted Is Nothing) Then
                Me.ValidaDatosFiscalesOperationCompleted = AddressOf Me.OnValidaDatosFiscalesOperationCompleted
            End If
            ' Repeats the same five values in the same order as the blocking ValidaDatosFiscales
            ' call.
            Me.InvokeAsync("ValidaDatosFiscales", New Object() {Trick, RFCZaldaTra, RFC, Nombre, CodigoPostal}, Me.ValidaDatosFiscalesOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidaDatosFiscalesOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidaDatosFiscalesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidaDatosFiscalesCompleted(Me, New ValidaDatosFiscalesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/ventaFacturada", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ventaFacturada(ByVal rfc As String, ByVal GUID As String) As String
            ' GUID is sent as a plain string, not a System.Guid, so its format is not checked on
            ' this side.
            Dim results() As Object = Me.Invoke("ventaFacturada", New Object() {rfc, GUID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ventaFacturadaAsync(ByVal rfc As String, ByVal GUID As String)
            Me.ventaFacturadaAsync(rfc, GUID, Nothing)
        End Sub
        
        Public Overloads Sub ventaFacturadaAsync(ByVal rfc As String, ByVal GUID As String, ByVal userState As Object)
            If (Me.ventaFacturadaOperationCompleted Is Nothing) Then
                Me.ventaFacturadaOperationCompleted = AddressOf Me.OnventaFacturadaOperationCompleted
            End If
            Me.InvokeAsync("ventaFacturada", New Object() {rfc, GUID}, Me.ventaFacturadaOperationCompleted, userState)
        End Sub
        
        Private Sub OnventaFacturadaOperationCompleted(ByVal arg As Object)
            If (Not (Me.ventaFacturadaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ventaFacturadaCompleted(Me, New ventaFacturadaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The array return type makes the serializer read each item of the response list into a
        ''' Facturasporfecha object.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/FacturasporFecha", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FacturasporFecha(ByVal RFC As String, ByVal fInicial As String, ByVal fFinal As String) As Facturasporfecha()
            ' fInicial and fFinal are strings, so the date format is whatever the service expects,
            ' and nothing checks it here.
            Dim results() As Object = Me.Invoke("FacturasporFecha", New Object() {RFC, fInicial, fFinal})
            ' Cast to the Facturasporfecha array. An empty or missing result comes back as an
            ' empty array or Nothing, so callers must check both.
            Return CType(results(0),Facturasporfecha())
        End Function
        
        Public Overloads Sub FacturasporFechaAsync(ByVal RFC As String, ByVal fInicial As String, ByVal fFinal As String)
            Me.FacturasporFechaAsync(RFC, fInicial, fFinal, Nothing)
        End Sub
        
        Public Overloads Sub FacturasporFechaAsync(ByVal RFC As String, ByVal fInicial As String, ByVal fFinal As String, ByVal userState As Object)
            If (Me.FacturasporFechaOperationCompleted Is Nothing) Then
                Me.FacturasporFechaOperationCompleted = AddressOf Me.OnFacturasporFechaOperationCompleted
            End If
            ' Both date strings are forwarded untouched, as in the blocking call.
            Me.InvokeAsync("FacturasporFecha", New Object() {RFC, fInicial, fFinal}, Me.FacturasporFechaOperationCompleted, userState)
        End Sub
        
        Private Sub OnFacturasporFechaOperationCompleted(ByVal arg As Object)
            If (Not (Me.FacturasporFechaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FacturasporFechaCompleted(Me, New FacturasporFechaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/FacturasporFechaUUID", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FacturasporFechaUUID(ByVal RFC As String, ByVal fInicial As String, ByVal fFinal As String) As DataSet
            ' Like FacturasporFecha, the date range is sent as two plain strings in start, end
            ' order.
            Dim results() As Object = Me.Invoke("FacturasporFechaUUID", New Object() {RFC, fInicial, fFinal})
            ' The DataSet is rebuilt from the response's schema and rows, so table and column
            ' names follow whatever the service sends.
            Return CType(results(0),DataSet)
        End Function
        
        Public Overloads Sub FacturasporFechaUUIDAsync(ByVal RFC As String, ByVal fInicial As String, ByVal fFinal As String)
            Me.FacturasporFechaUUIDAsync(RFC, fInicial, fFinal, Nothing)
        End Sub
        
        Public Overloads Sub FacturasporFechaUUIDAsync(ByVal RFC As String, ByVal fInicial As String, ByVal fFinal As String, ByVal userState As Object)
            If (Me.FacturasporFechaUUIDOperationCompleted Is Nothing) Then
                Me.FacturasporFechaUUIDOperationCompleted = AddressOf Me.OnFacturasporFechaUUIDOperationCompleted
            End If
            Me.InvokeAsync("FacturasporFechaUUID", New Object() {RFC, fInicial, fFinal}, Me.FacturasporFechaUUIDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The DataSet arrives as the first element of Results, carried into the typed args like
        ''' every other reply.
        ''' </summary>
        Private Sub OnFacturasporFechaUUIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.FacturasporFechaUUIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FacturasporFechaUUIDCompleted(Me, New FacturasporFechaUUIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/ConsultaEstadoComprobante", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultaEstadoComprobante(ByVal cfdiXML As String) As Object
            ' The single argument still has to be wrapped in an array, because Invoke always takes
            ' its parameters that way.
            Dim results() As Object = Me.Invoke("ConsultaEstadoComprobante", New Object() {cfdiXML})
            ' Returned untyped, like ConsultaEstadoCancelacion, so callers must inspect the
            ' runtime type.
            Return results(0)
        End Function
        
        Public Overloads Sub ConsultaEstadoComprobanteAsync(ByVal cfdiXML As String)
            Me.ConsultaEstadoComprobanteAsync(cfdiXML, Nothing)
        End Sub
        
        Public Overloads Sub ConsultaEstadoComprobanteAsync(ByVal cfdiXML As String, ByVal userState As Object)
            If (Me.ConsultaEstadoComprobanteOperationCompleted Is Nothing) Then
                Me.ConsultaEstadoComprobanteOperationCompleted = AddressOf Me.OnConsultaEstadoComprobanteOperationCompleted
            End If
            ' userState is passed through unchanged and comes back in
            ' ConsultaEstadoComprobanteCompleted.
            Me.InvokeAsync("ConsultaEstadoComprobante", New Object() {cfdiXML}, Me.ConsultaEstadoComprobanteOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultaEstadoComprobanteOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultaEstadoComprobanteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultaEstadoComprobanteCompleted(Me, New ConsultaEstadoComprobanteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The record operations from here on have the blocking call only.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/uuidSerieFolio", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function uuidSerieFolio(ByVal rfc As String, ByVal Serie As String, ByVal Folio As String) As String
            ' Sends three strings in the order rfc, Serie, Folio. Swapping Serie and Folio would
            ' still compile and send the wrong values.
            Dim results() As Object = Me.Invoke("uuidSerieFolio", New Object() {rfc, Serie, Folio})
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/obtieneFactura", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function obtieneFactura(ByVal rfc As String, ByVal UUID As String) As String
            ' Blocking only: the calling thread waits for the reply, so a call from the UI thread
            ' freezes the UI until the service answers.
            Dim results() As Object = Me.Invoke("obtieneFactura", New Object() {rfc, UUID})
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/obtieneString", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function obtieneString(ByVal container As String, ByVal file As String) As String
            ' container and file are passed exactly as given. No name or path checking happens on
            ' this side.
            Dim results() As Object = Me.Invoke("obtieneString", New Object() {container, file})
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/getGUIDVentaFromUUID", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getGUIDVentaFromUUID(ByVal cuenta As String, ByVal uuid As String) As String
            ' This method and getGUIDVentaFromUUIDEgreso take the same two strings and differ only
            ' in operation name and SOAPAction. Calling the wrong one compiles and reaches a
            ' different operation.
            Dim results() As Object = Me.Invoke("getGUIDVentaFromUUID", New Object() {cuenta, uuid})
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/getGUIDVentaFromUUIDEgreso", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getGUIDVentaFromUUIDEgreso(ByVal cuenta As String, ByVal uuid As String) As String
            Dim results() As Object = Me.Invoke("getGUIDVentaFromUUIDEgreso", New Object() {cuenta, uuid})
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/getUUIDFromGuidVenta", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getUUIDFromGuidVenta(ByVal cuenta As String, ByVal GUIDVenta As String) As String
            ' Sends cuenta first, then GUIDVenta, as two string elements under the Wrapped style.
            Dim results() As Object = Me.Invoke("getUUIDFromGuidVenta", New Object() {cuenta, GUIDVenta})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Cancels the pending async call started with this userState. The matching Completed event
        ''' then reports Cancelled as True, provided a handler is attached.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Only forwards to the base class. The cancelled call still ends in its
            ' On...OperationCompleted method, which raises the event only if a handler is
            ' attached.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and the empty string count as not local. That is what the constructor and
            ' the Url setter see before any address is set.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' New Uri throws UriFormatException for a relative or malformed string. That exception
            ' reaches whoever assigned Url.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace

Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace wsCatalogosCFDI33
    
    ''' <summary>
    ''' SOAP client for the SAT catalog service. Its address comes from the setting
    ''' CFDI40_wsCatalogosCFDI33_wsCatalogos.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="wsCatalogosSoap", [Namespace]:="http://facturacion.example/")>  _
    Public Class wsCatalogos
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each new client reads its endpoint from the application settings when it is constructed,
        ''' so a changed setting affects only clients created afterwards; Url can still be
        ''' reassigned on an instance.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.CFDI40_wsCatalogosCFDI33_wsCatalogos
        End Sub
        
        ''' <summary>
        ''' Document/literal wrapped: the request is a single BuscaenCatalogo element in the service
        ''' namespace, holding catalogo and descripcion as child elements, and it is sent with this
        ''' SOAPAction.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://facturacion.example/BuscaenCatalogo", RequestNamespace:="http://facturacion.example/", ResponseNamespace:="http://facturacion.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscaenCatalogo(ByVal catalogo As String, ByVal descripcion As String) As System.Data.DataSet
            ' Invoke blocks until the reply arrives; a SOAP fault surfaces as a SoapException and
            ' a transport failure as a WebException.
            Dim results() As Object = Me.Invoke("BuscaenCatalogo", New Object() {catalogo, descripcion})
            ' The first result is the method's return value; CType throws InvalidCastException if
            ' it is not a DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
    End Class
End Namespace

' Client proxy that calls a SOAP service's getStock operation, sending a company code, a warehouse
' code and an article code, and returning the stock as a Double. Calls can run synchronously
' through Invoke or as a Begin/End pair, where EndgetStock must receive the IAsyncResult that
' BegingetStock returned.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WSInventario
    
    <System.Web.Services.WebServiceBindingAttribute(Name:="InventarioSoap", [Namespace]:="http://tisanet.com/"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Inventario
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' Default endpoint; callers can set Url to another server before making any call.
            Me.Url = "http://inventory-server.example/WSInventario/Inventario.asmx"
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tisanet.com/getStock", RequestNamespace:="http://tisanet.com/", ResponseNamespace:="http://tisanet.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getStock(ByVal Cod_Empresa As Short, ByVal Cod_Almacen As Short, ByVal Cod_Articulo As Integer) As Double
            ' The array order must match the service's parameter order, because Invoke maps the
            ' values by position onto the wrapped request.
            Dim results() As Object = Me.Invoke("getStock", New Object() {Cod_Empresa, Cod_Almacen, Cod_Articulo})
            Return CType(results(0),Double)
        End Function
        
        Public Function BegingetStock(ByVal Cod_Empresa As Short, ByVal Cod_Almacen As Short, ByVal Cod_Articulo As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getStock", New Object() {Cod_Empresa, Cod_Almacen, Cod_Articulo}, callback, asyncState)
        End Function
        
        Public Function EndgetStock(ByVal asyncResult As System.IAsyncResult) As Double
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Waits until the call started by BegingetStock finishes, then converts the first
            ' result element to Double, as getStock does.
            Return CType(results(0),Double)
        End Function
    End Class
    
End Namespace

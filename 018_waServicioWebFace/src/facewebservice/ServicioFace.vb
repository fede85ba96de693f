Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace facewebservice

    ''' <summary>
    ''' Client of the FACe invoice web service (SOAP 1.1, document/literal): the operation that
    ''' IEnvio needs. The address is the FaceUrl setting.
    ''' </summary>
    <WebServiceBinding(Name:="ServicioFaceBinding", [Namespace]:=ServicioFace.Ns),
     System.ComponentModel.DesignerCategory("code")>
    Public Class ServicioFace
        Inherits SoapHttpClientProtocol

        Public Const Ns As String = "https://webservice.face.gob.es"

        Public Sub New()
            MyBase.New()
            Me.Url = My.Settings.FaceUrl
        End Sub

        ''' <summary>Sends an invoice; the answer carries the result code and, when it is
        ''' accepted, its registration number.</summary>
        <SoapDocumentMethod(Ns & "#enviarFactura", RequestNamespace:=Ns, ResponseNamespace:=Ns, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function enviarFactura(ByVal request As SSPPFactura) As <XmlElement("return")> EnviarFacturaResponse
            Dim results() As Object = Me.Invoke("enviarFactura", New Object() {request})
            Return CType(results(0), EnviarFacturaResponse)
        End Function
    End Class

    ''' <summary>An invoice sent: the sender's e-mail and the signed Facturae file.</summary>
    <XmlType([Namespace]:=ServicioFace.Ns)>
    Public Class SSPPFactura
        Public correo As String
        Public factura As SSPPFicheroFactura
    End Class

    ''' <summary>A file: its content in base64, its name and its MIME type.</summary>
    <XmlType([Namespace]:=ServicioFace.Ns)>
    Public Class SSPPFicheroFactura
        Public factura As String
        Public nombre As String
        Public mime As String
    End Class

    <XmlType([Namespace]:=ServicioFace.Ns)>
    Public Class EnviarFacturaResponse
        Public resultado As Resultado
        Public factura As SSPPResultadoEnviarFactura
    End Class

    ''' <summary>The result of a call: code "0" is success; otherwise the code and its
    ''' description say why not.</summary>
    <XmlType([Namespace]:=ServicioFace.Ns)>
    Public Class Resultado
        Public codigo As String
        Public descripcion As String
    End Class

    <XmlType([Namespace]:=ServicioFace.Ns)>
    Public Class SSPPResultadoEnviarFactura
        Public numeroRegistro As String
    End Class

    ' The answers of the service's other operations, which the event arguments of the generated
    ' code name and nothing here calls.
    Public Class ConsultarRelacionesResponse
    End Class

    Public Class ConsultarNIFsResponse
    End Class

    Public Class ConsultarAdministracionesResponse
    End Class

    Public Class ConsultarAdministracionesRepositorioResponse
    End Class

    Public Class ConsultarRelacionesPorAdministracionResponse
    End Class

    Public Class ConsultarNIFsPorAdministracionResponse
    End Class

    Public Class ConsultarListadoFacturaResponse
    End Class

    ' The event arguments that the generated delegates name.
    Public Class anularFacturaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    Public Class consultarEstadosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    Public Class consultarFacturaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    Public Class consultarListadoFacturasOffLineCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    Public Class enviarFacturaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

    Public Class enviarListadoFacturasOffLineCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class

End Namespace

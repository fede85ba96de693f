Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports waServicioWebFace.facewebservice

''' <summary>
''' Sends a signed invoice to FACe through the web-service client (address: the FaceUrl setting),
''' with the certificate for the connection, and returns the service's answer: its result code
''' and description, and the registration number it gives an accepted invoice.
''' </summary>
Public Class Envio
    Implements IEnvio

    Public Function EnviarWS(ByVal email As String, ByVal rutaXMLFirmada As String, ByVal rutaCertificado As String, ByVal password As String) As String Implements IEnvio.EnviarWS
        Dim servicio As New ServicioFace
        servicio.ClientCertificates.Add(New X509Certificate2(rutaCertificado, password))
        Dim factura As New SSPPFactura With {
            .correo = email,
            .factura = New SSPPFicheroFactura With {
                .factura = Convert.ToBase64String(File.ReadAllBytes(rutaXMLFirmada)),
                .nombre = Path.GetFileName(rutaXMLFirmada),
                .mime = "application/xml"}}
        Dim respuesta As EnviarFacturaResponse = servicio.enviarFactura(factura)
        Dim texto As String = respuesta.resultado.codigo & " " & respuesta.resultado.descripcion
        If respuesta.factura IsNot Nothing AndAlso respuesta.factura.numeroRegistro <> "" Then texto &= " " & respuesta.factura.numeroRegistro
        Return texto
    End Function

End Class

Imports System.Diagnostics
Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Xml
Imports Xunit

' 018's signature and sending, with a certificate made here by openssl and the FACe stand-in
' (stubs/FACe), to which the FaceUrl setting is pointed.
Public Class FaceTests
    Implements IDisposable

    Private Const Politica As String = "http://www.facturae.es/politica_de_firma_formato_facturae/politica_de_firma_formato_facturae_v3_1.pdf"
    ''' <summary>
    ''' The expected policy digest, passed to Firmar and read back unchanged from the signature.
    ''' </summary>
    Private Const Hash As String = "Ohixl6upD6av8N7pEvDABhEL6hM="
    ''' <summary>
    ''' A unique folder per test instance keeps certificates and received invoices apart between
    ''' runs.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "face" & Guid.NewGuid().ToString("N"))
    Private ReadOnly factura As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Factura.xml")
    Private ReadOnly firmada As String
    Private ReadOnly certificado As String
    Private server As Process

    Public Sub New()
        Directory.CreateDirectory(folder)
        firmada = Path.Combine(folder, "Firmada.xml")
        certificado = Path.Combine(folder, "empresa.p12")
        ' A self-signed 2048-bit RSA certificate for CN=Empresa, valid for 30 days, with an
        ' unencrypted key (-nodes).
        Run("openssl", "req -x509 -newkey rsa:2048 -nodes -days 30 -subj /CN=Empresa -keyout " & folder & "/key.pem -out " & folder & "/cert.pem")
        ' Bundles key and certificate into a PKCS#12 file protected by "clave", with the SHA-1 and
        ' 3DES algorithms chosen explicitly instead of openssl's defaults.
        Run("openssl", "pkcs12 -export -inkey " & folder & "/key.pem -in " & folder & "/cert.pem -out " & certificado & " -passout pass:clave -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If server IsNot Nothing Then
            server.Kill()
            ' Waits for the killed server to exit before its output folder is deleted below.
            server.WaitForExit()
        End If
        Directory.Delete(folder, True)
    End Sub

    Private Shared Sub Run(file As String, args As String)
        Using p As Process = Process.Start(New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardError = True})
            ' Draining stderr before waiting keeps openssl from blocking on a full pipe. The exit
            ' code is not checked, so a failure shows up only later, when the key or certificate
            ' files are missing.
            p.StandardError.ReadToEnd()
            p.WaitForExit()
        End Using
    End Sub

    Private Sub Firmar(Optional password As String = "clave", Optional xml As String = Nothing)
        Dim firma As IFirma = New waServicioWebFace.Firma
        ' If(xml, factura) falls back to the invoice copied beside the tests; the output always
        ' goes to firmada, with the certificate made in the constructor.
        firma.Firmar(Politica, Hash, Politica, If(xml, factura), firmada, certificado, password)
    End Sub

    <Fact>
    Public Sub Firmar_TheSignedInvoiceVerifiesAndCarriesThePolicy()
        Firmar()

        Dim documento As New XmlDocument With {.PreserveWhitespace = True}
        documento.Load(firmada)
        Dim firma As New SignedXml(documento)
        ' PreserveWhitespace above keeps the document exactly as it was digested; this takes the
        ' first ds:Signature element.
        firma.LoadXml(DirectCast(documento.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)(0), XmlElement))
        ' True checks only the signature, not trust in the certificate chain, which a self-signed
        ' certificate could not satisfy.
        Assert.True(firma.CheckSignature(New X509Certificate2(Path.Combine(folder, "cert.pem")), True))
        Dim ns As New XmlNamespaceManager(documento.NameTable)
        ns.AddNamespace("xades", "http://uri.etsi.org/01903/v1.3.2#")
        ns.AddNamespace("ds", SignedXml.XmlDsigNamespaceUrl)
        Assert.Equal(Politica, documento.SelectSingleNode("//xades:SigPolicyId/xades:Identifier", ns).InnerText)
        Assert.Equal(Hash, documento.SelectSingleNode("//xades:SigPolicyHash/ds:DigestValue", ns).InnerText)
        Assert.Equal("F2026-001", documento.SelectSingleNode("//InvoiceNumber").InnerText)
    End Sub

    <Fact>
    Public Sub Firmar_ReportsAWrongPasswordAndAMissingInvoice()
        Assert.ThrowsAny(Of CryptographicException)(Sub() Firmar("otra"))
        Assert.Throws(Of FileNotFoundException)(Sub() Firmar(xml:=Path.Combine(folder, "no.xml")))
        ' Neither failure leaves a signed file behind.
        Assert.False(File.Exists(firmada))
    End Sub

    ' The stand-in registers a signed invoice under the number it answers, and refuses one that
    ' is not signed.
    <Fact>
    Public Sub EnviarWS_SendsTheSignedInvoiceAndReturnsTheAnswer()
        ' Port 0 makes the system choose a free port. The listener is stopped so that the Python
        ' server can bind that port.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        server = Process.Start(New ProcessStartInfo("/usr/bin/python3", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/FACe/face.py") & " " & port & " " & folder & "/recibidas") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Blocks until the server prints its first line, which marks it as ready to accept
        ' requests.
        server.StandardOutput.ReadLine()
        waServicioWebFace.My.MySettings.Default("FaceUrl") = "http://127.0.0.1:" & port & "/facturasspp2"
        Firmar()
        Dim envio As IEnvio = New waServicioWebFace.Envio

        Assert.Equal("0 Factura registrada REG0000000001", envio.EnviarWS("facturas@example.com", firmada, certificado, "clave"))
        ' The server stores what it receives under the registration number, so byte equality shows
        ' the signed file was sent unaltered.
        Assert.Equal(File.ReadAllBytes(firmada), File.ReadAllBytes(Path.Combine(folder, "recibidas", "REG0000000001.xml")))
        Assert.Equal("300 La factura no está firmada", envio.EnviarWS("facturas@example.com", factura, certificado, "clave"))
    End Sub
End Class

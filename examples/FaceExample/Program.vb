' The office program's part: signs an invoice with the company's certificate (Facturae signature
' policy) and sends it to FACe, whose address is the FaceUrl setting of FaceExample.exe.config.
' Usage: FaceExample factura.xml firmada.xml certificado.p12 password e-mail
Module Program
    Sub Main(ByVal args() As String)
        Dim firma As Object = CreateObject("waServicioWebFace.Firma")
        firma.Firmar("http://www.facturae.es/politica_de_firma_formato_facturae/politica_de_firma_formato_facturae_v3_1.pdf",
                     "Ohixl6upD6av8N7pEvDABhEL6hM=",
                     "http://www.facturae.es/politica_de_firma_formato_facturae/politica_de_firma_formato_facturae_v3_1.pdf",
                     args(0), args(1), args(2), args(3))
        Console.WriteLine("Firmada " & args(1))
        Dim envio As Object = CreateObject("waServicioWebFace.Envio")
        Console.WriteLine("FACe: " & envio.EnviarWS(args(4), args(1), args(2), args(3)))
    End Sub
End Module

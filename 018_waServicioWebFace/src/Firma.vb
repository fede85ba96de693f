Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Xml

''' <summary>
''' Signs an invoice XML with an XAdES-EPES enveloped signature: the document, the signed
''' properties (signing time, signing certificate, the signature policy given by identifier, hash
''' and URI) and the key info are signed with the certificate's private key. A missing file or a
''' wrong password is reported by the exception of the step that fails.
''' </summary>
Public Class Firma
    Implements IFirma

    ''' <summary>
    ''' XAdES 1.3.2 namespace that Hijo gives every xades element. Exclusive canonicalization
    ''' digests the prefix and URI as written, so the QualifyingProperties a verifier reads must
    ''' carry exactly this value.
    ''' </summary>
    Private Const XadesNs As String = "http://uri.etsi.org/01903/v1.3.2#"

    ''' <summary>Finds the Id-referenced elements of the signature itself while it is built.</summary>
    Private Class FirmaXades
        Inherits SignedXml

        ''' <summary>
        ''' The QualifyingProperties tree. Firmar moves it into a ds:Object that is not under the
        ''' document's root, so a lookup in the document alone cannot reach its SignedProperties
        ''' element.
        ''' </summary>
        Private ReadOnly propiedades As XmlElement

        ''' <summary>
        ''' The document is passed to SignedXml as the one that references resolve against.
        ''' propiedades is kept for the fallback lookup in GetIdElement.
        ''' </summary>
        Public Sub New(ByVal documento As XmlDocument, ByVal propiedades As XmlElement)
            MyBase.New(documento)
            Me.propiedades = propiedades
        End Sub

        ''' <summary>
        ''' Resolves "#Id" references. The base search of the document runs first, and propiedades
        ''' is searched only when that finds nothing.
        ''' </summary>
        Public Overrides Function GetIdElement(ByVal document As XmlDocument, ByVal idValue As String) As XmlElement
            Dim elemento As XmlElement = MyBase.GetIdElement(document, idValue)
            ' With descendant-or-self, the Id may be on propiedades itself or on any element below
            ' it. For example, "Signature-" followed by 32 hex digits and "-SignedProperties"
            ' finds the SignedProperties element.
            If elemento Is Nothing Then elemento = TryCast(propiedades.SelectSingleNode("descendant-or-self::*[@Id='" & idValue & "']"), XmlElement)
            Return elemento
        End Function
    End Class

    ''' <summary>
    ''' Builds the signed properties, configures and computes the signature, then saves a copy to
    ''' rutaXMLFirmada; rutaXML itself is not written. The steps must stay in this order: every
    ''' reference, the KeyInfo and the Object must be in place before ComputeSignature.
    ''' </summary>
    Public Sub Firmar(ByVal IdentificadorPolitica As String, ByVal HashPolitica As String, ByVal URIPolitica As String, ByVal rutaXML As String, ByVal rutaXMLFirmada As String, ByVal rutaCertificado As String, ByVal password As String) Implements IFirma.Firmar
        ' Keeps whitespace nodes, so the document digested by the whole-document reference is the
        ' one Save writes and a verifier reads back.
        Dim documento As New XmlDocument With {.PreserveWhitespace = True}
        documento.Load(rutaXML)
        Dim certificado As New X509Certificate2(rutaCertificado, password, X509KeyStorageFlags.Exportable)
        ' Format "N" gives 32 hex digits with no hyphens. Each call gets a fresh value, which then
        ' builds the Signature Id, the Target and the SignedProperties Id.
        Dim id As String = "Signature-" & Guid.NewGuid().ToString("N")

        ' QualifyingProperties, built in the invoice's document so that it is signed in place.
        Dim propiedades As XmlElement = documento.CreateElement("xades", "QualifyingProperties", XadesNs)
        ' Must equal the Signature.Id set on firmado below; both are derived from id.
        propiedades.SetAttribute("Target", "#" & id)
        Dim firmadas As XmlElement = Hijo(propiedades, "SignedProperties", "")
        firmadas.SetAttribute("Id", id & "-SignedProperties")
        Dim firma As XmlElement = Hijo(firmadas, "SignedSignatureProperties", "")
        Hijo(firma, "SigningTime", DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ssZ"))
        Dim cert As XmlElement = Hijo(Hijo(firma, "SigningCertificate", ""), "Cert", "")
        ' SHA-256 over the certificate's DER bytes. Resumen declares SHA-256 because this parent
        ' is named CertDigest, so the value and the declared algorithm agree.
        Resumen(Hijo(cert, "CertDigest", ""), Convert.ToBase64String(SHA256.Create().ComputeHash(certificado.RawData)))
        Dim emisor As XmlElement = Hijo(cert, "IssuerSerial", "")
        emisor.AppendChild(documento.CreateElement("ds", "X509IssuerName", SignedXml.XmlDsigNamespaceUrl)).InnerText = certificado.Issuer
        ' SerialNumber is big-endian hex, and BigInteger reads a high first digit as a sign bit.
        ' "80" alone would parse to -128, while "080" gives 128, written here in decimal.
        emisor.AppendChild(documento.CreateElement("ds", "X509SerialNumber", SignedXml.XmlDsigNamespaceUrl)).InnerText = Numerics.BigInteger.Parse("0" & certificado.SerialNumber, Globalization.NumberStyles.HexNumber).ToString()
        Dim politica As XmlElement = Hijo(Hijo(firma, "SignaturePolicyIdentifier", ""), "SignaturePolicyId", "")
        Hijo(Hijo(politica, "SigPolicyId", ""), "Identifier", IdentificadorPolitica)
        ' The policy hash is stored exactly as the caller passes it, declared as SHA-1 by Resumen,
        ' so callers must pass a base64 SHA-1 digest.
        Resumen(Hijo(politica, "SigPolicyHash", ""), HashPolitica)
        Hijo(Hijo(Hijo(politica, "SigPolicyQualifiers", ""), "SigPolicyQualifier", ""), "SPURI", URIPolitica)

        ' The custom SignedXml is needed so the SignedProperties reference can be resolved inside
        ' propiedades.
        Dim firmado As New FirmaXades(documento, propiedades)
        firmado.SigningKey = certificado.PrivateKey
        firmado.Signature.Id = id
        firmado.SignedInfo.CanonicalizationMethod = SignedXml.XmlDsigExcC14NTransformUrl
        ' An RSA-SHA256 signature, so the certificate's key must be RSA.
        firmado.SignedInfo.SignatureMethod = "http://www.w3.org/2001/04/xmldsig-more#rsa-sha256"

        ' The empty URI means the whole document. The enveloped transform leaves out the
        ' ds:Signature, so appending the signature afterwards does not change this digest.
        Dim todo As New Reference("") With {.DigestMethod = "http://www.w3.org/2001/04/xmlenc#sha256"}
        todo.AddTransform(New XmlDsigEnvelopedSignatureTransform())
        firmado.AddReference(todo)
        ' The Type marks the XAdES signed properties. The element is found by Id through
        ' FirmaXades.GetIdElement and is canonicalized with exclusive C14N.
        Dim referencia As New Reference("#" & firmadas.GetAttribute("Id")) With {.Type = "http://uri.etsi.org/01903#SignedProperties", .DigestMethod = "http://www.w3.org/2001/04/xmlenc#sha256"}
        referencia.AddTransform(New XmlDsigExcC14NTransform())
        firmado.AddReference(referencia)

        firmado.KeyInfo = New KeyInfo()
        firmado.KeyInfo.AddClause(New KeyInfoX509Data(certificado))
        ' The ds:Object is created by the invoice document but never attached to it.
        ' DataObject.Data receives its children, so the written Object holds only
        ' QualifyingProperties.
        Dim objeto As XmlElement = documento.CreateElement("ds", "Object", SignedXml.XmlDsigNamespaceUrl)
        objeto.AppendChild(propiedades)
        firmado.AddObject(New DataObject With {.Data = objeto.ChildNodes})
        ' Digests both references, then signs the canonicalized SignedInfo with SigningKey.
        firmado.ComputeSignature()

        ' GetXml builds the Signature element, and ImportNode copies it deeply into this document.
        ' It is appended as the last child of the root, which makes the signature enveloped.
        documento.DocumentElement.AppendChild(documento.ImportNode(firmado.GetXml(), True))
        documento.Save(rutaXMLFirmada)
    End Sub

    ''' <summary>
    ''' Creates a xades-prefixed child, appends it and returns it, so calls can nest to build a
    ''' path. An empty texto leaves the element as an empty container.
    ''' </summary>
    Private Shared Function Hijo(ByVal padre As XmlElement, ByVal nombre As String, ByVal texto As String) As XmlElement
        Dim elemento As XmlElement = padre.OwnerDocument.CreateElement("xades", nombre, XadesNs)
        If texto <> "" Then elemento.InnerText = texto
        padre.AppendChild(elemento)
        Return elemento
    End Function

    ''' <summary>A DigestMethod (SHA-256 for the certificate, SHA-1 for the policy as given) and its
    ''' value.</summary>
    Private Shared Sub Resumen(ByVal padre As XmlElement, ByVal valor As String)
        Dim metodo As XmlElement = padre.OwnerDocument.CreateElement("ds", "DigestMethod", SignedXml.XmlDsigNamespaceUrl)
        ' Only a parent named CertDigest gets SHA-256; every other parent, here SigPolicyHash,
        ' gets SHA-1.
        metodo.SetAttribute("Algorithm", If(padre.LocalName = "CertDigest", "http://www.w3.org/2001/04/xmlenc#sha256", SignedXml.XmlDsigSHA1Url))
        padre.AppendChild(metodo)
        ' The DigestValue text is the string passed, unchanged; both callers pass base64.
        padre.AppendChild(padre.OwnerDocument.CreateElement("ds", "DigestValue", SignedXml.XmlDsigNamespaceUrl)).InnerText = valor
    End Sub

End Class

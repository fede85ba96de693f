Public Interface IFirma

    ''' <summary>
    ''' Signs rutaXML into rutaXMLFirmada, with the three policy arguments describing the signature
    ''' policy.
    ''' </summary>
    Sub Firmar(ByVal IdentificadorPolitica As String, ByVal HashPolitica As String, ByVal URIPolitica As String, ByVal rutaXML As String, ByVal rutaXMLFirmada As String, ByVal rutaCertificado As String, ByVal password As String)

End Interface

Public Interface IEnvio
    ''' <summary>
    ''' Sends the signed XML at rutaXMLFirmada using the certificate file and its password.
    ''' </summary>
    Function EnviarWS(ByVal email As String, ByVal rutaXMLFirmada As String, ByVal rutaCertificado As String, ByVal password As String) As String
End Interface

''' <summary>
''' Scale-label types, as TPV_Parametros.Valor2 gives them for the barcode prefixes (rows 300 to
''' 320). Weight labels: Balanza, Balanza_CBCCRD, Balanza_ICCP; amount labels: Balanza_IB,
''' Balanza_CBCI, Balanza_IBPVP. The ERP's codes are not in the repository: these values are
''' chosen (README).
''' </summary>
Public Enum enumTipoRef
    Balanza = 1
    Balanza_IB = 2
    Balanza_CBCCRD = 3
    Balanza_CBCI = 4
    Balanza_ICCP = 5
    Balanza_IBPVP = 6
End Enum

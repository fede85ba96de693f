''' <summary>
''' Numbers the capture options from Entrada = 1 through Facturacion = 9, each member following the
''' previous one in sequence.
''' </summary>
Public Class clsLorvaLia

    Public Enum TipoOpcion As Integer
        Entrada = 1
        Inventario
        PedProvedor
        PedAlmacen
        Etiqueta
        Traspaso
        CheckPedProvedor
        Sondeos
        Facturacion
    End Enum

End Class

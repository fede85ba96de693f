''' <summary>
''' Enumerates the selectable operation types, numbered 1 (Entrada) through 9 (Facturacion).
''' </summary>
Public Class clsLorvaLia

#Region "Enumeraciones"
    Public Enum TipoOpcion
        Entrada = 1
        Inventario = 2
        PedProvedor = 3
        PedAlmacen = 4
        Etiqueta = 5
        Traspaso = 6
        CheckPedProvedor = 7
        Sondeos = 8
        Facturacion = 9
    End Enum
#End Region
End Class

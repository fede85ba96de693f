Public Class clsLorvaLia

	''' <summary>
	''' Values are fixed numbers and 20 is not assigned; keep existing values when adding
	''' entries.
	''' </summary>
	Enum TipoOpcion
		Entrada = 1
		Inventario = 2
		PedProvedor = 3
		PedAlmacen = 4
		Etiqueta = 5
		Traspaso = 6
		CheckPedProvedor = 7
		Sondeos = 8
		Facturacion = 9
		Regularizacion = 10
		Devolucion = 11
		Gestion = 12
		Liquidacion = 13
		SondeosPlantillas = 14
		Prefactura = 15
		MovUbicar = 16
		MovReubicar = 17
		ConsultarUbicar = 18
		ComprobacionStock = 19
		PrepararPedidosOnline = 21
	End Enum

End Class

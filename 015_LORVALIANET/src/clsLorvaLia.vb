''' <summary>
''' Numbers the capture operations as enum members and maps each to its Spanish label.
''' DescTipoOpcion is one Select Case over the enum, and any value it lacks falls through to the
''' enum's own text.
''' </summary>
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

	''' <summary>
	''' The name of an operation, as the capture menu shows it.
	''' </summary>
	Public Shared Function DescTipoOpcion(ByVal tipo As TipoOpcion) As String
		' Each case returns at once, so case order does not matter. A new enum member without a
		' case here shows its member name instead of a label.
		Select Case tipo
			Case TipoOpcion.Entrada : Return "Entradas"
			Case TipoOpcion.Inventario : Return "Inventarios"
			Case TipoOpcion.PedProvedor : Return "Ped.Proveedor"
			Case TipoOpcion.PedAlmacen : Return "Ped.Almacen"
			Case TipoOpcion.Etiqueta : Return "Etiquetas"
			Case TipoOpcion.Traspaso : Return "Traspasos"
			Case TipoOpcion.CheckPedProvedor : Return "Check Ped.Proveedor"
			Case TipoOpcion.Sondeos : Return "Sondeos"
			Case TipoOpcion.Facturacion : Return "Facturacion a Clientes"
			Case TipoOpcion.Regularizacion : Return "Regularizaciones"
			Case TipoOpcion.Devolucion : Return "Devoluciones"
			Case TipoOpcion.Gestion : Return "Gestiones"
			Case TipoOpcion.Liquidacion : Return "Liquidaciones"
			Case TipoOpcion.SondeosPlantillas : Return "Sondeos x Plantillas"
			Case TipoOpcion.Prefactura : Return "Prefacturas"
			Case TipoOpcion.MovUbicar : Return "Ubicar"
			Case TipoOpcion.MovReubicar : Return "Reubicar Artículos"
			Case TipoOpcion.ConsultarUbicar : Return "Consultar Ubicación"
			Case TipoOpcion.ComprobacionStock : Return "Comprobación de Stock"
			Case TipoOpcion.PrepararPedidosOnline : Return "Preparar Pedidos"
		End Select
		' Reached only for values without a case. An undefined number such as CType(20,
		' TipoOpcion) returns "20", because Enum.ToString gives the numeric text when no member
		' matches.
		Return tipo.ToString()
	End Function

End Class

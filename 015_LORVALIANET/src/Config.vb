''' <summary>
''' Holds application settings as a single lazily created instance. Instance builds it on first use
''' and fills it from key=value lines in a configuration file under AppPath. setValues maps each
''' recognised key onto its property and ignores any other key. If the file is missing, every
''' setting keeps its default, and EvitarCodBarrasContinuos stays False.
''' </summary>
Public Class Config

	Private Shared m_instance As Config
	Private mblnEvitarCodBarrasContinuos As Boolean

	Public Shared Function Instance() As Config

		If m_instance Is Nothing Then
			m_instance = New Config
			m_instance.Cargar()
		End If

		Instance = m_instance

	End Function

	Private Sub Cargar()
		If System.IO.File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\LorvaLia.net.cfg") Then
			Dim oListado As System.IO.StreamReader
			Dim linea As String
			Dim arrParam() As String
			oListado = System.IO.File.OpenText("\" & AppPath & "\Alrivan\LorvaLia.NET\LorvaLia.net.cfg")
			Try
			Do While oListado.EndOfStream = False
				linea = oListado.ReadLine
				If linea <> "" Then
					' Each non-empty line is split at '=' into a key and a value, and setValues
					' matches the key case-insensitively.
					arrParam = linea.Split(System.Convert.ToChar("="))
					setValues(arrParam(0), arrParam(1))
				End If
			Loop
			Finally
				oListado.Close()
			End Try
		End If
	End Sub

	Private Sub setValues(ByVal Propiedad As String, ByVal valor As String)
		Select Case Propiedad.ToLower
			Case "evitarcodbarrascontinuos"
				EvitarCodBarrasContinuos = CBool(valor)
		End Select
	End Sub

	Private Sub InitProperties()
		mblnEvitarCodBarrasContinuos = False
	End Sub

	Public Property EvitarCodBarrasContinuos() As Boolean
		Get
			EvitarCodBarrasContinuos = mblnEvitarCodBarrasContinuos
		End Get
		Set(ByVal Value As Boolean)
			mblnEvitarCodBarrasContinuos = Value
		End Set
	End Property

End Class

' Holds one line of a pre-invoice as a plain data object: the article, ordered and served units,
' the client, codes and a warehouse location split into five parts. Every property except
' Ubicacion reads or writes one private field with no checks, so any value, including Nothing for
' strings, is stored as given. Ubicacion joins the five location parts into one dotted string, and
' ValidarUbicacion compares a location entered elsewhere against that joined form.
Namespace Prefactura
Public Class Linea

    Private aCodigo As Integer
    Private aNumLinea As Integer
    Private aCodigoArticulo As Integer
    Private aNombreArticulo As String
    Private aUnidades As Integer
    Private aUnidadesServidas As Integer
    ''' <summary>
    ''' Backing fields for CualidadX and CualidadY; the property names differ from these field
    ''' names.
    ''' </summary>
    Private aPropX As Integer
    Private aPropY As Integer
    ''' <summary>
    ''' The five location parts are kept separately and are only combined when Ubicacion is read, so
    ''' setting one part immediately changes the joined value.
    ''' </summary>
    Private aUbic1 As String
    Private aUbic2 As String
    Private aUbic3 As String
    Private aUbic4 As String
    Private aUbic5 As String
    Private aCodigoBarra As String
    Private aReferencia As String
    Private aPreparado As Boolean
    Private aCliente As Integer

    Public Property Codigo() As Integer
        Get
            Codigo = aCodigo
        End Get
        Set(ByVal Value As Integer)
            aCodigo = Value
        End Set
    End Property

    Public Property NumLinea() As Integer
        Get
            NumLinea = aNumLinea
        End Get
        Set(ByVal Value As Integer)
            aNumLinea = Value
        End Set
    End Property

    Public Property CodigoArticulo() As Integer
        Get
            CodigoArticulo = aCodigoArticulo
        End Get
        Set(ByVal Value As Integer)
            aCodigoArticulo = Value
        End Set
    End Property

    Public Property NombreArticulo() As String
        Get
            NombreArticulo = aNombreArticulo
        End Get
        Set(ByVal Value As String)
            aNombreArticulo = Value
        End Set
    End Property

    Public Property Cliente() As Integer
        Get
            Cliente = aCliente
        End Get
        Set(ByVal Value As Integer)
            aCliente = Value
        End Set
    End Property

    Public Property Unidades() As Integer
        Get
            Unidades = aUnidades
        End Get
        Set(ByVal Value As Integer)
            aUnidades = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept independently of Unidades; nothing in this class ties the served count to the ordered
    ''' count.
    ''' </summary>
    Public Property UnidadesServidas() As Integer
        Get
            UnidadesServidas = aUnidadesServidas
        End Get
        Set(ByVal Value As Integer)
            aUnidadesServidas = Value
        End Set
    End Property
    Public Property CualidadX() As Integer
        Get
            CualidadX = aPropX
        End Get
        Set(ByVal Value As Integer)
            aPropX = Value
        End Set
    End Property

    Public Property CualidadY() As Integer
        Get
            CualidadY = aPropY
        End Get
        Set(ByVal Value As Integer)
            aPropY = Value
        End Set
    End Property

    Public Property Ubic1() As String
        Get
            Ubic1 = aUbic1
        End Get
        Set(ByVal Value As String)
            aUbic1 = Value
        End Set
    End Property

    Public Property Ubic2() As String
        Get
            Ubic2 = aUbic2
        End Get
        Set(ByVal Value As String)
            aUbic2 = Value
        End Set
    End Property

    Public Property Ubic3() As String
        Get
            Ubic3 = aUbic3
        End Get
        Set(ByVal Value As String)
            aUbic3 = Value
        End Set
    End Property

    Public Property Ubic4() As String
        Get
            Ubic4 = aUbic4
        End Get
        Set(ByVal Value As String)
            aUbic4 = Value
        End Set
    End Property

    Public Property Ubic5() As String
        Get
            Ubic5 = aUbic5
        End Get
        Set(ByVal Value As String)
            aUbic5 = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only and computed on every call, so it has no field of its own and cannot fall out of
    ''' step with Ubic1 to Ubic5.
    ''' </summary>
    Public ReadOnly Property Ubicacion() As String
        Get
            With Me
                ' Ubic1 always opens the result with no dot, and each later part is added with a
                ' leading dot only when it is not empty. VB string = treats Nothing as empty, so
                ' unset parts are skipped too. Example: Ubic1 "A", Ubic2 "03", Ubic3 "", Ubic4
                ' "2", Ubic5 Nothing gives "A.03.2", and the empty third part leaves no
                ' placeholder.
                Return aUbic1 & IIf(aUbic2 = String.Empty, "", "." & aUbic2) & IIf(aUbic3 = String.Empty, "", "." & aUbic3) & IIf(aUbic4 = String.Empty, "", "." & aUbic4) & IIf(aUbic5 = String.Empty, "", "." & aUbic5)
            End With
        End Get
    End Property

    Public Property CodigoBarra() As String
        Get
            CodigoBarra = aCodigoBarra
        End Get
        Set(ByVal Value As String)
            aCodigoBarra = Value
        End Set
    End Property

    Public Property Referencia() As String
        Get
            Referencia = aReferencia
        End Get
        Set(ByVal Value As String)
            aReferencia = Value
        End Set
    End Property

    Public Property Preparado() As Boolean
        Get
            Preparado = aPreparado
        End Get
        Set(ByVal Value As Boolean)
            aPreparado = Value
        End Set
    End Property

    Public Function ValidarUbicacion(ByVal pUbicacion As String) As Boolean
        ' String.Equals is an ordinal, case-sensitive comparison, so "a.03.2" or "A.03.2 " does
        ' not match "A.03.2"; the value passed in must be in exactly the joined form that
        ' Ubicacion builds.
        Return pUbicacion.Equals(Me.Ubicacion)
    End Function

End Class
End Namespace

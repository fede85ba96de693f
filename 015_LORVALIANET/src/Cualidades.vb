''' <summary>
''' Holds two parallel sets of values, one for X and one for Y, each made of an integer with a
''' matching text and a second integer and text suffixed Des, plus an article code. Every property
''' reads and writes its own private field without any checks, and Init clears the eight pair
''' fields.
''' </summary>
Public Class Cualidades

    ''' <summary>
    ''' The Integer fields start at 0 and the String fields start at Nothing. A new instance's text
    ''' properties return Nothing, not "", until Init or a setter runs.
    ''' </summary>
    Private mvarCualidadX As Integer
    Private mvarCualidadY As Integer
    Private mvarCualidadX_Text As String
    Private mvarCualidadY_Text As String
    Private mvarCualidadX_Des As Integer
    Private mvarCualidadY_Des As Integer
    Private mvarCualidadX_Des_Text As String
    Private mvarCualidadY_Des_Text As String
    Private mvarCod_Articulo As Integer

    ''' <summary>
    ''' Assigning to the property name inside Get sets its return value, so each getter simply hands
    ''' back its field.
    ''' </summary>
    Public Property CualidadX() As Integer
        Get
            CualidadX = mvarCualidadX
        End Get
        Set(ByVal Value As Integer)
            mvarCualidadX = Value
        End Set
    End Property
    Public Property CualidadY() As Integer
        Get
            CualidadY = mvarCualidadY
        End Get
        Set(ByVal Value As Integer)
            mvarCualidadY = Value
        End Set
    End Property
    Public Property CualidadX_Text() As String
        Get
            CualidadX_Text = mvarCualidadX_Text
        End Get
        Set(ByVal Value As String)
            mvarCualidadX_Text = Value
        End Set
    End Property
    Public Property CualidadY_Text() As String
        Get
            CualidadY_Text = mvarCualidadY_Text
        End Get
        Set(ByVal Value As String)
            mvarCualidadY_Text = Value
        End Set
    End Property
    ''' <summary>
    ''' The Des values are stored separately from CualidadX and CualidadY, and setting one never
    ''' updates the other.
    ''' </summary>
    Public Property CualidadX_Des() As Integer
        Get
            CualidadX_Des = mvarCualidadX_Des
        End Get
        Set(ByVal Value As Integer)
            mvarCualidadX_Des = Value
        End Set
    End Property
    Public Property CualidadY_Des() As Integer
        Get
            CualidadY_Des = mvarCualidadY_Des
        End Get
        Set(ByVal Value As Integer)
            mvarCualidadY_Des = Value
        End Set
    End Property
    Public Property CualidadX_Des_Text() As String
        Get
            CualidadX_Des_Text = mvarCualidadX_Des_Text
        End Get
        Set(ByVal Value As String)
            mvarCualidadX_Des_Text = Value
        End Set
    End Property
    Public Property CualidadY_Des_Text() As String
        Get
            CualidadY_Des_Text = mvarCualidadY_Des_Text
        End Get
        Set(ByVal Value As String)
            mvarCualidadY_Des_Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Init sets the eight pair fields back to 0 and "" but leaves mvarCod_Articulo with its
    ''' current value.
    ''' </summary>
    Public Sub Init()
        mvarCualidadX = 0
        mvarCualidadY = 0
        mvarCualidadX_Text = ""
        mvarCualidadY_Text = ""
        mvarCualidadX_Des = 0
        mvarCualidadY_Des = 0
        mvarCualidadX_Des_Text = ""
        mvarCualidadY_Des_Text = ""
    End Sub

End Class

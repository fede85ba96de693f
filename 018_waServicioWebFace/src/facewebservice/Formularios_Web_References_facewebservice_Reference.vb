Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace facewebservice

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub anularFacturaCompletedEventHandler(ByVal sender As Object, ByVal e As anularFacturaCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub consultarUnidadesCompletedEventHandler(ByVal sender As Object, ByVal e As consultarUnidadesCompletedEventArgs)

    ''' <summary>
    ''' Carries the outcome of an asynchronous consultarUnidades call. Read Result only after
    ''' checking Error and Cancelled, or be ready for it to throw.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarUnidadesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Raw return values of the call. The typed response is always taken from element 0.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend, so only code in this assembly can build these arguments. The error and cancel
        ''' flags go to the base class, which Result checks before reading results.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ConsultarRelacionesResponse
            Get
                ' Throws when the call failed or was cancelled, so element 0 is only read after a
                ' call that completed.
                Me.RaiseExceptionIfNecessary
                ' consultarUnidades answers with ConsultarRelacionesResponse, not a units-named
                ' type. A Nothing element yields Nothing, and any other type makes CType throw
                ' InvalidCastException.
                Return CType(Me.results(0),ConsultarRelacionesResponse)
            End Get
        End Property

    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub consultarNIFsCompletedEventHandler(ByVal sender As Object, ByVal e As consultarNIFsCompletedEventArgs)

    ''' <summary>
    ''' Same shape as consultarUnidadesCompletedEventArgs, typed to ConsultarNIFsResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarNIFsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ConsultarNIFsResponse
            Get
                ' Must stay ahead of the cast so a failed or cancelled call surfaces its exception
                ' instead of an indexing or cast error.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ConsultarNIFsResponse)
            End Get
        End Property

    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub consultarAdministracionesCompletedEventHandler(ByVal sender As Object, ByVal e As consultarAdministracionesCompletedEventArgs)

    ''' <summary>
    ''' Same shape as consultarUnidadesCompletedEventArgs, typed to
    ''' ConsultarAdministracionesResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarAdministracionesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ConsultarAdministracionesResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ConsultarAdministracionesResponse)
            End Get
        End Property

    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub consultarAdministracionesRepositorioCompletedEventHandler(ByVal sender As Object, ByVal e As consultarAdministracionesRepositorioCompletedEventArgs)

    ''' <summary>
    ''' Same shape as consultarUnidadesCompletedEventArgs, typed to
    ''' ConsultarAdministracionesRepositorioResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarAdministracionesRepositorioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ConsultarAdministracionesRepositorioResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ConsultarAdministracionesRepositorioResponse)
            End Get
        End Property

    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub consultarUnidadesPorAdministracionCompletedEventHandler(ByVal sender As Object, ByVal e As consultarUnidadesPorAdministracionCompletedEventArgs)

    ''' <summary>
    ''' Same shape as consultarUnidadesCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarUnidadesPorAdministracionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Like consultarUnidades, this call answers with a Relaciones response type rather than a
        ''' units-named one.
        ''' </summary>
        Public ReadOnly Property Result() As ConsultarRelacionesPorAdministracionResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ConsultarRelacionesPorAdministracionResponse)
            End Get
        End Property

    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub consultarNIFsPorAdministracionCompletedEventHandler(ByVal sender As Object, ByVal e As consultarNIFsPorAdministracionCompletedEventArgs)

    ''' <summary>
    ''' Same shape as consultarUnidadesCompletedEventArgs, typed to
    ''' ConsultarNIFsPorAdministracionResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarNIFsPorAdministracionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ConsultarNIFsPorAdministracionResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ConsultarNIFsPorAdministracionResponse)
            End Get
        End Property

    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub consultarListadoFacturasOffLineCompletedEventHandler(ByVal sender As Object, ByVal e As consultarListadoFacturasOffLineCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub consultarEstadosCompletedEventHandler(ByVal sender As Object, ByVal e As consultarEstadosCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub consultarFacturaCompletedEventHandler(ByVal sender As Object, ByVal e As consultarFacturaCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub consultarListadoFacturasCompletedEventHandler(ByVal sender As Object, ByVal e As consultarListadoFacturasCompletedEventArgs)

    ''' <summary>
    ''' Same shape as consultarUnidadesCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultarListadoFacturasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' The response type name is singular (ConsultarListadoFacturaResponse) although the call
        ''' is consultarListadoFacturas.
        ''' </summary>
        Public ReadOnly Property Result() As ConsultarListadoFacturaResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ConsultarListadoFacturaResponse)
            End Get
        End Property

    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub enviarFacturaCompletedEventHandler(ByVal sender As Object, ByVal e As enviarFacturaCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub enviarListadoFacturasOffLineCompletedEventHandler(ByVal sender As Object, ByVal e As enviarListadoFacturasOffLineCompletedEventArgs)

End Namespace

Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The library's settings, read from the configuration of the program that uses it
    ''' (applicationSettings, section waServicioWebFace.My.MySettings).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' A single synchronized instance, so concurrent reads of the settings take a lock. Default
        ''' and My.Settings both return it.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>The address of the FACe web service.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("https://webservice.face.gob.es/facturasspp2")>
        Public ReadOnly Property FaceUrl() As String
            Get
                ' Read from the host program's applicationSettings, falling back to the default
                ' above when absent. Application scope makes it read-only at run time.
                Return CType(Me("FaceUrl"), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Lets code write My.Settings without naming the module.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.waServicioWebFace.My.MySettings
            Get
                Return Global.waServicioWebFace.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

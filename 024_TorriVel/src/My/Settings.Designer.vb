Option Strict On
Option Explicit On


Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.0.0.0"),
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' Address of the Lanlavik PMS interface (the web reference's URL). TorriVel.exe.config
        ''' holds it; the default is the local stand-in stubs/TorriVelService.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8021/PMSInterface.asmx")>
        Public ReadOnly Property TorriVel_de_lanlavik_pmsif_LANLAVIK_x0020_PMS_Interface_x0020_Version_x0020_2_0() As String
            Get
                Return CType(Me("TorriVel_de_lanlavik_pmsif_LANLAVIK_x0020_PMS_Interface_x0020_Version_x0020_2_0"), String)
            End Get
        End Property

        ''' <summary>
        ''' Login of the mail account that the error report is sent through; TorriVel.exe.config
        ''' holds it.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property ErrorMailUser() As String
            Get
                Return CType(Me("ErrorMailUser"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property ErrorMailPassword() As String
            Get
                Return CType(Me("ErrorMailPassword"), String)
            End Get
        End Property

        ''' <summary>
        ''' Passwords of ResiGo.mdb and ResiGoSystem.mdb (no UDL file); TorriVel.exe.config holds them.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property DBPassword() As String
            Get
                Return CType(Me("DBPassword"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property SystemDBPassword() As String
            Get
                Return CType(Me("SystemDBPassword"), String)
            End Get
        End Property

        ''' <summary>
        ''' Provider password of the connector at the Lanlavik PMS interface; TorriVel.exe.config holds it.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public ReadOnly Property ProviderPassword() As String
            Get
                Return CType(Me("ProviderPassword"), String)
            End Get
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.TorriVel.My.MySettings
            Get
                Return Global.TorriVel.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

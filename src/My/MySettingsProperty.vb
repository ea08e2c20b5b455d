' Holds one application-scoped setting, a web service address, read through the indexer that
' ApplicationSettingsBase provides. A single synchronized shared instance is reached through
' Default, and the module property returns that same instance so callers can write My.Settings.
' There is no setter, so the value can only come from the configuration file or from the default
' in the attribute.
Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        ''' <summary>
        ''' Synchronized wraps the instance so that several threads can read and write it safely,
        ''' and the shared field is set once when the class is first used.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:36813/Service1.asmx")>  _
        Public ReadOnly Property ReproductorUI_Variables_Service1() As String
            Get
                ' The indexer returns the configured value or, when none is configured, the
                ' DefaultSettingValue attribute's value, and the cast assumes the stored value is
                ' a String.
                Return CType(Me("ReproductorUI_Variables_Service1"),String)
            End Get
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Module MySettingsProperty
        
        ''' <summary>
        ''' HideModuleName lets callers write My.Settings without naming the module.
        ''' </summary>
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.ReproductorUI.Variables.My.MySettings
            Get
                Return Global.ReproductorUI.Variables.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

Option Strict On
Option Explicit On

Namespace My
<Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "11.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

    Public Shared ReadOnly Property [Default]() As MySettings
        Get
            Return defaultInstance
        End Get
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property Autoload() As Boolean
        Get
            Return CType(Me("Autoload"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("Autoload") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property OnlyUseEnabledMDGs() As Boolean
        Get
            Return CType(Me("OnlyUseEnabledMDGs"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("OnlyUseEnabledMDGs") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property InterceptComposites() As Boolean
        Get
            Return CType(Me("InterceptComposites"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("InterceptComposites") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property EnableToolTips() As Boolean
        Get
            Return CType(Me("EnableToolTips"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("EnableToolTips") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property FirstRun() As Boolean
        Get
            Return CType(Me("FirstRun"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("FirstRun") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property TestSetting() As String
        Get
            Return CType(Me("TestSetting"), String)
        End Get
        Set(ByVal value As String)
            Me("TestSetting") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property EnableGeneric() As Boolean
        Get
            Return CType(Me("EnableGeneric"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("EnableGeneric") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property WarnBeforeFormDelete() As Boolean
        Get
            Return CType(Me("WarnBeforeFormDelete"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("WarnBeforeFormDelete") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property configuredProgramsDictionary() As String
        Get
            Return CType(Me("configuredProgramsDictionary"), String)
        End Get
        Set(ByVal value As String)
            Me("configuredProgramsDictionary") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property ConfigurationFile() As String
        Get
            Return CType(Me("ConfigurationFile"), String)
        End Get
        Set(ByVal value As String)
            Me("ConfigurationFile") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property TabAsDefaultPresentation() As Boolean
        Get
            Return CType(Me("TabAsDefaultPresentation"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("TabAsDefaultPresentation") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property RunTimeMode() As Boolean
        Get
            Return CType(Me("RunTimeMode"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("RunTimeMode") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property InterceptElements() As Boolean
        Get
            Return CType(Me("InterceptElements"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("InterceptElements") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property InterceptConnectors() As Boolean
        Get
            Return CType(Me("InterceptConnectors"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("InterceptConnectors") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property DebugWrite() As Boolean
        Get
            Return CType(Me("DebugWrite"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("DebugWrite") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
    Public Property LastConfigurationFileDate() As UInteger
        Get
            Return CType(Me("LastConfigurationFileDate"), UInteger)
        End Get
        Set(ByVal value As UInteger)
            Me("LastConfigurationFileDate") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property InterceptAttributes() As Boolean
        Get
            Return CType(Me("InterceptAttributes"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("InterceptAttributes") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property InterceptMethods() As Boolean
        Get
            Return CType(Me("InterceptMethods"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("InterceptMethods") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property FirstTimeElement() As Boolean
        Get
            Return CType(Me("FirstTimeElement"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("FirstTimeElement") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property FirstTimeConnector() As Boolean
        Get
            Return CType(Me("FirstTimeConnector"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("FirstTimeConnector") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property FirstTimeAttribute() As Boolean
        Get
            Return CType(Me("FirstTimeAttribute"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("FirstTimeAttribute") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property FirstTimeMethod() As Boolean
        Get
            Return CType(Me("FirstTimeMethod"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("FirstTimeMethod") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property AcceptLicence() As Boolean
        Get
            Return CType(Me("AcceptLicence"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("AcceptLicence") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property UserProvidedFormsEnabled() As Boolean
        Get
            Return CType(Me("UserProvidedFormsEnabled"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("UserProvidedFormsEnabled") = value
        End Set
    End Property
End Class
End Namespace

Namespace My
    ''' <summary>Gives My.Settings, the accessor the settings class above lacked.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.eaFormsCE.My.MySettings
            Get
                Return Global.eaFormsCE.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

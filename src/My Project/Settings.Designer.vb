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

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property QBConOK() As Boolean
            Get
                Return CType(Me("QBConOK"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("QBConOK") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Unspecified")> _
        Public Property QBAppName() As String
            Get
                Return CType(Me("QBAppName"), String)
            End Get
            Set(ByVal value As String)
                Me("QBAppName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("US")> _
        Public Property QBRelease() As String
            Get
                Return CType(Me("QBRelease"), String)
            End Get
            Set(ByVal value As String)
                Me("QBRelease") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("7")> _
        Public Property QBImplementation() As Short
            Get
                Return CType(Me("QBImplementation"), Short)
            End Get
            Set(ByVal value As Short)
                Me("QBImplementation") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("-1")> _
        Public Property QBVersionIndex() As Integer
            Get
                Return CType(Me("QBVersionIndex"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("QBVersionIndex") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property IsFirstRun() As Boolean
            Get
                Return CType(Me("IsFirstRun"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("IsFirstRun") = value
            End Set
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:48080/AAS.asmx")> _
        Public ReadOnly Property TranxTracker_v2_01_Reg_AAS_AAS() As String
            Get
                Return CType(Me("TranxTracker_v2_01_Reg_AAS_AAS"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:48080/AGK2.asmx")> _
        Public ReadOnly Property TranxTracker_v2_01_Reg_AGK_AGK2() As String
            Get
                Return CType(Me("TranxTracker_v2_01_Reg_AGK_AGK2"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:48080/AVS.asmx")> _
        Public ReadOnly Property TranxTracker_v2_01_Reg_AVS_AVS() As String
            Get
                Return CType(Me("TranxTracker_v2_01_Reg_AVS_AVS"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:48080/")> _
        Public ReadOnly Property InternetCheckUrl() As String
            Get
                Return CType(Me("InternetCheckUrl"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:48080/")> _
        Public ReadOnly Property ServiceCheckUrl() As String
            Get
                Return CType(Me("ServiceCheckUrl"), String)
            End Get
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.TranxTracker_v2._01.My.MySettings
            Get
                Return Global.TranxTracker_v2._01.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

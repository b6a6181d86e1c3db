Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property Fullversion() As String
            Get
                Return CType(Me("Fullversion"), String)
            End Get
            Set(ByVal value As String)
                Me("Fullversion") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property ruleenabled() As Boolean
            Get
                Return CType(Me("ruleenabled"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ruleenabled") = value
            End Set
        End Property

        ' Each entry is "condition,words,values", e.g. "Ends With,example.com,Invalid".
        <Global.System.Configuration.UserScopedSettingAttribute()> _
        Public Property rulessettings() As Global.System.Collections.ArrayList
            Get
                Return CType(Me("rulessettings"), Global.System.Collections.ArrayList)
            End Get
            Set(ByVal value As Global.System.Collections.ArrayList)
                Me("rulessettings") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property reverification() As Boolean
            Get
                Return CType(Me("reverification"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("reverification") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property showtooltip() As Boolean
            Get
                Return CType(Me("showtooltip"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("showtooltip") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property totalverification() As Integer
            Get
                Return CType(Me("totalverification"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("totalverification") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property orderid() As String
            Get
                Return CType(Me("orderid"), String)
            End Get
            Set(ByVal value As String)
                Me("orderid") = value
            End Set
        End Property

        ' The verification web service: the address is appended to this URL.
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8090/verify/")> _
        Public ReadOnly Property verifyserviceurl() As String
            Get
                Return CType(Me("verifyserviceurl"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("server=127.0.0.1;user=vevuser;database=avev;port=3306;password=vevpass;Connection Timeout=15")> _
        Public ReadOnly Property verifydatabase() As String
            Get
                Return CType(Me("verifydatabase"), String)
            End Get
        End Property

        ' The licence server (SQL Server); nothing listens at this address on a development machine.
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=127.0.0.1,1;Initial Catalog=license;User Id=license;Password=license;Connect Timeout=5")> _
        Public ReadOnly Property licenseserver() As String
            Get
                Return CType(Me("licenseserver"), String)
            End Get
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.ValidEmailVerifier.My.MySettings
            Get
                Return Global.ValidEmailVerifier.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

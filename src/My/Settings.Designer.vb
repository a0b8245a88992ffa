Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.0.0.0")> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=127.0.0.1,1433;Initial Catalog=SQLLocatorRepository;User ID=sqllocator;Password=sqllocator")> _
        Public ReadOnly Property RepositoryConnectionString() As String
            Get
                Return CType(Me("RepositoryConnectionString"), String)
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property UseMultipleThreads() As Boolean
            Get
                Return CType(Me("UseMultipleThreads"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("UseMultipleThreads") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property ShowArchivedGetData() As String
            Get
                Return CType(Me("ShowArchivedGetData"), String)
            End Get
            Set(ByVal value As String)
                Me("ShowArchivedGetData") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property ShowArchivedRowCounts() As String
            Get
                Return CType(Me("ShowArchivedRowCounts"), String)
            End Get
            Set(ByVal value As String)
                Me("ShowArchivedRowCounts") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.SQLLocator.My.MySettings
            Get
                Return Global.SQLLocator.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

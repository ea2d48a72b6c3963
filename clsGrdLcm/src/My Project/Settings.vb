Namespace My

    ''' <summary>
    ''' The part's application settings. A host's config file overrides them in its
    ''' applicationSettings section clsGrdLcm.My.MySettings.
    ''' </summary>
    Friend NotInheritable Class MySettings
        Inherits Configuration.ApplicationSettingsBase

        Friend Shared ReadOnly [Default] As MySettings = CType(Synchronized(New MySettings()), MySettings)

        ''' <summary>The security licence register web API that btnValid calls.</summary>
        <Configuration.ApplicationScopedSetting(), Configuration.DefaultSettingValue("https://api.onegov.nsw.gov.au")>
        Public ReadOnly Property apiUrl As String
            Get
                Return CStr(Me("apiUrl"))
            End Get
        End Property
    End Class

    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module

End Namespace

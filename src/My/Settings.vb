Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Mono's settings provider writes a user setting still at its default as an empty value,
        ''' which then reads back as "" or fails to convert at the next start. Each user setting is
        ''' set to its own value first, so that Save writes them all.
        ''' </summary>
        Public Overrides Sub Save()
            For Each setting As Global.System.Configuration.SettingsProperty In Properties
                If setting.Attributes.Contains(GetType(Global.System.Configuration.UserScopedSettingAttribute)) Then Me(setting.Name) = Me(setting.Name)
            Next
            MyBase.Save()
        End Sub
    End Class
End Namespace

Namespace My
    ''' <summary>
    ''' Size and position of the process overview window, kept per user between runs.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' UserScopedSetting keeps a separate value for each user; until one is saved, the getter
        ''' returns the default "600", converted to Integer.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("600")>
        Public Property ProcessOverviewWindowHeight() As Integer
            Get
                ' The key string must match the property name exactly, because the settings
                ' indexer looks the value up by that name.
                Return CType(Me("ProcessOverviewWindowHeight"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ProcessOverviewWindowHeight") = value
            End Set
        End Property

        ''' <summary>
        ''' Together with the height default, a first run opens the window at 900 by 600.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("900")>
        Public Property ProcessOverviewWindowWidth() As Integer
            Get
                Return CType(Me("ProcessOverviewWindowWidth"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ProcessOverviewWindowWidth") = value
            End Set
        End Property

        ''' <summary>
        ''' Top and Left both default to 100, so the stored position starts at (100, 100) until the
        ''' window saves its own.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("100")>
        Public Property ProcessOverviewWindowTop() As Integer
            Get
                Return CType(Me("ProcessOverviewWindowTop"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ProcessOverviewWindowTop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("100")>
        Public Property ProcessOverviewWindowLeft() As Integer
            Get
                Return CType(Me("ProcessOverviewWindowLeft"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ProcessOverviewWindowLeft") = value
            End Set
        End Property
    End Class
End Namespace

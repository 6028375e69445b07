Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The user settings, kept in user.config between runs.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        <Global.System.Configuration.DefaultSettingValueAttribute("DimGray")> _
        Public Property BackColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("BackColor"), Global.System.Drawing.Color)
            End Get
            Set(ByVal value As Global.System.Drawing.Color)
                Me("BackColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        <Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property LastAddress() As String
            Get
                Return CType(Me("LastAddress"), String)
            End Get
            Set(ByVal value As String)
                Me("LastAddress") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        <Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property LastFillLoad() As Integer
            Get
                Return CType(Me("LastFillLoad"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("LastFillLoad") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        <Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property LastFillSave() As Integer
            Get
                Return CType(Me("LastFillSave"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("LastFillSave") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        <Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property LastKeyLoad() As Integer
            Get
                Return CType(Me("LastKeyLoad"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("LastKeyLoad") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        <Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property LastKeySave() As Integer
            Get
                Return CType(Me("LastKeySave"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("LastKeySave") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        <Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property LastFormat() As Integer
            Get
                Return CType(Me("LastFormat"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("LastFormat") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        <Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property LastMode() As Integer
            Get
                Return CType(Me("LastMode"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("LastMode") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        Public Property Pallet() As Integer()
            Get
                Return CType(Me("Pallet"), Integer())
            End Get
            Set(ByVal value As Integer())
                Me("Pallet") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        <Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property SDPixelRate() As Boolean
            Get
                Return CType(Me("SDPixelRate"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("SDPixelRate") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        Public Property Units() As String()
            Get
                Return CType(Me("Units"), String())
            End Get
            Set(ByVal value As String())
                Me("Units") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        <Global.System.Configuration.DefaultSettingValueAttribute("3000")> _
        Public Property NetCheckInterval() As Integer
            Get
                Return CType(Me("NetCheckInterval"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("NetCheckInterval") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        <Global.System.Configuration.DefaultSettingValueAttribute("1000")> _
        Public Property PollingInterval() As Integer
            Get
                Return CType(Me("PollingInterval"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("PollingInterval") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        <Global.System.Configuration.DefaultSettingValueAttribute("9899")> _
        Public Property Port() As Integer
            Get
                Return CType(Me("Port"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("Port") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.CYVETRO.My.MySettings
            Get
                Return Global.CYVETRO.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

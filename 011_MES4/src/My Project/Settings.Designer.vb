'------------------------------------------------------------------------------
' My.Settings of MES4: the ODBC connection string of the MES database (DSN ZalleviaMES, the
' same data source as 001_CalculateWorkingtime).
'------------------------------------------------------------------------------
Option Strict On
Option Explicit On

Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString),
         Global.System.Configuration.DefaultSettingValueAttribute("Dsn=ZalleviaMES;driverid=25;fil=MS Access;maxbuffersize=2048;pagetimeout=5")>
        Public ReadOnly Property ZalleviaMESConnectionString() As String
            Get
                Return CType(Me("ZalleviaMESConnectionString"), String)
            End Get
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.MES4.My.MySettings
            Get
                Return Global.MES4.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

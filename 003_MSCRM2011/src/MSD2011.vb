''' <summary>
''' The CRM connector under the name this plug-in uses, holding the plug-in's settings.
''' </summary>
Public Class MSD2011
    Inherits MSCRM4.MSDynamicsCRM

    Public Settings As New AppSettings

    Public Event SettingsChange(Setting As String)
End Class

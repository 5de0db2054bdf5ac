''' <summary>
''' Reachability check of the web service. security.proxySettingsStatus only constructs it.
''' </summary>
Public Class ping

End Class

''' <summary>
''' Switches Internet Explorer's proxy by writing its ProxyEnable and ProxyServer values under the
''' key named by RegisterInternetExplorerPath. It goes through My.Computer.Registry, as security
''' does, so proxySettingsStatus reads back what is written here.
''' </summary>
Public Class proxy

    ''' <summary>
    ''' Routes the browser through server ("host:port") when enable is 1.
    ''' </summary>
    Public Sub connect(ByVal enable As Integer, ByVal server As String)
        My.Computer.Registry.SetValue(My.Settings.RegisterInternetExplorerPath, My.Settings.RegisterEnabled, enable)
        My.Computer.Registry.SetValue(My.Settings.RegisterInternetExplorerPath, My.Settings.RegisterProxy, server)
    End Sub

    ''' <summary>
    ''' Writes back the given setting, which is the user's own one saved before connect.
    ''' </summary>
    Public Sub disconnect(ByVal enable As Integer, ByVal server As String)
        connect(enable, server)
    End Sub

End Class

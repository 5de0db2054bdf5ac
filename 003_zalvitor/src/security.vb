Imports System
Imports System.Text
Imports System.Threading
Imports Microsoft.VisualBasic.Devices
Imports System.Security.Cryptography
Imports System.Management


Module security
#Region "Build"

    ''' <summary>
    ''' Builds the machine identifier sent to the web service. Returns "" when the loader never
    ''' writes ZalviTorCase or when ZalviTorInt does not match.
    ''' </summary>
    Public Function getId() As String
        Dim encoder As New System.Text.UnicodeEncoding
        Dim sha1 As New System.Security.Cryptography.SHA1CryptoServiceProvider

        Dim resID As Byte() = New Byte() {}
        Dim resHash As Byte() = New Byte() {}
        Dim hash1 As Byte() = New Byte() {}
        Dim resIn As Byte() = New Byte() {}

        Dim resEnc64 As String = ""
        Dim resEnc As String = ""


        Dim CS As String = ""
        Dim c As Integer = 0


        Dim a As String
        a = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion"

        Dim domain As System.AppDomain = System.Threading.Thread.GetDomain()
        Dim name As String = domain.FriendlyName
        ' Shell returns without waiting for the loader, so its registry value may not exist yet.
        ' The path is the domain's friendly name with the file name appended, so that name must
        ' already end with a path separator.
        Shell(name + "ZalviTorLoader.exe", AppWinStyle.MinimizedFocus)

        ' Polls at most 10 times, 2 seconds apart, which is about 20 seconds. It stops as soon as
        ' ZalviTorCase is non-empty.
        While (c < 10) And (String.IsNullOrEmpty((My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Zalvitor", "ZalviTorCase", Nothing))))
            c = c + 1
            System.Threading.Thread.Sleep(2000)
        End While


        ' Read again after the loop, because the loop may have ended on timeout with the value
        ' still empty.
        CS = CType(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Zalvitor", "ZalviTorCase", Nothing), String)

        If String.IsNullOrEmpty(CS) Then
            MsgBox("License key is not valid.")
            Return ""

        End If


        ' UnicodeEncoding yields UTF-16 little-endian bytes. The suffix and the encoding must
        ' match whatever wrote ZalviTorInt, or this check always fails.
        resID = encoder.GetBytes(CS + "lulyjoakitai")

        resHash = sha1.ComputeHash(resID)
        ' SHA-1 gives 20 bytes, so this string is always 28 characters. It is compared exactly and
        ' case-sensitively with ZalviTorInt.
        resEnc64 = Convert.ToBase64String(resHash)
        resEnc = CType(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Zalvitor", "ZalviTorInt", Nothing), String)

        If resEnc64.Equals(resEnc) Then
            resIn = encoder.GetBytes(CS)
            hash1 = sha1.ComputeHash(resIn)
        Else
            MsgBox("Session is not valid.")
            System.Windows.Forms.Application.Exit()
            Return ""

        End If
        ' The returned identifier is the hash of the value without the suffix, so it differs from
        ' the stored check value.
        Return Convert.ToBase64String(hash1)
    End Function


#End Region
    Public Function getSerial() As String
        getSerial = CType(My.Computer.Registry.GetValue(My.Settings.RegisterZalviTorPath, My.Settings.RegisterProductKey, ""), String)
    End Function
    Public Sub setSerial(ByVal productKey As String)
        ' Trimmed so that spaces typed around the key are not stored.
        My.Computer.Registry.SetValue(My.Settings.RegisterZalviTorPath, My.Settings.RegisterProductKey, productKey.Trim)
    End Sub
    Public Function getVersion() As String
        getVersion = My.Settings.ZalviTorVersion
    End Function
    Public Function getStatus() As Integer
        getStatus = CType(My.Computer.Registry.GetValue(My.Settings.RegisterZalviTorPath, My.Settings.RegisterStatus, 0), Integer)
    End Function

    Public Sub setStatus(ByVal status As Integer)
        My.Computer.Registry.SetValue(My.Settings.RegisterZalviTorPath, My.Settings.RegisterStatus, status)
    End Sub

    Public Sub saveValues()
        ' Copies the browser's enabled flag and proxy into the add-in's key so they can be
        ' restored later. Absent values are stored as 0 and "". Calling this while the add-in's
        ' own proxy is active would save that proxy as the user's.
        My.Computer.Registry.SetValue(My.Settings.RegisterZalviTorPath, My.Settings.RegisterEnabled, My.Computer.Registry.GetValue(My.Settings.RegisterInternetExplorerPath, My.Settings.RegisterEnabled, 0))
        My.Computer.Registry.SetValue(My.Settings.RegisterZalviTorPath, My.Settings.RegisterProxy, My.Computer.Registry.GetValue(My.Settings.RegisterInternetExplorerPath, My.Settings.RegisterProxy, ""))
    End Sub

    Public Sub saveCurrentProxyConfiguration(ByVal proxy As String)
        ' Records the proxy the add-in set. proxySettingsStatus compares against it to tell the
        ' add-in's setting from the user's.
        My.Computer.Registry.SetValue(My.Settings.RegisterZalviTorPath, My.Settings.RegisterOurProxy, proxy)
    End Sub

    Public Function getBackEnabled()
        getBackEnabled = My.Computer.Registry.GetValue(My.Settings.RegisterZalviTorPath, My.Settings.RegisterEnabled, 0)
    End Function

    Public Function getBackProxy()
        getBackProxy = My.Computer.Registry.GetValue(My.Settings.RegisterZalviTorPath, My.Settings.RegisterProxy, "")
    End Function

    Public Function getProxyUrl(ByVal proxy As String) As String
        Dim proxyData As String() = proxy.Split(New [Char]() {":"c})
        If proxyData.Length > 1 Then
            getProxyUrl = proxyData(0)
        Else
            getProxyUrl = ""
        End If
    End Function

    Public Function getProxyPort(ByVal proxy As String) As Integer
        Dim proxyData As String() = proxy.Split(New [Char]() {":"c})
        If proxyData.Length > 1 Then
            getProxyPort = CInt(Convert.ToInt64(proxyData(1)))
        Else
            getProxyPort = 0
        End If
    End Function

    ''' <summary>
    ''' Brings the browser proxy back into line with the add-in's stored state. A status of 0 means
    ''' the add-in is not connected. The shown code always returns True.
    ''' </summary>
    Public Function proxySettingsStatus() As Boolean
        Dim zalvitorProxy As New proxy()
        Dim webservice As New ping()
        Dim response As Boolean = True

        ' Registry values are converted implicitly, so a stored value that is not numeric throws
        ' InvalidCastException here.
        Dim enableSet As Integer = My.Computer.Registry.GetValue(My.Settings.RegisterZalviTorPath, My.Settings.RegisterStatus, 0)
        Dim proxySet As String = My.Computer.Registry.GetValue(My.Settings.RegisterInternetExplorerPath, My.Settings.RegisterProxy, "")
        Dim proxySaved As String = My.Computer.Registry.GetValue(My.Settings.RegisterZalviTorPath, My.Settings.RegisterProxy, "")
        Dim enableSaved As Integer = My.Computer.Registry.GetValue(My.Settings.RegisterZalviTorPath, My.Settings.RegisterEnabled, 0)
        Dim proxyOurs As String = My.Computer.Registry.GetValue(My.Settings.RegisterZalviTorPath, My.Settings.RegisterOurProxy, "")
        Dim txt As String = ""

        txt &= "START FUNCTION " & vbNewLine & vbNewLine & "Current Status: " & enableSet & vbNewLine & "Current Setting: " & proxySet & vbNewLine & "UK Saved Setting: " & proxySaved & vbNewLine & "UK Saved Setting Enable: " & enableSaved & vbNewLine & "UK Current Setting: " & proxyOurs

        'Proxy disconnected (normal case)
        If enableSet = 0 Then
            'Internet explorer proxy setting equals to zalvitor setting!
            If proxySet = proxyOurs Then
                'Userid doesn't manually activate the internet explorer proxy. 
                If proxySaved = proxyOurs Then
                    ' The browser still holds the add-in's proxy and nothing else was saved. The
                    ' saved copy is cleared and the proxy switched off.
                    My.Computer.Registry.SetValue(My.Settings.RegisterZalviTorPath, My.Settings.RegisterEnabled, 0)
                    My.Computer.Registry.SetValue(My.Settings.RegisterZalviTorPath, My.Settings.RegisterProxy, "")
                    zalvitorProxy.disconnect(0, "")
                Else
                    'Restore the saved proxy setting.
                    zalvitorProxy.connect(enableSaved, proxySaved)
                End If
            Else
                'Userid have manually activate the internet explorer proxy.Wants to use it.
                If proxySet <> proxySaved Then
                    'Check if the saved proxy is current zalvitor's proxy.
                    If proxySaved = proxyOurs Then
                        'We disconnect the manual proxy.
                        zalvitorProxy.disconnect(0, "")
                    Else
                        'Restore the saved proxy setting.
                        zalvitorProxy.connect(enableSaved, proxySaved)
                    End If

                End If
            End If
            'Proxy connected...(special case manual reset proxy from the user). 
        Else
            'Userid changed the proxy manually while he is connected.
            If proxySet <> proxyOurs Then
                ' While connected, a browser proxy the user changed is kept as it is. Only the
                ' add-in's status is marked disconnected.
                setStatus(0)

            End If
        End If
        txt &= vbNewLine & vbNewLine & "END FUNCTION " & vbNewLine & vbNewLine & "Current Status: " & enableSet & vbNewLine & "Current Setting: " & proxySet & vbNewLine & "UK Saved Setting: " & proxySaved & vbNewLine & "UK Saved Setting Enable: " & enableSaved & vbNewLine & "UK Current Setting: " & proxyOurs & vbNewLine & "Ping: " & response.ToString
        Return response
    End Function
End Module

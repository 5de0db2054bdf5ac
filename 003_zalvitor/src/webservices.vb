' Wraps calls to the zalvitor web service and keeps the session state in instance fields: the
' logged-in flag, the proxy address and port, and the licence details. Most calls send
' security.getId and security.getSerial. getHighlights, refresh and logout do nothing until login
' or logged has set isLogged. Service exceptions are swallowed, and failure shows up only as a
' False or Nothing result or through errorID and errorMsg.
Imports System
Imports System.Web
Imports System.Web.Services

Public Class webservices
    Private isLogged As Boolean = False
    Private proxy As String = ""
    Private port As String = ""
    Private licence As String = ""
    ''' <summary>
    ''' A value of -1 means no licence type is known; logout sets it back to -1.
    ''' </summary>
    Private licenceType As Integer = -1
    Private licenceDescription As String = ""
    Private errorID As Integer = -1
    Private errorMsg As String = ""

    Public Function getUKTime() As String
        ' The "--:--" placeholder is returned whenever the service call throws.
        Dim result As String = "--:--"
        Try
            result = My.WebServices.zalvitor.getUKTime()
        Catch ex As Exception

        End Try

        Return result
    End Function

    'zalvitor webservice methods.
    Public Function login() As Boolean
        ' Once isLogged is True, later calls skip the service and just return True. A new login
        ' needs logout or loggedout first.
        If Not isLogged Then
            Try
                ' security.getId starts a loader process and polls the registry up to 10 times, 2
                ' seconds apart, so this call can block for about 20 seconds. When that check
                ' fails it returns "", and that empty id is still sent.
                Dim userinfo As zalvitor.ws.userData = My.WebServices.zalvitor.login(security.getId(), security.getSerial(), security.getVersion())
                ' A nonzero return code counts as success, and only then are the session fields
                ' filled. errorID and errorMsg are copied in both cases.
                If userinfo.[return] <> 0 Then
                    Me.proxy = userinfo.ip
                    Me.port = userinfo.port
                    Me.licence = userinfo.licence
                    Me.licenceType = userinfo.licenceType
                    Me.licenceDescription = userinfo.licenceTypeDescription
                    Me.isLogged = True
                End If
                Me.errorID = userinfo.errorID
                Me.errorMsg = userinfo.errorMsg
            Catch ex As Exception
                ' On an exception the session fields are left as they were and isLogged stays
                ' False.
                Me.errorID = -1
                Me.errorMsg = "Cannot connect to server or your session has expired."
            End Try
        End If
        Return isLogged
    End Function

    ''' <summary>
    ''' Works exactly like login but calls the service's logged method, and it is also skipped once
    ''' isLogged is True.
    ''' </summary>
    Public Function logged() As Boolean
        If Not isLogged Then
            Try
                Dim userinfo As zalvitor.ws.userData = My.WebServices.zalvitor.logged(security.getId(), security.getSerial(), security.getVersion())
                If userinfo.[return] <> 0 Then
                    Me.proxy = userinfo.ip
                    Me.port = userinfo.port
                    Me.licence = userinfo.licence
                    Me.licenceType = userinfo.licenceType
                    Me.licenceDescription = userinfo.licenceTypeDescription
                    Me.isLogged = True
                End If
                Me.errorID = userinfo.errorID
                Me.errorMsg = userinfo.errorMsg
            Catch ex As Exception
                Me.errorID = -1
                Me.errorMsg = "Cannot connect to server or your session has expired."
            End Try
        End If
        Return isLogged
    End Function

    Public Function getIsLogged() As Boolean
        Return Me.isLogged
    End Function

    Public Function getErrorID() As Integer
        Return Me.errorID
    End Function

    Public Function getErrorMsg() As String
        Return Me.errorMsg
    End Function

    Public Function getProxy() As String
        Return Me.proxy
    End Function

    Public Function getPort() As String
        Return Me.port
    End Function

    Public Function getLicence() As String
        Return Me.licence
    End Function

    Public Function getLicenceType() As Integer
        Return Me.licenceType
    End Function

    Public Function getLicenceDescription() As String
        Return Me.licenceDescription
    End Function

    Public Function changeID() As Boolean
        Dim result As Boolean = False
        Try
            ' Runs whatever the login state. Only a return value of exactly 1 counts as success.
            If My.WebServices.zalvitor.changePcID(security.getId(), security.getSerial()) = 1 Then
                result = True
            End If
        Catch ex As Exception

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns Nothing both when not logged in and when the call fails, so a caller cannot tell the
    ''' two apart.
    ''' </summary>
    Public Function getHighlights() As zalvitor.ws.highlight()
        If Me.isLogged Then
            Try
                getHighlights = My.WebServices.zalvitor.getHighlights(security.getId(), security.getSerial())
            Catch ex As Exception
                getHighlights = Nothing
            End Try
        Else
            getHighlights = Nothing
        End If
    End Function

    Public Function refresh() As Boolean
        Dim result As Boolean = False
        If Me.isLogged Then
            Try
                If My.WebServices.zalvitor.refresh(security.getId(), security.getSerial()) = 1 Then
                    result = True
                End If
            Catch ex As Exception
            End Try
        End If
        Return result
    End Function
    Public Function tellToFriend(ByVal sender As String, ByVal name As String, ByVal mail As String) As Boolean
        Dim result As Boolean = False
        Try
            ' Any nonzero reply counts as success here, whereas refresh and changeID need exactly
            ' 1.
            If My.WebServices.zalvitor.tellToFriend(sender, name, mail) <> 0 Then
                result = True
            End If
        Catch ex As Exception
        End Try
        Return result
    End Function

    Public Function logout()
        Dim result As Boolean = False
        If Me.isLogged Then
            ' Any exception from the service is ignored, so the local fields below are cleared
            ' even when the server never received the logout.
            Try
                My.WebServices.zalvitor.logout(security.getId(), security.getSerial())
            Catch ex As Exception
            End Try
            Me.proxy = ""
            Me.port = ""
            Me.licenceType = -1
            Me.errorID = -1
            Me.errorMsg = ""
            Me.isLogged = False
            result = True
        End If

        Return result
    End Function
    Public Function isAlive() As Boolean
        Dim result As Boolean = False
        Try
            If My.WebServices.zalvitor.isAlive() = 1 Then
                result = True
            End If
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    Public Sub loggedout()
        ' Only the flag is reset. The service is not called and the cached proxy and port stay
        ' until the next successful login overwrites them.
        isLogged = False
    End Sub

End Class

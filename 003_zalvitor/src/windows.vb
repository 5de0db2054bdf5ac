' Maps the running Windows version to a numeric type code and a name, both kept in a private
' field. getOSVersion fills that field and reports whether the version was recognised, and
' getOsType and getOsName only read it. Before getOSVersion has run, the accessors return 0 and
' Nothing.
Imports Microsoft.VisualBasic
Imports System.Management

Public Class windows

    Structure osVersion
        Public type As Integer
        Public name As String
    End Structure

    Private version As osVersion

    Public Function getOSVersion() As Boolean
        Dim result As Boolean = True
        ' The defaults -1 and "Unknown" stay in place whenever a False result is returned.
        version.type = -1
        version.name = "Unknown"

        Select Case System.Environment.OSVersion.Platform
            Case PlatformID.Win32NT
                ' Only the NT platform is mapped. For major 5, minors 0, 1 and 2 become 2000, XP
                ' and 2003; the type codes are 1, 3 and 2, so they do not follow release order.
                Select Case System.Environment.OSVersion.Version.Major
                    Case 5
                        Select Case System.Environment.OSVersion.Version.Minor
                            Case 0
                                version.type = 1
                                version.name = "2000"
                            Case 1
                                version.type = 3
                                version.name = "XP"
                            Case 2
                                version.type = 2
                                version.name = "2003"
                            Case Else
                                result = False
                        End Select
                    ' Every 6.x release is reported as Vista, so 6.1 also gives type 4. A major of
                    ' 10, for example, falls to Case Else and returns False with type -1.
                    Case 6
                        version.type = 4
                        version.name = "Vista"
                    Case Else
                        result = False
                End Select
            Case Else
                result = False
        End Select
        getOSVersion = result
    End Function

    Public Function getOsType() As Integer
        getOsType = version.type
    End Function

    Public Function getOsName() As String
        getOsName = version.name
    End Function

    Public Function isVista() As Boolean
        Dim result As Boolean = False
        ' Detection runs again on every call, which also refreshes the values that getOsType and
        ' getOsName return.
        If getOSVersion() Then
            If version.type = 4 Then
                result = True
            End If
        End If
        isVista = result
    End Function

End Class

' Checks whether a URL answers with HTTP 200 OK. It returns False for any other status, for a bad
' URL and for any network failure.
Imports System.Net

Public Class webrequest

    Public Function checkHeader(ByVal page As String) As Boolean
        Dim httpReq As HttpWebRequest
        Dim httpRes As HttpWebResponse = Nothing
        Dim result As Boolean = False
        Try

            httpReq = HttpWebRequest.Create(page)
            httpRes = httpReq.GetResponse()
            httpReq.Abort()

            If httpRes.StatusCode = HttpStatusCode.OK Then
                result = True
            End If

        Catch ex As Exception
            ' For 4xx and 5xx statuses GetResponse throws a WebException that carries the
            ' response, so that response is closed here to release the connection.
            Dim webEx As WebException = TryCast(ex, WebException)
            If webEx IsNot Nothing AndAlso webEx.Response IsNot Nothing Then
                webEx.Response.Close()
            End If
            result = False
        Finally
            If httpRes IsNot Nothing Then
                httpRes.Close()
            End If
        End Try
        Return result
    End Function

End Class

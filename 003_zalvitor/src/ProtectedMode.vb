''' <summary>
''' Shown, modeless, when the web service does not answer isAlive. It tells the user that the
''' service is not reachable and that IE's Protected Mode on Vista and later can be the cause.
''' </summary>
Public Class ProtectedMode

    Private Sub closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeButton.Click
        Me.Close()
    End Sub

End Class

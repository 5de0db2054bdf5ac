''' <summary>
''' Wait dialog: one handler sets a Cancel dialog result and closes the form, while the CancelAll
''' button only hides it.
''' </summary>
Public Class WaitForm

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub WaitForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub CancelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelAll.Click
        ' Hiding does not dispose the form, so the same instance stays usable afterwards.
        Me.Visible = False
    End Sub

End Class

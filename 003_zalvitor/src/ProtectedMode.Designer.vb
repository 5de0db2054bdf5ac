<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProtectedMode
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.message = New System.Windows.Forms.Label
        Me.closeButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'message
        '
        Me.message.Location = New System.Drawing.Point(12, 12)
        Me.message.Name = "message"
        Me.message.Size = New System.Drawing.Size(376, 110)
        Me.message.TabIndex = 0
        Me.message.Text = "The ZalviTor service cannot be reached." & vbCrLf & vbCrLf & _
            "On Windows Vista and later, Internet Explorer's Protected Mode can keep the toolbar from reaching it. " & _
            "Turn Protected Mode off for this zone (Tools, Internet Options, Security) or start Internet Explorer " & _
            "as administrator, then try again."
        '
        'closeButton
        '
        Me.closeButton.Location = New System.Drawing.Point(165, 130)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(70, 23)
        Me.closeButton.TabIndex = 1
        Me.closeButton.Text = "Close"
        '
        'ProtectedMode
        '
        Me.AcceptButton = Me.closeButton
        Me.ClientSize = New System.Drawing.Size(400, 165)
        Me.Controls.Add(Me.message)
        Me.Controls.Add(Me.closeButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProtectedMode"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ZalviTor - Service not reachable"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents message As System.Windows.Forms.Label
    Friend WithEvents closeButton As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WaitForm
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WaitForm))
        Me.CancelAll = New System.Windows.Forms.Button
        Me.PWPic = New System.Windows.Forms.PictureBox
        CType(Me.PWPic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CancelAll
        '
        Me.CancelAll.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelAll.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.CancelAll.Location = New System.Drawing.Point(0, 175)
        Me.CancelAll.Name = "CancelAll"
        Me.CancelAll.Size = New System.Drawing.Size(119, 30)
        Me.CancelAll.TabIndex = 0
        Me.CancelAll.Text = "Cancel"
        Me.CancelAll.UseVisualStyleBackColor = True
        '
        'PWPic
        '
        Me.PWPic.Image = CType(resources.GetObject("PWPic.Image"), System.Drawing.Image)
        Me.PWPic.InitialImage = Nothing
        Me.PWPic.Location = New System.Drawing.Point(0, 0)
        Me.PWPic.Name = "PWPic"
        Me.PWPic.Size = New System.Drawing.Size(119, 169)
        Me.PWPic.TabIndex = 1
        Me.PWPic.TabStop = False
        '
        'WaitForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.CancelAll
        Me.ClientSize = New System.Drawing.Size(118, 206)
        Me.ControlBox = False
        Me.Controls.Add(Me.PWPic)
        Me.Controls.Add(Me.CancelAll)
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WaitForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EasyTHIX TRIAL"
        CType(Me.PWPic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CancelAll As System.Windows.Forms.Button
    Friend WithEvents PWPic As System.Windows.Forms.PictureBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilePicker
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FilepathTextBox = New System.Windows.Forms.TextBox
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'FilepathTextBox
        '
        Me.FilepathTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilepathTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FilepathTextBox.Name = "FilepathTextBox"
        Me.FilepathTextBox.Size = New System.Drawing.Size(220, 20)
        Me.FilepathTextBox.TabIndex = 0
        '
        'BrowseButton
        '
        Me.BrowseButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.BrowseButton.Location = New System.Drawing.Point(220, 0)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(30, 23)
        Me.BrowseButton.TabIndex = 1
        Me.BrowseButton.Text = "..."
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'FilePicker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FilepathTextBox)
        Me.Controls.Add(Me.BrowseButton)
        Me.Name = "FilePicker"
        Me.Size = New System.Drawing.Size(250, 23)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FilepathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button

End Class

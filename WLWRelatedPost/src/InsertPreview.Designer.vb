<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InsertPreview
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.PreviewTextBox = New System.Windows.Forms.TextBox
        Me.Close_Button = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'PreviewTextBox
        '
        Me.PreviewTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PreviewTextBox.Location = New System.Drawing.Point(12, 12)
        Me.PreviewTextBox.Multiline = True
        Me.PreviewTextBox.Name = "PreviewTextBox"
        Me.PreviewTextBox.ReadOnly = True
        Me.PreviewTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.PreviewTextBox.Size = New System.Drawing.Size(460, 208)
        Me.PreviewTextBox.TabIndex = 0
        '
        'Close_Button
        '
        Me.Close_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Close_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close_Button.Location = New System.Drawing.Point(397, 226)
        Me.Close_Button.Name = "Close_Button"
        Me.Close_Button.Size = New System.Drawing.Size(75, 23)
        Me.Close_Button.TabIndex = 1
        Me.Close_Button.Text = "Close"
        '
        'InsertPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Close_Button
        Me.ClientSize = New System.Drawing.Size(484, 261)
        Me.Controls.Add(Me.PreviewTextBox)
        Me.Controls.Add(Me.Close_Button)
        Me.MinimizeBox = False
        Me.Name = "InsertPreview"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preview Insert"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PreviewTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Close_Button As System.Windows.Forms.Button

End Class

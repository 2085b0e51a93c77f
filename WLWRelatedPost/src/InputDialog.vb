''' <summary>
''' Asks for one line of text.
''' </summary>
Public Class InputDialog

    ''' <summary>
    ''' Holds the typed text whichever button closed the dialog.
    ''' </summary>
    Public ReadOnly Property InputText() As String
        Get
            Return InputTextBox.Text
        End Get
    End Property

    Public Overloads Function ShowDialog(ByVal title As String, ByVal prompt As String) As DialogResult
        Me.Text = title
        PromptLabel.Text = prompt
        ' No owner window is passed to the base dialog.
        Return MyBase.ShowDialog()
    End Function

End Class

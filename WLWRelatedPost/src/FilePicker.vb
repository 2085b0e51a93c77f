''' <summary>
''' A file path, typed or picked with a file dialog.
''' </summary>
Public Class FilePicker
    ''' <summary>
    ''' These three values are copied into a new file dialog on each Browse click, so a change takes
    ''' effect on the next click; each starts as an empty string.
    ''' </summary>
    Private _InitialDirectory As String = String.Empty
    Private _Filter As String = String.Empty
    Private _DefaultExt As String = String.Empty

    ''' <summary>
    ''' No field backs the path: the text box holds it, so a path typed by hand and one picked with
    ''' Browse are the same value.
    ''' </summary>
    Public Property Filepath() As String
        Get
            Return FilepathTextBox.Text
        End Get
        Set(ByVal value As String)
            FilepathTextBox.Text = value
        End Set
    End Property

    Public Property InitialDirectory() As String
        Get
            Return _InitialDirectory
        End Get
        Set(ByVal value As String)
            _InitialDirectory = value
        End Set
    End Property

    Public Property Filter() As String
        Get
            Return _Filter
        End Get
        Set(ByVal value As String)
            _Filter = value
        End Set
    End Property

    Public Property DefaultExt() As String
        Get
            Return _DefaultExt
        End Get
        Set(ByVal value As String)
            _DefaultExt = value
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to the text box, which can then show a longer path over several
    ''' lines.
    ''' </summary>
    Public Property Multiline() As Boolean
        Get
            Return FilepathTextBox.Multiline
        End Get
        Set(ByVal value As Boolean)
            FilepathTextBox.Multiline = value
        End Set
    End Property

    ''' <summary>
    ''' The file need not exist yet: a new one is written when the list is first saved.
    ''' </summary>
    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Dim FileDialog As New OpenFileDialog()
        FileDialog.CheckFileExists = False
        FileDialog.InitialDirectory = _InitialDirectory
        FileDialog.Filter = _Filter
        FileDialog.DefaultExt = _DefaultExt
        ' The dialog opens on the current path, so Browse starts from what was typed.
        FileDialog.FileName = Filepath
        ' Cancel or closing the dialog leaves the path as it was.
        If FileDialog.ShowDialog(Me) = DialogResult.OK Then Filepath = FileDialog.FileName
        FileDialog.Dispose()
    End Sub

End Class

''' <summary>
''' Shows the HTML that OK would insert, as text: Mono's WebBrowser draws nothing here.
''' </summary>
Public Class InsertPreview

    Public Overloads Function ShowDialog(ByVal owner As IWin32Window, ByVal html As String) As DialogResult
        PreviewTextBox.Text = html
        Return MyBase.ShowDialog(owner)
    End Function

End Class

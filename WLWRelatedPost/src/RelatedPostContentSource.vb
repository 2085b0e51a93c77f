Imports WindowsLive.Writer.Api

''' <summary>
''' The class Writer loads and calls: "Insert Related Post" opens the RelatedPost dialog, and the
''' plug-in's Options open the Options dialog, both on the settings in Writer's options store.
''' </summary>
<WriterPlugin("5c1f7d3e-8a2b-4c6d-9e0f-1a2b3c4d5e6f", "Related Post", _
    Description:="Inserts links to related posts from the feeds of a list of blogs.", HasEditableOptions:=True)> _
<InsertableContentSource("Related Post")> _
Public Class RelatedPostContentSource
    Inherits ContentSource

    Public Overrides Function CreateContent(ByVal dialogOwner As IWin32Window, ByRef content As String) As DialogResult
        Dim RelatedPostDialog As New RelatedPost()
        Try
            Dim Result As DialogResult = RelatedPostDialog.ShowDialog(dialogOwner, New Settings(Options))
            If Result = DialogResult.OK Then content = RelatedPostDialog.SelectedText
            Return Result
        Finally
            RelatedPostDialog.Dispose()
        End Try
    End Function

    Public Overrides Sub EditOptions(ByVal dialogOwner As IWin32Window)
        Dim OptionsDialog As New Options()
        OptionsDialog.ShowDialog(dialogOwner, New Settings(Options))
        OptionsDialog.Dispose()
    End Sub

End Class

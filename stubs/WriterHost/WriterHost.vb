' Stand-in for Windows Live Writer, which cannot be had here. It loads a plug-in assembly, finds its
' content source by Writer's attributes, hands it an in-memory options store, and calls it:
' "Insert ..." calls CreateContent and adds the HTML it returns to the post text; "Options..."
' calls EditOptions.
Imports System.Reflection
Imports WindowsLive.Writer.Api

Module WriterHost
    ''' <summary>
    ''' Usage: WriterHost.exe [plug-in.dll]; by default the Related Post plug-in beside the host.
    ''' </summary>
    <STAThread()> _
    Sub Main(ByVal args As String())
        Dim pluginPath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WLWRelatedPost.dll")
        If args.Length > 0 Then pluginPath = IO.Path.GetFullPath(args(0))
        Application.EnableVisualStyles()
        Application.Run(New WriterWindow(Assembly.LoadFrom(pluginPath)))
    End Sub
End Module

''' <summary>
''' The options store Writer keeps for a plug-in, here in memory for the host's run.
''' </summary>
Public Class MemoryProperties
    Implements IProperties

    Private values As New Dictionary(Of String, String)

    Public Function GetString(ByVal name As String, ByVal defaultValue As String) As String Implements IProperties.GetString
        If values.ContainsKey(name) Then Return values(name)
        Return defaultValue
    End Function

    Public Sub SetString(ByVal name As String, ByVal value As String) Implements IProperties.SetString
        values(name) = value
    End Sub

    Public Function GetInt(ByVal name As String, ByVal defaultValue As Integer) As Integer Implements IProperties.GetInt
        If values.ContainsKey(name) Then Return CInt(values(name))
        Return defaultValue
    End Function

    Public Sub SetInt(ByVal name As String, ByVal value As Integer) Implements IProperties.SetInt
        values(name) = value.ToString()
    End Sub
End Class

''' <summary>
''' The post being written, with the plug-in's Insert and Options commands.
''' </summary>
Public Class WriterWindow
    Inherits Form

    Private source As ContentSource
    Private WithEvents InsertButton As New Button
    Private WithEvents OptionsButton As New Button
    Private PostTextBox As New TextBox

    Public Sub New(ByVal plugin As Assembly)
        For Each pluginType As Type In plugin.GetTypes()
            Dim pluginAttributes As Object() = pluginType.GetCustomAttributes(GetType(WriterPluginAttribute), False)
            Dim sourceAttributes As Object() = pluginType.GetCustomAttributes(GetType(InsertableContentSourceAttribute), False)
            If pluginAttributes.Length = 0 OrElse sourceAttributes.Length = 0 Then Continue For
            source = CType(Activator.CreateInstance(pluginType), ContentSource)
            source.Initialize(New MemoryProperties())
            Text = "Writer - " & CType(pluginAttributes(0), WriterPluginAttribute).Name
            InsertButton.Text = "Insert " & CType(sourceAttributes(0), InsertableContentSourceAttribute).MenuText & "..."
            OptionsButton.Enabled = CType(pluginAttributes(0), WriterPluginAttribute).HasEditableOptions
        Next
        If source Is Nothing Then Throw New InvalidOperationException("No content source in " & plugin.Location)

        InsertButton.AutoSize = True
        OptionsButton.Text = "Options..."
        OptionsButton.AutoSize = True
        Dim commands As New FlowLayoutPanel()
        commands.Dock = DockStyle.Top
        commands.AutoSize = True
        commands.Controls.Add(InsertButton)
        commands.Controls.Add(OptionsButton)
        PostTextBox.Multiline = True
        PostTextBox.ScrollBars = ScrollBars.Vertical
        PostTextBox.Dock = DockStyle.Fill
        Controls.Add(PostTextBox)
        Controls.Add(commands)
        ClientSize = New Drawing.Size(640, 400)
    End Sub

    Private Sub InsertButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles InsertButton.Click
        Dim content As String = String.Empty
        If source.CreateContent(Me, content) = DialogResult.OK Then PostTextBox.AppendText(content & Environment.NewLine)
    End Sub

    Private Sub OptionsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OptionsButton.Click
        source.EditOptions(Me)
    End Sub
End Class

Imports Microsoft.VisualBasic.ApplicationServices

''' <summary>
''' The plug-in's name, version and description, from its own assembly: Writer is the program
''' that runs, so My.Application.Info would tell of Writer.
''' </summary>
Public Class AboutBox

    Private Sub AboutBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim PluginInfo As New AssemblyInfo(GetType(AboutBox).Assembly)
        Me.Text = String.Format("About {0}", PluginInfo.Title)
        LabelProductName.Text = PluginInfo.ProductName
        LabelVersion.Text = String.Format("Version {0}", PluginInfo.Version.ToString)
        TextBoxDescription.Text = PluginInfo.Description
    End Sub

End Class

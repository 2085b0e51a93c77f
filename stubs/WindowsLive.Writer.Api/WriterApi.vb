' Stand-in for Windows Live Writer's plug-in API (WindowsLive.Writer.Api), which cannot be had
' here. It holds only the members that the Related Post plug-in and the stand-in Writer call.
Imports System.Net
Imports System.Windows.Forms

''' <summary>
''' Names a class of a plug-in assembly as a Writer plug-in.
''' </summary>
<AttributeUsage(AttributeTargets.Class)> _
Public Class WriterPluginAttribute
    Inherits Attribute

    Private idValue As String
    Private nameValue As String
    Private descriptionValue As String = String.Empty
    Private hasEditableOptionsValue As Boolean

    Public Sub New(ByVal id As String, ByVal name As String)
        idValue = id
        nameValue = name
    End Sub

    Public ReadOnly Property Id() As String
        Get
            Return idValue
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return nameValue
        End Get
    End Property

    Public Property Description() As String
        Get
            Return descriptionValue
        End Get
        Set(ByVal value As String)
            descriptionValue = value
        End Set
    End Property

    ''' <summary>
    ''' True when Writer's Options for the plug-in call its EditOptions.
    ''' </summary>
    Public Property HasEditableOptions() As Boolean
        Get
            Return hasEditableOptionsValue
        End Get
        Set(ByVal value As Boolean)
            hasEditableOptionsValue = value
        End Set
    End Property
End Class

''' <summary>
''' Puts a content source on Writer's Insert menu under the given text.
''' </summary>
<AttributeUsage(AttributeTargets.Class)> _
Public Class InsertableContentSourceAttribute
    Inherits Attribute

    Private menuTextValue As String

    Public Sub New(ByVal menuText As String)
        menuTextValue = menuText
    End Sub

    Public ReadOnly Property MenuText() As String
        Get
            Return menuTextValue
        End Get
    End Property
End Class

''' <summary>
''' The options store that Writer keeps for each plug-in.
''' </summary>
Public Interface IProperties
    Function GetString(ByVal name As String, ByVal defaultValue As String) As String
    Sub SetString(ByVal name As String, ByVal value As String)
    Function GetInt(ByVal name As String, ByVal defaultValue As Integer) As Integer
    Sub SetInt(ByVal name As String, ByVal value As Integer)
End Interface

''' <summary>
''' A source of content that the author inserts into the post being written.
''' </summary>
Public MustInherit Class ContentSource

    Private optionsValue As IProperties

    ''' <summary>
    ''' Writer calls this once, with the plug-in's options store, before anything else.
    ''' </summary>
    Public Overridable Sub Initialize(ByVal pluginOptions As IProperties)
        optionsValue = pluginOptions
    End Sub

    Protected ReadOnly Property Options() As IProperties
        Get
            Return optionsValue
        End Get
    End Property

    ''' <summary>
    ''' Writer inserts content into the post when this returns OK.
    ''' </summary>
    Public MustOverride Function CreateContent(ByVal dialogOwner As IWin32Window, ByRef content As String) As DialogResult

    Public Overridable Sub EditOptions(ByVal dialogOwner As IWin32Window)
    End Sub
End Class

''' <summary>
''' Writer's web access for plug-ins.
''' </summary>
Public NotInheritable Class PluginHttpRequest
    Private Sub New()
    End Sub

    ''' <summary>
    ''' The proxy set in Writer's options: Nothing, as Writer gives with no proxy set.
    ''' </summary>
    Public Shared Function GetWriterProxy() As WebProxy
        Return Nothing
    End Function
End Class

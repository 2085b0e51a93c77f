Imports WindowsLive.Writer.Api

''' <summary>
''' The plug-in's settings, kept in the options store that Writer hands the plug-in.
''' </summary>
Public Class Settings

    Public Enum FeedDelimiterOptions
        NewLine
        SimpleSpace
        NonBreakingSpace
    End Enum

    Private Const FEEDOPMLKEY As String = "FeedOPML"
    Private Const LASTUSEDFEEDKEY As String = "LastUsedFeed"
    Private Const MULTIFEEDDELIMITERKEY As String = "MultiFeedDelimiter"

    Private _Options As IProperties

    Public Sub New(ByVal pluginOptions As IProperties)
        _Options = pluginOptions
    End Sub

    ''' <summary>
    ''' The OPML file of the post source list; by default in the folder that Options opens.
    ''' </summary>
    Public Property FeedOPML() As String
        Get
            Return _Options.GetString(FEEDOPMLKEY, IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, _
                                                                   "Windows Live Writer", "Related Posts", "RelatedPosts.opml"))
        End Get
        Set(ByVal value As String)
            _Options.SetString(FEEDOPMLKEY, value)
        End Set
    End Property

    Public Property LastUsedFeed() As String
        Get
            Return _Options.GetString(LASTUSEDFEEDKEY, String.Empty)
        End Get
        Set(ByVal value As String)
            _Options.SetString(LASTUSEDFEEDKEY, value)
        End Set
    End Property

    Public Property MultiFeedDelimiter() As FeedDelimiterOptions
        Get
            Return CType(_Options.GetInt(MULTIFEEDDELIMITERKEY, FeedDelimiterOptions.NewLine), FeedDelimiterOptions)
        End Get
        Set(ByVal value As FeedDelimiterOptions)
            _Options.SetInt(MULTIFEEDDELIMITERKEY, value)
        End Set
    End Property

End Class

''' <summary>
''' A blog of the post source list: its title, its site and its feed.
''' </summary>
<Serializable()> _
Public Class BlogInfo

    Private titleValue As String = String.Empty
    Private urlValue As String = String.Empty
    Private feedUrlValue As String = String.Empty

    Public Property Title() As String
        Get
            Return titleValue
        End Get
        Set(ByVal value As String)
            titleValue = value
        End Set
    End Property

    ''' <summary>
    ''' The blog's site.
    ''' </summary>
    Public Property Url() As String
        Get
            Return urlValue
        End Get
        Set(ByVal value As String)
            urlValue = value
        End Set
    End Property

    Public Property FeedUrl() As String
        Get
            Return feedUrlValue
        End Get
        Set(ByVal value As String)
            feedUrlValue = value
        End Set
    End Property

End Class

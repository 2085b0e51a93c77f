''' <summary>
''' Base of the entries of every feed kind. Fields live in the Properties bag, which each subclass
''' fills in its constructor.
''' </summary>
<Serializable()> _
Public MustInherit Class FeedEntry

    Private propertiesValue As New Dictionary(Of String, Object)
    Private commentsValue As Feed

    Protected ReadOnly Property Properties() As Dictionary(Of String, Object)
        Get
            Return propertiesValue
        End Get
    End Property

    Public MustOverride Property Title() As String
    Public MustOverride Property Url() As String
    Public MustOverride Property PublicationDate() As Date
    Public MustOverride Property Description() As String
    Public MustOverride Property AuthorName() As String
    Public MustOverride Property Id() As String

    ''' <summary>
    ''' The page of the entry's comments. Only RSS items have one.
    ''' </summary>
    Public Overridable Property CommentsUrl() As String
        Get
            Return String.Empty
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    ''' <summary>
    ''' The feed of the entry's comments. Only RSS items have one.
    ''' </summary>
    Public Overridable Property CommentRss() As String
        Get
            Return String.Empty
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    ''' <summary>
    ''' The comment feed read by LoadComments, or Nothing.
    ''' </summary>
    Public Property Comments() As Feed
        Get
            Return commentsValue
        End Get
        Set(ByVal value As Feed)
            commentsValue = value
        End Set
    End Property

    Public Overridable Sub LoadComments()
    End Sub

End Class

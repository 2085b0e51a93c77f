Imports System.Net
Imports System.Xml
Imports System.Globalization

''' <summary>
''' Base of every feed kind. Channel fields live in the Properties bag, which each subclass fills in
''' its constructor, and the entries in Entries.
''' </summary>
<Serializable()> _
Public MustInherit Class Feed

#Region "Element names"
    Protected Const versionAttribute As String = "version"
    Protected Const rssElement As String = "rss"
    Protected Const channelElement As String = "channel"
    Protected Const titleElement As String = "title"
    Protected Const linkElement As String = "link"
    Protected Const descriptionElement As String = "description"
    Protected Const languageElement As String = "language"
    Protected Const copyRightElement As String = "copyright"
    Protected Const managingEditorElement As String = "managingEditor"
    Protected Const webMasterElement As String = "webMaster"
    Protected Const pubDateElement As String = "pubDate"
    Protected Const lastBuildDateElement As String = "lastBuildDate"
    Protected Const generatorElement As String = "generator"
    Protected Const docsElement As String = "docs"
    Protected Const ttlElement As String = "ttl"
    Protected Const ratingElement As String = "rating"

    Protected Const rdfElement As String = "rdf:RDF"
    Protected Const itemElement As String = "item"
    Protected Const itemsElement As String = "items"
    Protected Const dcTitleElement As String = "dc:title"
    Protected Const dcCreatorElement As String = "dc:creator"
    Protected Const dcSubjectElement As String = "dc:subject"
    Protected Const dcDescriptionElement As String = "dc:description"
    Protected Const dcPublisherElement As String = "dc:publisher"
    Protected Const dcContributorElement As String = "dc:contributor"
    Protected Const dcDateElement As String = "dc:date"
    Protected Const dcTypeElement As String = "dc:type"
    Protected Const dcFormatElement As String = "dc:format"
    Protected Const dcIdentifierElement As String = "dc:identifier"
    Protected Const dcSourceElement As String = "dc:source"
    Protected Const dcLanguageElement As String = "dc:language"
    Protected Const dcCoverageElement As String = "dc:coverage"
    Protected Const dcRightsElement As String = "dc:rights"
#End Region

    Private propertiesValue As New Dictionary(Of String, Object)
    Private entriesValue As New FeedEntryList
    Private formatValue As FeedFormat
    Private urlValue As String = String.Empty
    Private publishDateValue As Date = Date.MinValue

    Public Sub New()
    End Sub

#Region "Properties"
    Protected ReadOnly Property Properties() As Dictionary(Of String, Object)
        Get
            Return propertiesValue
        End Get
    End Property

    Public Property Format() As FeedFormat
        Get
            Return formatValue
        End Get
        Protected Set(ByVal value As FeedFormat)
            formatValue = value
        End Set
    End Property

    ''' <summary>
    ''' The address the feed is read from and that Refresh reads again.
    ''' </summary>
    Public Property URL() As String
        Get
            Return urlValue
        End Get
        Set(ByVal value As String)
            urlValue = value
        End Set
    End Property

    Public ReadOnly Property Entries() As FeedEntryList
        Get
            Return entriesValue
        End Get
    End Property

    Public MustOverride Property Version() As String
    Public MustOverride Property Title() As String
    ''' <summary>
    ''' The site the feed belongs to: the channel's link.
    ''' </summary>
    Public MustOverride Property ContentURL() As String
    Public MustOverride Property Description() As String
    Public MustOverride Property AuthorName() As String

    Public Overridable Property PublishDate() As Date
        Get
            Return publishDateValue
        End Get
        Set(ByVal value As Date)
            publishDateValue = value
        End Set
    End Property
#End Region

#Region "Methods"
    Public MustOverride Sub Load(ByVal url As String)
    Public MustOverride Sub Load(ByVal xml As XmlReader)
    Public MustOverride Sub Load(ByVal xml As XmlReader, ByVal SubscriptionDate As Date)
    Public MustOverride Sub Save(ByVal url As String)
    Public MustOverride Sub Save(ByVal xml As XmlWriter)

    ''' <summary>
    ''' Reads the feed again from URL, in place of the entries it had.
    ''' </summary>
    Public Overridable Function Refresh() As Boolean
        Entries.Clear()
        Load(URL)
        Return True
    End Function

    ''' <summary>
    ''' Appends the entry, or puts it first when atEnd is False.
    ''' </summary>
    Protected Sub AddEntry(ByVal entry As FeedEntry, ByVal atEnd As Boolean)
        If atEnd Then Entries.Add(entry) Else Entries.Insert(0, entry)
    End Sub

    Protected Overridable Function CreateEntry() As FeedEntry
        If Format = FeedFormat.RDF Then Return New Rdf.RdfFeedEntry()
        Return New Rss.RssFeedEntry()
    End Function

    Public Overridable Sub LoadComments()
        For Each entry As FeedEntry In Entries
            entry.LoadComments()
        Next
    End Sub

    ''' <summary>
    ''' Moves the reader to the root element, where Load(reader) goes on from, and names the feed
    ''' kind it stands for.
    ''' </summary>
    Public Shared Function GetFeedFormat(ByVal xml As XmlReader) As FeedFormat
        xml.MoveToContent()
        Select Case xml.Name
            Case rssElement : Return FeedFormat.RSS
            Case rdfElement : Return FeedFormat.RDF
            Case "feed" : Return FeedFormat.Atom
            Case Else : Return FeedFormat.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Reads the document at url once for its kind, then loads a feed of that kind from it.
    ''' </summary>
    Public Shared Function Read(ByVal url As String) As Feed
        Dim format As FeedFormat
        Using client As New WebClient, stream As IO.Stream = client.OpenRead(url), xml As XmlReader = XmlReader.Create(stream)
            format = GetFeedFormat(xml)
        End Using
        Dim newFeed As Feed
        Select Case format
            Case FeedFormat.RSS : newFeed = New Rss.RssFeed()
            Case FeedFormat.RDF : newFeed = New Rdf.RdfFeed()
            Case Else : Throw New Exception("Unrecognized feed format")
        End Select
        newFeed.Load(url)
        Return newFeed
    End Function

    ''' <summary>
    ''' Reads an RFC 822 date of RSS (day name optional; GMT, UT, Z, a US zone or +hhmm), a W3C
    ''' date of dc:date and sy:updateBase, or else a date in the current culture's form; gives it
    ''' in UTC. Text that is no date throws FormatException.
    ''' </summary>
    Public Shared Function ParseDate(ByVal text As String) As Date
        Dim value As String = text.Trim()
        Dim parsed As DateTimeOffset
        If value.Length > 0 AndAlso Char.IsDigit(value(0)) AndAlso value.Contains("-") AndAlso _
            DateTimeOffset.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal, parsed) Then
            Return parsed.UtcDateTime
        End If

        If value.Contains(",") Then value = value.Substring(value.IndexOf(","c) + 1).Trim()
        Dim zoneAt As Integer = value.LastIndexOf(" "c)
        If zoneAt < 0 Then Return Date.SpecifyKind(Date.Parse(text, CultureInfo.CurrentCulture), DateTimeKind.Utc)
        Dim zone As String = value.Substring(zoneAt + 1).ToUpperInvariant()
        Dim offsetHours As Integer
        Select Case zone
            Case "GMT", "UT", "UTC", "Z" : offsetHours = 0
            Case "EDT" : offsetHours = -4
            Case "EST", "CDT" : offsetHours = -5
            Case "CST", "MDT" : offsetHours = -6
            Case "MST", "PDT" : offsetHours = -7
            Case "PST" : offsetHours = -8
            Case Else
                If zone.Length <> 5 OrElse (zone(0) <> "+"c And zone(0) <> "-"c) Then Return Date.SpecifyKind(Date.Parse(text, CultureInfo.CurrentCulture), DateTimeKind.Utc)
        End Select
        Dim local As Date = Date.ParseExact(value.Substring(0, zoneAt).Trim(), _
            New String() {"d MMM yyyy HH:mm:ss", "d MMM yyyy HH:mm", "d MMM yy HH:mm:ss", "d MMM yy HH:mm"}, _
            CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces)
        Dim offset As TimeSpan = TimeSpan.FromHours(offsetHours)
        If zone.Length = 5 Then
            offset = New TimeSpan(CInt(zone.Substring(1, 2)), CInt(zone.Substring(3, 2)), 0)
            If zone(0) = "-"c Then offset = offset.Negate()
        End If
        Return Date.SpecifyKind(local - offset, DateTimeKind.Utc)
    End Function
#End Region

End Class

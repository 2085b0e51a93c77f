Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Xml
Imports Xunit
Imports WLWRelatedPost.FenneDor

Public Class FenneDorFeedTests
    Implements IDisposable

    ''' <summary>
    ''' Dublin Core namespace, which Doc declares as the dc prefix on both roots so that items can
    ''' carry dc:creator and dc:date in either format.
    ''' </summary>
    Private Const DcNs As String = "http://purl.org/dc/elements/1.1/"
    ''' <summary>
    ''' A new temporary directory per test class instance, named with a 32-digit GUID without dashes
    ''' so runs never share files. WriteFeed fills it and Dispose deletes it with everything in it.
    ''' </summary>
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "fennedor-" & System.Guid.NewGuid().ToString("N"))).FullName

    ''' <summary>
    ''' An RSS 2.0 channel with every channel element, plus one item with every item part, mirrored
    ''' value for value by ExpectedRss. The description holds escaped markup, and the expected value
    ''' is the unescaped "Body &lt;b&gt;one&lt;/b&gt;", so the loader must keep the element's text
    ''' as it is. The second item has a guid without isPermaLink and no description.
    ''' </summary>
    Private Const RichRss As String = "<?xml version=""1.0""?>
<rss version=""2.0"" xmlns:dc=""http://purl.org/dc/elements/1.1/"" xmlns:wfw=""http://wellformedweb.org/CommentAPI/"">
<channel><title>Fenne</title><link>http://example.org/</link><description>Notes</description><language>it-IT</language>
<copyright>(c) Fenne</copyright><managingEditor>ed@example.org</managingEditor><webMaster>wm@example.org</webMaster>
<pubDate>Tue, 02 Jan 2024 10:00:00 GMT</pubDate><lastBuildDate>Wed, 03 Jan 2024 11:30:00 GMT</lastBuildDate>
<category domain=""http://dmoz.org"">Tech/Blogs</category><category>Misc</category><generator>Gen 1</generator><docs>http://example.org/docs</docs>
<cloud domain=""rpc.example.org"" port=""8080"" path=""/RPC2"" registerProcedure=""ping"" protocol=""xml-rpc""/><ttl>60</ttl>
<image><url>http://example.org/i.gif</url><title>Logo</title><link>http://example.org/</link><width>88</width><height>31</height></image><rating>PICS</rating>
<textInput><title>Search</title><description>Find</description><name>q</name><link>http://example.org/s</link></textInput>
<skipHours><hour>1</hour><hour>23</hour></skipHours><skipDays><day>Saturday</day><day>Sunday</day></skipDays>
<item><title>First</title><link>http://example.org/1</link><description>Body &lt;b&gt;one&lt;/b&gt;</description><dc:creator>Ann</dc:creator>
<category domain=""tags"">vb</category><comments>http://example.org/1#c</comments><wfw:commentRss>http://example.org/1/rss</wfw:commentRss>
<enclosure url=""http://example.org/1.mp3"" length=""1234"" type=""audio/mpeg""/><guid isPermaLink=""false"">id-1</guid>
<pubDate>Tue, 02 Jan 2024 09:00:00 GMT</pubDate><source url=""http://other.example.org/rss"">Other</source></item>
<item><title>Second</title><link>http://example.org/2</link><guid>http://example.org/2</guid><pubDate>Mon, 01 Jan 2024 08:00:00 GMT</pubDate></item>
</channel></rss>"

    ''' <summary>
    ''' An RSS 1.0 document: the channel only references the image, the items and the text input by
    ''' rdf:resource, and the elements themselves are siblings of the channel. The channel dc:date
    ''' 10:00+01:00 is 09:00 UTC, which is why ExpectedRdf holds 9:00. The sy:updateBase value has
    ''' no seconds and must still give 12:00 UTC.
    ''' </summary>
    Private Const RichRdf As String = "<?xml version=""1.0""?>
<rdf:RDF xmlns:rdf=""http://www.w3.org/1999/02/22-rdf-syntax-ns#"" xmlns=""http://purl.org/rss/1.0/"" xmlns:dc=""http://purl.org/dc/elements/1.1/"" xmlns:sy=""http://purl.org/rss/1.0/modules/syndication/"">
<channel rdf:about=""http://example.org/"">
<title>Fenne</title><link>http://example.org/</link><description>Notes</description>
<dc:creator>Ann</dc:creator><dc:publisher>Pub</dc:publisher><dc:subject>vb</dc:subject><dc:language>it</dc:language><dc:rights>CC</dc:rights><dc:date>2024-01-02T10:00:00+01:00</dc:date>
<sy:updatePeriod>hourly</sy:updatePeriod><sy:updateFrequency>2</sy:updateFrequency><sy:updateBase>2000-01-01T12:00+00:00</sy:updateBase>
<image rdf:resource=""http://example.org/i.gif""/>
<items><rdf:Seq><rdf:li rdf:resource=""http://example.org/1""/><rdf:li rdf:resource=""http://example.org/2""/></rdf:Seq></items>
<textinput rdf:resource=""http://example.org/s""/>
</channel>
<image rdf:about=""http://example.org/i.gif""><title>Logo</title><url>http://example.org/i.gif</url><link>http://example.org/</link></image>
<item rdf:about=""http://example.org/1""><title>First</title><link>http://example.org/1</link><description>One</description><dc:creator>Bob</dc:creator><dc:subject>birds</dc:subject><dc:rights>CC</dc:rights><dc:date>2024-01-02T09:00:00Z</dc:date></item>
<item rdf:about=""http://example.org/2""><title>Second</title><link>http://example.org/2</link></item>
<textinput rdf:about=""http://example.org/s""><title>Search</title><description>Find</description><name>q</name><link>http://example.org/s</link></textinput>
</rdf:RDF>"

    ''' <summary>
    ''' The values RichRss must load to. Dump compares every public property, so properties left
    ''' unset here must also stay at their defaults after Load, as the second item's do. GMT times
    ''' map straight to the same UTC hour.
    ''' </summary>
    Private Shared Function ExpectedRss() As Rss.RssFeed
        Dim feed As New Rss.RssFeed With {.Title = "Fenne", .ContentURL = "http://example.org/", .Description = "Notes", .Language = "it-IT",
            .CopyRight = "(c) Fenne", .ManagingEditor = "ed@example.org", .WebMaster = "wm@example.org", .PublishDate = Utc(2024, 1, 2, 10, 0),
            .LastBuildDate = Utc(2024, 1, 3, 11, 30), .Generator = "Gen 1", .Docs = "http://example.org/docs", .TTL = 60, .Rating = "PICS",
            .Cloud = New Rss.Cloud With {.Domain = "rpc.example.org", .Port = 8080, .Path = "/RPC2", .RegisterProcedure = "ping", .Protocol = "xml-rpc"},
            .Image = New Rss.Image With {.Url = "http://example.org/i.gif", .Title = "Logo", .Link = "http://example.org/", .Width = 88, .Height = 31},
            .TextInput = New Rss.TextInput With {.Title = "Search", .Description = "Find", .Name = "q", .Link = "http://example.org/s"},
            .SkipHours = New Rss.SkipHours From {1, 23}, .SkipDays = New Rss.SkipDays From {DayOfWeek.Saturday, DayOfWeek.Sunday}}
        ' Categories is only added to, never assigned, so the test relies on the feed creating the
        ' list. Order matters because Dump numbers the elements.
        feed.Categories.Add(New Rss.Category With {.Domain = "http://dmoz.org", .Value = "Tech/Blogs"})
        feed.Categories.Add(New Rss.Category With {.Value = "Misc"})
        Dim first As New Rss.RssFeedEntry With {.Title = "First", .Url = "http://example.org/1", .Description = "Body <b>one</b>", .Author = "Ann",
            .CommentsUrl = "http://example.org/1#c", .CommentRss = "http://example.org/1/rss", .PubDate = Utc(2024, 1, 2, 9, 0),
            .Enclosure = New Rss.Enclosure With {.Url = "http://example.org/1.mp3", .Length = 1234, .Type = "audio/mpeg"},
            .Guid = New Rss.Guid With {.IsPermaLink = False, .Value = "id-1"},
            .Source = New Rss.Source With {.Url = "http://other.example.org/rss", .Value = "Other"}}
        first.Categories.Add(New Rss.Category With {.Domain = "tags", .Value = "vb"})
        feed.Entries.Add(first)
        ' Guid gets no IsPermaLink here, so the default of a new Guid must equal what Load gives
        ' for a guid without that attribute.
        feed.Entries.Add(New Rss.RssFeedEntry With {.Title = "Second", .Url = "http://example.org/2", .PubDate = Utc(2024, 1, 1, 8, 0),
            .Guid = New Rss.Guid With {.Value = "http://example.org/2"}})
        Return feed
    End Function

    ''' <summary>
    ''' The values RichRdf must load to. RSS 1.0 images have no width or height, and the channel's
    ''' Dublin Core and syndication values become dc and sy properties.
    ''' </summary>
    Private Shared Function ExpectedRdf() As Rdf.RdfFeed
        Dim feed As New Rdf.RdfFeed With {.Title = "Fenne", .ContentURL = "http://example.org/", .Description = "Notes", .dcCreator = "Ann",
            .dcPublisher = "Pub", .dcSubject = "vb", .dcLanguage = "it", .dcRights = "CC", .dcDate = Utc(2024, 1, 2, 9, 0),
            .syUpdatePeriod = "hourly", .syUpdateFrequency = 2, .syUpdateBase = Utc(2000, 1, 1, 12, 0),
            .Image = New Rdf.Image With {.Title = "Logo", .Url = "http://example.org/i.gif", .Link = "http://example.org/"},
            .TextInput = New Rdf.TextInput With {.Title = "Search", .Description = "Find", .Name = "q", .Link = "http://example.org/s"}}
        feed.Entries.Add(New Rdf.RdfFeedEntry With {.Title = "First", .Url = "http://example.org/1", .Description = "One", .dcCreator = "Bob",
            .dcSubject = "birds", .dcRights = "CC", .dcDate = Utc(2024, 1, 2, 9, 0)})
        ' The second item has only a title and a link, so every other entry property must load as
        ' its default.
        feed.Entries.Add(New Rdf.RdfFeedEntry With {.Title = "Second", .Url = "http://example.org/2"})
        Return feed
    End Function

    <Fact>
    Public Sub RssLoad_ReadsEveryChannelElementAndItemPart()
        Dim feed As New Rss.RssFeed()
        Within(Sub() feed.Load(Reader(RichRss)))
        ' Comparing the two Dump lists makes a failure show the path of the first value that
        ' differs.
        Assert.Equal(Dump(ExpectedRss()), Dump(feed))
    End Sub

    <Fact>
    Public Sub RdfLoad_ReadsChannelDublinCoreSyndicationImageTextInputAndItems()
        Dim feed As New Rdf.RdfFeed()
        ' Loads through a file URL written by WriteFeed rather than through an XmlReader, so the
        ' URL overload of Load is covered too.
        feed.Load(WriteFeed(RichRdf))
        Assert.Equal(Dump(ExpectedRdf()), Dump(feed))
    End Sub

    <Theory, InlineData("rss"), InlineData("rdf")>
    Public Sub Save_WritesADocumentTheSameClassLoadsBackToTheSameValues(kind As String)
        ' DirectCast gives If a common type for the two feed classes.
        Dim original As Feed = If(kind = "rss", DirectCast(ExpectedRss(), Feed), ExpectedRdf())
        Dim reloaded As Feed = NewFeed(kind)
        Dim saved As String = SaveToString(original, "th-TH")
        Within(Sub() reloaded.Load(Reader(saved)))
        Assert.Equal(Dump(original), Dump(reloaded))
        ' RDF output must declare the RSS 1.0 default namespace, and the sy prefix for the
        ' syndication values it writes.
        If kind = "rdf" Then Assert.Contains("xmlns=""http://purl.org/rss/1.0/""", saved)
        If kind = "rdf" Then Assert.Contains("xmlns:sy=""http://purl.org/rss/1.0/modules/syndication/""", saved)
    End Sub

    <Fact>
    Public Sub RssLoad_EmptyElementsAndOtherAttributes_KeepTheRestOfTheItem()
        Dim feed As New Rss.RssFeed()
        ' Item A has an empty category, an extra enclosure attribute, a length of 3,000,000,000,
        ' which is above Int32.MaxValue (2,147,483,647), and a source with a url but no text. None
        ' of these may stop the rest of A, or item B, from loading.
        Within(Sub() feed.Load(Reader(Doc("rss", "F", Item("A", "<category/><description>About A</description>" &
            "<enclosure url=""http://example.org/a.mp4"" title=""Ep"" length=""3000000000"" type=""video/mp4""/><guid isPermaLink=""false"">a-1</guid>" &
            "<source url=""http://other.example.org/rss""/>"), Item("B")))))
        Assert.Equal({"A", "B"}, Titles(feed.Entries))
        Dim entry = DirectCast(feed.Entries(0), Rss.RssFeedEntry)
        ' Compared as strings, so Length may be any type whose ToString gives those digits, as
        ' long as it holds values beyond Int32.
        Assert.Equal({"About A", "3000000000", "video/mp4", "a-1", "http://other.example.org/rss"},
                     {entry.Description, entry.Enclosure.Length.ToString(), entry.Enclosure.Type, entry.Guid.Value, entry.Source.Url})
    End Sub

    <Theory>
    <InlineData("rss", "pubDate", "Mon, 01 Jan 2024 10:00:00 GMT", "Tue, 02 Jan 2024 10:00:00 GMT", "Wed, 03 Jan 2024 10:00:00 GMT")>
    <InlineData("rss", "dc:date", "2024-01-01T10:00:00Z", "2024-01-02T10:00:00Z", "2024-01-03T10:00:00Z")>
    <InlineData("rdf", "dc:date", "2024-01-01T10:00:00Z", "2024-01-02T10:00:00Z", "2024-01-03T10:00:00Z")>
    Public Sub Load_WithSubscriptionDate_LeavesOutOlderItems(kind As String, dateElement As String, older As String, same As String, newer As String)
        ' Builds an item whose date sits in the element named by the theory row, so RSS is tried
        ' with both pubDate and dc:date.
        Dim dated = Function(title As String, value As String) Item(title, String.Format("<{0}>{1}</{0}>", dateElement, value))
        Dim feed As Feed = NewFeed(kind)
        ' The cut-off is 2024-01-02 10:00 UTC. "same" equals it exactly and is kept, so only items
        ' strictly older are left out.
        feed.Load(Reader(Doc(kind, "F", dated("old", older), dated("same", same), dated("new", newer))), Utc(2024, 1, 2, 10, 0))
        Assert.Equal({"same", "new"}, Titles(feed.Entries))
    End Sub

    <Theory, InlineData("rss", GetType(Rss.RssFeed)), InlineData("rdf", GetType(Rdf.RdfFeed))>
    Public Sub Read_ChoosesTheClassByRootElementAndLoadsTheFeed(kind As String, expected As Type)
        ' RSS dates its item with pubDate and RDF with dc:date. Both give the same UTC instant,
        ' checked on PublicationDate.
        Dim dated = If(kind = "rss", "<pubDate>Tue, 02 Jan 2024 10:00:00 GMT</pubDate>", "<dc:date>2024-01-02T10:00:00Z</dc:date>")
        Dim url = WriteFeed(Doc(kind, "Fenne", Item("A", "<description>About A</description><dc:creator>Ann</dc:creator>" & dated)))
        Dim loaded = Feed.Read(url)
        Assert.IsType(expected, loaded)
        ' URL is the address the feed was read from, while ContentURL is the channel link; Doc
        ' gives every channel the description "About " & title.
        Assert.Equal({"Fenne", "http://example.org/", "About Fenne", url}, {loaded.Title, loaded.ContentURL, loaded.Description, loaded.URL})
        Dim entry = Assert.Single(loaded.Entries)
        ' dc:creator becomes AuthorName in both formats.
        Assert.Equal({"A", "http://example.org/A", "About A", "Ann"}, {entry.Title, entry.Url, entry.Description, entry.AuthorName})
        Assert.Equal(Utc(2024, 1, 2, 10, 0), entry.PublicationDate)
    End Sub

    <Theory>
    <InlineData("read", "<feed xmlns=""http://www.w3.org/2005/Atom""><title>Atom</title></feed>")>
    <InlineData("read", "<html><body>page</body></html>")>
    <InlineData("rss", "rdf")>
    <InlineData("rdf", "rss")>
    Public Sub Load_OfAnotherFormat_SaysTheFormatIsNotRecognised(loader As String, document As String)
        ' The placeholders "rss" and "rdf" become a real document of that kind, which the loader
        ' of the other kind must then refuse.
        If document = "rss" OrElse document = "rdf" Then document = Doc(document, "Other", Item("A"))
        Dim url = WriteFeed(document)
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() If loader = "read" Then Feed.Read(url) Else NewFeed(loader).Load(url))
        ' Any exception type passes, but its message must say "recognised" or "recognized" in any
        ' case.
        Assert.Matches("(?i)recogni[sz]ed", ex.Message)
    End Sub

    <Theory, InlineData("rss"), InlineData("rdf")>
    Public Sub Refresh_ReadsTheFeedAgainInPlaceOfTheOldEntries(kind As String)
        Dim url = WriteFeed(Doc(kind, "Old", Item("A"), Item("B")))
        Dim feed = NewFeed(kind)
        feed.Load(url)
        ' Rewrites the file behind the same URL, so Refresh has new content to read.
        File.WriteAllText(New Uri(url).LocalPath, Doc(kind, "New", Item("C")))
        Assert.True(feed.Refresh())
        Dim fresh = NewFeed(kind)
        fresh.Load(url)
        ' Only C remains, so Refresh replaces the old entries instead of adding to them. The full
        ' Dump also checks the new title.
        Assert.Equal({"C"}, Titles(feed.Entries))
        Assert.Equal(Dump(fresh), Dump(feed))
    End Sub

    <Fact>
    Public Sub RssLoadFromUrl_ReadsTheCommentFeedOfEachItemThatLinksOne()
        Dim commentsUrl = WriteFeed(Doc("rss", "On A", Item("Nice")))
        Dim feed As New Rss.RssFeed()
        ' Loading from a URL follows item A's wfw:commentRss to the second file and loads it as
        ' A's comment feed. Item B links none.
        feed.Load(WriteFeed(Doc("rss", "Main", Item("A", "<wfw:commentRss>" & commentsUrl & "</wfw:commentRss>"), Item("B"))))
        Assert.Equal("On A", feed.Entries(0).Comments.Title)
        Assert.Equal({"Nice"}, Titles(feed.Entries(0).Comments.Entries))
        Assert.Null(feed.Entries(1).Comments)
        File.WriteAllText(New Uri(commentsUrl).LocalPath, Doc("rss", "On A", Item("Nice"), Item("Nicer")))
        ' LoadComments reads each comment feed again, so the line added to the file shows up.
        feed.LoadComments()
        Assert.Equal({"Nice", "Nicer"}, Titles(feed.Entries(0).Comments.Entries))
    End Sub

    <Theory, InlineData("rss"), InlineData("rdf")>
    Public Sub SaveToUrl_PostsTheFeedXml(kind As String)
        Dim feed = NewFeed(kind)
        feed.Load(Reader(Doc(kind, "Posted", Item("A", "<description>About A</description>"), Item("B"))))
        Using server As New FenneDorTestServer()
            ' Saving to an http address must send exactly one POST to that path, with the feed XML
            ' as its body.
            feed.Save(server.Url & "upload/feed.xml")
            Dim request = Assert.Single(server.Requests)
            Assert.Equal({"POST", "/upload/feed.xml"}, {request.Method, request.Path})
            Dim back = NewFeed(kind)
            ' The posted body loaded back must equal the saved feed.
            back.Load(Reader(request.Body))
            Assert.Equal(Dump(feed), Dump(back))
        End Using
    End Sub

    ''' <summary>
    ''' Zone letters become their offsets (EST -5, EDT -4, CST -6, MST -7, PST -8; UT, GMT and Z are
    ''' 0) and numeric offsets are subtracted: 10:00 +0200 gives 08:00 and 10:00 -0430 gives 14:30.
    ''' The day name and the seconds are optional, and the two-digit year 24 means 2024, so 23:30
    ''' -0100 rolls over to 00:30 on Jan 3. An ISO date alone means midnight, and .25 s gives 250
    ''' ms.
    ''' </summary>
    <Theory>
    <InlineData("Tue, 02 Jan 2024 10:00:00 GMT", "2024-01-02 10:00:00.000")>
    <InlineData("Tue, 2 Jan 2024 10:00 UT", "2024-01-02 10:00:00.000")>
    <InlineData("Tue, 02 Jan 2024 10:00:00 Z", "2024-01-02 10:00:00.000")>
    <InlineData("Tue, 02 Jan 2024 10:00:00 EST", "2024-01-02 15:00:00.000")>
    <InlineData("Tue, 02 Jul 2024 10:00:00 EDT", "2024-07-02 14:00:00.000")>
    <InlineData("Tue, 02 Jan 2024 10:00:00 CST", "2024-01-02 16:00:00.000")>
    <InlineData("Tue, 02 Jan 2024 10:00:00 MST", "2024-01-02 17:00:00.000")>
    <InlineData("Tue, 02 Jan 2024 10:00:00 PST", "2024-01-02 18:00:00.000")>
    <InlineData("Tue, 02 Jan 2024 10:00:00 +0200", "2024-01-02 08:00:00.000")>
    <InlineData("Tue, 02 Jan 2024 10:00:00 -0430", "2024-01-02 14:30:00.000")>
    <InlineData("02 Jan 2024 10:00 -0500", "2024-01-02 15:00:00.000")>
    <InlineData("02 Jan 24 23:30 -0100", "2024-01-03 00:30:00.000")>
    <InlineData("2024-01-02T10:00:00Z", "2024-01-02 10:00:00.000")>
    <InlineData("2024-01-02T10:00:00+02:00", "2024-01-02 08:00:00.000")>
    <InlineData("2024-01-02", "2024-01-02 00:00:00.000")>
    <InlineData("2024-01-02T10:00:00.25Z", "2024-01-02 10:00:00.250")>
    Public Sub ParseDate_ReadsRfc822AndIso8601FormsAsUtc(text As String, expected As String)
        Dim value = Feed.ParseDate(text)
        Assert.Equal(expected, value.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture))
        ' Kind must be Utc as well as the clock time, since Dump writes dates in the round-trip
        ' format, which includes the kind.
        Assert.Equal(DateTimeKind.Utc, value.Kind)
    End Sub

    <Theory, InlineData("yesterday"), InlineData("Tue, 02 Jan 2024 10:00:00 XYZ")>
    Public Sub ParseDate_OfOtherText_ThrowsFormatException(text As String)
        ' An unknown zone such as XYZ must be a FormatException rather than being read as some
        ' offset.
        Assert.Throws(Of FormatException)(Function() Feed.ParseDate(text))
    End Sub

    Friend Shared Function Doc(kind As String, title As String, ParamArray items As String()) As String
        Dim head = "<title>" & title & "</title><link>http://example.org/</link><description>About " & title & "</description>"
        If kind = "rss" Then Return "<rss version=""2.0"" xmlns:dc=""" & DcNs & """ xmlns:wfw=""http://wellformedweb.org/CommentAPI/""><channel>" &
            head & String.Concat(items) & "</channel></rss>"
        Return "<rdf:RDF xmlns:rdf=""http://www.w3.org/1999/02/22-rdf-syntax-ns#"" xmlns=""http://purl.org/rss/1.0/"" xmlns:dc=""" & DcNs & """>" &
            "<channel rdf:about=""http://example.org/"">" & head & "<dc:subject>news</dc:subject></channel>" & String.Concat(items) & "</rdf:RDF>"
    End Function

    Friend Shared Function Item(title As String, Optional more As String = "") As String
        Return "<item><title>" & title & "</title><link>http://example.org/" & title & "</link>" & more & "</item>"
    End Function

    Friend Shared Function Titles(entries As IEnumerable) As String()
        ' Entries is enumerated without a type, so each element is cast to FeedEntry to read its
        ' title.
        Return entries.Cast(Of FeedEntry)().Select(Function(e) e.Title).ToArray()
    End Function

    Private Shared Function NewFeed(kind As String) As Feed
        If kind = "rss" Then Return New Rss.RssFeed()
        Return New Rdf.RdfFeed()
    End Function

    Friend Shared Function Reader(xml As String) As XmlReader
        Return XmlReader.Create(New StringReader(xml))
    End Function

    Private Shared Function Utc(year As Integer, month As Integer, day As Integer, hour As Integer, minute As Integer) As Date
        ' Seconds are zero and the Kind is Utc, matching what ParseDate returns for the test
        ' dates.
        Return New Date(year, month, day, hour, minute, 0, DateTimeKind.Utc)
    End Function

    ''' <summary>The feed as Save writes it while the thread runs in the given culture.</summary>
    Private Shared Function SaveToString(feed As Feed, cultureName As String) As String
        Dim text As New StringBuilder()
        ' The old culture is put back in Finally, so a Save that throws cannot leave the Thai
        ' culture on this thread for later tests.
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo(cultureName)
        Try
            ' Disposing the writer flushes it, so all the XML is in text before ToString.
            Using writer = XmlWriter.Create(text)
                feed.Save(writer)
            End Using
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
        Return text.ToString()
    End Function

    Private Function WriteFeed(xml As String) As String
        ' A fresh GUID name per call lets one test write several feeds without overwriting any.
        ' The file URI it returns is what Load, Read and Refresh are given.
        Dim file = Path.Combine(folder, System.Guid.NewGuid().ToString("N") & ".xml")
        IO.File.WriteAllText(file, xml)
        Return New Uri(file).AbsoluteUri
    End Function

    ''' <summary>Every public value of a feed, one "path = value" line each, URL left out.</summary>
    Private Shared Function Dump(value As Object, Optional name As String = "") As List(Of String)
        Dim lines As New List(Of String)
        ' Strings are tested before IEnumerable, since a String is also a collection of
        ' characters. Dates use the round-trip "o" format so that their kind and fractions count,
        ' and other leaves use the invariant culture.
        If value Is Nothing OrElse TypeOf value Is String OrElse value.GetType().IsValueType Then
            lines.Add(name & " = " & If(TypeOf value Is Date, CDate(value).ToString("o"), Convert.ToString(value, CultureInfo.InvariantCulture)))
        ElseIf TypeOf value Is IEnumerable Then
            Dim index As Integer = 0
            For Each element As Object In DirectCast(value, IEnumerable)
                ' Each element is named by its index, so order and count both count in
                ' comparisons. A collection type is dumped only through its elements, not its own
                ' properties.
                lines.AddRange(Dump(element, name & "[" & index & "]"))
                index += 1
            Next
        Else
            ' Indexed properties cannot be read without arguments and are skipped. Sorting by name
            ' keeps the lines in one order whatever order reflection returns. URL records where a
            ' feed was read from, which two compared feeds need not share.
            For Each p In value.GetType().GetProperties().Where(Function(q) q.GetIndexParameters().Length = 0 AndAlso q.Name <> "URL").OrderBy(Function(q) q.Name)
                lines.AddRange(Dump(p.GetValue(value, Nothing), name & "." & p.Name))
            Next
        End If
        Return lines
    End Function

    ''' <summary>Runs a load that might never end, failing after 5 s instead of hanging the run.</summary>
    Private Shared Sub Within(action As Action)
        Dim failure As Exception = Nothing
        Dim worker As New Thread(Sub()
                                     Try
                                         action()
                                     Catch ex As Exception
                                         ' The worker's exception is kept and raised again on the
                                         ' test thread.
                                         failure = ex
                                     End Try
                                 End Sub) With {.IsBackground = True}
        worker.Start()
        If Not worker.Join(5000) Then
            worker.Abort()
            Throw New TimeoutException("The call did not finish within 5 s.")
        End If
        ' ExceptionDispatchInfo raises the worker's own exception with its original stack trace,
        ' so the test fails with the loader's error rather than a wrapper.
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' An IOException, such as a file still open, only leaves the temporary directory
            ' behind rather than failing the test.
            Directory.Delete(folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

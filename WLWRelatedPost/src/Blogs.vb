Imports System.Net
Imports System.Xml
Imports mb = WLWRelatedPost.FenneDor

Namespace My.FenneDor

    ''' <summary>
    ''' The post source list, kept as an OPML file (an outline per group, holding an outline per
    ''' feed), and the feeds of its blogs, read through FenneDor.
    ''' </summary>
    Friend Module Blogs

        Private Const SUBSCRIPTIONS As String = "Subscriptions"

        ''' <summary>
        ''' The groups of the file; feeds at its top level fall in a group named Subscriptions. No
        ''' file yet gives no groups.
        ''' </summary>
        Public Function ReadOpml(ByVal path As String) As List(Of mb.BlogGroup)
            Dim BlogGroups As New List(Of mb.BlogGroup)
            If Not IO.File.Exists(path) Then Return BlogGroups
            Dim Opml As New XmlDocument()
            Opml.Load(path)
            Dim TopLevel As mb.BlogGroup = Nothing
            For Each Outline As XmlElement In Opml.SelectNodes("/opml/body/outline")
                If Outline.HasAttribute("xmlUrl") Then
                    If TopLevel Is Nothing Then
                        TopLevel = New mb.BlogGroup()
                        TopLevel.Name = SUBSCRIPTIONS
                        BlogGroups.Add(TopLevel)
                    End If
                    TopLevel.Add(ReadBlog(Outline))
                Else
                    Dim Group As New mb.BlogGroup()
                    Group.Name = Outline.GetAttribute("text")
                    For Each FeedOutline As XmlElement In Outline.SelectNodes("outline[@xmlUrl]")
                        Group.Add(ReadBlog(FeedOutline))
                    Next
                    BlogGroups.Add(Group)
                End If
            Next
            Return BlogGroups
        End Function

        Private Function ReadBlog(ByVal Outline As XmlElement) As mb.BlogInfo
            Dim Blog As New mb.BlogInfo()
            Blog.Title = Outline.GetAttribute("title")
            If Blog.Title.Length = 0 Then Blog.Title = Outline.GetAttribute("text")
            Blog.Url = Outline.GetAttribute("htmlUrl")
            Blog.FeedUrl = Outline.GetAttribute("xmlUrl")
            Return Blog
        End Function

        ''' <summary>
        ''' Writes the groups to the file, making its folder when missing. An empty place in a group
        ''' (a group dropped inside a group) is left out.
        ''' </summary>
        Public Sub WriteOpml(ByVal BlogGroups As List(Of mb.BlogGroup), ByVal path As String)
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.GetFullPath(path)))
            Dim WriterSettings As New XmlWriterSettings()
            WriterSettings.Indent = True
            Using Opml As XmlWriter = XmlWriter.Create(path, WriterSettings)
                Opml.WriteStartElement("opml")
                Opml.WriteAttributeString("version", "1.1")
                Opml.WriteStartElement("head")
                Opml.WriteElementString("title", "Related Post sources")
                Opml.WriteEndElement()
                Opml.WriteStartElement("body")
                For Each Group As mb.BlogGroup In BlogGroups
                    Opml.WriteStartElement("outline")
                    Opml.WriteAttributeString("text", Group.Name)
                    For Each Blog As mb.BlogInfo In Group
                        If Blog Is Nothing Then Continue For
                        Opml.WriteStartElement("outline")
                        Opml.WriteAttributeString("text", Blog.Title)
                        Opml.WriteAttributeString("title", Blog.Title)
                        Opml.WriteAttributeString("type", "rss")
                        Opml.WriteAttributeString("xmlUrl", Blog.FeedUrl)
                        Opml.WriteAttributeString("htmlUrl", Blog.Url)
                        Opml.WriteEndElement()
                    Next
                    Opml.WriteEndElement()
                Next
                Opml.WriteEndElement()
                Opml.WriteEndElement()
            End Using
        End Sub

        Public Function Read(ByVal url As String) As mb.Feed
            Return mb.Feed.Read(url)
        End Function

        ''' <summary>
        ''' Reads the feed, and the comment feeds it names, through the proxy.
        ''' </summary>
        Public Function Read(ByVal url As String, ByVal proxy As IWebProxy) As mb.Feed
            Dim DefaultProxy As IWebProxy = WebRequest.DefaultWebProxy
            WebRequest.DefaultWebProxy = proxy
            Try
                Return mb.Feed.Read(url)
            Finally
                WebRequest.DefaultWebProxy = DefaultProxy
            End Try
        End Function

    End Module

End Namespace

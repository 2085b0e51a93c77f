' Models an RDF (RSS 1.0) feed. Channel fields and Dublin Core (dc:) and syndication (sy:)
' metadata are kept in the base class's Properties store under fixed keys, read from an XmlReader
' and written back as an rdf:RDF document. Load(url) downloads the document with WebClient, checks
' its format, then hands the reader to Load(XmlReader, Date), which walks the nodes in one loop
' and dispatches on each element name; items become RdfFeedEntry objects added through AddEntry.
' Save(url) opens a WebClient upload stream for Save(XmlWriter). Refresh clears the channel fields
' and reloads from URL, so it depends on an earlier successful Load(url) having set URL.
Imports System.Net
Imports System.Xml

Namespace Rdf
    <Serializable()> _
    Public Class RdfFeed
        Inherits Feed

#Region "Constructor"
        ''' <summary>
        ''' Registers every key the accessors below read, each with a sentinel default: String.Empty
        ''' for text, Nothing for image and textInput, Date.MinValue for dates and Integer.MinValue
        ''' for the update frequency. Save compares against these same sentinels to decide which
        ''' elements to leave out, so changing a default here changes what an untouched feed writes.
        ''' </summary>
        Sub New()
            MyBase.New()
            MyBase.Format = FeedFormat.RDF
            Properties.Add(VersionAttribute, String.Empty)
            Properties.Add(TitleElement, String.Empty)
            Properties.Add(LinkElement, String.Empty)
            Properties.Add(DescriptionElement, String.Empty)
            Properties.Add("image", Nothing)
            ' Items reads this list, but Load, Save and Refresh work through AddEntry and Entries,
            ' not through this key.
            Properties.Add(ItemsElement, New List(Of RdfFeedEntry))
            Properties.Add("textInput", Nothing)
            Properties.Add(DcTitleElement, String.Empty)
            Properties.Add(DcCreatorElement, String.Empty)
            Properties.Add(DcSubjectElement, String.Empty)
            Properties.Add(DcDescriptionElement, String.Empty)
            Properties.Add(DcPublisherElement, String.Empty)
            Properties.Add(DcContributorElement, String.Empty)
            Properties.Add(DcDateElement, Date.MinValue)
            Properties.Add(DcTypeElement, String.Empty)
            Properties.Add(DcFormatElement, String.Empty)
            Properties.Add(DcIdentifierElement, String.Empty)
            Properties.Add(DcSourceElement, String.Empty)
            Properties.Add(DcLanguageElement, String.Empty)
            Properties.Add("dc:relation", String.Empty)
            Properties.Add(DcCoverageElement, String.Empty)
            Properties.Add(DcRightsElement, String.Empty)
            Properties.Add("syUpdatePeriod", String.Empty)
            ' Integer.MinValue marks "no frequency read"; 0 is a real value and Save would still
            ' write it.
            Properties.Add("syUpdateFrequency", Integer.MinValue)
            Properties.Add("syUpdateBase", Date.MinValue)
        End Sub
#End Region

#Region "Properties"
        Public Overrides Property Version() As String
            Get
                Return Properties.Item(VersionAttribute)
            End Get
            Set(ByVal value As String)
                Properties.Item(VersionAttribute) = value
            End Set
        End Property
        ''' <summary>
        ''' Falls back from creator to publisher to contributor; for example, with dcCreator empty
        ''' and dcPublisher "X", the getter returns "X" whatever dcContributor holds.
        ''' </summary>
        Public Overrides Property AuthorName() As String
            Get
                If dcCreator <> String.Empty Then
                    Return dcCreator
                ElseIf dcPublisher <> String.Empty Then
                    Return dcPublisher
                ElseIf dcContributor <> String.Empty Then
                    Return dcContributor
                Else
                    Return String.Empty
                End If
            End Get
            Set(ByVal value As String)
                ' Only dcCreator is written, so setting an empty string makes the getter fall back
                ' to publisher or contributor again.
                dcCreator = value
            End Set
        End Property
        Public Overrides Property Title() As String
            Get
                Return Properties.Item(TitleElement)
            End Get
            Set(ByVal value As String)
                Properties.Item(TitleElement) = value
            End Set
        End Property
        Public Overrides Property ContentURL() As String
            Get
                Return Properties.Item(LinkElement)
            End Get
            Set(ByVal value As String)
                Properties.Item(LinkElement) = value
            End Set
        End Property
        Public Overrides Property Description() As String
            Get
                Return Properties.Item(DescriptionElement)
            End Get
            Set(ByVal value As String)
                Properties.Item(DescriptionElement) = value
            End Set
        End Property
        ''' <summary>
        ''' Stays Nothing until an image element is read; Save writes the image only when it is set.
        ''' </summary>
        Public Property Image() As Image
            Get
                Return Properties.Item("image")
            End Get
            Set(ByVal value As Image)
                Properties.Item("image") = value
            End Set
        End Property
        ''' <summary>
        ''' Read-only only in that the list can't be replaced; its contents can still be changed
        ''' through the returned reference.
        ''' </summary>
        Public ReadOnly Property Items() As List(Of RdfFeedEntry)
            Get
                Return Properties.Item(ItemsElement)
            End Get
        End Property
        ''' <summary>
        ''' Stays Nothing until a textInput element is read; Save skips it while Nothing.
        ''' </summary>
        Public Property TextInput() As TextInput
            Get
                Return Properties.Item("textInput")
            End Get
            Set(ByVal value As TextInput)
                Properties.Item("textInput") = value
            End Set
        End Property
        Public Property dcTitle() As String
            Get
                Return Properties.Item(DcTitleElement)
            End Get
            Set(ByVal value As String)
                Properties.Item(DcTitleElement) = value
            End Set
        End Property
        Public Property dcCreator() As String
            Get
                Return Properties.Item(DcCreatorElement)
            End Get
            Set(ByVal value As String)
                Properties.Item(DcCreatorElement) = value
            End Set
        End Property
        Public Property dcSubject() As String
            Get
                Return Properties.Item(DcSubjectElement)
            End Get
            Set(ByVal value As String)
                Properties.Item(DcSubjectElement) = value
            End Set
        End Property
        Public Property dcDescription() As String
            Get
                Return Properties.Item(DcDescriptionElement)
            End Get
            Set(ByVal value As String)
                Properties.Item(DcDescriptionElement) = value
            End Set
        End Property
        Public Property dcPublisher() As String
            Get
                Return Properties.Item(DcPublisherElement)
            End Get
            Set(ByVal value As String)
                Properties.Item(DcPublisherElement) = value
            End Set
        End Property
        Public Property dcContributor() As String
            Get
                Return Properties.Item(DcContributorElement)
            End Get
            Set(ByVal value As String)
                Properties.Item(DcContributorElement) = value
            End Set
        End Property
        ''' <summary>
        ''' Date.MinValue until a dc:date element is parsed; Save omits the element while it holds
        ''' that value.
        ''' </summary>
        Public Property dcDate() As Date
            Get
                Return Properties.Item(DcDateElement)
            End Get
            Set(ByVal value As Date)
                Properties.Item(DcDateElement) = value
            End Set
        End Property
        Public Property dcType() As String
            Get
                Return Properties.Item(DcTypeElement)
            End Get
            Set(ByVal value As String)
                Properties.Item(DcTypeElement) = value
            End Set
        End Property
        Public Property dcFormat() As String
            Get
                Return Properties.Item(DcFormatElement)
            End Get
            Set(ByVal value As String)
                Properties.Item(DcFormatElement) = value
            End Set
        End Property
        Public Property dcIdentifier() As String
            Get
                Return Properties.Item(DcIdentifierElement)
            End Get
            Set(ByVal value As String)
                Properties.Item(DcIdentifierElement) = value
            End Set
        End Property
        Public Property dcSource() As String
            Get
                Return Properties.Item(DcSourceElement)
            End Get
            Set(ByVal value As String)
                Properties.Item(DcSourceElement) = value
            End Set
        End Property
        Public Property dcLanguage() As String
            Get
                Return Properties.Item(DcLanguageElement)
            End Get
            Set(ByVal value As String)
                Properties.Item(DcLanguageElement) = value
            End Set
        End Property
        Public Property dcRelation() As String
            Get
                Return Properties.Item("dc:relation")
            End Get
            Set(ByVal value As String)
                Properties.Item("dc:relation") = value
            End Set
        End Property
        Public Property dcCoverage() As String
            Get
                Return Properties.Item(DcCoverageElement)
            End Get
            Set(ByVal value As String)
                Properties.Item(DcCoverageElement) = value
            End Set
        End Property
        Public Property dcRights() As String
            Get
                Return Properties.Item(DcRightsElement)
            End Get
            Set(ByVal value As String)
                Properties.Item(DcRightsElement) = value
            End Set
        End Property
        Public Property syUpdatePeriod() As String
            Get
                Return Properties.Item("syUpdatePeriod")
            End Get
            Set(ByVal value As String)
                Properties.Item("syUpdatePeriod") = value
            End Set
        End Property
        ''' <summary>
        ''' Stored as Integer, though Load parses the text through a 16-bit conversion.
        ''' </summary>
        Public Property syUpdateFrequency() As Integer
            Get
                Return Properties.Item("syUpdateFrequency")
            End Get
            Set(ByVal value As Integer)
                Properties.Item("syUpdateFrequency") = value
            End Set
        End Property
        Public Property syUpdateBase() As Date
            Get
                Return Properties.Item("syUpdateBase")
            End Get
            Set(ByVal value As Date)
                Properties.Item("syUpdateBase") = value
            End Set
        End Property
#End Region

#Region "Methods"
        ''' <summary>
        ''' Downloads the document at url, verifies it is RDF and parses it through the XmlReader
        ''' overload.
        ''' </summary>
        Public Overrides Sub Load(ByVal url As String)
            Dim wCli As New WebClient
            Dim oStream As IO.Stream = Nothing
            Dim xmlRead As XmlReader = Nothing
            ' Sends the running account's default credentials to servers that ask for
            ' authentication.
            wCli.UseDefaultCredentials = True
            oStream = wCli.OpenRead(url)
            xmlRead = XmlReader.Create(oStream)
            Try
                ' Only an RDF-format document is parsed; any other format throws, and the Finally
                ' block still closes the reader, the stream and the client.
                If Feed.GetFeedFormat(xmlRead) = FeedFormat.RDF Then
                    Load(xmlRead)
                Else
                    Throw New Exception("Unrecognized feed format")
                End If
            Finally
                xmlRead.Close()
                oStream.Close()
                wCli.Dispose()
            End Try
            ' URL is assigned only once parsing finishes without an exception, so after a failed
            ' load it keeps its earlier value, which is what Refresh reloads from.
            Me.URL = url
        End Sub

        Public Overrides Sub Load(ByVal xml As XmlReader)
            ' Date.MinValue as the cutoff keeps every item, since any publication date is greater
            ' than or equal to it.
            Load(xml, Date.MinValue)
        End Sub

        ''' <summary>
        ''' Runs one flat loop over the reader. Each branch must move the reader forward
        ''' (ReadElementContentAsString consumes the element and its end tag, Skip passes the whole
        ''' subtree, Read steps one node), or the loop would see the same node again.
        ''' </summary>
        Public Overrides Sub Load(ByVal xml As XmlReader, ByVal SubscriptionDate As Date)
            Dim oEntry As RdfFeedEntry
            Dim sElementName As String

            Do Until False
                If xml.NodeType = XmlNodeType.Element Then
                    sElementName = xml.Name

                    'RDF root element
                    If sElementName = RDFElement Then
                        ' GetAttribute returns Nothing when the root carries no version attribute.
                        Version = xml.GetAttribute(VersionAttribute)
                        ' Read steps into the root instead of skipping it, so its children reach
                        ' the branches of this same loop.
                        xml.Read()
                        'channel
                    ElseIf sElementName = ChannelElement Then
                        ' Stepping into channel lets its title, link, description and dc:/sy:
                        ' children reach the branches below; the same branches match such elements
                        ' wherever they appear at this level, so a later one overwrites an earlier
                        ' one.
                        xml.Read()
                    ElseIf sElementName = TitleElement Then
                        Title = xml.ReadElementContentAsString
                    ElseIf sElementName = LinkElement Then
                        ' The link is the site, kept in ContentURL. URL, which Refresh reloads
                        ' from, is the address the feed was read from.
                        ContentURL = xml.ReadElementContentAsString
                    ElseIf sElementName = DescriptionElement Then
                        Description = xml.ReadElementContentAsString
                    ElseIf sElementName = "image" Then
                        'image
                        Image = New Image
                        ' Image.Load reads the image element itself; the Read after it moves one
                        ' more node before dispatch resumes.
                        Image.Load(xml)
                        xml.Read()
                    ElseIf sElementName = ItemElement Then
                        'item
                        oEntry = CreateEntry()
                        oEntry.Load(xml)
                        ' The entry is always parsed, so the reader moves past it, but it is kept
                        ' only if its date is not before the cutoff; for example, an entry dated a
                        ' day before SubscriptionDate is read and dropped.
                        If oEntry.PublicationDate >= SubscriptionDate Then AddEntry(oEntry, True)
                    ElseIf sElementName = "textInput" OrElse sElementName = "textinput" Then
                        'textInput
                        TextInput = New TextInput
                        ' As with the image, TextInput.Load reads the element and the following
                        ' Read steps one more node.
                        TextInput.Load(xml)
                        xml.Read()
                    ElseIf sElementName = DcTitleElement Then
                        dcTitle = xml.ReadElementContentAsString
                    ElseIf sElementName = DcCreatorElement Then
                        ' A dc:creator with content is read here. An empty one is stepped past.
                        If Not xml.IsEmptyElement Then
                            dcCreator = xml.ReadElementContentAsString
                        Else
                            xml.Read()
                        End If
                    ElseIf sElementName = DcSubjectElement Then
                        dcSubject = xml.ReadElementContentAsString
                    ElseIf sElementName = DcDescriptionElement Then
                        dcDescription = xml.ReadElementContentAsString
                    ElseIf sElementName = DcPublisherElement Then
                        dcPublisher = xml.ReadElementContentAsString
                    ElseIf sElementName = DcContributorElement Then
                        dcContributor = xml.ReadElementContentAsString
                    ElseIf sElementName = DcDateElement Then
                        ' The element text goes through Feed.ParseDate, and the result replaces
                        ' the Date.MinValue sentinel.
                        dcDate = Feed.ParseDate(xml.ReadElementContentAsString)
                    ElseIf sElementName = DcTypeElement Then
                        dcType = xml.ReadElementContentAsString
                    ElseIf sElementName = DcFormatElement Then
                        dcFormat = xml.ReadElementContentAsString
                    ElseIf sElementName = DcIdentifierElement Then
                        dcIdentifier = xml.ReadElementContentAsString
                    ElseIf sElementName = DcSourceElement Then
                        dcSource = xml.ReadElementContentAsString
                    ElseIf sElementName = DcLanguageElement Then
                        dcLanguage = xml.ReadElementContentAsString
                    ElseIf sElementName = "dc:relation" Then
                        dcRelation = xml.ReadElementContentAsString
                    ElseIf sElementName = DcCoverageElement Then
                        dcCoverage = xml.ReadElementContentAsString
                    ElseIf sElementName = DcRightsElement Then
                        dcRights = xml.ReadElementContentAsString
                    ElseIf sElementName = "sy:updatePeriod" Then
                        syUpdatePeriod = xml.ReadElementContentAsString
                    ElseIf sElementName = "sy:updateFrequency" Then
                        ' Convert.ToInt16 throws FormatException on non-numeric text and
                        ' OverflowException outside -32768 to 32767; the exception ends Load
                        ' partway, and fields already read keep their new values.
                        syUpdateFrequency = Convert.ToInt16(xml.ReadElementContentAsString)
                    ElseIf sElementName = "sy:updateBase" Then
                        syUpdateBase = Feed.ParseDate(xml.ReadElementContentAsString)
                    Else
                        ' Skip passes an unrecognized element together with everything nested in
                        ' it, so its children are never dispatched.
                        xml.Skip()
                    End If
                Else
                    ' The loop ends only here, at the closing tag of the root element; other end
                    ' tags, text, whitespace and declarations are stepped over one node at a time.
                    If xml.NodeType = XmlNodeType.EndElement And xml.Name = RDFElement Then
                        'close feed node
                        Exit Do
                    Else
                        xml.Read()
                    End If
                End If
            Loop
        End Sub

        ''' <summary>
        ''' WebClient.OpenWrite returns a stream whose contents are uploaded to url; the feed XML is
        ''' written straight into it.
        ''' </summary>
        Public Overrides Sub Save(ByVal url As String)
            Dim wCli As New WebClient
            Dim oStream As IO.Stream = Nothing
            Dim xmlWrite As XmlWriter = Nothing
            Try
                oStream = wCli.OpenWrite(url)
                xmlWrite = XmlWriter.Create(oStream)
                Save(xmlWrite)
            Catch ex As Exception
                Throw ex
            Finally
                ' The writer is closed before the stream so that XML still buffered in the writer
                ' reaches the upload before the stream is closed.
                If xmlWrite IsNot Nothing Then xmlWrite.Close()
                If oStream IsNot Nothing Then oStream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Writes the rdf:RDF root, the channel with its fields and an rdf:Seq index of item URLs,
        ''' and then the image, full items and text input as siblings of the channel.
        ''' </summary>
        Public Overrides Sub Save(ByVal xml As System.Xml.XmlWriter)
            Dim dcNamespace As String = "http://purl.org/dc/elements/1.1/"
            Dim rdfNamespace As String = "http://www.w3.org/1999/02/22-rdf-syntax-ns#"
            Dim syNamespace As String = "http://purl.org/rss/1.0/modules/syndication/"
            ' A fixed en-US culture with user overrides turned off makes the date text independent
            ' of the thread culture and local settings.
            Dim oCultureInfo As New Globalization.CultureInfo("en-US", False)
            Dim oDateTimeFormat As Globalization.DateTimeFormatInfo = oCultureInfo.DateTimeFormat
            xml.WriteStartElement("rdf", "RDF", rdfNamespace)
            ' The rdf, dc and sy prefixes and the RSS 1.0 default namespace are declared on the
            ' root, so later elements written with these namespace URIs take the declared prefixes
            ' instead of redeclaring them.
            xml.WriteAttributeString("xmlns", "rdf", Nothing, rdfNamespace)
            xml.WriteAttributeString("xmlns", "dc", Nothing, dcNamespace)
            xml.WriteAttributeString("xmlns", "sy", Nothing, syNamespace)
            xml.WriteAttributeString("xmlns", "http://purl.org/rss/1.0/")
            xml.WriteStartElement(ChannelElement)
            ' rdf:about on the channel and the link element below carry the same ContentURL and
            ' are both left out when it is empty.
            If ContentURL <> String.Empty Then xml.WriteAttributeString("rdf", "about", Nothing, ContentURL)
            If Title <> String.Empty Then xml.WriteElementString(TitleElement, Title)
            If ContentURL <> String.Empty Then xml.WriteElementString(LinkElement, ContentURL)
            If Description <> String.Empty Then xml.WriteElementString(DescriptionElement, Description)
            ' Written under the dc namespace, so it becomes dc:title, separate from the plain
            ' title above.
            If dcTitle <> String.Empty Then xml.WriteElementString(TitleElement, dcNamespace, dcTitle)
            If dcCreator <> String.Empty Then xml.WriteElementString("creator", dcNamespace, dcCreator)
            If dcSubject <> String.Empty Then xml.WriteElementString("subject", dcNamespace, dcSubject)
            If dcDescription <> String.Empty Then xml.WriteElementString(DescriptionElement, dcNamespace, dcDescription)
            If dcPublisher <> String.Empty Then xml.WriteElementString("publisher", dcNamespace, dcPublisher)
            If dcContributor <> String.Empty Then xml.WriteElementString("contributor", dcNamespace, dcContributor)
            ' The sortable pattern gives year-month-day, a literal T, then hour:minute:second with
            ' no zone offset; a time of 14:05:09 ends the text with "T14:05:09".
            If dcDate <> Date.MinValue Then xml.WriteElementString("date", dcNamespace, dcDate.ToString(oDateTimeFormat.SortableDateTimePattern, oDateTimeFormat))
            If dcType <> String.Empty Then xml.WriteElementString("type", dcNamespace, dcType)
            If dcFormat <> String.Empty Then xml.WriteElementString("format", dcNamespace, dcFormat)
            If dcIdentifier <> String.Empty Then xml.WriteElementString("identifier", dcNamespace, dcIdentifier)
            If dcSource <> String.Empty Then xml.WriteElementString("source", dcNamespace, dcSource)
            If dcLanguage <> String.Empty Then xml.WriteElementString(LanguageElement, dcNamespace, dcLanguage)
            If dcRelation <> String.Empty Then xml.WriteElementString("relation", dcNamespace, dcRelation)
            If dcCoverage <> String.Empty Then xml.WriteElementString("coverage", dcNamespace, dcCoverage)
            If dcRights <> String.Empty Then xml.WriteElementString("rights", dcNamespace, dcRights)
            If syUpdatePeriod <> String.Empty Then xml.WriteElementString("updatePeriod", syNamespace, syUpdatePeriod)
            ' Compared against the Integer.MinValue sentinel, so a frequency of 0 is still
            ' written.
            If syUpdateFrequency <> Integer.MinValue Then xml.WriteElementString("updateFrequency", syNamespace, syUpdateFrequency.ToString)
            ' Written with the sortable pattern, as dc:date is.
            If syUpdateBase <> Date.MinValue Then xml.WriteElementString("updateBase", syNamespace, syUpdateBase.ToString(oDateTimeFormat.SortableDateTimePattern, oDateTimeFormat))
            ' The items element holds an rdf:Seq with one rdf:li per entry, whose rdf:resource is
            ' the entry's Url, in the same order as the full items written later from Entries.
            xml.WriteStartElement(ItemsElement)
            xml.WriteStartElement("rdf", "Seq", rdfNamespace)
            For Each item As RdfFeedEntry In Entries
                xml.WriteStartElement("li", rdfNamespace)
                xml.WriteAttributeString("resource", rdfNamespace, item.Url)
                xml.WriteEndElement()
            Next
            ' These three end tags close Seq, items and channel in that order; dropping one would
            ' nest the image and the items inside the channel.
            xml.WriteEndElement()
            xml.WriteEndElement()
            xml.WriteEndElement()
            ' The image, each item and the text input are written by their own Save methods as
            ' children of the root.
            If Image IsNot Nothing Then Image.Save(xml)
            For Each item As RdfFeedEntry In Entries
                item.Save(xml)
            Next
            If TextInput IsNot Nothing Then
                TextInput.Save(xml)
            End If
            ' Closes rdf:RDF; flushing and closing the writer are left to the caller, as Save(url)
            ' does.
            xml.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Clears the channel fields back to their constructor sentinels, then downloads and parses
        ''' URL again. Version and ContentURL are not cleared here; Load overwrites them when the
        ''' document contains them. It returns True whenever Load returns, and a failed reload
        ''' surfaces as an exception, never as False.
        ''' </summary>
        Public Overrides Function Refresh() As Boolean
            'Reset values into default
            Title = String.Empty
            Description = String.Empty
            Image = Nothing
            ' Entries is emptied so that after the reload only items from the newly read document
            ' remain.
            Entries.Clear()
            TextInput = Nothing
            dcTitle = String.Empty
            dcCreator = String.Empty
            dcSubject = String.Empty
            dcDescription = String.Empty
            dcPublisher = String.Empty
            dcContributor = String.Empty
            dcDate = Date.MinValue
            dcType = String.Empty
            dcFormat = String.Empty
            dcIdentifier = String.Empty
            dcSource = String.Empty
            dcLanguage = String.Empty
            dcRelation = String.Empty
            dcCoverage = String.Empty
            dcRights = String.Empty
            syUpdatePeriod = String.Empty
            syUpdateFrequency = Integer.MinValue
            syUpdateBase = Date.MinValue
            Load(URL)
            Return True
        End Function
#End Region

    End Class
End Namespace

' Models an RSS 2.0 feed whose channel fields all live in the inherited Properties dictionary,
' keyed by the element-name constants. The constructor seeds every key with a value that doubles
' as "not set": empty string, DateTime.MinValue, -1 or Nothing. Load(url) downloads the document,
' confirms the format with GetFeedFormat, then hands the reader to Load(reader, date), which
' dispatches on element names and keeps items by date. It then calls LoadComments and records the
' URL. Save writes the same fields back inside rss/channel and omits optional ones still holding
' their sentinel values.
Imports System.Xml
Imports System.IO
Imports System.Net
Imports System.Globalization


Namespace Rss
    ''' <summary>
    ''' Each public property is a typed view over one Properties entry, so the getter, setter,
    ''' constructor, Load and Save must all use the same key for a field.
    ''' </summary>
    <Serializable()> _
    Public Class RssFeed
        Inherits Feed

        ''' <summary>
        ''' Getters read with Properties.Item and cast, so every key must be added here before any
        ''' property is touched; the seeded values are the sentinels Save compares against.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Format = FeedFormat.RSS
            ' Default version; Load replaces it with the version attribute of the rss element.
            Me.Properties.Add(versionAttribute, "2.0")
            Me.Properties.Add(titleElement, String.Empty)
            Me.Properties.Add(linkElement, String.Empty)
            Me.Properties.Add(descriptionElement, String.Empty)
            Me.Properties.Add(languageElement, String.Empty)
            Me.Properties.Add(copyRightElement, String.Empty)
            Me.Properties.Add(managingEditorElement, String.Empty)
            Me.Properties.Add(webMasterElement, String.Empty)
            ' DateTime.MinValue stands for "no date": Save writes pubDate and lastBuildDate only
            ' when they differ from it.
            Me.Properties.Add(pubDateElement, DateTime.MinValue)
            Me.Properties.Add(lastBuildDateElement, DateTime.MinValue)
            ' The category list is created once and Categories is read-only, so callers and Load
            ' add to this same instance rather than replacing it.
            Me.Properties.Add("category", New List(Of Category))
            Me.Properties.Add(generatorElement, String.Empty)
            Me.Properties.Add(docsElement, String.Empty)
            ' Nothing for the sub-objects (cloud, image, textInput, skipHours, skipDays) means
            ' absent; Save skips each one that is still Nothing.
            Me.Properties.Add("cloud", Nothing)
            ' -1 means no ttl; Save omits the element only for exactly -1, so a TTL of 0 is still
            ' written.
            Me.Properties.Add(ttlElement, -1)
            Me.Properties.Add("image", Nothing)
            Me.Properties.Add(ratingElement, String.Empty)
            Me.Properties.Add("textInput", Nothing)
            Me.Properties.Add("skipHours", Nothing)
            Me.Properties.Add("skipDays", Nothing)
        End Sub


#Region "Properties"

#Region "Prperties generics to Feed"
        Public Overrides Property Version() As String
            Get
                Return CType(Properties.Item(versionAttribute), String)
            End Get
            Set(ByVal value As String)
                Properties.Item(versionAttribute) = value
            End Set
        End Property


        Public Overrides Property Title() As String
            Get
                Return CType(Properties.Item(titleElement), String)
            End Get
            Set(ByVal Value As String)
                Properties.Item(titleElement) = Value
            End Set
        End Property

        Public Overrides Property ContentURL() As String
            Get
                Return CType(Properties.Item(linkElement), String)
            End Get
            Set(ByVal Value As String)
                Properties.Item(linkElement) = Value
            End Set
        End Property


        Public Overrides Property Description() As String
            Get
                Return CType(Properties.Item(descriptionElement), String)
            End Get
            Set(ByVal Value As String)
                Properties.Item(descriptionElement) = Value
            End Set
        End Property

        Public Property Language() As String
            Get
                Return CType(Properties.Item(languageElement), String)
            End Get
            Set(ByVal Value As String)
                Properties.Item(languageElement) = Value
            End Set
        End Property

        Public Property CopyRight() As String
            Get
                Return CType(Properties.Item(copyRightElement), String)
            End Get
            Set(ByVal Value As String)
                Properties.Item(copyRightElement) = Value
            End Set
        End Property

        Public Overrides Property AuthorName() As String
            Get
                ' Stored under the managingEditor key, so setting AuthorName or ManagingEditor
                ' changes the same value.
                Return ManagingEditor
            End Get
            Set(ByVal Value As String)
                ManagingEditor = Value
            End Set
        End Property

        Public Property ManagingEditor() As String
            Get
                Return CType(Properties.Item(managingEditorElement), String)
            End Get
            Set(ByVal Value As String)
                Properties.Item(managingEditorElement) = Value
            End Set
        End Property

        Public Property WebMaster() As String
            Get
                Return CType(Properties.Item(webMasterElement), String)
            End Get
            Set(ByVal Value As String)
                Properties.Item(webMasterElement) = Value
            End Set
        End Property

        Public Overrides Property PublishDate() As Date
            Get
                Return CType(Properties.Item(pubDateElement), Date)
            End Get
            Set(ByVal Value As Date)
                Properties.Item(pubDateElement) = Value
            End Set
        End Property


        Public Property LastBuildDate() As Date
            Get
                Return CType(Properties.Item(lastBuildDateElement), Date)
            End Get
            Set(ByVal Value As Date)
                Properties.Item(lastBuildDateElement) = Value
            End Set
        End Property


        ''' <summary>
        ''' Returns the stored list itself, so Add and Remove on the result change the feed
        ''' directly.
        ''' </summary>
        Public ReadOnly Property Categories() As List(Of Category)
            Get
                Return CType(Properties.Item("category"), List(Of Category))
            End Get
        End Property

        Public Property Generator() As String
            Get
                Return CType(Properties.Item(generatorElement), String)
            End Get
            Set(ByVal Value As String)
                Properties.Item(generatorElement) = Value
            End Set
        End Property

        Public Property Docs() As String
            Get
                Return CType(Properties.Item(docsElement), String)
            End Get
            Set(ByVal Value As String)
                Properties.Item(docsElement) = Value
            End Set
        End Property

        Public Property Cloud() As Cloud
            Get
                Return CType(Properties.Item("cloud"), Cloud)
            End Get
            Set(ByVal Value As Cloud)
                Properties.Item("cloud") = Value
            End Set
        End Property

        ''' <summary>
        ''' Stays -1 unless Load finds a ttl element or a caller sets it.
        ''' </summary>
        Public Property TTL() As Integer
            Get
                Return CType(Properties.Item(ttlElement), Integer)
            End Get
            Set(ByVal Value As Integer)
                Properties.Item(ttlElement) = Value
            End Set
        End Property

        Public Property Image() As Image
            Get
                Return CType(Properties.Item("image"), Image)
            End Get
            Set(ByVal Value As Image)
                Properties.Item("image") = Value
            End Set
        End Property


        Public Property Rating() As String
            Get
                Return CType(Properties.Item(ratingElement), String)
            End Get
            Set(ByVal Value As String)
                Properties.Item(ratingElement) = Value
            End Set
        End Property

        Public Property TextInput() As TextInput
            Get
                Return CType(Properties.Item("textInput"), TextInput)
            End Get
            Set(ByVal Value As TextInput)
                Properties.Item("textInput") = Value
            End Set
        End Property

        Public Property SkipHours() As SkipHours
            Get
                Return CType(Properties.Item("skipHours"), SkipHours)
            End Get
            Set(ByVal Value As SkipHours)
                Properties.Item("skipHours") = Value
            End Set
        End Property

        Public Property SkipDays() As SkipDays
            Get
                Return CType(Properties.Item("skipDays"), SkipDays)
            End Get
            Set(ByVal Value As SkipDays)
                Properties.Item("skipDays") = Value
            End Set
        End Property
#End Region


#End Region


#Region "Methods"
        Public Overrides Sub Load(ByVal url As String)
            Dim client As WebClient = New WebClient
            Dim reader As XmlReader = Nothing
            Dim dataStream As Stream = Nothing

            Try
                dataStream = client.OpenRead(url)
                reader = XmlReader.Create(dataStream)
                ' Load continues from wherever GetFeedFormat leaves this same reader, so parsing
                ' starts at that position rather than at the document start.
                If GetFeedFormat(reader) = FeedFormat.RSS Then
                    Load(reader)
                Else
                    ' Feeds of any other format are rejected; the Finally block still closes the
                    ' reader and the stream.
                    Throw New Exception("Unrecognized feed format")
                End If

            Finally
                ' Both are checked for Nothing because OpenRead or XmlReader.Create may throw
                ' before the variable is assigned; the reader is closed before the stream it reads
                ' from.
                If Not reader Is Nothing Then
                    reader.Close()
                End If
                If Not dataStream Is Nothing Then
                    dataStream.Close()
                End If
            End Try

            ' Reached only when parsing succeeded and the streams are already closed; any
            ' exception above skips both LoadComments and the URL assignment.
            LoadComments()
            ' URL is the address that was fetched; the channel's link is in ContentURL. It is not
            ' set when loading fails.
            Me.URL = url
        End Sub

        Public Overrides Sub Load(ByVal xml As System.Xml.XmlReader)
            ' Date.MinValue as the threshold lets every item pass the date filter, so all items
            ' are added.
            Load(xml, Date.MinValue)
        End Sub

        ''' <summary>
        ''' Every branch must move the reader forward, or the loop repeats on the same node forever.
        ''' The ReadElementContentAs calls consume the whole element, the sub-object Load calls are
        ''' given the reader to read their element from, and rss and channel call Read to step into
        ''' their children, which this same loop then dispatches.
        ''' </summary>
        Public Overrides Sub Load(ByVal xml As System.Xml.XmlReader, ByVal SubscriptionDate As Date)
            ' Richiamato dopo che l'XmlReader è stato posizionato su un nodo 
            ' di tipo elemento
            Dim newCategory As Category
            Dim entry As RssFeedEntry

            While True
                If xml.NodeType = XmlNodeType.Element Then
                    Select Case xml.Name

                        Case rssElement
                            ' GetAttribute returns Nothing when the attribute is absent, so
                            ' Version can end up Nothing and replace the "2.0" default.
                            Version = xml.GetAttribute(versionAttribute)
                            xml.Read()

                        Case channelElement
                            ' No branch handles the end of channel, so reading goes on until the
                            ' closing rss tag or the end of input.
                            xml.Read()

                        Case titleElement
                            Title = xml.ReadElementContentAsString()

                        Case descriptionElement
                            Description = xml.ReadElementContentAsString()

                        Case linkElement
                            ContentURL = xml.ReadElementContentAsString()

                        Case languageElement
                            Language = xml.ReadElementContentAsString()

                        Case copyRightElement
                            CopyRight = xml.ReadElementContentAsString()

                        Case managingEditorElement
                            ManagingEditor = xml.ReadElementContentAsString()

                        Case webMasterElement
                            WebMaster = xml.ReadElementContentAsString()

                        Case pubDateElement
                            ' Date text goes through ParseDate before it is stored, rather than
                            ' being stored as the raw string.
                            PublishDate = ParseDate(xml.ReadElementContentAsString())

                        Case lastBuildDateElement
                            LastBuildDate = ParseDate(xml.ReadElementContentAsString())

                        Case "category"
                            newCategory = New Category
                            newCategory.Load(xml)
                            ' Categories are appended, so loading into an instance that already
                            ' holds categories keeps the old ones as well.
                            Categories.Add(newCategory)

                        Case generatorElement
                            Generator = xml.ReadElementContentAsString

                        Case docsElement
                            Docs = xml.ReadElementContentAsString

                        Case "cloud"
                            ' A new Cloud replaces any earlier one, so if the element appears
                            ' twice only the last is kept; the same holds for image, textInput,
                            ' skipHours and skipDays.
                            Me.Cloud = New Cloud()
                            Me.Cloud.Load(xml)

                        Case ttlElement
                            ' ReadElementContentAsInt throws if the text is not an integer, and
                            ' the exception leaves Load with the feed partly filled.
                            TTL = xml.ReadElementContentAsInt

                        Case "image"
                            Me.Image = New Image
                            Me.Image.Load(xml)

                        Case ratingElement
                            Rating = xml.ReadElementContentAsString

                        Case "textInput"
                            Me.TextInput = New TextInput
                            Me.TextInput.Load(xml)

                        Case "skipHours"
                            Me.SkipHours = New SkipHours
                            Me.SkipHours.Load(xml)

                        Case "skipDays"
                            Me.SkipDays = New SkipDays
                            Me.SkipDays.Load(xml)

                        Case "item"
                            ' Carica il singolo elemento
                            entry = CType(CreateEntry(), RssFeedEntry)
                            ' Each item element is parsed into a fresh entry from CreateEntry
                            ' before the date test, so items that are dropped are still fully
                            ' read.
                            entry.Load(xml)
                            ' With a later threshold, an item published before it is parsed and
                            ' then discarded; an item dated exactly at the threshold is kept
                            ' because the test is >=.
                            If entry.PublicationDate >= SubscriptionDate Then
                                ' L'elemento è più recente della data di sottoscrizione
                                ' al feed, quindi lo dobbiamo aggiungere
                                AddEntry(entry, True)
                            End If

                        Case Else
                            ' Skip moves past the whole unknown element and its children, so
                            ' unknown nested markup is never dispatched.
                            xml.Skip()

                    End Select


                ElseIf xml.NodeType = XmlNodeType.EndElement And xml.Name = rssElement Then
                    ' Il codice finisce quando viene letto l'end element della prima tablla
                    Exit While
                ElseIf Not xml.Read() Then
                    ' Read returning False means end of input, so a document without a closing rss
                    ' tag ends the loop instead of spinning.
                    Exit While
                End If
            End While
        End Sub


        ''' <summary>
        ''' Sends the serialized feed to url through WebClient.OpenWrite, which uploads with POST by
        ''' default; the data is complete only once the stream is closed.
        ''' </summary>
        Public Overrides Sub Save(ByVal url As String)
            Dim client As WebClient = New WebClient
            Dim dataStream As Stream = Nothing
            Dim writer As XmlWriter = Nothing

            Try
                dataStream = client.OpenWrite(url)
                writer = XmlWriter.Create(dataStream)
                Save(writer)

            Catch ex As Exception
                Throw ex
            Finally
                ' The writer is closed first so its buffered XML is flushed into the upload stream
                ' before that stream is closed.
                If Not writer Is Nothing Then
                    writer.Close()
                End If
                If Not dataStream Is Nothing Then
                    dataStream.Close()
                End If

            End Try
        End Sub


        ''' <summary>
        ''' Writes rss with its version attribute, then channel: title, link and description are
        ''' always written even when empty, and each optional field only when it differs from its
        ''' constructor sentinel. The caller owns the writer; it is not closed here.
        ''' </summary>
        Public Overrides Sub Save(ByVal xml As System.Xml.XmlWriter)
            Dim cat As Category
            Dim entry As RssFeedEntry
            ' A fixed en-US culture, without user overrides, gives English day and month names in
            ' the RFC 1123 dates whatever the current culture is.
            Dim dateFormat As DateTimeFormatInfo = New CultureInfo("en-US", False).DateTimeFormat

            xml.WriteStartElement(rssElement)
            xml.WriteAttributeString(versionAttribute, Me.Version)

            xml.WriteStartElement(channelElement)

            xml.WriteElementString(titleElement, Title)
            xml.WriteElementString(linkElement, ContentURL)
            xml.WriteElementString(descriptionElement, Description)
            If Language <> String.Empty Then xml.WriteElementString(languageElement, Language)
            If CopyRight <> String.Empty Then xml.WriteElementString(copyRightElement, CopyRight)
            If ManagingEditor <> String.Empty Then xml.WriteElementString(managingEditorElement, ManagingEditor)
            If WebMaster <> String.Empty Then xml.WriteElementString(webMasterElement, WebMaster)
            If PublishDate <> Date.MinValue Then
                xml.WriteElementString(pubDateElement, PublishDate.ToString(dateFormat.RFC1123Pattern, dateFormat))
            End If
            If LastBuildDate <> Date.MinValue Then
                xml.WriteElementString(lastBuildDateElement, LastBuildDate.ToString(dateFormat.RFC1123Pattern, dateFormat))
            End If
            ' Each Category writes its own element; their order follows the list.
            For Each cat In Categories
                cat.Save(xml)
            Next
            If Generator <> String.Empty Then xml.WriteElementString(generatorElement, Generator)
            If Docs <> String.Empty Then xml.WriteElementString(docsElement, Docs)
            ' Sub-objects serialize themselves, in the fixed order cloud, image, textInput,
            ' skipHours, skipDays, with ttl and rating in between.
            If Cloud IsNot Nothing Then Cloud.Save(xml)
            If TTL <> -1 Then xml.WriteElementString(ttlElement, TTL.ToString)
            If Image IsNot Nothing Then Image.Save(xml)
            If Rating <> String.Empty Then xml.WriteElementString(ratingElement, Rating)
            If TextInput IsNot Nothing Then TextInput.Save(xml)
            If SkipHours IsNot Nothing Then SkipHours.Save(xml)
            If SkipDays IsNot Nothing Then SkipDays.Save(xml)


            ' Items are written after all channel fields, in the order of Entries, and both open
            ' elements are closed afterwards.
            For Each entry In Entries
                entry.Save(xml)
            Next
            ' Chiude l'elemento Channel
            xml.WriteEndElement()
            ' Chiude l'elemento Feed
            xml.WriteEndElement()

        End Sub


#End Region

    End Class
End Namespace

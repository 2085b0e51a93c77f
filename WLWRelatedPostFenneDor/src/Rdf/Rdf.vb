' Reads and writes RSS 1.0 (RDF) image and item elements. Image keeps its fields as plain strings,
' while RdfFeedEntry keeps every value in the Properties store it inherits, keyed by element names
' such as title or dc:creator. Each Load walks an XmlReader from the element onward, dispatches on
' the qualified node name and stops at the matching end tag. Each Save writes the element back and
' leaves out any field that is empty. Dublin Core values are matched on read by their literal dc:
' prefix and written under the Dublin Core namespace URI.
Imports System.Xml
Imports System.Globalization

Namespace Rdf
    ''' <summary>
    ''' Holds the channel image block. Its fields start as Nothing, and Save treats Nothing like an
    ''' empty string because VB string comparison treats the two as equal.
    ''' </summary>
    <Serializable()> _
    Public Class Image

        ''' <summary>
        ''' Friend, so other code in the assembly can match the element name before handing the
        ''' reader to Load.
        ''' </summary>
        Friend Const imageElement As String = "image"

        Protected Const urlElement As String = "url"
        Protected Const titleElement As String = "title"
        Protected Const linkElement As String = "link"
        Protected Const widthElement As String = "width"
        Protected Const heightElement As String = "height"

        Private urlValue As String
        Private titleValue As String
        Private linkValue As String
        ''' <summary>
        ''' Width and height are kept as text too; Load converts the integers it reads into strings.
        ''' </summary>
        Private widthValue As String
        Private heightValue As String

        Public Property Url() As String
            Get
                Return urlValue
            End Get
            Set(ByVal Value As String)
                urlValue = Value
            End Set
        End Property
        Public Property Title() As String
            Get
                Return titleValue
            End Get
            Set(ByVal Value As String)
                titleValue = Value
            End Set
        End Property
        Public Property Link() As String
            Get
                Return linkValue
            End Get
            Set(ByVal Value As String)
                linkValue = Value
            End Set
        End Property
        Public Property Width() As String
            Get
                Return widthValue
            End Get
            Set(ByVal Value As String)
                widthValue = Value
            End Set
        End Property
        Public Property Height() As String
            Get
                Return heightValue
            End Get
            Set(ByVal Value As String)
                heightValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads the image element from the reader's current position. The loop leaves the reader
        ''' on the closing image tag, on the first element it does not recognise, or at the end of
        ''' input, and the caller carries on from that node.
        ''' </summary>
        Friend Sub Load(ByVal xml As XmlReader)
            While True
                If xml.NodeType = XmlNodeType.Element Then
                    Select Case xml.Name
                        Case imageElement
                            ' IsEmptyElement must be read before Read moves the reader on. For
                            ' <image/> there are no children and no end tag, so the loop stops
                            ' right after stepping past it.
                            Dim isEmpty As Boolean = xml.IsEmptyElement
                            xml.Read()
                            If isEmpty Then Exit While
                        Case titleElement
                            ' ReadElementContentAsString moves past the element's end tag, so no
                            ' extra Read is needed after each field; an element that holds child
                            ' elements makes it throw.
                            Title = xml.ReadElementContentAsString()
                        Case urlElement
                            Url = xml.ReadElementContentAsString()
                        Case linkElement
                            Link = xml.ReadElementContentAsString()
                        Case widthElement
                            ' ReadElementContentAsInt throws when the text is not an integer. A
                            ' value read as 88 is stored as the string "88" by the implicit
                            ' conversion on assignment.
                            Width = xml.ReadElementContentAsInt()
                        Case heightElement
                            Height = xml.ReadElementContentAsInt()
                        Case Else
                            ' Unlike RdfFeedEntry.Load, an unknown child ends the image instead of
                            ' being skipped, and the reader is left on that element.
                            Exit While
                    End Select
                ElseIf xml.NodeType = XmlNodeType.EndElement And xml.Name = imageElement Then
                    ' The end tag is not consumed, so the caller sees it as the current node.
                    Exit While
                Else
                    ' Text, whitespace and other non-element nodes are stepped over; Read returns
                    ' False at the end of input, which also ends the loop.
                    If Not xml.Read() Then
                        Exit While
                    End If
                End If
            End While
        End Sub
        ''' <summary>
        ''' Link is written twice: as the rdf:about attribute and as the link child. Fields that are
        ''' empty or Nothing are left out, so an Image with nothing set writes a bare image element.
        ''' </summary>
        Friend Sub Save(ByVal xml As XmlWriter)
            xml.WriteStartElement(imageElement)

            ' The rdf prefix is passed without a namespace URI, so the writer resolves it from
            ' declarations already in scope.
            If Link <> String.Empty Then xml.WriteAttributeString("rdf", "about", Nothing, Link)
            If Url <> String.Empty Then xml.WriteElementString(urlElement, Url)
            If Title <> String.Empty Then xml.WriteElementString(titleElement, Title)
            If Link <> String.Empty Then xml.WriteElementString(linkElement, Link)
            If Width <> String.Empty Then xml.WriteElementString(widthElement, Width)
            If Height <> String.Empty Then xml.WriteElementString(heightElement, Height)

            xml.WriteEndElement()
        End Sub
    End Class

    ''' <summary>
    ''' RSS 1.0 item whose values live in the inherited Properties store, keyed by the element-name
    ''' constants. All values are strings except dc:date, which holds a DateTime.
    ''' </summary>
    <Serializable()> _
    Public Class RdfFeedEntry
        Inherits FeedEntry

        Friend Const itemElement As String = "item"

        'Required Elements
        Protected Const titleElement As String = "title"
        Protected Const linkElement As String = "link"
        Protected Const descriptionElement As String = "description"

        'AlternateDate
        Protected Const alternateDate As String = "dc:date"

        ''' <summary>
        ''' dcCreator and AuthorName both use this key, so both read and write the same value.
        ''' </summary>
        Protected Const dcCreatorElement As String = "dc:creator"

        'Other Elements
        Protected Const dcTitleElement As String = "dc:title"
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
        Protected Const dcRelationElement As String = "dc:relation"
        Protected Const dcCoverageElement As String = "dc:coverage"
        Protected Const dcRightsElement As String = "dc:rights"

        ''' <summary>
        ''' Every property reads its key with a direct cast, so each one is seeded here. dc:date
        ''' starts at DateTime.MinValue, which Save treats as having no date.
        ''' </summary>
        Public Sub New()
            ' Title, link and description are the three core item fields; every other seeded key
            ' is a Dublin Core field.
            Properties.Add(titleElement, String.Empty)
            Properties.Add(linkElement, String.Empty)
            Properties.Add(descriptionElement, String.Empty)

            'Other Elements
            Properties.Add(dcTitleElement, String.Empty)
            Properties.Add(dcCreatorElement, String.Empty)
            Properties.Add(dcSubjectElement, String.Empty)
            Properties.Add(dcDescriptionElement, String.Empty)
            Properties.Add(dcPublisherElement, String.Empty)
            Properties.Add(dcContributorElement, String.Empty)
            Properties.Add(dcDateElement, DateTime.MinValue)
            Properties.Add(dcTypeElement, String.Empty)
            Properties.Add(dcFormatElement, String.Empty)
            Properties.Add(dcIdentifierElement, String.Empty)
            Properties.Add(dcSourceElement, String.Empty)
            Properties.Add(dcLanguageElement, String.Empty)
            Properties.Add(dcRelationElement, String.Empty)
            Properties.Add(dcCoverageElement, String.Empty)
            Properties.Add(dcRightsElement, String.Empty)
        End Sub

        ''' <summary>
        ''' Falls back to Url, the link element, while no dc:identifier is set. Setting an empty Id
        ''' therefore makes the getter return Url again.
        ''' </summary>
        Public Overrides Property Id() As String
            Get
                ' The test uses the same key the Else branch reads. A stored Nothing also compares
                ' equal to String.Empty in VB, so it falls back to Url as well.
                If dcIdentifier = String.Empty Then
                    Return Url
                Else
                    Return CType(Properties(dcIdentifierElement), String)
                End If
            End Get
            Set(ByVal Value As String)
                Properties(dcIdentifierElement) = Value
            End Set
        End Property

        ''' <summary>
        ''' Shares the dc:date key with dcDate, so setting either one changes both.
        ''' </summary>
        Public Overrides Property PublicationDate() As Date
            Get
                Return CType(Properties(dcDateElement), DateTime)
            End Get
            Set(ByVal Value As Date)
                Properties(dcDateElement) = Value
            End Set
        End Property

        Public Overrides Property AuthorName() As String
            Get
                ' AuthorName is stored under dc:creator because RSS 1.0 core items have no author
                ' element of their own.
                Return CType(Properties(dcCreatorElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(dcCreatorElement) = Value
            End Set
        End Property

        ''' <summary>
        ''' Title and dcTitle use different keys, title and dc:title, so setting one leaves the
        ''' other unchanged.
        ''' </summary>
        Public Overrides Property Title() As String
            Get
                Return CType(Properties(titleElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(titleElement) = Value
            End Set
        End Property

        ''' <summary>
        ''' The link value stored here also serves as the fallback for Id and as the rdf:about
        ''' attribute in Save.
        ''' </summary>
        Public Overrides Property Url() As String
            Get
                Return CType(Properties(linkElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(linkElement) = Value
            End Set
        End Property

        Public Overrides Property Description() As String
            Get
                Return CType(Properties(descriptionElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(descriptionElement) = Value
            End Set
        End Property

        'Elements
        Public Property dcTitle() As String
            Get
                Return CType(Properties(dcTitleElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(dcTitleElement) = Value
            End Set
        End Property
        Public Property dcCreator() As String
            Get
                Return CType(Properties(dcCreatorElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(dcCreatorElement) = Value
            End Set
        End Property
        Public Property dcSubject() As String
            Get
                Return CType(Properties(dcSubjectElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(dcSubjectElement) = Value
            End Set
        End Property
        Public Property dcDescription() As String
            Get
                Return CType(Properties(dcDescriptionElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(dcDescriptionElement) = Value
            End Set
        End Property
        Public Property dcPublisher() As String
            Get
                Return CType(Properties(dcPublisherElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(dcPublisherElement) = Value
            End Set
        End Property
        Public Property dcContributor() As String
            Get
                Return CType(Properties(dcContributorElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(dcContributorElement) = Value
            End Set
        End Property
        Public Property dcDate() As Date
            Get
                Return CType(Properties(dcDateElement), Date)
            End Get
            Set(ByVal Value As Date)
                Properties(dcDateElement) = Value
            End Set
        End Property
        Public Property dcType() As String
            Get
                Return CType(Properties(dcTypeElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(dcTypeElement) = Value
            End Set
        End Property
        Public Property dcFormat() As String
            Get
                Return CType(Properties(dcFormatElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(dcFormatElement) = Value
            End Set
        End Property
        Public Property dcIdentifier() As String
            Get
                ' Returns the stored identifier with no fallback, unlike Id, so it stays empty
                ' when only a link is set.
                Return CType(Properties(dcIdentifierElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(dcIdentifierElement) = Value
            End Set
        End Property
        Public Property dcSource() As String
            Get
                Return CType(Properties(dcSourceElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(dcSourceElement) = Value
            End Set
        End Property
        Public Property dcLanguage() As String
            Get
                Return CType(Properties(dcLanguageElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(dcLanguageElement) = Value
            End Set
        End Property
        Public Property dcRelation() As String
            Get
                Return CType(Properties(dcRelationElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(dcRelationElement) = Value
            End Set
        End Property
        Public Property dcCoverage() As String
            Get
                Return CType(Properties(dcCoverageElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(dcCoverageElement) = Value
            End Set
        End Property
        Public Property dcRights() As String
            Get
                Return CType(Properties(dcRightsElement), String)
            End Get
            Set(ByVal Value As String)
                Properties(dcRightsElement) = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads one item from at or before its start tag and stops on its end tag, which is left
        ''' for the caller. Unknown elements are skipped together with their whole subtree, so an
        ''' extension element nested in an item cannot end the loop early.
        ''' </summary>
        Friend Sub Load(ByVal xml As XmlReader)
            While True
                If xml.NodeType = XmlNodeType.Element Then
                    ' Matching uses the qualified name as written. Dublin Core fields are
                    ' therefore recognised only under the literal dc prefix, and the same elements
                    ' under another prefix fall through to Skip.
                    Select Case xml.Name
                        Case itemElement
                            ' Steps into the item's children; nothing on the item element itself
                            ' is read.
                            xml.Read()

                        Case titleElement
                            Title = xml.ReadElementContentAsString()

                        Case linkElement
                            Url = xml.ReadElementContentAsString()

                        Case descriptionElement
                            Description = xml.ReadElementContentAsString()

                        Case dcTitleElement
                            dcTitle = xml.ReadElementContentAsString()
                        Case dcCreatorElement
                            dcCreator = xml.ReadElementContentAsString()
                        Case dcSubjectElement
                            dcSubject = xml.ReadElementContentAsString()
                        Case dcDescriptionElement
                            dcDescription = xml.ReadElementContentAsString()
                        Case dcPublisherElement
                            dcPublisher = xml.ReadElementContentAsString()
                        Case dcContributorElement
                            dcContributor = xml.ReadElementContentAsString()
                        ' alternateDate and dcDateElement are both dc:date, so this one case
                        ' handles the date. The text is parsed by Feed.ParseDate and stored
                        ' through dcDate, which takes a Date.
                        Case alternateDate
                            dcDate = Feed.ParseDate(xml.ReadElementContentAsString())
                        Case dcTypeElement
                            dcType = xml.ReadElementContentAsString()
                        Case dcFormatElement
                            dcFormat = xml.ReadElementContentAsString()
                        Case dcIdentifierElement
                            dcIdentifier = xml.ReadElementContentAsString()
                        Case dcSourceElement
                            dcSource = xml.ReadElementContentAsString()
                        Case dcLanguageElement
                            dcLanguage = xml.ReadElementContentAsString()
                        Case dcRelationElement
                            dcRelation = xml.ReadElementContentAsString()
                        Case dcCoverageElement
                            dcCoverage = xml.ReadElementContentAsString()
                        Case dcRightsElement
                            dcRights = xml.ReadElementContentAsString()
                        Case Else
                            ' Skip moves past the element and all its descendants, so the loop
                            ' resumes on the node after it without an extra Read.
                            xml.Skip()
                    End Select
                ElseIf xml.NodeType = XmlNodeType.EndElement And xml.Name = itemElement Then
                    Exit While
                Else
                    ' Non-element nodes such as whitespace are stepped over, and the end of input
                    ' ends the loop even when no closing item tag is found.
                    If Not xml.Read() Then
                        Exit While
                    End If
                End If
            End While
        End Sub

        ''' <summary>
        ''' Writes core RSS fields as unqualified children and each non-empty Dublin Core field as a
        ''' namespaced child, in a fixed order. Url becomes both the rdf:about attribute and the
        ''' link child, and values that are empty or Nothing are omitted.
        ''' </summary>
        Friend Sub Save(ByVal xml As XmlWriter)
            Dim dcNamespace As String = "http://purl.org/dc/elements/1.1/"
            ' User overrides are turned off, and the same format both gives the pattern and formats
            ' the date, so local settings and calendars play no part. The sortable pattern gives year-month-day, then T and hour:minute:second, with no
            ' time zone.
            Dim dcDateFormat As DateTimeFormatInfo = (New CultureInfo("en-US", False)).DateTimeFormat

            xml.WriteStartElement(itemElement)

            If Url <> String.Empty Then xml.WriteAttributeString("rdf", "about", Nothing, Url)
            If Title <> String.Empty Then xml.WriteElementString(titleElement, Title)
            If Url <> String.Empty Then xml.WriteElementString(linkElement, Url)
            If Description <> String.Empty Then xml.WriteElementString(descriptionElement, Description)

            ' Passing the namespace URI lets the writer reuse a prefix already declared for it, or
            ' declare the namespace on this element if none is in scope. titleElement and
            ' descriptionElement serve here only as local names.
            If dcTitle <> String.Empty Then xml.WriteElementString(titleElement, dcNamespace, dcTitle)
            If dcCreator <> String.Empty Then xml.WriteElementString("creator", dcNamespace, dcCreator)
            If dcSubject <> String.Empty Then xml.WriteElementString("subject", dcNamespace, dcSubject)
            If dcDescription <> String.Empty Then xml.WriteElementString(descriptionElement, dcNamespace, dcDescription)
            If dcPublisher <> String.Empty Then xml.WriteElementString("publisher", dcNamespace, dcPublisher)
            If dcContributor <> String.Empty Then xml.WriteElementString("contributor", dcNamespace, dcContributor)
            ' The date is written only when it differs from DateTime.MinValue, the value the
            ' constructor seeds, so an entry whose date was never set or loaded has no date
            ' element.
            If dcDate <> DateTime.MinValue Then xml.WriteElementString("date", dcNamespace, dcDate.ToString(dcDateFormat.SortableDateTimePattern, dcDateFormat))

            If dcType <> String.Empty Then xml.WriteElementString("type", dcNamespace, dcType)
            If dcFormat <> String.Empty Then xml.WriteElementString("format", dcNamespace, dcFormat)
            If dcIdentifier <> String.Empty Then xml.WriteElementString("identifier", dcNamespace, dcIdentifier)
            If dcSource <> String.Empty Then xml.WriteElementString("source", dcNamespace, dcSource)
            If dcLanguage <> String.Empty Then xml.WriteElementString("language", dcNamespace, dcLanguage)
            If dcRelation <> String.Empty Then xml.WriteElementString("relation", dcNamespace, dcRelation)
            If dcCoverage <> String.Empty Then xml.WriteElementString("coverage", dcNamespace, dcCoverage)
            If dcRights <> String.Empty Then xml.WriteElementString("rights", dcNamespace, dcRights)

            ' Closes the item element; any namespace declaration the writer added for Dublin Core
            ' goes out of scope with it.
            xml.WriteEndElement()
        End Sub

    End Class
End Namespace

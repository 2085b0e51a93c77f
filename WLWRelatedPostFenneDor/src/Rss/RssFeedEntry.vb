' Represents one RSS item and stores each field in the inherited Properties store under its
' element name, such as "dc:creator", rather than in fields. Load reads an item's children from an
' XmlReader and hands category, enclosure, guid and source to their own classes. Save writes the
' fields back in a fixed order, with namespaced dc and wfw elements. The overridden members expose
' these values through the FeedEntry shape, and LoadComments pulls the item's comment feed through
' Feed.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Globalization

Namespace Rss
  <Serializable()> _
  Public Class RssFeedEntry
    Inherits FeedEntry

    Friend Const ItemElement As String = "item"

    Protected Const TitleElement As String = "title"
    Protected Const LinkElement As String = "link"
    Protected Const DescriptionElement As String = "description"
    Protected Const PubDateElement As String = "pubDate"
    Protected Const DcDateElement As String = "dc:date"
    Protected Const DcCreatorElement As String = "dc:creator"
    Protected Const CommentsElement As String = "comments"
    Protected Const CommentRssElement As String = "wfw:commentRss"

    ''' <summary>
    ''' Seeds every key the getters read, so a fresh entry returns empty strings, MinValue dates, an
    ''' empty category list and Nothing for the child objects.
    ''' </summary>
    Public Sub New()
      Properties.Add(TitleElement, String.Empty)
      Properties.Add(LinkElement, String.Empty)
      Properties.Add(PubDateElement, DateTime.MinValue)
      Properties.Add(DcDateElement, DateTime.MinValue)
      Properties.Add(DescriptionElement, String.Empty)
      Properties.Add(DcCreatorElement, String.Empty)
      Properties.Add(Category.categoryElement, New List(Of Category))

      Properties.Add(CommentsElement, String.Empty)
      Properties.Add(CommentRssElement, String.Empty)

      Properties.Add(Enclosure.enclosureElement, Nothing)
      Properties.Add(Guid.guidElement, Nothing)

      Properties.Add(Source.sourceElement, Nothing)
    End Sub

    Public Overrides Property Title() As String
      Get
        ' Re-adds the key if it is missing, so a missing title reads as an empty string.
        If Not Properties.ContainsKey(TitleElement) Then Properties.Add(TitleElement, String.Empty)
        Return DirectCast(Properties(TitleElement), String)
      End Get
      Set(ByVal value As String)
        Properties(TitleElement) = value
      End Set
    End Property
    Public Overrides Property Url() As String
      Get
        Return DirectCast(Properties(LinkElement), String)
      End Get
      Set(ByVal value As String)
        Properties(LinkElement) = value
      End Set
    End Property
    Public Overrides Property PublicationDate() As DateTime
      Get
        ' Prefers pubDate; dc:date stands in only when pubDate is unset (MinValue). An item
        ' carrying only dc:date reports that date, and one carrying both reports pubDate.
        If PubDate = DateTime.MinValue Then
          Return DirectCast(Properties(DcDateElement), DateTime)
        Else
          Return PubDate
        End If
      End Get
      Set(ByVal value As DateTime)
        PubDate = value
      End Set
    End Property
    Public Property PubDate() As DateTime
      Get
        Return DirectCast(Properties(PubDateElement), DateTime)
      End Get
      Set(ByVal value As DateTime)
        Properties(PubDateElement) = value
      End Set
    End Property
    Public Overrides Property Description() As String
      Get
        Return DirectCast(Properties(DescriptionElement), String)
      End Get
      Set(ByVal value As String)
        Properties(DescriptionElement) = value
      End Set
    End Property
    Public Overrides Property AuthorName() As String
      Get
        Return Author
      End Get
      Set(ByVal value As String)
        Author = value
      End Set
    End Property
    Public Property Author() As String
      Get
        Return DirectCast(Properties(DcCreatorElement), String)
      End Get
      Set(ByVal value As String)
        Properties(DcCreatorElement) = value
      End Set
    End Property
    Public Property Categories() As List(Of Category)
      Get
        Return DirectCast(Properties(Category.categoryElement), List(Of Category))
      End Get
      Set(ByVal value As List(Of Category))
        Properties(Category.categoryElement) = value
      End Set
    End Property
    Public Overrides Property CommentsUrl() As String
      Get
        Return DirectCast(Properties(CommentsElement), String)
      End Get
      Set(ByVal value As String)
        Properties(CommentsElement) = value
      End Set
    End Property
    Public Overrides Property CommentRss() As String
      Get
        Return DirectCast(Properties(CommentRssElement), String)
      End Get
      Set(ByVal value As String)
        Properties(CommentRssElement) = value
      End Set
    End Property
    Public Property Enclosure() As Enclosure
      Get
        Return DirectCast(Properties(Enclosure.enclosureElement), Enclosure)
      End Get
      Set(ByVal value As Enclosure)
        Properties(Enclosure.enclosureElement) = value
      End Set
    End Property
    Public Property Guid() As Guid
      Get
        If Not Properties.ContainsKey(Guid.guidElement) Then Properties.Add(Guid.guidElement, Nothing)
        Return DirectCast(Properties(Guid.guidElement), Guid)
      End Get
      Set(ByVal value As Guid)
        Properties(Guid.guidElement) = value
      End Set
    End Property
    Public Overrides Property Id() As String
      Get
        ' With no guid, the link stands in as the id. A guid with an empty value yields an empty
        ' string, not the link.
        If Me.Guid Is Nothing Then Return Url
        If String.IsNullOrEmpty(Me.Guid.Value) Then Return String.Empty
        Return Me.Guid.Value
      End Get
      Set(ByVal value As String)
        ' Setting an id replaces the guid with a new one, whose IsPermaLink starts as True.
        Me.Guid = New Guid()
        Me.Guid.Value = value
      End Set
    End Property
    Public Property Source() As Source
      Get
        Return DirectCast(Properties(Source.sourceElement), Source)
      End Get
      Set(ByVal value As Source)
        Properties(Source.sourceElement) = value
      End Set
    End Property

    Friend Sub Load(ByVal xml As XmlReader)
      ' Expects the reader on the item start tag and stops on the item end tag without reading it.
      ' Matching uses the qualified name, so dc:date, dc:creator and wfw:commentRss are recognised
      ' only under those exact prefixes.
      Do While True
        If xml.NodeType = XmlNodeType.Element Then
          Select Case xml.Name
            Case ItemElement
              xml.Read()
            Case TitleElement
              ' ReadElementContentAsString consumes the child's end tag, so these branches need no
              ' Read of their own.
              Title = xml.ReadElementContentAsString()
            Case DescriptionElement
              Description = xml.ReadElementContentAsString()
            Case LinkElement
              Url = xml.ReadElementContentAsString()
            Case DcCreatorElement
              Author = xml.ReadElementContentAsString()
            Case PubDateElement
              PubDate = Feed.ParseDate(xml.ReadElementContentAsString())
            Case DcDateElement
              ' No property exposes dc:date on its own, so the value goes straight into
              ' Properties, where PublicationDate falls back to it.
              Properties(DcDateElement) = Feed.ParseDate(xml.ReadElementContentAsString())

            Case Category.categoryElement
              Dim cat As New Category()
              ' Category.Load stops on the category end tag without reading it; on the next pass
              ' the final Read branch steps past it, as it does for guid and source.
              cat.Load(xml)
              ' Categories accumulate, so an item with three category elements ends with three
              ' entries. A repeated enclosure, guid or source instead replaces the earlier one.
              Categories.Add(cat)

            Case CommentRssElement
              CommentRss = xml.ReadElementContentAsString()
            Case CommentsElement
              CommentsUrl = xml.ReadElementContentAsString()
            Case Enclosure.enclosureElement
              Enclosure = New Enclosure()
              Enclosure.Load(xml)
            Case Guid.guidElement
              Me.Guid = New Guid()
              Me.Guid.Load(xml)
            Case Source.sourceElement
              Me.Source = New Source()
              Me.Source.Load(xml)
            Case Else
              xml.Skip()
          End Select
        ElseIf xml.NodeType = XmlNodeType.EndElement And xml.Name = ItemElement Then
          Exit Do
        ElseIf Not xml.Read() Then
          Exit Do
        End If
      Loop
    End Sub
    Public Overrides Sub LoadComments()
      ' Without a comment feed URL nothing is loaded. The first call reads the feed, and later
      ' calls refresh the feed already held.
      If String.IsNullOrEmpty(CommentRss) Then Return
      If Comments Is Nothing Then
        Comments = Feed.Read(CommentRss)
      Else
        Comments.Refresh()
      End If
    End Sub
    Friend Sub Save(ByVal xml As XmlWriter)
      ' en-US formatting keeps the day and month names in the written dates in English, whatever
      ' the current culture is.
      Dim FormatInfo As DateTimeFormatInfo = New System.Globalization.CultureInfo("en-US", False).DateTimeFormat

      xml.WriteStartElement(ItemElement)

      ' In Visual Basic, Nothing compares equal to String.Empty, so these checks omit both null
      ' and empty values.
      If Title <> String.Empty Then xml.WriteElementString(TitleElement, Title)
      If Url <> String.Empty Then xml.WriteElementString(LinkElement, Url)
      If Description <> String.Empty Then xml.WriteElementString(DescriptionElement, Description)
      ' dc:creator and wfw:commentRss are written with their prefix and namespace URI, so the
      ' writer declares those namespaces where they are needed.
      If AuthorName <> String.Empty Then xml.WriteElementString("dc", "creator", "http://purl.org/dc/elements/1.1/", AuthorName)

      For Each item As Category In Categories
        item.Save(xml)
      Next

      If CommentsUrl <> String.Empty Then xml.WriteElementString(CommentsElement, CommentsUrl)
      If CommentRss <> String.Empty Then xml.WriteElementString("wfw", "commentRss", "http://wellformedweb.org/CommentAPI/", CommentRss)

      If Enclosure IsNot Nothing Then Enclosure.Save(xml)
      If Me.Guid IsNot Nothing Then Me.Guid.Save(xml)
      ' Dates left at MinValue are omitted. pubDate uses the RFC 1123 pattern with day and month
      ' names, and dc:date uses the sortable year-month-day-T-time pattern.
      If PubDate <> DateTime.MinValue Then xml.WriteElementString(PubDateElement, PubDate.ToString(FormatInfo.RFC1123Pattern, FormatInfo))
      Dim DcDate As DateTime = DirectCast(Properties(DcDateElement), DateTime)
      If DcDate <> DateTime.MinValue Then xml.WriteElementString("dc", "date", "http://purl.org/dc/elements/1.1/", DcDate.ToString(FormatInfo.SortableDateTimePattern, FormatInfo))
      If Me.Source IsNot Nothing Then Me.Source.Save(xml)

      xml.WriteEndElement()
    End Sub
  End Class
End Namespace

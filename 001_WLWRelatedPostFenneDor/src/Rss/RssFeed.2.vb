Imports System
Imports System.Net
Imports System.IO
Imports System.Xml
Imports System.Exception
Imports System.Collections.Generic
Imports System.Globalization


Namespace Rss

<Serializable()> _
Public Class RssFeed : Inherits Feed
#Region "Default Constructor"
    ''' <summary>
    ''' Every key is added here, so the property getters always find their key. The empty string,
    ''' Date.MinValue, -1 and Nothing defaults mean "not set", and Save leaves those elements out.
    ''' </summary>
    Sub New()
        Me.Format = FeedFormat.RSS

        Me.Properties.Add(versionAttribute, "2.0")
        Me.Properties.Add(titleElement, String.Empty)
        Me.Properties.Add(linkElement, String.Empty)
        Me.Properties.Add(descriptionElement, String.Empty)
        Me.Properties.Add(languageElement, String.Empty)
        Me.Properties.Add(copyRightElement, String.Empty)
        Me.Properties.Add(managingEditorElement, String.Empty)
        Me.Properties.Add(webMasterElement, String.Empty)
        Me.Properties.Add(pubDateElement, DateTime.MinValue)
        Me.Properties.Add(lastBuildDateElement, DateTime.MinValue)
        Me.Properties.Add("category", New List(Of Category))
        Me.Properties.Add(generatorElement, String.Empty)
        Me.Properties.Add(docsElement, String.Empty)
        Me.Properties.Add("cloud", Nothing)
        ' A TTL of -1 is never written by Save, so a feed that really carries -1 loses its ttl on
        ' save.
        Me.Properties.Add(ttlElement, -1) 'minutes
        Me.Properties.Add("image", Nothing)
        Me.Properties.Add(ratingElement, String.Empty)
        Me.Properties.Add("textInput", Nothing)
        Me.Properties.Add("skipHours", Nothing)
        Me.Properties.Add("skipDays", Nothing)
    End Sub
#End Region

#Region "Public Properties"
    Public Overrides Property Version() As String
        Get
            Return DirectCast(Me.Properties(versionAttribute), String)
        End Get
        Set(ByVal Value As String)
            Me.Properties(versionAttribute) = Value
        End Set
    End Property
    Public Overrides Property Title() As String
        Get
            Return DirectCast(Me.Properties(titleElement), String)
        End Get
        Set(ByVal Value As String)
            Me.Properties(titleElement) = Value
        End Set
    End Property
    Public Overrides Property ContentURL() As String
        Get
            Return DirectCast(Me.Properties(linkElement), String)
        End Get
        Set(ByVal Value As String)
            Me.Properties(linkElement) = Value
        End Set
    End Property
    Public Overrides Property Description() As String
        Get
            Return DirectCast(Me.Properties(descriptionElement), String)
        End Get
        Set(ByVal Value As String)
            Me.Properties(descriptionElement) = Value
        End Set
    End Property
    Public Property Language() As String
        Get
            Return DirectCast(Me.Properties(languageElement), String)
        End Get
        Set(ByVal Value As String)
            Me.Properties(languageElement) = Value
        End Set
    End Property
    Public Property CopyRight() As String
        Get
            Return DirectCast(Me.Properties(copyRightElement), String)
        End Get
        Set(ByVal Value As String)
            Me.Properties(copyRightElement) = Value
        End Set
    End Property
    ''' <summary>
    ''' AuthorName and ManagingEditor share one stored value.
    ''' </summary>
    Public Overrides Property AuthorName() As String
        Get
            Return Me.ManagingEditor
        End Get
        Set(ByVal Value As String)
            Me.ManagingEditor = Value
        End Set
    End Property
    Public Property ManagingEditor() As String
        Get
            Return DirectCast(Me.Properties(managingEditorElement), String)
        End Get
        Set(ByVal Value As String)
            Me.Properties(managingEditorElement) = Value
        End Set
    End Property
    Public Property WebMaster() As String
        Get
            Return DirectCast(Me.Properties(webMasterElement), String)
        End Get
        Set(ByVal Value As String)
            Me.Properties(webMasterElement) = Value
        End Set
    End Property
    Public Overrides Property PublishDate() As DateTime
        Get
            Return DirectCast(Me.Properties(pubDateElement), DateTime)
        End Get
        Set(ByVal Value As DateTime)
            Me.Properties(pubDateElement) = Value
        End Set
    End Property
    Public Property LastBuildDate() As DateTime
        Get
            Return DirectCast(Me.Properties(lastBuildDateElement), DateTime)
        End Get
        Set(ByVal Value As DateTime)
            Me.Properties(lastBuildDateElement) = Value
        End Set
    End Property
    Public ReadOnly Property Categories() As List(Of Category)
        Get
            Return DirectCast(Me.Properties("category"), List(Of Category))
        End Get
    End Property
    Public Property Generator() As String
        Get
            Return DirectCast(Me.Properties(generatorElement), String)
        End Get
        Set(ByVal Value As String)
            Me.Properties(generatorElement) = Value
        End Set
    End Property
    Public Property Docs() As String
        Get
            Return DirectCast(Me.Properties(docsElement), String)
        End Get
        Set(ByVal Value As String)
            Me.Properties(docsElement) = Value
        End Set
    End Property
    Public Property Cloud() As Cloud
        Get
            Return DirectCast(Me.Properties("cloud"), Cloud)
        End Get
        Set(ByVal Value As Cloud)
            Me.Properties("cloud") = Value
        End Set
    End Property
    Public Property TTL() As Int32
        Get
            Return DirectCast(Me.Properties(ttlElement), Int32)
        End Get
        Set(ByVal Value As Int32)
            Me.Properties(ttlElement) = Value
        End Set
    End Property
    Public Property Image() As Image
        Get
            Return DirectCast(Me.Properties("image"), Image)
        End Get
        Set(ByVal Value As Image)
            Me.Properties("image") = Value
        End Set
    End Property
    Public Property Rating() As String
        Get
            Return DirectCast(Me.Properties(ratingElement), String)
        End Get
        Set(ByVal Value As String)
            Me.Properties(ratingElement) = Value
        End Set
    End Property
    Public Property TextInput() As TextInput
        Get
            Return DirectCast(Me.Properties("textInput"), TextInput)
        End Get
        Set(ByVal Value As TextInput)
            Me.Properties("textInput") = Value
        End Set
    End Property
    Public Property SkipHours() As SkipHours
        Get
            Return DirectCast(Me.Properties("skipHours"), SkipHours)
        End Get
        Set(ByVal Value As SkipHours)
            Me.Properties("skipHours") = Value
        End Set
    End Property
    Public Property SkipDays() As SkipDays
        Get
            Return DirectCast(Me.Properties("skipDays"), SkipDays)
        End Get
        Set(ByVal Value As SkipDays)
            Me.Properties("skipDays") = Value
        End Set
    End Property
#End Region

#Region "Public Function"
    Public Overrides Sub Load(ByVal url As String)
        Dim reader As XmlReader = Nothing
        Dim client As New WebClient
        Dim format As FeedFormat
        Dim urlStream As Stream = Nothing
        Try
            urlStream = client.OpenRead(url)
            reader = XmlReader.Create(urlStream)

            ' Load(reader) continues from wherever the format check leaves the reader.
            format = Feed.GetFeedFormat(reader)

            ' Any format other than RSS throws before comments load or URL is set.
            If format = FeedFormat.RSS Then
                Me.Load(reader)
            Else
                Throw New Exception("Unrecognized feed format")
            End If
        Finally
            ' The reader is closed before the stream it reads from.
            If reader IsNot Nothing Then reader.Close()
            If urlStream IsNot Nothing Then urlStream.Close()
        End Try

        ' These steps run only after a successful parse, because an exception from the Try block
        ' skips them.
        Me.LoadComments()
        Me.URL = url
    End Sub
    Public Overrides Sub Load(ByVal xml As System.Xml.XmlReader)
        Me.Load(xml, Date.MinValue)
    End Sub
    Public Overrides Sub Load(ByVal xml As System.Xml.XmlReader, ByVal SubscriptionDate As Date)
        Dim category As Category
        Dim cloud As Cloud
        Dim entry As RssFeedEntry

        ' Each case must leave the reader past what it handled, or the loop never ends.
        ' ReadElementContentAs* and Skip move past the whole element. Read steps into children, so
        ' channel fields nested under rss and channel still reach this Select.
        While True
            If xml.NodeType = System.Xml.XmlNodeType.Element Then
                Select Case xml.Name
                    Case rssElement
                        Me.Version = xml.GetAttribute(versionAttribute)
                        xml.Read()
                    Case channelElement
                        xml.Read()
                    Case titleElement
                        Me.Title = xml.ReadElementContentAsString
                    Case descriptionElement
                        Me.Description = xml.ReadElementContentAsString
                    Case linkElement
                        Me.URL = xml.ReadElementContentAsString
                    Case languageElement
                        Me.Language = xml.ReadElementContentAsString
                    Case copyRightElement
                        Me.CopyRight = xml.ReadElementContentAsString
                    Case managingEditorElement
                        Me.ManagingEditor = xml.ReadElementContentAsString
                    Case webMasterElement
                        Me.WebMaster = xml.ReadElementContentAsString
                    Case pubDateElement
                        Me.PublishDate = Feed.ParseDate(xml.ReadElementContentAsString)
                    Case lastBuildDateElement
                        Me.LastBuildDate = Feed.ParseDate(xml.ReadElementContentAsString)
                    Case "category"
                        category = New Category
                        category.Load(xml)
                        ' Categories are appended to the existing list, so loading twice into one
                        ' instance keeps the earlier categories.
                        Me.Categories.Add(category)
                    Case generatorElement
                        Me.Generator = xml.ReadElementContentAsString
                    Case docsElement
                        Me.Docs = xml.ReadElementContentAsString
                    Case "cloud"
                        cloud = New Cloud
                        Me.Cloud = cloud
                        Me.Cloud.Load(xml)
                    Case ttlElement
                        Me.TTL = xml.ReadElementContentAsInt
                    Case "image"
                        Me.Image = New Image
                        Me.Image.Load(xml)
                    Case ratingElement
                        Me.Rating = xml.ReadElementContentAsString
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
                        entry = Me.CreateEntry
                        entry.Load(xml)
                        ' Items published before SubscriptionDate are dropped. The Date.MinValue
                        ' passed by the one-argument overload keeps every item.
                        If entry.PubDate >= SubscriptionDate Then Me.AddEntry(entry, True)
                    Case Else
                        ' Skip passes over the unknown element's whole subtree, so a nested child
                        ' named like a channel field is not taken as one.
                        xml.Skip()
                End Select
            ElseIf xml.NodeType = System.Xml.XmlNodeType.EndElement And xml.Name = rssElement Then
                Exit While
            Else
                If Not xml.Read() Then Exit While
            End If
        End While
    End Sub
    Public Overrides Sub Save(ByVal url As String)
        Dim writer As XmlWriter = Nothing
        Dim client As New WebClient
        Dim urlStream As Stream = Nothing
        Try
            urlStream = client.OpenWrite(url)
            ' The writer is closed first in Finally so that its buffered output is flushed into
            ' the stream before the stream is closed.
            writer = XmlWriter.Create(urlStream)
            Me.Save(writer)
        Catch ex As Exception
            Throw ex
        Finally
            If writer IsNot Nothing Then writer.Close()
            If urlStream IsNot Nothing Then urlStream.Close()
        End Try

    End Sub
    Public Overrides Sub Save(ByVal xml As XmlWriter)
        ' DateTimeFormat.RFC1123Pattern is culture-independent. The ddd and MMM parts still take
        ' day and month names from the culture, and en-US gives the English abbreviations RSS
        ' expects.
        Dim cultureInfo As New CultureInfo("en-US", False)
        Dim dateFormatInfo As DateTimeFormatInfo
        dateFormatInfo = cultureInfo.DateTimeFormat
        xml.WriteStartElement(rssElement)
        xml.WriteAttributeString(versionAttribute, Me.Version)
        xml.WriteStartElement(channelElement)
        ' title, link and description are written even when empty. Every other channel element is
        ' written only when set.
        xml.WriteElementString(titleElement, Me.Title)
        ' The link element is written from ContentURL.
        xml.WriteElementString(linkElement, Me.ContentURL)
        xml.WriteElementString(descriptionElement, Me.Description)

        If Me.Language <> String.Empty Then
            xml.WriteElementString(languageElement, Me.Language)
        End If

        If Me.CopyRight <> String.Empty Then
            xml.WriteElementString(copyRightElement, Me.CopyRight)
        End If

        If Me.ManagingEditor <> String.Empty Then
            xml.WriteElementString(managingEditorElement, Me.ManagingEditor)
        End If

        If Me.WebMaster <> String.Empty Then
            xml.WriteElementString(webMasterElement, Me.WebMaster)
        End If

        If Me.PublishDate <> Date.MinValue Then
            ' The pattern stamps a literal "GMT" onto the formatted value as it stands.
            xml.WriteElementString(pubDateElement, Me.PublishDate.ToString(dateFormatInfo.RFC1123Pattern))
        End If

        If Me.LastBuildDate <> Date.MinValue Then
            xml.WriteElementString(lastBuildDateElement, Me.LastBuildDate.ToString(dateFormatInfo.RFC1123Pattern))
        End If

        ' Channel elements are written in a fixed order, with all items after them.
        For Each category As Category In Me.Categories
            category.Save(xml)
        Next

        If Me.Generator <> String.Empty Then
            xml.WriteElementString(generatorElement, Me.Generator)
        End If

        If Me.Docs <> String.Empty Then
            xml.WriteElementString(docsElement, Me.Docs)
        End If

        If Not Me.Cloud Is Nothing Then
            Me.Cloud.Save(xml)
        End If

        If Me.TTL <> -1 Then
            xml.WriteElementString(ttlElement, Me.TTL.ToString)
        End If

        If Not Me.Image Is Nothing Then
            Me.Image.Save(xml)
        End If

        If Me.Rating <> String.Empty Then
            xml.WriteElementString(ratingElement, Me.Rating)
        End If

        If Not Me.TextInput Is Nothing Then
            Me.TextInput.Save(xml)
        End If

        If Not Me.SkipHours Is Nothing Then
            Me.SkipHours.Save(xml)
        End If

        If Not Me.SkipDays Is Nothing Then
            Me.SkipDays.Save(xml)
        End If

        Dim entry As RssFeedEntry
        ' Items must follow every channel field, because the next two WriteEndElement calls close
        ' channel and then rss.
        For Each entry In Me.Entries
            entry.Save(xml)
        Next

        'channel
        xml.WriteEndElement()
        'rss
        xml.WriteEndElement()
    End Sub
#End Region
End Class

End Namespace

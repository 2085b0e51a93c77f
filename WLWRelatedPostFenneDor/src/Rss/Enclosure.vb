' Maps an RSS enclosure element, a media file described by url, length and type attributes, to and
' from properties. Load reads the attributes of the element the reader is on and then steps past
' it, using the same walk as Cloud. Save writes all three attributes back.
Imports System.Xml
Imports System.Xml.Serialization

Namespace Rss
  <Serializable()> _
  Public Class Enclosure
    Friend Const enclosureElement As String = "enclosure"
    Protected Const urlAttribute As String = "url"
    Protected Const lengthAttribute As String = "length"
    Protected Const typeAttribute As String = "type"

    Private urlValue As String
    Private lengthValue As Long
    Private typeValue As String

    Public Property Url() As String
      Get
        Return urlValue
      End Get
      Set(ByVal value As String)
        urlValue = value
      End Set
    End Property
    Public Property Length() As Long
      Get
        Return lengthValue
      End Get
      Set(ByVal value As Long)
        lengthValue = value
      End Set
    End Property
    Public Property Type() As String
      Get
        Return typeValue
      End Get
      Set(ByVal value As String)
        typeValue = value
      End Set
    End Property

    Friend Sub Load(ByVal xml As XmlReader)
      ' The reader must be on the enclosure start tag; this positions it on the first attribute.
      xml.MoveToAttribute(0)
      Do While True
        If xml.NodeType = XmlNodeType.Attribute Then
          Select Case xml.Name
            Case urlAttribute
              Url = xml.Value
            Case lengthAttribute
              ' Length is a Long, so media files above 2 GB load too.
              Length = Convert.ToInt64(xml.Value)
            Case typeAttribute
              Type = xml.Value
            Case Else
              ' Other attributes are passed over by MoveToNextAttribute, as Cloud does.
          End Select
        End If
        If Not xml.MoveToNextAttribute() Then Exit Do
      Loop
      ' Back on the element before Read, so the reader leaves the enclosure and its caller
      ' continues with the next sibling.
      xml.MoveToElement()
      xml.Read()
    End Sub
    Friend Sub Save(ByVal xml As XmlWriter)
      xml.WriteStartElement(enclosureElement)

      xml.WriteAttributeString(urlAttribute, Url)
      ' An unset Length is written as length="0".
      xml.WriteAttributeString(lengthAttribute, Length.ToString())
      xml.WriteAttributeString(typeAttribute, Type)

      xml.WriteEndElement()
    End Sub
  End Class
End Namespace

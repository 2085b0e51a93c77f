' Maps an RSS image element, whose url, title, link, width and height are child elements, to and
' from properties. Load starts on the image start tag and consumes children until the image end
' tag. Save writes all five children back.
Imports System.Xml
Imports System.Xml.Serialization

Namespace Rss
  <Serializable()> _
  Public Class Image
    Friend Const imageElement As String = "image"

    Protected Const urlElement As String = "url"
    Protected Const titleElement As String = "title"
    Protected Const linkElement As String = "link"
    Protected Const widthElement As String = "width"
    Protected Const heightElement As String = "height"

    Private urlValue, titleValue, linkValue As String

    ''' <summary>
    ''' Width and Height stay 0 when their elements are missing.
    ''' </summary>
    Private widthValue, heightValue As Integer

    Public Property Url() As String
      Get
        Return urlValue
      End Get
      Set(ByVal value As String)
        urlValue = value
      End Set
    End Property
    Public Property Title() As String
      Get
        Return titleValue
      End Get
      Set(ByVal value As String)
        titleValue = value
      End Set
    End Property
    Public Property Link() As String
      Get
        Return linkValue
      End Get
      Set(ByVal value As String)
        linkValue = value
      End Set
    End Property
    Public Property Width() As Integer
      Get
        Return widthValue
      End Get
      Set(ByVal value As Integer)
        widthValue = value
      End Set
    End Property
    Public Property Height() As Integer
      Get
        Return heightValue
      End Get
      Set(ByVal value As Integer)
        heightValue = value
      End Set
    End Property

    Friend Sub Load(ByVal xml As XmlReader)
      ' Each child branch leaves the reader on the next node, so the loop examines that node again
      ' without a Read. Only nodes that match no branch fall through to Read.
      Do While True
        If xml.NodeType = XmlNodeType.Element Then
          Select Case xml.Name
            Case imageElement
              ' An empty image element has no end tag, so the loop stops past it instead of
              ' waiting for one.
              If xml.IsEmptyElement Then
                xml.Read()
                Exit Do
              Else
                xml.Read()
              End If
            Case titleElement
              Title = xml.ReadElementContentAsString()
            Case urlElement
              Url = xml.ReadElementContentAsString()
            Case linkElement
              Link = xml.ReadElementContentAsString()
            Case widthElement
              ' ReadElementContentAsInt throws when the text is not an integer, for example
              ' "wide".
              Width = xml.ReadElementContentAsInt()
            Case heightElement
              Height = xml.ReadElementContentAsInt()
            Case Else
              ' Unknown children are skipped together with their whole subtree.
              xml.Skip()
          End Select
        ElseIf xml.NodeType = XmlNodeType.EndElement And xml.Name = imageElement Then
          ' The loop stops on the image end tag without reading it, which leaves the caller to
          ' move past it.
          Exit Do
        ElseIf Not xml.Read() Then
          Exit Do
        End If
      Loop
    End Sub
    Friend Sub Save(ByVal xml As XmlWriter)
      xml.WriteStartElement(imageElement)

      xml.WriteElementString(urlElement, Url)
      xml.WriteElementString(titleElement, Title)
      xml.WriteElementString(linkElement, Link)
      ' Unset sizes are written as "0".
      xml.WriteElementString(widthElement, Width.ToString())
      xml.WriteElementString(heightElement, Height.ToString())

      xml.WriteEndElement()
    End Sub
  End Class
End Namespace

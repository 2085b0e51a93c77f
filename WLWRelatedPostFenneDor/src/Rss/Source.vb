Imports System.Xml
Imports System.Xml.Serialization

Namespace Rss
  <Serializable()> _
  Public Class Source
    Friend Const sourceElement As String = "source"

    Protected Const urlElement As String = "url"

    Private urlValue As String
    Private valueValue As String

    Public Property Url() As String
      Get
        Return urlValue
      End Get
      Set(ByVal value As String)
        urlValue = value
      End Set
    End Property
    Public Property Value() As String
      Get
        Return valueValue
      End Get
      Set(ByVal value As String)
        valueValue = value
      End Set
    End Property

    ''' <summary>
    ''' Reads the url attribute of the source element, then its text until its end tag, or stops
    ''' past an empty source element.
    ''' </summary>
    Friend Sub Load(ByVal xml As XmlReader)
      Do
        If xml.NodeType = XmlNodeType.Element And xml.Name = sourceElement Then
          Url = xml.GetAttribute(urlElement)
          ' An empty element has no end tag: stop past it.
          Dim isEmpty As Boolean = xml.IsEmptyElement
          xml.Read()
          If isEmpty Then Exit Do
        ElseIf xml.NodeType = XmlNodeType.Text Then
          Value = xml.Value
          xml.Read()
        ElseIf xml.NodeType = XmlNodeType.EndElement And xml.Name = sourceElement Then
          Exit Do
        Else
          xml.Read()
        End If
      Loop
    End Sub
    Friend Sub Save(ByVal xml As XmlWriter)
      xml.WriteStartElement(sourceElement)
      ' The url attribute is optional, but the text is always written.
      If Url <> String.Empty Then xml.WriteAttributeString(urlElement, Url)
      xml.WriteString(Value)
      xml.WriteEndElement()
    End Sub
  End Class
End Namespace

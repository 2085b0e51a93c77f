Imports System.Xml
Imports System.Xml.Serialization

Namespace Rss
  <Serializable()> _
  Public Class Guid
    Friend Const guidElement As String = "guid"
    Protected Const isPermaLinkAttribute As String = "isPermaLink"

    ''' <summary>
    ''' Defaults to True, so a guid without isPermaLink counts as a permalink.
    ''' </summary>
    Private isPermaLinkValue As Boolean = True
    Private guidValue As String

    Public Property IsPermaLink() As Boolean
      Get
        Return isPermaLinkValue
      End Get
      Set(ByVal value As Boolean)
        isPermaLinkValue = value
      End Set
    End Property
    Public Property Value() As String
      Get
        Return guidValue
      End Get
      Set(ByVal value As String)
        guidValue = value
      End Set
    End Property

    ''' <summary>
    ''' Reads isPermaLink from the guid element, then its text until its end tag, or stops past an
    ''' empty guid element. Convert.ToBoolean accepts "true" or "false" in any case and throws on
    ''' anything else.
    ''' </summary>
    Friend Sub Load(ByVal xml As XmlReader)
      Do While True
        If xml.NodeType = XmlNodeType.Element And xml.Name = guidElement Then
          If xml.GetAttribute(isPermaLinkAttribute) IsNot Nothing Then IsPermaLink = Convert.ToBoolean(xml.GetAttribute(isPermaLinkAttribute))
          ' An empty element has no end tag: stop past it.
          Dim isEmpty As Boolean = xml.IsEmptyElement
          xml.Read()
          If isEmpty Then Exit Do
        ElseIf xml.NodeType = XmlNodeType.Text Then
          Value = xml.Value
          xml.Read()
        ElseIf xml.NodeType = XmlNodeType.EndElement And xml.Name = guidElement Then
          Exit Do
        Else
          xml.Read()
        End If
      Loop
    End Sub
    Friend Sub Save(ByVal xml As XmlWriter)
      xml.WriteStartElement(guidElement)

      ' The attribute is written only when False, as "False". True is the default and is left out.
      If Not IsPermaLink Then xml.WriteAttributeString(isPermaLinkAttribute, IsPermaLink.ToString())
      xml.WriteString(Value)

      xml.WriteEndElement()
    End Sub
  End Class
End Namespace

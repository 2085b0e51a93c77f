Imports System.Xml
Imports System.Xml.Serialization

Namespace Rss
  <Serializable()> _
  Public Class Category
    Friend Const categoryElement As String = "category"
    Protected Const domainAttribute As String = "domain"

    Private domainValue, hierarchicValue As String

    Public Property Domain() As String
      Get
        Return domainValue
      End Get
      Set(ByVal value As String)
        domainValue = value
      End Set
    End Property
    Public Property Value() As String
      Get
        Return hierarchicValue
      End Get
      Set(ByVal value As String)
        hierarchicValue = value
      End Set
    End Property

    ''' <summary>
    ''' Reads the text of one category, and its domain from the category element. Reading stops past
    ''' an empty category, or at the first end tag, which is the category's own because it holds
    ''' only text.
    ''' </summary>
    Friend Sub Load(ByVal xml As XmlReader)
      Do While True
        If xml.NodeType = XmlNodeType.Element And xml.Name = categoryElement Then
          Domain = xml.GetAttribute(domainAttribute)
          ' An empty element has no end tag: stop past it.
          Dim isEmpty As Boolean = xml.IsEmptyElement
          xml.Read()
          If isEmpty Then Exit Do
        ElseIf xml.NodeType = XmlNodeType.Text Then
          Value = xml.Value
          xml.Read()
        ElseIf xml.NodeType = XmlNodeType.EndElement Then
          Exit Do
        Else
          xml.Read()
        End If
      Loop
    End Sub
    Friend Sub Save(ByVal xml As XmlWriter)
      xml.WriteStartElement(categoryElement)

      ' Domain is optional, but the value is always written as text.
      If Domain <> String.Empty Then xml.WriteAttributeString(domainAttribute, Domain)
      xml.WriteString(Value)

      xml.WriteEndElement()
    End Sub
  End Class
End Namespace

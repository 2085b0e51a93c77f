Imports System.Xml
Imports System.Xml.Serialization

Namespace Rdf
  ''' <summary>
  ''' A textInput block. Load reads it from XML and Save writes it back.
  ''' </summary>
  <Serializable()> _
  Public Class TextInput
    Friend Const textInputElement As String = "textInput"

    Protected Const titleElement As String = "title"
    Protected Const linkElement As String = "link"
    Protected Const descriptionElement As String = "description"
    Protected Const nameElement As String = "name"

    Private titleValue, descriptionValue, nameValue, linkValue As String

    Public Property Title() As String
      Get
        Return titleValue
      End Get
      Set(ByVal value As String)
        titleValue = value
      End Set
    End Property
    Public Property Description() As String
      Get
        Return descriptionValue
      End Get
      Set(ByVal value As String)
        descriptionValue = value
      End Set
    End Property
    Public Property Name() As String
      Get
        Return nameValue
      End Get
      Set(ByVal value As String)
        nameValue = value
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

    ''' <summary>
    ''' Reads one textInput block. Both "textInput" and "textinput" open and close it.
    ''' ReadElementContentAsString already moves past each child's end tag, so only the other
    ''' branches call Read. Reading stops at the closing tag, past an empty element, or at end of
    ''' input.
    ''' </summary>
    Friend Sub Load(ByVal xml As XmlReader)
      Do While True
        If xml.NodeType = XmlNodeType.Element Then
          Select Case xml.Name
            Case textInputElement, "textinput"
              ' An empty element has no end tag: stop past it, as Image does.
              Dim isEmpty As Boolean = xml.IsEmptyElement
              xml.Read()
              If isEmpty Then Exit Do

            Case titleElement
              Title = xml.ReadElementContentAsString()
            Case descriptionElement
              Description = xml.ReadElementContentAsString()
            Case linkElement
              Link = xml.ReadElementContentAsString()
            Case nameElement
              Name = xml.ReadElementContentAsString()

            Case Else
              xml.Skip()
          End Select
        ElseIf xml.NodeType = XmlNodeType.EndElement And _
        (xml.Name = textInputElement Or xml.Name = "textinput") Then
          Exit Do
        ElseIf Not xml.Read() Then
          Exit Do
        End If
      Loop
    End Sub
    Friend Sub Save(ByVal xml As XmlWriter)
      xml.WriteStartElement(textInputElement)

      ' Link goes out twice, as rdf:about and as a link child. No namespace is passed here, so the
      ' rdf prefix must already be declared on an enclosing element.
      If Link <> String.Empty Then xml.WriteAttributeString("rdf", "about", Nothing, Link)

      ' In Visual Basic a Nothing string compares equal to String.Empty, so unset fields are left
      ' out rather than written empty.
      If Title <> String.Empty Then xml.WriteElementString(titleElement, Title)
      If Description <> String.Empty Then xml.WriteElementString(descriptionElement, Description)
      If Name <> String.Empty Then xml.WriteElementString(nameElement, Name)
      If Link <> String.Empty Then xml.WriteElementString(linkElement, Link)

      xml.WriteEndElement()
    End Sub
  End Class
End Namespace

' Reads and writes an RSS textInput element that holds a title, description, name and link. Load
' pulls these values from an XmlReader into the four properties, and Save writes them back out as
' child elements. Both methods use the element-name constants declared here, so a file written by
' Save can be read again by Load.
Namespace Rss
<Serializable()> Public Class TextInput
    ''' <summary>
    ''' Friend rather than Protected so code outside this class can recognise the element before
    ''' handing the reader to Load.
    ''' </summary>
    Friend Const textInputElement As String = "textInput"
    Protected Const titleElement As String = "title"
    Protected Const linkElement As String = "link"
    Protected Const descriptionElement As String = "description"
    Protected Const nameElement As String = "name"
    Private titleValue As String
    Private descriptionValue As String
    Private nameValue As String
    Private linkValue As String

    Public Property Title() As String
        Get
            Return titleValue
        End Get
        Set(ByVal Value As String)
            titleValue = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return descriptionValue
        End Get
        Set(ByVal Value As String)
            descriptionValue = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return nameValue
        End Get
        Set(ByVal Value As String)
            nameValue = Value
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
    
    ''' <summary>
    ''' Reads from the reader's current position until it reaches the closing textInput tag or the
    ''' end of input. Child values that are missing keep whatever they held before.
    ''' </summary>
    Friend Sub Load(ByVal xml As Xml.XmlReader)
        Do

            If xml.NodeType = System.Xml.XmlNodeType.Element Then
                Select Case xml.Name

                    ' The opening tag has no value of its own, so the reader just moves on into
                    ' its children.
                    Case textInputElement
                        xml.Read()

                    ' ReadElementContentAsString moves the reader past the end tag, so the loop is
                    ' already on the next sibling.
                    Case titleElement
                        Title = xml.ReadElementContentAsString()

                    Case descriptionElement
                        Description = xml.ReadElementContentAsString()

                    Case linkElement
                        Link = xml.ReadElementContentAsString()

                    Case nameElement
                        Name = xml.ReadElementContentAsString()

                    ' Skip moves past an unknown element along with all of its children, so nested
                    ' elements cannot be mistaken for title or link.
                    Case Else
                        xml.Skip()
                End Select
            ElseIf xml.NodeType = System.Xml.XmlNodeType.EndElement And xml.Name = textInputElement Then
                ' Stops on the closing tag without reading past it, leaving the reader on that end
                ' element for the caller.
                Exit Do
            ElseIf Not xml.Read() Then
                ' Read returned False, so the input ended before the closing tag was found.
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Writes one textInput element with the four values as its child elements.
    ''' </summary>
    Friend Sub Save(ByVal xml As Xml.XmlWriter)
        xml.WriteStartElement(textInputElement)
        xml.WriteElementString(titleElement, Title)
        xml.WriteElementString(descriptionElement, Description)
        xml.WriteElementString(nameElement, Name)
        xml.WriteElementString(linkElement, Link)
        xml.WriteEndElement()
    End Sub

End Class
End Namespace

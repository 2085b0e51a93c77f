' Maps an RSS cloud element, whose data sits entirely in attributes, to and from five properties.
' Load walks the attributes of the element the reader is on and then moves past it. Save writes
' the element back with all five attributes present. Both are Friend, so the feed-level readers
' and writers in this assembly drive them.
Imports System.Xml
Imports System.Xml.Serialization

Namespace Rss
  <Serializable()> _
  Public Class Cloud
    Friend Const cloudElement As String = "cloud"

    Protected Const domainAttribute As String = "domain"
    Protected Const portAttribute As String = "port"
    Protected Const pathAttribute As String = "path"
    Protected Const registerProcedureAttribute As String = "registerProcedure"
    Protected Const protocolAttribute As String = "protocol"

    Private domainValue As String
    ''' <summary>
    ''' Stays 0 when the port attribute is absent, and Save then writes port="0".
    ''' </summary>
    Private portValue As Integer
    Private pathValue As String
    Private registerProcedureValue As String
    Private protocolValue As String

    Public Property Domain() As String
      Get
        Return domainValue
      End Get
      Set(ByVal value As String)
        domainValue = value
      End Set
    End Property
    Public Property Port() As Integer
      Get
        Return portValue
      End Get
      Set(ByVal value As Integer)
        portValue = value
      End Set
    End Property
    Public Property Path() As String
      Get
        Return pathValue
      End Get
      Set(ByVal value As String)
        pathValue = value
      End Set
    End Property
    Public Property RegisterProcedure() As String
      Get
        Return registerProcedureValue
      End Get
      Set(ByVal value As String)
        registerProcedureValue = value
      End Set
    End Property
    Public Property Protocol() As String
      Get
        Return protocolValue
      End Get
      Set(ByVal value As String)
        protocolValue = value
      End Set
    End Property

    Friend Sub Load(ByVal xml As XmlReader)
      ' Load expects the reader on the cloud start tag; this moves it to the first attribute so
      ' the loop can walk the attributes in document order.
      xml.MoveToAttribute(0)
      Do While True
        If xml.NodeType = XmlNodeType.Attribute Then
          Select Case xml.Name
            Case domainAttribute
              Domain = xml.Value
            Case portAttribute
              ' Convert.ToInt32 throws a FormatException on a port that is not a number, such as
              ' "abc".
              Port = Convert.ToInt32(xml.Value)
            Case pathAttribute
              Path = xml.Value
            Case registerProcedureAttribute
              RegisterProcedure = xml.Value
            Case protocolAttribute
              Protocol = xml.Value
          End Select
        End If
        ' Attributes not named in the Select fall through it and are passed over here; the loop
        ' ends after the last attribute.
        If Not xml.MoveToNextAttribute() Then Exit Do
      Loop
      ' Returns to the element node first, so that Read leaves the cloud element and the caller's
      ' loop resumes on the node after it.
      xml.MoveToElement()
      xml.Read()
    End Sub
    Friend Sub Save(ByVal xml As XmlWriter)
      xml.WriteStartElement(cloudElement)

      xml.WriteAttributeString(domainAttribute, Domain)
      xml.WriteAttributeString(portAttribute, Port.ToString())
      xml.WriteAttributeString(pathAttribute, Path)
      xml.WriteAttributeString(registerProcedureAttribute, RegisterProcedure)
      xml.WriteAttributeString(protocolAttribute, Protocol)

      xml.WriteEndElement()
    End Sub
  End Class
End Namespace

' Holds the hours of an RSS skipHours element as a list of integers, which are loaded from and
' saved back to XML.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Collections.Generic

Namespace Rss
  <Serializable()> _
  Public Class SkipHours
    Inherits List(Of Integer)

    Friend Const skipHoursElement As String = "skipHours"

    Protected Const hourElement As String = "hour"

    Friend Sub Load(ByVal xml As XmlReader)
      ' Steps off the skipHours start tag onto its children.
      xml.Read()
      Do While True
        If xml.NodeType = XmlNodeType.Element Then
          Select Case xml.Name
            Case hourElement
              ' Each hour element is parsed as an integer and appended, with duplicates and order
              ' kept as read.
              Add(xml.ReadElementContentAsInt())
            Case Else
              xml.Skip()
          End Select
        ElseIf xml.NodeType = XmlNodeType.EndElement And xml.Name = skipHoursElement Then
          ' Stops on the end tag without reading it.
          Exit Do
        ElseIf Not xml.Read() Then
          Exit Do
        End If
      Loop
    End Sub
    Friend Sub Save(ByVal xml As XmlWriter)
      With Me
        xml.WriteStartElement(skipHoursElement)
        For Each Item As Integer In Me
          xml.WriteElementString(hourElement, Item.ToString())
        Next
        xml.WriteEndElement()
      End With
    End Sub
  End Class
End Namespace

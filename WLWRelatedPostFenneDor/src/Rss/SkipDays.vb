Imports System.Xml
Imports System.Xml.Serialization
Imports System.Collections.Generic

Namespace Rss
  ''' <summary>
  ''' A List of DayOfWeek, so repeated day elements are all kept, in document order, and Save writes
  ''' them back in that order.
  ''' </summary>
  <Serializable()> _
  Public Class SkipDays
    Inherits List(Of DayOfWeek)

    Friend Const skipDaysElement As String = "skipDays"

    Protected Const dayElement As String = "day"

    ''' <summary>
    ''' Expects the reader on the skipDays start tag, which the first Read steps into. Reading stops
    ''' on the skipDays end tag and leaves it for the caller.
    ''' </summary>
    Friend Sub Load(ByVal xml As XmlReader)
      xml.Read()
      Do While True
        If xml.NodeType = XmlNodeType.Element Then
          Select Case xml.Name
            Case dayElement
              ' ReadElementContentAsString moves past the day end tag, so no extra Read is needed.
              ' Text such as "monday" is added as Saturday.
              Add(DayFromString(xml.ReadElementContentAsString()))
            Case Else
              ' Skip passes over an unknown element together with all of its children.
              xml.Skip()
          End Select
        ElseIf xml.NodeType = XmlNodeType.EndElement And xml.Name = skipDaysElement Then
          Exit Do
        Else
          xml.Read()
        End If
      Loop
    End Sub

#Region "logic"
    ''' <summary>
    ''' Matches the English day names exactly and case-sensitively. Any other text, including an
    ''' empty string, becomes Saturday.
    ''' </summary>
    Public Shared Function DayFromString(ByVal day As String) As DayOfWeek
      Select Case day
        Case "Sunday" : Return DayOfWeek.Sunday
        Case "Monday" : Return DayOfWeek.Monday
        Case "Tuesday" : Return DayOfWeek.Tuesday
        Case "Wednesday" : Return DayOfWeek.Wednesday
        Case "Thursday" : Return DayOfWeek.Thursday
        Case "Friday" : Return DayOfWeek.Friday
        Case "Saturday" : Return DayOfWeek.Saturday
        Case Else : Return DayOfWeek.Saturday
      End Select
    End Function
#End Region

    ''' <summary>
    ''' An empty list still writes a skipDays element, with no day children.
    ''' </summary>
    Friend Sub Save(ByVal xml As XmlWriter)
      With Me
        xml.WriteStartElement(skipDaysElement)
        For Each Item As DayOfWeek In Me
          ' DayOfWeek.ToString yields the same English names, so saved days read back through
          ' DayFromString.
          xml.WriteElementString(dayElement, Item.ToString())
        Next
        xml.WriteEndElement()
      End With
    End Sub
  End Class
End Namespace

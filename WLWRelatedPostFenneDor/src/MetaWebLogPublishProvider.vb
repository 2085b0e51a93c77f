' Publishes a new blog post or edits an existing one through a MetaWeblog XML-RPC call. The four
' public overrides only choose the isNew flag and forward to PublishInternal. The overload that
' takes a blog URL first splits it into an endpoint and a blog id with ParseMetablogAPIData, then
' calls the overload that takes them explicitly. That overload builds the call with ComposeEntry,
' posts it through CreateHTTPRequest, and turns a fault response or a non-OK status into an
' exception; a successful call returns nothing.
Imports System.Net
Imports System.Text
Imports System.IO
Imports System.Xml

''' <summary>
''' Holds no fields of its own and relies on the base class for building requests, decoding writer
''' output and parsing blog URLs.
''' </summary>
Public Class MetaWebLogPublishProvider
    Inherits PublishProvider

    ''' <summary>
    ''' Edits follow the same path as new posts; the False flag changes only the method name that
    ''' ComposeEntry writes.
    ''' </summary>
    Public Overrides Sub ModifyEntry(ByVal serviceAPIURL As String, ByVal blogId As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String)
        PublishInternal(serviceAPIURL, blogId, userName, userPassword, entryTitle, entryDescription, False)
    End Sub
    Public Overrides Sub ModifyEntry(ByVal blogURL As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String)
        PublishInternal(blogURL, userName, userPassword, entryTitle, entryDescription, False)
    End Sub
    Public Overrides Sub PublishEntry(ByVal serviceAPIURL As String, ByVal blogId As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String)
        PublishInternal(serviceAPIURL, blogId, userName, userPassword, entryTitle, entryDescription, True)
    End Sub
    Public Overrides Sub PublishEntry(ByVal blogURL As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String)
        PublishInternal(blogURL, userName, userPassword, entryTitle, entryDescription, True)
    End Sub

    ''' <summary>
    ''' ParseMetablogAPIData throws ArgumentException before any network traffic when the URL is not
    ''' absolute or has no directory to use as the blog id.
    ''' </summary>
    Friend Overloads Sub PublishInternal(ByVal blogURL As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String, ByVal isNew As Boolean)

        Dim apiData As MetablogAPIData = ParseMetablogAPIData(blogURL)

        PublishInternal(apiData.apiURL, apiData.blogID, userName, userPassword, entryTitle, entryDescription, isNew)
    End Sub
    Friend Overloads Sub PublishInternal(ByVal serviceAPIURL As String, ByVal blogID As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String, ByVal isNew As Boolean)
        Dim httpResponse As HttpWebResponse = Nothing
        Dim httpRequest As HttpWebRequest = Nothing
        Dim content As String
        ' The whole XML-RPC body is built in memory first, so a failure while composing it sends
        ' nothing.
        content = ComposeEntry(blogID, userName, userPassword, entryTitle, entryDescription, isNew)
        httpRequest = CreateHTTPRequest(serviceAPIURL, content)
        ' CreateHTTPRequest has already written and closed the request body, and GetResponse sends
        ' it and waits for the reply. HttpWebRequest throws WebException for error statuses
        ' itself, so the Else branch only sees the non-OK statuses it returns rather than throws.
        httpResponse = httpRequest.GetResponse
        If httpResponse.StatusCode = HttpStatusCode.OK Then
            With New XmlDocument
                ' The body is read completely before the response is closed on the next line;
                ' closing first would leave nothing to read.
                .LoadXml(New StreamReader(httpResponse.GetResponseStream).ReadToEnd)
                httpResponse.Close()

                'See if the response parsed as a post response.  If not, grab the fault struct.
                Dim responseXmlNode As Xml.XmlNode = .SelectSingleNode("/methodResponse/params/param/value")
                ' Only the presence of the value node is checked and its content is never read.
                If IsNothing(responseXmlNode) Then
                    'Grab the error message and throw an exception
                    responseXmlNode = .SelectSingleNode("/methodResponse/fault/value/struct/member[name='faultString']")
                    ' Fallback text for a body that is neither a success response nor a fault with
                    ' a faultString member.
                    Dim message As String = "(unable to parse error message)"
                    If responseXmlNode Is Nothing Then
                        Throw New Exception(message)
                    Else
                        ' Item selects the member's value child, and InnerText flattens any type
                        ' wrapper such as string around the message.
                        Throw New Exception(responseXmlNode.Item("value").InnerText)
                    End If
                End If
            End With
        Else
            ' StatusDescription is the reason phrase the server sent with the status code.
            Throw New Exception(httpResponse.StatusDescription)
        End If
    End Sub


    ''' <summary>
    ''' Writes an XML-RPC methodCall with five params in this order: the id, user name, password, a
    ''' struct holding title and description, and a boolean flag that is always 1.
    ''' </summary>
    Friend Function ComposeEntry(ByVal id As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String, ByVal isNew As Boolean) As String
        Dim memStream As New MemoryStream
        Dim writer As New XmlTextWriter(memStream, Encoding.UTF8)
        Dim xmlDoc As String

        ' No indentation is written, so no whitespace text appears inside the value elements.
        writer.Formatting = Formatting.None

        ' True adds standalone="yes" to the XML declaration.
        writer.WriteStartDocument(True)
        writer.WriteStartElement("methodCall")
        If isNew Then
            writer.WriteElementString("methodName", "metaWeblog.newPost")
        Else
            writer.WriteElementString("methodName", "metaWeblog.editPost")
        End If
        writer.WriteStartElement("params", Nothing)

        writer.WriteStartElement("param", Nothing)
        writer.WriteStartElement("value", Nothing)
        ' For both newPost and editPost this first string is the id the caller passes;
        ' PublishInternal passes the blog id in both cases.
        writer.WriteElementString("string", id)
        writer.WriteEndElement()
        writer.WriteEndElement()

        writer.WriteStartElement("param", Nothing)
        writer.WriteStartElement("value", Nothing)
        writer.WriteElementString("string", userName)
        writer.WriteEndElement()
        writer.WriteEndElement()

        writer.WriteStartElement("param", Nothing)
        writer.WriteStartElement("value", Nothing)
        writer.WriteElementString("string", userPassword)
        writer.WriteEndElement()
        writer.WriteEndElement()

        writer.WriteStartElement("param", Nothing)
        writer.WriteStartElement("value", Nothing)
        writer.WriteStartElement("struct", Nothing)

        writer.WriteStartElement("member", Nothing)
        writer.WriteElementString("name", "title")
        ' The value is written with no type element, which XML-RPC reads as a string; the writer
        ' escapes any markup in the title and the description.
        writer.WriteElementString("value", entryTitle)
        writer.WriteEndElement()

        writer.WriteStartElement("member", Nothing)
        writer.WriteElementString("name", "description")
        writer.WriteElementString("value", entryDescription)
        writer.WriteEndElement()

        writer.WriteEndElement()
        writer.WriteEndElement()
        writer.WriteEndElement()

        writer.WriteStartElement("param", Nothing)
        writer.WriteStartElement("value", Nothing)
        ' The flag is 1 for both new and edited entries; neither the caller nor isNew can change
        ' it.
        writer.WriteElementString("boolean", "1")
        writer.WriteEndElement()
        writer.WriteEndElement()

        ' Closes params and then methodCall.
        writer.WriteEndElement()
        writer.WriteEndElement()

        ' Pushes buffered output into memStream before it is read; without this the returned text
        ' could be cut short.
        writer.Flush()
        xmlDoc = GetStringFromMemStream(memStream)
        ' Closing the writer also closes memStream, so the text must be taken out before this
        ' line.
        writer.Close()
        Return xmlDoc

    End Function

End Class

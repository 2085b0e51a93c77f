' Defines the base type for blog publishing providers and the shared entry points that pick one.
' Callers use the shared PublishEntry overloads, which build a provider through Create and call
' the instance PublishEntry or ModifyEntry that matches whether a blog id is supplied. Derived
' providers reuse the protected helpers. CreateHTTPRequest builds and fills a POST,
' GetStringFromMemStream turns XmlTextWriter output into text, and ParseMetablogAPIData derives an
' endpoint and a blog id from a blog URL, taking the endpoint file name from application settings.
Imports System.Net
Imports System.Text
Imports System.IO
Imports System.Xml

Public MustInherit Class PublishProvider


    ''' <summary>
    ''' Sent as the User-Agent header on every request that CreateHTTPRequest builds.
    ''' </summary>
    Friend Const userAgent As String = "FenneDor"

    ''' <summary>
    ''' Each pair differs only in whether the caller supplies the service address and blog id
    ''' directly, or a blog page URL from which the provider derives both.
    ''' </summary>
    Public MustOverride Sub PublishEntry(ByVal Address As String, ByVal BlogId As String, ByVal UserName As String, ByVal Password As String, ByVal Title As String, ByVal Description As String)
    Public MustOverride Sub ModifyEntry(ByVal Address As String, ByVal BlogId As String, ByVal UserName As String, ByVal Password As String, ByVal Title As String, ByVal Description As String)
    Public MustOverride Sub PublishEntry(ByVal BlogURL As String, ByVal UserName As String, ByVal Password As String, ByVal Title As String, ByVal Description As String)
    Public MustOverride Sub ModifyEntry(ByVal BlogURL As String, ByVal UserName As String, ByVal Password As String, ByVal Title As String, ByVal Description As String)

    ''' <summary>
    ''' Builds a provider for the format and passes the entry to its PublishEntry overload that
    ''' takes an explicit blog id, or to that ModifyEntry overload when isNewEntry is False.
    ''' </summary>
    Public Shared Sub PublishEntry(ByVal format As PublishFormat, ByVal address As String, ByVal blogId As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String, ByVal isNewEntry As Boolean)
        ' A new provider is created for each call, and Create throws before any network work when
        ' the format is not supported.
        Dim provider As PublishProvider = PublishProvider.Create(format)
        If isNewEntry Then
            provider.PublishEntry(address, blogId, userName, userPassword, entryTitle, entryDescription)
        Else
            provider.ModifyEntry(address, blogId, userName, userPassword, entryTitle, entryDescription)
        End If
    End Sub
    Public Shared Sub PublishEntry(ByVal format As PublishFormat, ByVal address As String, ByVal userName As String, ByVal userPassword As String, ByVal entryTitle As String, ByVal entryDescription As String, ByVal isNewEntry As Boolean)
        Dim provider As PublishProvider = PublishProvider.Create(format)
        If isNewEntry Then
            provider.PublishEntry(address, userName, userPassword, entryTitle, entryDescription)
        Else
            provider.ModifyEntry(address, userName, userPassword, entryTitle, entryDescription)
        End If
    End Sub

    ''' <summary>
    ''' Unknown throws with its name as the message, and any unlisted value throws a bare
    ''' Exception. CommunityServerViaMetaWebLogAPI is served by the MetaWeblog provider too.
    ''' </summary>
    Friend Overloads Shared Function Create(ByVal format As PublishFormat) As PublishProvider
        Dim provider As PublishProvider = Nothing

        Select Case format
            Case PublishFormat.Unknown
                Throw New Exception("PublishFormat.Unknown")
            Case PublishFormat.MetaWebLogAPI
                provider = New MetaWebLogPublishProvider()
                Exit Select
            Case PublishFormat.CommunityServerViaMetaWebLogAPI
                provider = New MetaWebLogPublishProvider()
                Exit Select
            Case Else
                Throw New Exception
        End Select

        Return provider
    End Function

    Protected Function CreateHTTPRequest(ByVal address As String, ByVal content As String) As HttpWebRequest
        ' WebRequest.Create returns a WebRequest that is converted to HttpWebRequest on
        ' assignment; an address whose scheme yields another request type fails with an invalid
        ' cast here.
        Dim httpRequest As HttpWebRequest = WebRequest.Create(address)
        Try
            ' Sends the process's current Windows credentials when the server asks for integrated
            ' authentication.
            httpRequest.UseDefaultCredentials = True
            httpRequest.UserAgent = userAgent
            httpRequest.Method = "POST"
            httpRequest.ContentType = "text/xml"
            ' Requests go out as HTTP/1.0.
            httpRequest.ProtocolVersion = New Version(1, 0)
            ' Only deflate-encoded responses are decompressed automatically; gzip is not
            ' requested.
            httpRequest.AutomaticDecompression = DecompressionMethods.Deflate

            ' Getting the request stream starts the request, so every header property must be set
            ' before this point.
            Dim requestStream As Stream = httpRequest.GetRequestStream
            ' GetByteCount equals the length of the array that GetBytes returns, so the whole body
            ' is written. content.Length would fall short for non-ASCII text: for example é is one
            ' character but two UTF-8 bytes.
            requestStream.Write(Encoding.UTF8.GetBytes(content), 0, Encoding.UTF8.GetByteCount(content))
            requestStream.Flush()
            ' Closing the stream completes the body, and the caller then reads the reply with
            ' GetResponse.
            requestStream.Close()
            Return httpRequest
        Catch ex As Exception
            httpRequest.UserAgent = userAgent
            httpRequest.Method = "POST"
            httpRequest.ContentType = "text/xml"
            httpRequest.ProtocolVersion = New Version(1, 0)
            httpRequest.AutomaticDecompression = DecompressionMethods.Deflate

            Dim requestStream As Stream = httpRequest.GetRequestStream
            requestStream.Write(Encoding.UTF8.GetBytes(content), 0, Encoding.UTF8.GetByteCount(content))
            requestStream.Flush()
            requestStream.Close()
            Return httpRequest
        End Try
    End Function

    ''' <summary>
    ''' Decodes everything after the three-byte UTF-8 mark that XmlTextWriter writes first. For
    ''' example, a stream of length 10 gives an upper bound of 6, so 7 bytes are read from offset
    ''' 3, covering bytes 3 to 9. The stream needs the mark, or the array size goes negative.
    ''' </summary>
    Protected Function GetStringFromMemStream(ByVal memStream As MemoryStream) As String
        Dim memBytes(memStream.Length - 4) As Byte
        memStream.Seek(3, SeekOrigin.Begin)
        memStream.Read(memBytes, 0, memBytes.GetLength(0))
        Return System.Text.Encoding.UTF8.GetString(memBytes)
    End Function

    ''' <summary>
    ''' Pairs the XML-RPC endpoint address with the blog id that ComposeEntry writes as the first
    ''' request parameter.
    ''' </summary>
    Protected Class MetablogAPIData
        Public apiURL As String
        Public blogID As String

        Public Sub New(ByVal apiURL As String, ByVal blogID As String)
            Me.apiURL = apiURL
            Me.blogID = blogID
        End Sub
    End Class
    ''' <summary>
    ''' Takes the last directory of the path as the blog id and puts the endpoint file name in its
    ''' place. For the path /blogs/myblog/default.aspx the segments are /, blogs/, myblog/ and
    ''' default.aspx. The extension drops the file, which leaves 3 segments, so myblog/ is cut off
    ''' the end and trimmed to myblog. When the setting is empty, the endpoint path becomes
    ''' /blogs/metablog.aspx.
    ''' </summary>
    Protected Function ParseMetablogAPIData(ByVal blogURL As String) As MetablogAPIData
        Dim apiURL As String = ""
        Dim blogID As String = ""

        If System.Uri.IsWellFormedUriString(blogURL, UriKind.Absolute) Then
            Dim blogURI As New System.Uri(blogURL)
            ' GetLeftPart keeps the scheme, host, port and path, and drops the query and the
            ' fragment.
            apiURL = blogURI.GetLeftPart(UriPartial.Path)
            If blogURI.Segments.GetLength(0) > 1 Then
                Dim segCount As Integer = blogURI.Segments.GetLength(0)
                ' Any extension on the URL is taken to mean that the last segment names a file
                ' rather than the blog directory.
                Dim fileEXT As String = System.IO.Path.GetExtension(blogURL)
                If Not (fileEXT = "") Then
                    apiURL = apiURL.Replace(blogURI.Segments(segCount - 1), "")
                    segCount = segCount - 1
                End If
                ' A root path of only / fails the outer test, and a path holding only a file such
                ' as /default.aspx fails this one. Both throw because no directory is left to
                ' serve as the id.
                If segCount > 1 Then
                    blogID = blogURI.Segments(segCount - 1)
                    ' Cuts by length so that only the end is removed; this works because apiURL
                    ' still ends with the raw segment, trailing slash included, at this point.
                    apiURL = apiURL.Substring(0, apiURL.Length - blogID.Length)
                    blogID = blogID.Trim("/"c)
                    ' An empty setting selects the default file name; otherwise the setting's
                    ' value is appended as it stands, relative to the parent directory.
                    If My.Settings.MetablogAPIEndpoint = "" Then
                        apiURL = apiURL & "metablog.aspx"
                    Else
                        apiURL = apiURL & My.Settings.MetablogAPIEndpoint
                    End If
                    Return New MetablogAPIData(apiURL, blogID)
                Else
                    Throw New ArgumentException("No blog directory was passed, so there is no blog id.", "BlogURL")
                End If
            Else
                Throw New ArgumentException("No blog directory was passed, so there is no blog id.", "BlogURL")
            End If
        Else
            Throw New ArgumentException("The url passed was not a valid URI.", "BlogURL")
        End If
    End Function

End Class

' A stand-in for a blog's metaWeblog XML-RPC server, for trying FenneDor's publishing.
' It keeps posts in memory only and answers metaWeblog.newPost and metaWeblog.editPost.
' Usage: mono BlogServer.exe <port>   (every path on http://127.0.0.1:<port>/ is the endpoint)
Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Security
Imports System.Text
Imports System.Xml

''' <summary>
''' One stored post.
''' </summary>
Public Class Post
    Private idValue As Integer
    Private blogIdValue As String
    Private userValue As String
    Private titleValue As String
    Private bodyValue As String

    Public Property Id() As Integer
        Get
            Return idValue
        End Get
        Set(ByVal value As Integer)
            idValue = value
        End Set
    End Property

    Public Property BlogId() As String
        Get
            Return blogIdValue
        End Get
        Set(ByVal value As String)
            blogIdValue = value
        End Set
    End Property

    Public Property User() As String
        Get
            Return userValue
        End Get
        Set(ByVal value As String)
            userValue = value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return titleValue
        End Get
        Set(ByVal value As String)
            titleValue = value
        End Set
    End Property

    Public Property Body() As String
        Get
            Return bodyValue
        End Get
        Set(ByVal value As String)
            bodyValue = value
        End Set
    End Property
End Class

Module BlogServer

    Private posts As New Dictionary(Of Integer, Post)
    Private nextId As Integer = 1

    Function Main(ByVal args() As String) As Integer
        If args.Length <> 1 Then
            Console.Error.WriteLine("Usage: mono BlogServer.exe <port>")
            Return 1
        End If
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Say("BlogServer listening on http://127.0.0.1:" & args(0) & "/")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim reply As String
            Try
                reply = Answer(context.Request)
            Catch ex As Exception
                reply = Fault(1, ex.Message)
            End Try
            Dim bytes() As Byte = Encoding.UTF8.GetBytes(reply)
            context.Response.ContentType = "text/xml"
            context.Response.ContentLength64 = bytes.Length
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Loop
    End Function

    ''' <summary>
    ''' Parses one methodCall and gives the methodResponse text for it.
    ''' </summary>
    Private Function Answer(ByVal request As HttpListenerRequest) As String
        Dim text As String
        Using reader As New StreamReader(request.InputStream, Encoding.UTF8)
            text = reader.ReadToEnd()
        End Using
        Dim doc As New XmlDocument()
        doc.LoadXml(text)
        Dim methodName As String = doc.SelectSingleNode("/methodCall/methodName").InnerText.Trim()
        Dim values As XmlNodeList = doc.SelectNodes("/methodCall/params/param/value")

        Select Case methodName
            Case "metaWeblog.newPost"
                Dim newPost As New Post()
                newPost.Id = nextId
                nextId += 1
                ' Only the blog id, user name and the struct's title and description are kept. The
                ' password (third value), the publish flag (fifth value) and any other struct
                ' members are ignored, and nothing is authenticated, unlike a metaWeblog server,
                ' which checks the user name and password first.
                newPost.BlogId = values(0).InnerText
                newPost.User = values(1).InnerText
                newPost.Title = Member(values(3), "title")
                newPost.Body = Member(values(3), "description")
                posts.Add(newPost.Id, newPost)
                Show("newPost", newPost)
                Return Success("<string>" & newPost.Id & "</string>")

            Case "metaWeblog.editPost"
                Dim postId As Integer
                ' The password (third value) and publish flag (fifth) are ignored here as in
                ' newPost, unlike a metaWeblog server, which authenticates before editing. The
                ' stored post's blog id is left unchanged.
                If Not Integer.TryParse(values(0).InnerText.Trim(), postId) OrElse Not posts.ContainsKey(postId) Then
                    Say("editPost: post " & values(0).InnerText & " not found")
                    Return Fault(2, "Post " & values(0).InnerText & " not found")
                End If
                Dim oldPost As Post = posts(postId)
                oldPost.User = values(1).InnerText
                oldPost.Title = Member(values(3), "title")
                oldPost.Body = Member(values(3), "description")
                Show("editPost", oldPost)
                Return Success("<boolean>1</boolean>")

            Case Else
                Say("unknown method " & methodName)
                Return Fault(3, "Unknown method " & methodName)
        End Select
    End Function

    ''' <summary>
    ''' The text of a struct member's value, typed (string) or plain text inside value.
    ''' </summary>
    Private Function Member(ByVal structValue As XmlNode, ByVal name As String) As String
        Dim node As XmlNode = structValue.SelectSingleNode("struct/member[name='" & name & "']/value")
        If node Is Nothing Then Return String.Empty
        Return node.InnerText
    End Function

    Private Function Success(ByVal value As String) As String
        Return "<?xml version=""1.0""?><methodResponse><params><param><value>" & value & _
            "</value></param></params></methodResponse>"
    End Function

    Private Function Fault(ByVal code As Integer, ByVal message As String) As String
        Return "<?xml version=""1.0""?><methodResponse><fault><value><struct>" & _
            "<member><name>faultCode</name><value><int>" & code & "</int></value></member>" & _
            "<member><name>faultString</name><value><string>" & SecurityElement.Escape(message) & _
            "</string></value></member></struct></value></fault></methodResponse>"
    End Function

    Private Sub Show(ByVal method As String, ByVal p As Post)
        Say(method & ": id=" & p.Id & " blog=" & p.BlogId & " user=" & p.User & " title=" & p.Title)
        Say("  body: " & p.Body)
    End Sub

    Private Sub Say(ByVal line As String)
        Console.Out.WriteLine(line)
        Console.Out.Flush()
    End Sub

End Module

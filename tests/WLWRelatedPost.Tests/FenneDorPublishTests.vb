Imports System.Xml
Imports Xunit
Imports WLWRelatedPost.FenneDor

Public Class FenneDorPublishTests
    ''' <summary>
    ''' A minimal XML-RPC reply with one string value, sent for every request so that the publish
    ''' calls succeed.
    ''' </summary>
    Private Const Ok As String = "<?xml version=""1.0""?><methodResponse><params><param><value><string>42</string></value></param></params></methodResponse>"
    ''' <summary>
    ''' The body holds an escaped ampersand. AssertCall compares the description's InnerText with
    ''' this string itself, so the body must arrive as the text of the value and be escaped only
    ''' once in the request XML.
    ''' </summary>
    Private Const Body As String = "<p>Body &amp; more</p>"

    <Theory>
    <InlineData("blogs/myblog/default.aspx", "/blogs/metablog.aspx", "myblog")>
    <InlineData("blogs/myblog/", "/blogs/metablog.aspx", "myblog")>
    <InlineData("technews/news/default.aspx", "/technews/metablog.aspx", "news")>
    Public Sub PublishEntry_ThroughBlogAddress_PostsNewPostToTheDerivedEndpoint(blogPath As String, endpoint As String, blogId As String)
        Using server As New FenneDorTestServer(Ok)
            PublishProvider.PublishEntry(PublishFormat.MetaWebLogAPI, server.Url & blogPath, "ann", "s3cret", "Hello", Body, True)
            AssertCall(Assert.Single(server.Requests), endpoint, "metaWeblog.newPost", blogId, "Hello")
        End Using
    End Sub

    <Theory>
    <InlineData("publish", "/api/rpc.aspx", "metaWeblog.newPost")>
    <InlineData("modify", "/api/rpc.aspx", "metaWeblog.editPost")>
    <InlineData("modify via blog", "/blogs/metablog.aspx", "metaWeblog.editPost")>
    <InlineData("not new", "/api/rpc.aspx", "metaWeblog.editPost")>
    <InlineData("not new via blog", "/blogs/metablog.aspx", "metaWeblog.editPost")>
    Public Sub ExplicitEndpointAndModifyEntry_SendTheMatchingMetaWeblogCall(form As String, endpoint As String, method As String)
        Const title As String = "Café crème"
        Using server As New FenneDorTestServer(Ok)
            Dim provider As New MetaWebLogPublishProvider()
            Select Case form
                Case "publish" : PublishProvider.PublishEntry(PublishFormat.MetaWebLogAPI, server.Url & "api/rpc.aspx", "myblog", "ann", "s3cret", title, Body, True)
                Case "modify" : provider.ModifyEntry(server.Url & "api/rpc.aspx", "myblog", "ann", "s3cret", title, Body)
                Case "not new" : PublishProvider.PublishEntry(PublishFormat.MetaWebLogAPI, server.Url & "api/rpc.aspx", "myblog", "ann", "s3cret", title, Body, False)
                Case "not new via blog" : PublishProvider.PublishEntry(PublishFormat.MetaWebLogAPI, server.Url & "blogs/myblog/default.aspx", "ann", "s3cret", title, Body, False)
                Case Else : provider.ModifyEntry(server.Url & "blogs/myblog/default.aspx", "ann", "s3cret", title, Body)
            End Select
            AssertCall(Assert.Single(server.Requests), endpoint, method, "myblog", title)
        End Using
    End Sub

    <Fact>
    Public Sub PublishEntry_FaultReply_RaisesTheServersFaultString()
        Const fault = "<?xml version=""1.0""?><methodResponse><fault><value><struct>" &
            "<member><name>faultCode</name><value><int>4</int></value></member>" &
            "<member><name>faultString</name><value><string>User ann may not post</string></value></member>" &
            "</struct></value></fault></methodResponse>"
        Using server As New FenneDorTestServer(fault)
            Dim ex = Assert.ThrowsAny(Of Exception)(Sub() PublishProvider.PublishEntry(PublishFormat.MetaWebLogAPI, server.Url & "blogs/myblog/default.aspx", "ann", "s3cret", "Hello", Body, True))
            ' The exception message must be the fault string alone, without the fault code.
            Assert.Equal("User ann may not post", ex.Message)
        End Using
    End Sub

    <Theory>
    <InlineData("not a uri")>
    <InlineData("blogs/myblog/default.aspx")>
    <InlineData("{0}default.aspx")>
    <InlineData("{0}")>
    Public Sub PublishEntry_AddressThatIsNoUriOrHasNoBlogDirectory_ThrowsArgumentExceptionBeforeAnyRequest(address As String)
        Using server As New FenneDorTestServer(Ok)
            Assert.Throws(Of ArgumentException)(Sub() PublishProvider.PublishEntry(PublishFormat.MetaWebLogAPI, String.Format(address, server.Url), "ann", "s3cret", "Hello", Body, True))
            ' The address is checked before anything is sent, so the server records nothing.
            Assert.Empty(server.Requests)
        End Using
    End Sub

    ''' <summary>
    ''' Checks one recorded call: a POST to the endpoint, the method name, the string parameters,
    ''' and the title and description members of the post struct.
    ''' </summary>
    Private Shared Sub AssertCall(request As FenneDorTestServer.Request, endpoint As String, method As String, blogId As String, title As String)
        Assert.Equal({"POST", endpoint}, {request.Method, request.Path})
        Dim xml As New XmlDocument()
        xml.LoadXml(request.Body)
        Assert.Equal(method, xml.SelectSingleNode("/methodCall/methodName").InnerText)
        ' Only parameters typed as string are selected, so the struct and any non-string flag are
        ' left out and the list is exactly the blog id, the user and the password, in that order.
        Dim values = xml.SelectNodes("/methodCall/params/param/value/string").Cast(Of XmlNode)().Select(Function(n) n.InnerText)
        Assert.Equal({blogId, "ann", "s3cret"}, values)
        Assert.Equal(title, xml.SelectSingleNode("/methodCall/params/param/value/struct/member[name='title']/value").InnerText)
        Assert.Equal(Body, xml.SelectSingleNode("/methodCall/params/param/value/struct/member[name='description']/value").InnerText)
    End Sub
End Class

' Example of FenneDor: reads a feed, publishes a post, or changes a post.
Imports System.Xml
Imports WLWRelatedPost.FenneDor

Module Program

    Private Const usage As String = _
        "Usage:" & vbLf & _
        "  mono FenneDorExample.exe read <feed-url>" & vbLf & _
        "  mono FenneDorExample.exe publish <blog-url> <user> <password> <title> <body>" & vbLf & _
        "  mono FenneDorExample.exe modify <endpoint-url> <post-id> <user> <password> <title> <body>"

    Function Main(ByVal args() As String) As Integer
        If args.Length = 2 AndAlso args(0) = "read" Then
            Return ReadFeed(args(1))
        ElseIf args.Length = 6 AndAlso args(0) = "publish" Then
            Return Publish(args(1), args(2), args(3), args(4), args(5))
        ElseIf args.Length = 7 AndAlso args(0) = "modify" Then
            Return Modify(args(1), args(2), args(3), args(4), args(5), args(6))
        End If
        Console.Error.WriteLine(usage)
        Return 2
    End Function

    ''' <summary>
    ''' Prints the feed's title, site link and entries, then the feed written back out.
    ''' </summary>
    Private Function ReadFeed(ByVal url As String) As Integer
        Dim newFeed As Feed
        Try
            newFeed = Feed.Read(url)
        Catch ex As Exception
            Console.Error.WriteLine("Failed: " & ex.Message)
            Return 1
        End Try

        Console.WriteLine("Title: " & newFeed.Title)
        Console.WriteLine("Link:  " & newFeed.ContentURL)
        For Each entry As FeedEntry In newFeed.Entries
            Console.WriteLine(entry.PublicationDate.ToString("u") & "  " & entry.Title & "  " & entry.Url)
        Next
        Console.WriteLine()

        Dim settings As New XmlWriterSettings()
        settings.Indent = True
        Using writer As XmlWriter = XmlWriter.Create(Console.Out, settings)
            newFeed.Save(writer)
        End Using
        Console.WriteLine()
        Return 0
    End Function

    ''' <summary>
    ''' Sends a new post; the endpoint and blog id come from the blog address.
    ''' </summary>
    Private Function Publish(ByVal blogUrl As String, ByVal user As String, ByVal password As String, ByVal title As String, ByVal body As String) As Integer
        Try
            PublishProvider.PublishEntry(PublishFormat.MetaWebLogAPI, blogUrl, user, password, title, body, True)
        Catch ex As Exception
            Console.Error.WriteLine("Failed: " & ex.Message)
            Return 1
        End Try
        Console.WriteLine("Published.")
        Return 0
    End Function

    ''' <summary>
    ''' Changes the post with the given id at the given endpoint.
    ''' </summary>
    Private Function Modify(ByVal endpoint As String, ByVal postId As String, ByVal user As String, ByVal password As String, ByVal title As String, ByVal body As String) As Integer
        Try
            Dim provider As New MetaWebLogPublishProvider()
            provider.ModifyEntry(endpoint, postId, user, password, title, body)
        Catch ex As Exception
            Console.Error.WriteLine("Failed: " & ex.Message)
            Return 1
        End Try
        Console.WriteLine("Modified.")
        Return 0
    End Function

End Module

Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports Xunit
Imports WLWRelatedPost
Imports Blogs = WLWRelatedPost.My.FenneDor.Blogs

' The forms share one message loop and the proxy test changes the default proxy: nothing runs at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The plug-in as Writer runs it: its content source, on an in-memory options store, over an OPML
''' file of two feeds read from files.
''' </summary>
Public Class RelatedPostTests
    Implements IDisposable

    ''' <summary>
    ''' A random directory name under the temporary path, created in the constructor and deleted in
    ''' Dispose.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly opml As String = Path.Combine(folder, "sources.opml")
    ''' <summary>
    ''' One in-memory store is shared by the plug-in and by settings, so values the dialogs save
    ''' through the plug-in can be read through settings, and values set here reach the plug-in.
    ''' </summary>
    Private ReadOnly store As New WriterHost.MemoryProperties()
    Private ReadOnly plugin As New RelatedPostContentSource()
    Private ReadOnly settings As New Settings(store)

    ''' <summary>
    ''' Field initialisers have already run, so settings exists here. In the OPML, cooking sits in
    ''' the group Friends and garden sits outside any group; ReadOpml later shows garden under
    ''' "Subscriptions".
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(folder)
        File.WriteAllText(opml, "<opml><body><outline text='Friends'>" & Outline("cooking", "Cooking Notes") & "</outline>" & _
                                Outline("garden", "Garden Diary") & "</body></opml>")
        WriteFeed("cooking", "Cooking Notes", "Bread & Butter", "Tomato Soup", "Apple Pie")
        WriteFeed("garden", "Garden Diary", "Pruning Roses")
        ' The plug-in is initialised on the store before the OPML path is written to it.
        plugin.Initialize(store)
        settings.FeedOPML = opml
    End Sub

    Private Function FeedUrl(ByVal name As String) As String
        ' A file URI, the same form the OPML's xmlUrl holds and the feed readers accept.
        Return New Uri(Path.Combine(folder, name & ".xml")).AbsoluteUri
    End Function

    Private Function Outline(ByVal name As String, ByVal title As String) As String
        Return String.Format("<outline title='{0}' xmlUrl='{1}' htmlUrl='http://example.test/{2}/'/>", title, FeedUrl(name), name)
    End Function

    Private Sub WriteFeed(ByVal name As String, ByVal title As String, ByVal ParamArray posts As String())
        Dim items As String = String.Concat(posts.Select(Function(post) String.Format( _
            "<item><title>{0}</title><link>http://example.test/{1}</link><description>About {0}</description></item>", _
            System.Security.SecurityElement.Escape(post), post.Split(" "c)(0).ToLower())))
        File.WriteAllText(Path.Combine(folder, name & ".xml"), String.Format( _
            "<rss version='2.0'><channel><title>{0}</title><link>http://example.test/{1}/</link>{2}</channel></rss>", title, name, items))
    End Sub

    ''' <summary>
    ''' Insert Related Post, with the steps played on the dialog.
    ''' </summary>
    Private Function Insert(ByVal steps As Action(Of RelatedPost), ByRef content As String) As DialogResult
        ' The steps act only on the Related Post dialog. Leaving Using disposes the driver after
        ' CreateContent returns, which raises any step failure.
        Using New RelatedPostFormDriver(Sub(form) If TypeOf form Is RelatedPost Then steps(DirectCast(form, RelatedPost)))
            Return plugin.CreateContent(Nothing, content)
        End Using
    End Function

    Private Shared Function Titles(ByVal dialog As RelatedPost) As String()
        ' The first cell of each row holds the post title, in the row order the grid shows.
        Return dialog.PostDataGridView.Rows.Cast(Of DataGridViewRow)().Select(Function(row) CStr(row.Cells(0).Value)).ToArray()
    End Function

    <Theory>
    <InlineData(Settings.FeedDelimiterOptions.NewLine, "<br>")>
    <InlineData(Settings.FeedDelimiterOptions.SimpleSpace, " ")>
    <InlineData(Settings.FeedDelimiterOptions.NonBreakingSpace, "&nbsp;")>
    Public Sub InsertsALinkForEachSelectedPostJoinedByTheDelimiter(ByVal delimiter As Settings.FeedDelimiterOptions, ByVal joint As String)
        settings.MultiFeedDelimiter = delimiter
        Dim content As String = String.Empty
        Dim result As DialogResult = Insert(Sub(dialog)
                                                ' Index 1 lists the cooking posts in feed order:
                                                ' Bread & Butter, Tomato Soup, Apple Pie. Rows 0 and
                                                ' 2 are therefore Bread and Apple.
                                                dialog.FeedsComboBox.SelectedIndex = 1
                                                dialog.PostDataGridView.Rows(0).Selected = True
                                                dialog.PostDataGridView.Rows(2).Selected = True
                                                dialog.OK_Button.PerformClick()
                                            End Sub, content)
        Assert.Equal(DialogResult.OK, result)
        Dim apple As String = "<a href=""http://example.test/apple"">Apple Pie</a>"
        Dim bread As String = "<a href=""http://example.test/bread"">Bread &amp; Butter</a>"
        ' The ampersand in the anchor text is escaped again for HTML. The links may come in either
        ' order, with the chosen delimiter between them.
        Assert.Contains(content, {apple & joint & bread, bread & joint & apple})
    End Sub

    <Fact>
    Public Sub CancelInsertsNothing()
        Dim content As String = String.Empty
        Dim result As DialogResult = Insert(Sub(dialog)
                                                dialog.FeedsComboBox.SelectedIndex = 1
                                                dialog.PostDataGridView.Rows(1).Selected = True
                                                dialog.Cancel_Button.PerformClick()
                                            End Sub, content)
        Assert.Equal(DialogResult.Cancel, result)
        ' Cancel leaves the content exactly as it was passed in.
        Assert.Equal(String.Empty, content)
    End Sub

    <Fact>
    Public Sub FiltersKeepOnlyMatchingPostsUntilCleared()
        Dim shown As New List(Of String())
        ' Each snapshot is taken right after a change, so filtering happens as the text is typed,
        ' without any button.
        Insert(Sub(dialog)
                   dialog.FeedsComboBox.SelectedIndex = 1
                   ' The match ignores case: "SOUP" finds Tomato Soup.
                   dialog.TitleTextBox.Text = "SOUP"
                   shown.Add(Titles(dialog))
                   dialog.TitleTextBox.Text = "nothing like it"
                   shown.Add(Titles(dialog))
                   ' The filter button clears the filters: all three posts return, and the title
                   ' box is emptied too, since "about apple" alone then leaves Apple Pie.
                   dialog.FilterButton.PerformClick()
                   shown.Add(Titles(dialog))
                   dialog.BodyTextBox.Text = "about apple"
                   shown.Add(Titles(dialog))
                   dialog.FilterButton.PerformClick()
                   ' A lone apostrophe must simply match nothing, without an error closing the
                   ' dialog.
                   dialog.TitleTextBox.Text = "'"
                   shown.Add(Titles(dialog))
                   dialog.TitleTextBox.Text = "bread"
                   ' Title and body filters combine: "bread" in the title and "about" in the body
                   ' leave only Bread & Butter.
                   dialog.BodyTextBox.Text = "about"
                   shown.Add(Titles(dialog))
                   dialog.Cancel_Button.PerformClick()
               End Sub, Nothing)
        Assert.Equal({"Tomato Soup"}, shown(0))
        Assert.Empty(shown(1))
        Assert.Equal({"Bread & Butter", "Tomato Soup", "Apple Pie"}, shown(2))
        Assert.Equal({"Apple Pie"}, shown(3))
        Assert.Empty(shown(4))
        Assert.Equal({"Bread & Butter"}, shown(5))
    End Sub

    <Fact>
    Public Sub PreviewShowsWhatOkWouldInsert()
        Dim preview As String = Nothing
        ' The outer driver answers only the preview window. Insert adds its own driver for the
        ' Related Post dialog, and both drivers poll the same open forms, each acting on its own
        ' form type.
        Using New RelatedPostFormDriver(Sub(form)
                                            If TypeOf form Is InsertPreview Then
                                                preview = DirectCast(form, InsertPreview).PreviewTextBox.Text
                                                form.Close()
                                            End If
                                        End Sub)
            Insert(Sub(dialog)
                       ' Index 2 is Garden Diary, whose only post is Pruning Roses.
                       dialog.FeedsComboBox.SelectedIndex = 2
                       dialog.PostDataGridView.Rows(0).Selected = True
                       RelatedPostFormDriver.Click(dialog.PreviewLinkLabel)
                       dialog.Cancel_Button.PerformClick()
                   End Sub, Nothing)
        End Using
        ' The preview text is exactly the anchor that OK would insert for that one post.
        Assert.Equal("<a href=""http://example.test/pruning"">Pruning Roses</a>", preview)
    End Sub

    <Fact>
    Public Sub AboutNamesThePlugin()
        Dim about As String() = Nothing
        Using New RelatedPostFormDriver(Sub(form)
                                            If TypeOf form Is AboutBox Then
                                                Dim box As AboutBox = DirectCast(form, AboutBox)
                                                about = {box.LabelProductName.Text, box.LabelVersion.Text, box.TextBoxDescription.Text}
                                                form.Close()
                                            End If
                                        End Sub)
            Insert(Sub(dialog)
                       RelatedPostFormDriver.Click(dialog.AboutLinkLabel)
                       dialog.Cancel_Button.PerformClick()
                   End Sub, Nothing)
        End Using
        Assert.Equal("Related Post", about(0))
        Assert.Equal("Version 1.0.0.0", about(1))
        Assert.StartsWith("Inserts links to related posts", about(2))
    End Sub

    <Fact>
    Public Sub ReopensWhereItWasWithTheLastSource()
        ' Sets a source and a position, then cancels. The next dialog must still come back with
        ' both, so they are kept even without OK.
        Insert(Sub(dialog)
                   dialog.FeedsComboBox.SelectedIndex = 2
                   dialog.Location = New Drawing.Point(60, 70)
                   dialog.Cancel_Button.PerformClick()
               End Sub, Nothing)
        Dim reopened As Object() = Nothing
        Insert(Sub(dialog)
                   ' Nothing is selected in the second dialog, yet it already lists the garden
                   ' posts.
                   reopened = {dialog.Location, dialog.FeedsComboBox.Text, Titles(dialog)}
                   dialog.Cancel_Button.PerformClick()
               End Sub, Nothing)
        Assert.Equal({New Drawing.Point(60, 70), "Garden Diary", New String() {"Pruning Roses"}}, reopened)
    End Sub

    ''' <summary>
    ''' The source list dialog, opened as the Related Post dialog opens it; each address asked for is
    ''' answered in turn. Gives the number of error messages shown.
    ''' </summary>
    Private Function ManageList(ByVal steps As Action(Of ManageSourceList), ByVal ParamArray addresses As String()) As Integer
        Dim errors As Integer = 0
        ' Answers are used in the order the input dialogs open. A prompt with no answer left makes
        ' Dequeue throw, which fails the step.
        Dim answers As New Queue(Of String)(addresses)
        Dim list As New ManageSourceList()
        Using New RelatedPostFormDriver(Sub(form)
                                            If form Is list Then
                                                steps(list)
                                            ElseIf TypeOf form Is InputDialog Then
                                                DirectCast(form, InputDialog).InputTextBox.Text = answers.Dequeue()
                                                DirectCast(form, InputDialog).OK_Button.PerformClick()
                                            Else
                                                ' Any other window, such as an error message box, is
                                                ' counted and closed.
                                                errors += 1
                                                form.Close()
                                            End If
                                        End Sub)
            ' Opens the list the way the Related Post dialog does, with the shared settings.
            list.ShowDialog(Nothing, settings)
        End Using
        list.Dispose()
        Return errors
    End Function

    <Fact>
    Public Sub AddsAFeedByItsAddressAndWritesTheList()
        WriteFeed("baking", "Baking Daily", "Rye Loaf")
        ManageList(Sub(list)
                       RelatedPostFormDriver.Click(list.AddFeedLinkLabel)
                       list.OK_Button.PerformClick()
                   End Sub, FeedUrl("baking"))
        Dim groups As List(Of FenneDor.BlogGroup) = Blogs.ReadOpml(opml)
        ' With nothing selected, the new feed joins the Subscriptions group that already holds
        ' garden, after it.
        Assert.Equal({"Friends", "Subscriptions"}, groups.Select(Function(group) group.Name))
        Assert.Equal({"Garden Diary|http://example.test/garden/|" & FeedUrl("garden"), "Baking Daily|http://example.test/baking/|" & FeedUrl("baking")}, _
                     groups(1).Select(Function(blog) blog.Title & "|" & blog.Url & "|" & blog.FeedUrl))
    End Sub

    <Fact>
    Public Sub AddsFeedsWithNothingSelectedToOneNewSubscriptionsGroup()
        ' Starts with no top-level feed, so the Subscriptions group does not exist yet.
        File.WriteAllText(opml, "<opml><body><outline text='Friends'>" & Outline("cooking", "Cooking Notes") & "</outline></body></opml>")
        WriteFeed("baking", "Baking Daily", "Rye Loaf")
        ManageList(Sub(list)
                       RelatedPostFormDriver.Click(list.AddFeedLinkLabel)
                       RelatedPostFormDriver.Click(list.AddFeedLinkLabel)
                       list.OK_Button.PerformClick()
                   End Sub, FeedUrl("garden"), FeedUrl("baking"))
        ' Two adds make one Subscriptions group holding both feeds, in the order they were added.
        Assert.Equal({"Friends: Cooking Notes", "Subscriptions: Garden Diary, Baking Daily"}, SavedGroups())
    End Sub

    ''' <summary>
    ''' The groups of the OPML file, "group: feed, feed" each.
    ''' </summary>
    Private Function SavedGroups() As String()
        Return Blogs.ReadOpml(opml).Select(Function(group) group.Name & ": " & String.Join(", ", group.Select(Function(blog) blog.Title))).ToArray()
    End Function

    ''' <summary>
    ''' Plays one drag event of the author's on the tree: the node held over the target node.
    ''' </summary>
    Private Shared Function Drag(ByVal tree As TreeView, ByVal held As TreeNode, ByVal target As TreeNode, ByVal eventName As String) As DragEventArgs
        ' Aims 2 pixels inside the target node's bounds. DragEventArgs takes screen coordinates,
        ' so the point is converted from tree coordinates.
        Dim over As Drawing.Point = tree.PointToScreen(New Drawing.Point(target.Bounds.X + 2, target.Bounds.Y + 2))
        Dim args As New DragEventArgs(New DataObject(held), 0, over.X, over.Y, DragDropEffects.Move, DragDropEffects.None)
        ' OnDragOver and OnDragDrop are protected, so reflection raises the event as a real drag
        ' would, with the node as the dragged data.
        GetType(Control).GetMethod("On" & eventName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tree, {args})
        Return args
    End Function

    <Fact>
    Public Sub DragRefusesANodeOnItselfAndKeepsAGroupAtTheTop()
        Dim effects As New List(Of DragDropEffects)
        ManageList(Sub(list)
                       Dim tree As TreeView = list.ListTreeView
                       tree.ExpandAll()
                       Dim cooking As TreeNode = tree.Nodes(0).Nodes(0)
                       ' Dragged onto itself twice: the second refusal shows that the first left
                       ' no state behind that would change the answer.
                       effects.Add(Drag(tree, cooking, cooking, "DragOver").Effect)
                       effects.Add(Drag(tree, cooking, cooking, "DragOver").Effect)
                       Drag(tree, tree.Nodes(1), tree.Nodes(0), "DragOver")
                       ' Node 1 is the Subscriptions group and node 0 is Friends. Dropping one
                       ' group on the other reorders them at the top level rather than nesting one
                       ' inside the other.
                       Drag(tree, tree.Nodes(1), tree.Nodes(0), "DragDrop")
                       list.OK_Button.PerformClick()
                   End Sub)
        Assert.Equal(New DragDropEffects() {DragDropEffects.None, DragDropEffects.None}, effects.ToArray())
        Assert.Equal({"Subscriptions: Garden Diary", "Friends: Cooking Notes"}, SavedGroups())
    End Sub

    <Fact>
    Public Sub ContextMenuOffersRenameAndDeleteWhenANodeIsSelected()
        Dim offered As New List(Of Boolean)
        ManageList(Sub(list)
                       ' OnOpening is protected. Raising it runs the menu's own opening handler
                       ' without showing the menu.
                       Dim open As Reflection.MethodInfo = GetType(ToolStripDropDown).GetMethod("OnOpening", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                       list.ListTreeView.SelectedNode = Nothing
                       open.Invoke(list.TreeContextMenuStrip, {New System.ComponentModel.CancelEventArgs()})
                       ' With no selection, Or must give False, so neither item is offered. With a
                       ' node selected, And requires both items.
                       offered.Add(list.DeleteToolStripMenuItem.Available Or list.RenameToolStripMenuItem.Available)
                       list.ListTreeView.SelectedNode = list.ListTreeView.Nodes(0)
                       open.Invoke(list.TreeContextMenuStrip, {New System.ComponentModel.CancelEventArgs()})
                       offered.Add(list.DeleteToolStripMenuItem.Available And list.RenameToolStripMenuItem.Available)
                       list.Cancel_Button.PerformClick()
                   End Sub)
        Assert.Equal({False, True}, offered)
    End Sub

    <Theory>
    <InlineData("", 0)>
    <InlineData("missing", 1)>
    Public Sub AddsNothingForAnEmptyOrUnreadableAddress(ByVal name As String, ByVal errorsShown As Integer)
        ' An empty answer, or the URL of a file that does not exist.
        Dim address As String = If(name.Length = 0, "", FeedUrl(name))
        Dim errors As Integer = ManageList(Sub(list)
                                               RelatedPostFormDriver.Click(list.AddFeedLinkLabel)
                                               list.OK_Button.PerformClick()
                                           End Sub, address)
        ' An empty address is dropped without a message. An unreadable one shows one error window.
        Assert.Equal(errorsShown, errors)
        ' Either way both original feeds remain, and no group gains a feed.
        Assert.Equal({"Cooking Notes", "Garden Diary"}, Blogs.ReadOpml(opml).SelectMany(Function(group) group).Select(Function(blog) blog.Title))
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub OptionsKeepTheFileAndDelimiterOnlyOnOk(ByVal ok As Boolean)
        Using New RelatedPostFormDriver(Sub(form)
                                            ' Options is the only window EditOptions opens, so
                                            ' every form handed to the driver is taken to be it.
                                            Dim dialog As Options = DirectCast(form, Options)
                                            dialog.FilePicker1.Filepath = Path.Combine(folder, "other.opml")
                                            dialog.FeedDeliminatorComboBox.SelectedIndex = 2
                                            If ok Then dialog.OK_Button.PerformClick() Else dialog.Cancel_Button.PerformClick()
                                        End Sub)
            plugin.EditOptions(Nothing)
        End Using
        Assert.Equal(If(ok, Path.Combine(folder, "other.opml"), opml), settings.FeedOPML)
        ' Index 2 of the delimiter list is NonBreakingSpace. On Cancel the delimiter stays
        ' NewLine, which the constructor never sets.
        Assert.Equal(If(ok, Settings.FeedDelimiterOptions.NonBreakingSpace, Settings.FeedDelimiterOptions.NewLine), settings.MultiFeedDelimiter)
    End Sub

    <Fact>
    Public Sub NoListFileYetIsAnEmptyList()
        ' A missing OPML file is read as an empty list, not as an error.
        Assert.Empty(Blogs.ReadOpml(Path.Combine(folder, "none.opml")))
    End Sub

    <Fact>
    Public Sub ReadsAFeedThroughTheProxy()
        ' A minimal HTTP proxy on a free loopback port.
        Dim proxy As New TcpListener(IPAddress.Loopback, 0)
        proxy.Start()
        Dim asked As New List(Of String)
        Dim serving As Threading.Tasks.Task = Threading.Tasks.Task.Run( _
            Sub()
                Dim feed As Byte() = File.ReadAllBytes(Path.Combine(folder, "garden.xml"))
                ' The serving task ends only after a second request, so the Wait below checks that
                ' two requests went through the proxy.
                While asked.Count < 2
                    ' Each connection gets one reply and is then closed, as HTTP/1.0 allows.
                    Using client As TcpClient = proxy.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                        Dim reader As New StreamReader(stream)
                        asked.Add(reader.ReadLine())
                        ' Skips the request headers up to the blank line. In VB a Nothing string
                        ' equals "", so the loop also stops if the client closes the stream.
                        While reader.ReadLine() <> ""
                        End While
                        Dim head As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Length: " & feed.Length & vbCrLf & vbCrLf)
                        stream.Write(head, 0, head.Length)
                        stream.Write(feed, 0, feed.Length)
                    End Using
                End While
            End Sub)
        Try
            ' The .invalid top-level domain never resolves, so the feed can only arrive through
            ' the proxy.
            Dim read As FenneDor.Feed = Blogs.Read("http://feeds.invalid/garden.xml", New WebProxy("http://" & proxy.LocalEndpoint.ToString()))
            Assert.Equal("Garden Diary", read.Title)
            Assert.True(serving.Wait(5000))
            ' A request sent through a proxy names the absolute URL in its request line.
            Assert.All(asked, Sub(line) Assert.StartsWith("GET http://feeds.invalid/garden.xml", line))
        Finally
            ' Stopping the proxy also ends any AcceptTcpClient that is still waiting.
            proxy.Stop()
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Removes the OPML file and every feed that a test wrote.
        Directory.Delete(folder, True)
    End Sub

End Class

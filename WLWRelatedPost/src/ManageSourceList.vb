' A Windows Forms dialog for editing a two-level tree of feed groups and their feeds, which is
' read from and written back to the OPML path held in the plugin settings. Top-level nodes are
' groups and have no Tag. Their children are feeds, and each feed's Tag holds a FenneDor.BlogInfo.
' Every handler tells the two apart by testing whether Tag is Nothing. Edits change only the tree
' until OK calls SaveOPML. The window's position and size are saved to My.Settings on every close.
Imports WindowsLive.Writer.Api

Public Class ManageSourceList

    ''' <summary>
    ''' Holds the settings that give the OPML path to LoadOPML and SaveOPML. Only the ShowDialog
    ''' overload below sets it, so opening the form any other way leaves it Nothing when Load runs.
    ''' </summary>
    Private _Settings As Settings
    ''' <summary>
    ''' Used as both the Name and the Text of the default group, where feeds go when nothing is
    ''' selected or when they are dropped on empty space.
    ''' </summary>
    Private Const ROOTNODEKEY As String = "Subscriptions"

    ''' <summary>
    ''' Hides Form.ShowDialog so callers must pass the settings. They are stored before the base
    ''' call because the Load event, and so LoadOPML, fires inside that call.
    ''' </summary>
    Public Shadows Function ShowDialog(ByVal parent As Object, ByVal pluginSettings As Settings) As DialogResult
        _Settings = pluginSettings
        Return MyBase.ShowDialog(parent)
    End Function
    ''' <summary>
    ''' Runs on every close, including Cancel and the title-bar close box, so geometry is saved even
    ''' when the OPML is not.
    ''' </summary>
    Private Sub ManageSourceList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        My.Settings.ManageSourceListDialogLocation = Me.Location
        My.Settings.ManageSourceListDialogSize = Me.Size

        My.Settings.Save()
    End Sub

    Private Sub ManageSourceList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A stored Height of -1 or less counts as nothing saved yet, so the form keeps its
        ' designer placement and size.
        If My.Settings.ManageSourceListDialogLocation.Height > -1 Then Me.Location = My.Settings.ManageSourceListDialogLocation
        If My.Settings.ManageSourceListDialogSize.Height > -1 Then Me.Size = My.Settings.ManageSourceListDialogSize

        Me.Cursor = Cursors.WaitCursor
        Call LoadOPML()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Saving comes before DialogResult is set, so if SaveOPML throws, the dialog does not
        ' close with OK.
        Call SaveOPML()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub AddGroupLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AddGroupLinkLabel.LinkClicked
        AddGroup()
    End Sub

    Private Sub AddFeedLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AddFeedLinkLabel.LinkClicked
        AddFeed()
    End Sub

    ''' <summary>
    ''' Delete asks before removing the selected node. Insert adds a feed placed by the current
    ''' selection, as the Add Feed link does.
    ''' </summary>
    Private Sub ListTreeView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListTreeView.KeyDown
        If e.KeyCode = Keys.Delete Then
            DeleteNode()
        ElseIf e.KeyCode = Keys.Insert Then
            AddFeed()
        End If
    End Sub

    ''' <summary>
    ''' Label is Nothing when the edit is cancelled. Group nodes have no Tag, so only their node
    ''' Text changes, and SaveOPML reads that Text as the group name.
    ''' </summary>
    Private Sub ListTreeView_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles ListTreeView.AfterLabelEdit
        If e.Node.Tag Is Nothing OrElse e.Label Is Nothing Then Return
        Dim blog As FenneDor.BlogInfo = CType(e.Node.Tag, FenneDor.BlogInfo)
        blog.Title = e.Label
    End Sub

    Private Sub ListTreeView_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles ListTreeView.NodeMouseClick
        ' Right-clicking selects the node first, so the context menu's Rename and Delete act on
        ' the node under the pointer.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ListTreeView.SelectedNode = e.Node
        End If
    End Sub

    Private Sub ListTreeView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListTreeView.DragDrop
        If Not e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then Return

        Dim targetTree As TreeView = CType(sender, TreeView)
        Dim sourceNode As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
        ' DragOver keeps the selection on the hovered node, so the selected node is the drop
        ' target.
        Dim targetNode As TreeNode = targetTree.SelectedNode

        ' The node is detached first, so targetNode.Index is read after removal. For example, with
        ' feeds f0, f1, f2 in one group, dropping f2 on f0 inserts it at index 0, giving f2, f0,
        ' f1.
        sourceNode.Remove()
        If sourceNode.Tag Is Nothing Then
            ' A group stays at the top level, where SaveOPML reads groups: before the group dropped
            ' on or the group of the feed dropped on, or last.
            If targetNode IsNot Nothing AndAlso targetNode.Parent IsNot Nothing Then targetNode = targetNode.Parent
            If targetNode Is Nothing Then
                targetTree.Nodes.Add(sourceNode)
            Else
                targetTree.Nodes.Insert(targetNode.Index, sourceNode)
            End If
        ElseIf targetNode Is Nothing Then
            ' Nodes.Find and ContainsKey match the node Name, which only the two-argument Add
            ' sets; Add with one argument sets only the Text.
            Dim rootSearchResult As TreeNode() = Me.ListTreeView.Nodes.Find(ROOTNODEKEY, False)
            Dim rootNode As TreeNode
            If rootSearchResult.Length = 0 Then
                rootNode = Me.ListTreeView.Nodes.Add(ROOTNODEKEY, ROOTNODEKEY)
            Else
                rootNode = rootSearchResult(0)
            End If
            rootNode.Nodes.Add(sourceNode)
        Else
            ' A feed dropped on a group goes to the end of that group. A feed dropped on another
            ' feed goes just before it in that feed's group, so feeds never gain children.
            If targetNode.Tag Is Nothing Then
                targetNode.Nodes.Add(sourceNode)
            Else
                targetNode.Parent.Nodes.Insert(targetNode.Index, sourceNode)
            End If
        End If
        sourceNode.EnsureVisible()
        targetTree.SelectedNode = sourceNode
    End Sub

    Private Sub ListTreeView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListTreeView.DragEnter
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub ListTreeView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListTreeView.DragOver

        If Not e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then Return

        Dim targetTree As TreeView = CType(sender, TreeView)
        ' The event gives screen coordinates, and GetNodeAt needs client coordinates.
        Dim targetPoint As Point = targetTree.PointToClient(New Point(e.X, e.Y))
        Dim targetNode As TreeNode = targetTree.GetNodeAt(targetPoint)
        ' Moving the selection with the pointer highlights the would-be target and gives DragDrop
        ' its targetNode.
        If targetTree.SelectedNode IsNot targetNode Then
            targetTree.SelectedNode = targetNode
        End If
        Dim nodeToSkip As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
        ' Walks up from the hovered node on every event so that a node cannot be dropped onto
        ' itself or any of its descendants. Such a drop would detach the subtree from the tree.
        While targetNode IsNot Nothing
            If targetNode Is nodeToSkip Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If
            'ensure targetNode is not a child of nodeToSkip
            targetNode = targetNode.Parent
        End While
        ' Hovering over empty space leaves targetNode Nothing, so the loop ends at once and a move
        ' is allowed. DragDrop then files a dropped feed under the default group.
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub ListTreeView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListTreeView.ItemDrag
        ' The dragged TreeNode itself is the data, found by its type name in DragEnter, DragOver
        ' and DragDrop.
        Call DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' Rename and Delete, with their separators, are hidden when nothing is selected, because both
    ''' act on SelectedNode. The Add items are always shown.
    ''' </summary>
    Private Sub TreeContextMenuStrip_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TreeContextMenuStrip.Opening
        If ListTreeView.SelectedNode Is Nothing Then
            ToolStripSeparator1.Visible = False
            ToolStripSeparator2.Visible = False
            DeleteToolStripMenuItem.Visible = False
            RenameToolStripMenuItem.Visible = False
        Else
            ToolStripSeparator1.Visible = True
            ToolStripSeparator2.Visible = True
            DeleteToolStripMenuItem.Visible = True
            RenameToolStripMenuItem.Visible = True
        End If
    End Sub

    Private Sub AddGroupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddGroupToolStripMenuItem.Click
        Call AddGroup()
    End Sub

    Private Sub AddFeedPostSourceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFeedPostSourceToolStripMenuItem.Click
        Call AddFeed()
    End Sub

    Private Sub RenameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameToolStripMenuItem.Click
        ' Label editing is switched on only here, so labels cannot be edited before Rename is
        ' first chosen. It is not switched off again.
        ListTreeView.LabelEdit = True
        ListTreeView.SelectedNode.BeginEdit()
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteNode()
    End Sub

    Private Sub AddFeed()
        Dim newNode As TreeNode = Nothing

        Dim idialog As New InputDialog()
        If idialog.ShowDialog("", _
        "") <> DialogResult.OK Then
            idialog.Dispose()
            Return
        End If
        Dim feedUrl As String = idialog.InputText
        idialog.Dispose()
        ' An empty entry adds nothing, the same as Cancel.
        If feedUrl.Length = 0 Then Exit Sub
        Dim theFeed As FenneDor.Feed = Nothing
        Try
            ' If the feed cannot be read, a message is shown and no node is added.
            theFeed = My.FenneDor.Blogs.Read(feedUrl)
        Catch ex As Exception
            MsgBox("Error loading Feed " & vbNewLine & vbNewLine & ex.Message)
            Return
        End Try

        Dim blog As New FenneDor.BlogInfo
        blog.FeedUrl = feedUrl
        blog.Title = theFeed.Title
        ' The feed's content URL is preferred as the blog URL. The feed URL is used when the
        ' content URL is empty.
        If theFeed.ContentURL.Length > 0 Then
            blog.Url = theFeed.ContentURL
        Else
            blog.Url = theFeed.URL
        End If

        ' With no selection, the feed joins the default group, found by Name and created if
        ' missing. With a group selected, it is appended to that group. With a feed selected, it
        ' is appended to that feed's group.
        If ListTreeView.SelectedNode Is Nothing Then
            Dim searchResult As TreeNode() = ListTreeView.Nodes.Find(ROOTNODEKEY, False)
            If searchResult.Length = 0 Then
                newNode = ListTreeView.Nodes.Add(ROOTNODEKEY, ROOTNODEKEY)
                newNode = newNode.Nodes.Add(blog.Title)
            Else
                newNode = searchResult(0).Nodes.Add(blog.Title)
            End If
        Else
            If ListTreeView.SelectedNode.Tag Is Nothing Then
                newNode = ListTreeView.SelectedNode.Nodes.Add(blog.Title)
            Else
                newNode = ListTreeView.SelectedNode.Parent.Nodes.Add(blog.Title)
            End If
        End If
        If newNode Is Nothing Then Return
        newNode.Tag = blog
        newNode.ToolTipText = blog.Url & vbNewLine & blog.FeedUrl
        ' Image 1 marks feeds and image 0 marks groups, matching LoadOPML.
        newNode.ImageIndex = 1
        newNode.SelectedImageIndex = 1
        newNode.EnsureVisible()

    End Sub
    Private Sub AddGroup()
        Dim idialog As New InputDialog()
        If idialog.ShowDialog("New Feed/Post Source Group", _
            "New Group name:") <> DialogResult.OK Then
            idialog.Dispose()
            Return
        End If

        Dim groupName As String = idialog.InputText
        idialog.Dispose()
        If groupName.Length > 0 Then
            ' The new group goes last at the top level with no Tag, which the other handlers treat
            ' as a group.
            ListTreeView.Nodes.Add(groupName)
        End If
    End Sub
    Private Sub LoadOPML()
        ListTreeView.Nodes.Clear()
        ' Clearing first lets a reload replace the tree rather than add to it.
        Dim blogGroups As List(Of FenneDor.BlogGroup) = My.FenneDor.Blogs.ReadOpml(_Settings.FeedOPML)

        For Each feedGroup As FenneDor.BlogGroup In blogGroups
            Dim currentNode As TreeNode
            ' Only the first group named ROOTNODEKEY also gets that Name. Later groups with the
            ' same text are plain groups, so Find keeps returning the first.
            If feedGroup.Name = ROOTNODEKEY Then
                If ListTreeView.Nodes.ContainsKey(ROOTNODEKEY) Then
                    currentNode = ListTreeView.Nodes.Add(feedGroup.Name)
                Else
                    currentNode = ListTreeView.Nodes.Add(ROOTNODEKEY, feedGroup.Name)
                End If
            Else
                currentNode = ListTreeView.Nodes.Add(feedGroup.Name)
            End If

            currentNode.ImageIndex = 0
            For Each blog As FenneDor.BlogInfo In feedGroup
                Dim node As TreeNode
                node = currentNode.Nodes.Add(blog.Title)
                node.Tag = blog
                node.ToolTipText = blog.Url & vbNewLine & blog.FeedUrl
                node.ImageIndex = 1
                node.SelectedImageIndex = 1
            Next
        Next
    End Sub
    ''' <summary>
    ''' Each top-level node becomes a group named by its Text, in tree order. Its children's Tags
    ''' become its members, so a group with no children is saved empty. Only two levels are read,
    ''' and the other handlers never build deeper ones.
    ''' </summary>
    Private Sub SaveOPML()
        Dim feeds As New List(Of FenneDor.BlogGroup)
        For Each groupNode As TreeNode In ListTreeView.Nodes
            Dim feedGroup As New FenneDor.BlogGroup
            feedGroup.Name = groupNode.Text
            For Each child As TreeNode In groupNode.Nodes
                Dim blog As FenneDor.BlogInfo = CType(child.Tag, FenneDor.BlogInfo)
                feedGroup.Add(blog)
            Next
            feeds.Add(feedGroup)
        Next
        My.FenneDor.Blogs.WriteOpml(feeds, _Settings.FeedOPML)
    End Sub
    Private Sub DeleteNode()
        If ListTreeView.SelectedNode IsNot Nothing Then
            If MsgBox("Delete " & ListTreeView.SelectedNode.Text & "?", MsgBoxStyle.OkCancel, "Confirm Deletion") = MsgBoxResult.Ok Then
                ' Removing a group also removes every feed under it, and SaveOPML then writes none
                ' of them.
                ListTreeView.SelectedNode.Remove()
            End If
        End If
    End Sub

End Class

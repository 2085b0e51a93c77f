Imports System.Net
Imports WindowsLive.Writer.Api
Imports mb = WLWRelatedPost.FenneDor
Imports System.Text
Imports System.ComponentModel

Public Class RelatedPost
    Private _selectedText As String = String.Empty
    Private _Settings As Settings
    ''' <summary>
    ''' Tracks whether FeedBindingSource holds a filter; ApplyFilter treats it as a toggle and
    ''' removes the filter instead when it is already set.
    ''' </summary>
    Private _FilterApplied As Boolean

#Region " Properties "
    Public Property SelectedText() As String
        Get
            Return _selectedText
        End Get
        Set(ByVal value As String)
            _selectedText = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the settings before the form loads, since RelatedPost_Load calls LoadOPML, which
    ''' reads _Settings.FeedOPML; parent must be an IWin32Window or the DirectCast throws.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal parent As Object, ByVal pluginSettings As Settings) As System.Windows.Forms.DialogResult
        _Settings = pluginSettings
        Return ShowDialog(DirectCast(parent, System.Windows.Forms.IWin32Window))
    End Function
#End Region

#Region " Form Event Handlers "
    Private Sub RelatedPost_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        My.Settings.MainDialogLocation = Me.Location
        My.Settings.MainDialogSize = Me.Size
        My.Settings.Save()

        ' An empty combo box leaves the previous LastUsedFeed in place; a kept name lets LoadOPML
        ' reselect that feed next time.
        If FeedsComboBox.Text.Length > 0 Then
            _Settings.LastUsedFeed = FeedsComboBox.Text
        End If

    End Sub

    Private Sub RelatedPost_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        Dim AboutDialog As New AboutBox()
        AboutDialog.ShowDialog(Me)
        AboutDialog.Dispose()
        ' Cancelling stops the form from entering its built-in help mode after the About box
        ' closes.
        e.Cancel = True
    End Sub

    Private Sub RelatedPost_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A stored value whose Height is -1 or less is not applied, so the designer's position and
        ' size stay.
        If My.Settings.MainDialogLocation.Height > -1 Then Me.Location = My.Settings.MainDialogLocation
        If My.Settings.MainDialogSize.Height > -1 Then Me.Size = My.Settings.MainDialogSize
        Cursor = Cursors.WaitCursor
        PostDataGridView.AutoGenerateColumns = False

        Try
            LoadOPML()
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub FeedsComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FeedsComboBox.SelectedIndexChanged
        ' Index 0 is always the "[Manage Post Source List]" entry that LoadOPML adds before any
        ' feed.
        If FeedsComboBox.SelectedIndex = 0 Then
            ManageSourceList()
        Else

            Dim BlogInfo As mb.BlogInfo = DirectCast(FeedsComboBox.SelectedItem, mb.BlogInfo)
            ' Setting SelectedIndex to -1, as ManageSourceList and OptionsLinkLabel do, lands here
            ' with no selected item, so nothing loads.
            If BlogInfo Is Nothing Then Exit Sub
            FeedsComboBox.Refresh()

            Me.Refresh()
            Try
                LoadPosts(BlogInfo.FeedUrl)
            Catch ex As Exception
            End Try
        End If

    End Sub

    Private Sub FeedsComboBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FeedsComboBox.TextChanged
        If FeedsComboBox.Text = "" Then
            PostDataGridView.DataSource = Nothing
            FeedBindingSource.DataSource = Nothing
        End If


    End Sub

    Private Sub PostDataGridView_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PostDataGridView.CellContentClick
        ' A RowIndex of -1 is the column header, which has no URL to open.
        If TypeOf PostDataGridView.Columns(e.ColumnIndex) Is DataGridViewLinkColumn AndAlso e.RowIndex <> -1 Then
            LaunchURL(CStr(PostDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value))
        End If

    End Sub

    Private Sub PostDataGridView_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PostDataGridView.MouseDoubleClick
        OkClose()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        OkClose()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub FilterButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterButton.Click
        ' Clearing the boxes fires their TextChanged handlers; once both are empty no filter is
        ' put back.
        RemoveFilter()
        TitleTextBox.Text = ""
        BodyTextBox.Text = ""
    End Sub

    Private Sub TitleTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TitleTextBox.TextChanged
        ' The old filter is dropped first because ApplyFilter, when a filter is already set, only
        ' removes it and builds no new one.
        If _FilterApplied Then RemoveFilter()

        If BodyTextBox.Text.Length > 0 Or TitleTextBox.Text.Length > 0 Then
            ApplyFilter()
        End If

    End Sub

    Private Sub BodyTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BodyTextBox.TextChanged
        If _FilterApplied Then RemoveFilter()

        If BodyTextBox.Text.Length > 0 Or TitleTextBox.Text.Length > 0 Then
            ApplyFilter()
        End If

    End Sub

    Private Sub AboutLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AboutLinkLabel.LinkClicked
        Dim AboutDialog As New AboutBox()
        AboutDialog.ShowDialog(Me)
        AboutDialog.Dispose()
    End Sub

    Private Sub PreviewLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles PreviewLinkLabel.LinkClicked
        Dim Preview As New InsertPreview()
        Try
            Preview.ShowDialog(Me, BuildHTML())
        Catch ex2 As Exception
            MsgBox("Error showing the Preview " & Err.Description)
        End Try
        Preview.Dispose()
    End Sub

    Private Sub PostSourceLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles PostSourceLinkLabel.LinkClicked
        Try
            Dim BlogInfo As mb.BlogInfo = DirectCast(FeedsComboBox.SelectedItem, mb.BlogInfo)
            FeedsComboBox.Refresh()
            If Not BlogInfo Is Nothing AndAlso BlogInfo.Url.Length > 0 Then
                LaunchURL(BlogInfo.Url)
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub OptionsLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles OptionsLinkLabel.LinkClicked
        Dim CurrentFeedOPML As String = _Settings.FeedOPML
        Dim OptionsDialog As New Options()
        OptionsDialog.ShowDialog(Me, _Settings)
        ' Feeds are reloaded only when the OPML source changed; LastUsedFeed is cleared first so
        ' LoadOPML preselects nothing.
        If _Settings.FeedOPML <> CurrentFeedOPML Then
            _Settings.LastUsedFeed = ""
            LoadOPML()
            FeedsComboBox.SelectedIndex = -1
            FeedsComboBox.Text = ""
        End If
        OptionsDialog.Dispose()
    End Sub

    Private Sub FeedSourceLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles FeedSourceLinkLabel.LinkClicked
        Try
            Dim BlogInfo As mb.BlogInfo = DirectCast(FeedsComboBox.SelectedItem, mb.BlogInfo)
            FeedsComboBox.Refresh()
            If Not BlogInfo Is Nothing AndAlso BlogInfo.Url.Length > 0 Then
                LaunchURL(BlogInfo.FeedUrl)
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub ManageListLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ManageListLinkLabel.LinkClicked
        ManageSourceList()

    End Sub

    Private Sub OkClose()
        ' SelectedText is filled before Close so the caller can read it once ShowDialog returns
        ' OK.
        SelectedText = BuildHTML()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

#End Region

#Region " Private Functions and Methods "

    Private Function BuildHTML() As String
        Dim HTML As StringBuilder = New StringBuilder()



        ' With no rows selected the result is an empty string.
        If PostDataGridView.SelectedRows.Count > 0 Then
            Dim Row As DataGridViewRow
            For Each Row In PostDataGridView.SelectedRows
                ' The delimiter goes only between links, never before the first, so two rows with
                ' SimpleSpace give "<a href="u1">t1</a> <a href="u2">t2</a>", in the order of the
                ' SelectedRows collection.
                If HTML.Length = 0 Then
                    HTML.Append(BuildALink(DirectCast(Row.DataBoundItem, mb.FeedEntry)))
                Else
                    Select Case _Settings.MultiFeedDelimiter
                        Case Settings.FeedDelimiterOptions.NewLine
                            HTML.Append("<br>")
                        Case Settings.FeedDelimiterOptions.SimpleSpace
                            HTML.Append(" ")
                        Case Settings.FeedDelimiterOptions.NonBreakingSpace
                            HTML.Append("&nbsp;")
                        ' Any delimiter value not listed falls back to a line break, the same as
                        ' NewLine.
                        Case Else
                            HTML.Append("<br>")
                    End Select

                    HTML.Append(BuildALink(DirectCast(Row.DataBoundItem, mb.FeedEntry)))
                End If

            Next

        End If


        Return HTML.ToString

    End Function

    Private Function BuildALink(ByVal Entry As mb.FeedEntry) As String
        Dim HTML As New StringBuilder()

        HTML.Append("<a ")
        HTML.Append("href=")
        HTML.Append(""""c)
        ' Both URL and title are HTML-encoded, so a title "A & B" becomes "A &amp; B" and a quote
        ' in the URL cannot end the href attribute.
        HTML.Append(WebUtility.HtmlEncode(Entry.Url))
        HTML.Append(""""c)
        HTML.Append(">")
        HTML.Append(WebUtility.HtmlEncode(Entry.Title))
        HTML.Append("</a>")

        Return HTML.ToString()
    End Function

    Private Sub LoadOPML()
        FeedsComboBox.Items.Clear()
        ' This entry must stay first; FeedsComboBox_SelectedIndexChanged treats index 0 as the
        ' request to manage the list.
        FeedsComboBox.Items.Add("[Manage Post Source List]")
        Dim BlogList As List(Of mb.BlogGroup) = My.FenneDor.Blogs.ReadOpml(_Settings.FeedOPML)
        Dim BlogGroup As mb.BlogGroup
        For Each BlogGroup In BlogList
            ' Feeds from every group go into one flat list, in group order.
            FeedsComboBox.Items.AddRange(BlogGroup.ToArray)
        Next


        FeedsComboBox.DisplayMember = "Title"
        FeedsComboBox.ValueMember = "url"
        ' FindStringExact gives -1 when LastUsedFeed is not found, leaving nothing selected; a
        ' match raises SelectedIndexChanged, which loads that feed's posts.
        FeedsComboBox.SelectedIndex = FeedsComboBox.FindStringExact(_Settings.LastUsedFeed)
    End Sub

    Private Sub LoadPosts(ByVal URL As String)
        Cursor = Cursors.WaitCursor
        PostDataGridView.Refresh()
        Try
            Dim Proxy As WebProxy = PluginHttpRequest.GetWriterProxy
            Dim FeedDoc As mb.Feed

            ' When Windows Live Writer has a proxy set up, the feed is read through it; otherwise
            ' the reader's own connection is used.
            If Not Proxy Is Nothing Then
                FeedDoc = My.FenneDor.Blogs.Read(URL, Proxy)
            Else
                FeedDoc = My.FenneDor.Blogs.Read(URL)
            End If

            ' The grid is bound anew to each list, and let go before the list goes: Mono's grid
            ' binds its columns only when it is bound, and fails when a bound list is replaced.
            PostDataGridView.DataSource = Nothing
            FeedBindingSource.DataSource = FeedDoc.Entries
            PostDataGridView.DataSource = FeedBindingSource

        Catch Ex As Exception
            ' Any read or binding failure is shown to the user, and the cursor is restored in
            ' Finally either way.
            MsgBox("Error loading posts " & vbCrLf & vbCrLf & Ex.Message)
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub ApplyFilter()
        Dim TitleCriteria As String = String.Empty
        Dim BodyCriteria As String = String.Empty

        If Not _FilterApplied Then
            ' Called with both boxes empty, it leaves _FilterApplied false and sets no filter.
            If TitleTextBox.Text.Length = 0 And BodyTextBox.Text.Length = 0 Then Exit Sub
            If TitleTextBox.Text.Length > 0 Then
                ' Doubling each single quote keeps typed text inside the quoted literal, so "o'k"
                ' gives "Title like 'o''k'".
                TitleCriteria = String.Format("Title like '{0}'", TitleTextBox.Text.Replace("'", "''"))
                Cursor = Cursors.WaitCursor
                FeedBindingSource.Filter = TitleCriteria
                Cursor = Cursors.Default
            End If
            If BodyTextBox.Text.Length > 0 Then
                BodyCriteria = String.Format("Description like '{0}'", BodyTextBox.Text.Replace("'", "''"))
                Cursor = Cursors.WaitCursor
                ' With both boxes filled, a post must match both.
                FeedBindingSource.Filter = If(TitleCriteria = String.Empty, BodyCriteria, TitleCriteria & " AND " & BodyCriteria)
                Cursor = Cursors.Default
            End If

            ' Set once either criterion was applied, so the next call or text change removes it
            ' first.
            _FilterApplied = True

        Else
            RemoveFilter()

        End If


    End Sub

    Private Sub RemoveFilter()
        _FilterApplied = False
        FeedBindingSource.RemoveFilter()
    End Sub

    Private Sub LaunchURL(ByVal URL As String)
        Try
            Me.Cursor = Cursors.AppStarting
            ' Process.Start hands the URL to the shell, which opens it in the default handler; a
            ' failure is swallowed and only the cursor is restored.
            Process.Start(URL)
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    Private Sub ManageSourceList()
        Dim CurrentFeedOPML As String = _Settings.FeedOPML
        ' The grid is unbound and the selection cleared before the dialog opens, so no posts from
        ' an old list stay on screen.
        PostDataGridView.DataSource = Nothing
        FeedBindingSource.DataSource = Nothing
        _Settings.LastUsedFeed = ""
        FeedsComboBox.SelectedIndex = -1
        FeedsComboBox.Text = ""
        Dim ManageListDialog As New ManageSourceList()
        ' The feed list is rebuilt only when the dialog ends with OK; on Cancel the combo box
        ' keeps its entries but has nothing selected.
        If ManageListDialog.ShowDialog(Me, _Settings) = System.Windows.Forms.DialogResult.OK Then
            LoadOPML()
        End If
        ManageListDialog.Dispose()
    End Sub


#End Region

End Class

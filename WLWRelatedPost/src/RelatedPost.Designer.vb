<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RelatedPost
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RelatedPost))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.PreviewLinkLabel = New System.Windows.Forms.LinkLabel
        Me.PostSourceLinkLabel = New System.Windows.Forms.LinkLabel
        Me.FeedSourceLinkLabel = New System.Windows.Forms.LinkLabel
        Me.OptionsLinkLabel = New System.Windows.Forms.LinkLabel
        Me.ManageListLinkLabel = New System.Windows.Forms.LinkLabel
        Me.AboutLinkLabel = New System.Windows.Forms.LinkLabel
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel
        Me.TitleTextBox = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.FilterButton = New System.Windows.Forms.Button
        Me.BodyTextBox = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.Label2 = New System.Windows.Forms.Label
        Me.FeedsComboBox = New System.Windows.Forms.ComboBox
        Me.PostDataGridView = New System.Windows.Forms.DataGridView
        Me.FeedTitleColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PubDateColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.URLColumn = New System.Windows.Forms.DataGridViewLinkColumn
        Me.FeedBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        CType(Me.PostDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FeedBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(342, 279)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel1.Controls.Add(Me.PreviewLinkLabel)
        Me.FlowLayoutPanel1.Controls.Add(Me.PostSourceLinkLabel)
        Me.FlowLayoutPanel1.Controls.Add(Me.FeedSourceLinkLabel)
        Me.FlowLayoutPanel1.Controls.Add(Me.OptionsLinkLabel)
        Me.FlowLayoutPanel1.Controls.Add(Me.ManageListLinkLabel)
        Me.FlowLayoutPanel1.Controls.Add(Me.AboutLinkLabel)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(12, 279)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(1)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(329, 37)
        Me.FlowLayoutPanel1.TabIndex = 2
        '
        'PreviewLinkLabel
        '
        Me.PreviewLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PreviewLinkLabel.AutoSize = True
        Me.PreviewLinkLabel.Location = New System.Drawing.Point(3, 0)
        Me.PreviewLinkLabel.Name = "PreviewLinkLabel"
        Me.PreviewLinkLabel.Size = New System.Drawing.Size(74, 13)
        Me.PreviewLinkLabel.TabIndex = 3
        Me.PreviewLinkLabel.TabStop = True
        Me.PreviewLinkLabel.Text = "Preview Insert"
        '
        'PostSourceLinkLabel
        '
        Me.PostSourceLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PostSourceLinkLabel.AutoSize = True
        Me.PostSourceLinkLabel.Location = New System.Drawing.Point(83, 0)
        Me.PostSourceLinkLabel.Name = "PostSourceLinkLabel"
        Me.PostSourceLinkLabel.Size = New System.Drawing.Size(98, 13)
        Me.PostSourceLinkLabel.TabIndex = 6
        Me.PostSourceLinkLabel.TabStop = True
        Me.PostSourceLinkLabel.Text = "Go To Post Source"
        '
        'FeedSourceLinkLabel
        '
        Me.FeedSourceLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FeedSourceLinkLabel.AutoSize = True
        Me.FeedSourceLinkLabel.Location = New System.Drawing.Point(187, 0)
        Me.FeedSourceLinkLabel.Name = "FeedSourceLinkLabel"
        Me.FeedSourceLinkLabel.Size = New System.Drawing.Size(64, 13)
        Me.FeedSourceLinkLabel.TabIndex = 8
        Me.FeedSourceLinkLabel.TabStop = True
        Me.FeedSourceLinkLabel.Text = "Go To Feed"
        '
        'OptionsLinkLabel
        '
        Me.OptionsLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OptionsLinkLabel.AutoSize = True
        Me.OptionsLinkLabel.Location = New System.Drawing.Point(256, 0)
        Me.OptionsLinkLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.OptionsLinkLabel.Name = "OptionsLinkLabel"
        Me.OptionsLinkLabel.Size = New System.Drawing.Size(43, 13)
        Me.OptionsLinkLabel.TabIndex = 7
        Me.OptionsLinkLabel.TabStop = True
        Me.OptionsLinkLabel.Text = "Options"
        '
        'ManageListLinkLabel
        '
        Me.ManageListLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageListLinkLabel.AutoSize = True
        Me.ManageListLinkLabel.Location = New System.Drawing.Point(3, 13)
        Me.ManageListLinkLabel.Name = "ManageListLinkLabel"
        Me.ManageListLinkLabel.Size = New System.Drawing.Size(126, 13)
        Me.ManageListLinkLabel.TabIndex = 9
        Me.ManageListLinkLabel.TabStop = True
        Me.ManageListLinkLabel.Text = "Manage Post Source List"
        '
        'AboutLinkLabel
        '
        Me.AboutLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AboutLinkLabel.AutoSize = True
        Me.AboutLinkLabel.Location = New System.Drawing.Point(135, 13)
        Me.AboutLinkLabel.Name = "AboutLinkLabel"
        Me.AboutLinkLabel.Size = New System.Drawing.Size(90, 13)
        Me.AboutLinkLabel.TabIndex = 5
        Me.AboutLinkLabel.TabStop = True
        Me.AboutLinkLabel.Text = "About This Plugin"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel5, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.PostDataGridView, 0, 3)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(12, 12)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(1)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 4
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(476, 261)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 5
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.TitleTextBox, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Label6, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.FilterButton, 4, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.BodyTextBox, 3, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Label5, 2, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(1, 57)
        Me.TableLayoutPanel5.Margin = New System.Windows.Forms.Padding(1)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(474, 30)
        Me.TableLayoutPanel5.TabIndex = 5
        '
        'TitleTextBox
        '
        Me.TitleTextBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitleTextBox.Location = New System.Drawing.Point(63, 3)
        Me.TitleTextBox.Name = "TitleTextBox"
        Me.TitleTextBox.Size = New System.Drawing.Size(126, 20)
        Me.TitleTextBox.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(47, 26)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Filter By Title:"
        '
        'FilterButton
        '
        Me.FilterButton.Location = New System.Drawing.Point(387, 3)
        Me.FilterButton.Name = "FilterButton"
        Me.FilterButton.Size = New System.Drawing.Size(75, 23)
        Me.FilterButton.TabIndex = 4
        Me.FilterButton.Text = "Clear Filter"
        Me.FilterButton.UseVisualStyleBackColor = True
        '
        'BodyTextBox
        '
        Me.BodyTextBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.BodyTextBox.Location = New System.Drawing.Point(255, 3)
        Me.BodyTextBox.Name = "BodyTextBox"
        Me.BodyTextBox.Size = New System.Drawing.Size(126, 20)
        Me.BodyTextBox.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(195, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 26)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Filter By Body:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(470, 26)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Click on a Post (row) and click on OK Or Double-Click on a Post (row) to inset it" & _
            "." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "To Filter the posts, just " & _
            "type in the Title and/of Body text  and the filter will automatically be applied" & _
            "."
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel3.Controls.Add(Me.Label2, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.FeedsComboBox, 1, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(1, 28)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(1, 2, 1, 1)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(474, 27)
        Me.TableLayoutPanel3.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Post Source:"
        '
        'FeedsComboBox
        '
        Me.FeedsComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.FeedsComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.FeedsComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FeedsComboBox.FormattingEnabled = True
        Me.FeedsComboBox.Location = New System.Drawing.Point(83, 3)
        Me.FeedsComboBox.Name = "FeedsComboBox"
        Me.FeedsComboBox.Size = New System.Drawing.Size(389, 21)
        Me.FeedsComboBox.TabIndex = 2
        '
        'PostDataGridView
        '
        Me.PostDataGridView.AllowUserToAddRows = False
        Me.PostDataGridView.AllowUserToDeleteRows = False
        Me.PostDataGridView.AutoGenerateColumns = False
        Me.PostDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.PostDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PostDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FeedTitleColumn, Me.PubDateColumn, Me.URLColumn})
        Me.PostDataGridView.DataSource = Me.FeedBindingSource
        Me.PostDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PostDataGridView.Location = New System.Drawing.Point(1, 89)
        Me.PostDataGridView.Margin = New System.Windows.Forms.Padding(1)
        Me.PostDataGridView.Name = "PostDataGridView"
        Me.PostDataGridView.ReadOnly = True
        Me.PostDataGridView.RowHeadersVisible = False
        Me.PostDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PostDataGridView.ShowCellErrors = False
        Me.PostDataGridView.ShowEditingIcon = False
        Me.PostDataGridView.Size = New System.Drawing.Size(474, 171)
        Me.PostDataGridView.TabIndex = 4
        '
        'FeedTitleColumn
        '
        Me.FeedTitleColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FeedTitleColumn.DataPropertyName = "Title"
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FeedTitleColumn.DefaultCellStyle = DataGridViewCellStyle4
        Me.FeedTitleColumn.FillWeight = 75.0!
        Me.FeedTitleColumn.HeaderText = "Title"
        Me.FeedTitleColumn.Name = "FeedTitleColumn"
        Me.FeedTitleColumn.ReadOnly = True
        '
        'PubDateColumn
        '
        Me.PubDateColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PubDateColumn.DataPropertyName = "PublicationDate"
        Me.PubDateColumn.FillWeight = 30.0!
        Me.PubDateColumn.HeaderText = "Published"
        Me.PubDateColumn.Name = "PubDateColumn"
        Me.PubDateColumn.ReadOnly = True
        '
        'URLColumn
        '
        Me.URLColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.URLColumn.DataPropertyName = "URL"
        Me.URLColumn.FillWeight = 25.0!
        Me.URLColumn.HeaderText = "URL"
        Me.URLColumn.Name = "URLColumn"
        Me.URLColumn.ReadOnly = True
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 5
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 59.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 87.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.Label3, 2, 0)
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel4.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(51, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Category:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(30, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Title:"
        '
        'RelatedPost
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(499, 318)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(515, 354)
        Me.Name = "RelatedPost"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Related Post"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        CType(Me.PostDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FeedBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PreviewLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AboutLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FeedsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PostDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents PostSourceLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents OptionsLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents FilterButton As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents FeedBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents BodyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TitleTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FeedTitleColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PubDateColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents URLColumn As System.Windows.Forms.DataGridViewLinkColumn
    Friend WithEvents FeedSourceLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ManageListLinkLabel As System.Windows.Forms.LinkLabel

End Class

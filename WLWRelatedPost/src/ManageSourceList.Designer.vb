<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ManageSourceList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ManageSourceList))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.ListTreeView = New System.Windows.Forms.TreeView
        Me.TreeContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddFeedPostSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.RenameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TreeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.AddGroupLinkLabel = New System.Windows.Forms.LinkLabel
        Me.AddFeedLinkLabel = New System.Windows.Forms.LinkLabel
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TreeContextMenuStrip.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(214, 308)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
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
        'ListTreeView
        '
        Me.ListTreeView.AllowDrop = True
        Me.ListTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListTreeView.ContextMenuStrip = Me.TreeContextMenuStrip
        Me.ListTreeView.ImageKey = "folder.png"
        Me.ListTreeView.ImageList = Me.TreeImageList
        Me.ListTreeView.LabelEdit = True
        Me.ListTreeView.Location = New System.Drawing.Point(12, 12)
        Me.ListTreeView.Name = "ListTreeView"
        Me.ListTreeView.SelectedImageKey = "folder.png"
        Me.ListTreeView.ShowNodeToolTips = True
        Me.ListTreeView.Size = New System.Drawing.Size(347, 286)
        Me.ListTreeView.TabIndex = 1
        '
        'TreeContextMenuStrip
        '
        Me.TreeContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddGroupToolStripMenuItem, Me.AddFeedPostSourceToolStripMenuItem, Me.ToolStripSeparator1, Me.RenameToolStripMenuItem, Me.ToolStripSeparator2, Me.DeleteToolStripMenuItem})
        Me.TreeContextMenuStrip.Name = "ContextMenuStrip1"
        Me.TreeContextMenuStrip.Size = New System.Drawing.Size(189, 104)
        '
        'AddGroupToolStripMenuItem
        '
        Me.AddGroupToolStripMenuItem.Image = CType(resources.GetObject("AddGroupToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AddGroupToolStripMenuItem.Name = "AddGroupToolStripMenuItem"
        Me.AddGroupToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.AddGroupToolStripMenuItem.Text = "Add Group"
        '
        'AddFeedPostSourceToolStripMenuItem
        '
        Me.AddFeedPostSourceToolStripMenuItem.Image = CType(resources.GetObject("AddFeedPostSourceToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AddFeedPostSourceToolStripMenuItem.Name = "AddFeedPostSourceToolStripMenuItem"
        Me.AddFeedPostSourceToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.AddFeedPostSourceToolStripMenuItem.Text = "Add Feed (Post Source)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(185, 6)
        '
        'RenameToolStripMenuItem
        '
        Me.RenameToolStripMenuItem.Name = "RenameToolStripMenuItem"
        Me.RenameToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.RenameToolStripMenuItem.Text = "Rename"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(185, 6)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Image = CType(resources.GetObject("DeleteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'TreeImageList
        '
        Me.TreeImageList.ImageStream = CType(resources.GetObject("TreeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TreeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TreeImageList.Images.SetKeyName(0, "folder.png")
        Me.TreeImageList.Images.SetKeyName(1, "feed.png")
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel1.Controls.Add(Me.AddGroupLinkLabel)
        Me.FlowLayoutPanel1.Controls.Add(Me.AddFeedLinkLabel)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(12, 308)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(199, 36)
        Me.FlowLayoutPanel1.TabIndex = 2
        '
        'AddGroupLinkLabel
        '
        Me.AddGroupLinkLabel.AutoSize = True
        Me.AddGroupLinkLabel.Location = New System.Drawing.Point(3, 0)
        Me.AddGroupLinkLabel.Name = "AddGroupLinkLabel"
        Me.AddGroupLinkLabel.Size = New System.Drawing.Size(92, 13)
        Me.AddGroupLinkLabel.TabIndex = 0
        Me.AddGroupLinkLabel.TabStop = True
        Me.AddGroupLinkLabel.Text = "Add Folder/Group"
        '
        'AddFeedLinkLabel
        '
        Me.AddFeedLinkLabel.AutoSize = True
        Me.AddFeedLinkLabel.Location = New System.Drawing.Point(3, 13)
        Me.AddFeedLinkLabel.Name = "AddFeedLinkLabel"
        Me.AddFeedLinkLabel.Size = New System.Drawing.Size(120, 13)
        Me.AddFeedLinkLabel.TabIndex = 1
        Me.AddFeedLinkLabel.TabStop = True
        Me.AddFeedLinkLabel.Text = "Add Feed (Post Source)"
        '
        'ManageSourceList
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(372, 349)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.ListTreeView)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(380, 340)
        Me.Name = "ManageSourceList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Manage Feeds/Post Sources"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TreeContextMenuStrip.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ListTreeView As System.Windows.Forms.TreeView
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents AddGroupLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents AddFeedLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents TreeContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TreeImageList As System.Windows.Forms.ImageList
    Friend WithEvents AddFeedPostSourceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RenameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class

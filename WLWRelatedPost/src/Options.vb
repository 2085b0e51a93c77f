''' <summary>
''' Edits the plugin's Settings object in a modal dialog. The caller passes that object to the
''' ShowDialog overload, which stores it before the form is shown. Load then fills the file picker
''' and delimiter combo box from it, and OK writes both values back into the same object. Cancel
''' closes without writing. Any close saves the dialog's position and size to application settings,
''' and the next load restores them.
''' </summary>
Public Class Options
    Dim _Settings As Settings
    ''' <summary>
    ''' _Settings must be assigned here before the form loads, because Options_Load reads it. The
    ''' parent is cast to IWin32Window, so it must implement that interface.
    ''' </summary>
    Overloads Function ShowDialog(ByVal parent As Object, _
                                  ByVal pluginSettings As Settings) As DialogResult
        _Settings = pluginSettings
        Return ShowDialog(CType(parent, IWin32Window))
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles OK_Button.Click

        _Settings.FeedOPML = FilePicker1.Filepath

        ' Combo index to delimiter: 0 is NewLine, 1 is SimpleSpace and 2 is NonBreakingSpace. No
        ' selection (-1) or any other index falls back to NewLine.
        Select Case FeedDeliminatorComboBox.SelectedIndex
            Case Is = -1
                _Settings.MultiFeedDelimiter = Settings.FeedDelimiterOptions.NewLine
            Case Is = 0
                _Settings.MultiFeedDelimiter = Settings.FeedDelimiterOptions.NewLine
            Case Is = 1
                _Settings.MultiFeedDelimiter = Settings.FeedDelimiterOptions.SimpleSpace
            Case Is = 2
                _Settings.MultiFeedDelimiter = Settings.FeedDelimiterOptions.NonBreakingSpace
            Case Else
                _Settings.MultiFeedDelimiter = Settings.FeedDelimiterOptions.NewLine
        End Select

        ' ShowDialog then returns OK, which tells the caller that the Settings object it passed in
        ' now holds the edited values.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Options_FormClosing(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                     Handles Me.FormClosing
        ' This runs on every close (OK, Cancel or the window's close box), so the dialog geometry
        ' is kept whatever the outcome.
        My.Settings.OptionDialogLocation = Me.Location
        My.Settings.OptionDialogSize = Me.Size
        My.Settings.Save()
    End Sub

    Private Sub Options_Load(ByVal sender As Object, _
                              ByVal e As System.EventArgs) _
                              Handles Me.Load

        FilePicker1.InitialDirectory = System.IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, _
                                                              "Windows Live Writer\Related Posts\")

        FilePicker1.Filepath = _Settings.FeedOPML

        ' This is the reverse of the OK mapping. An unrecognised delimiter selects index 0, so
        ' saving unchanged would store NewLine.
        Select Case (_Settings.MultiFeedDelimiter)
            Case Is = Settings.FeedDelimiterOptions.NewLine
                FeedDeliminatorComboBox.SelectedIndex = 0
            Case Is = Settings.FeedDelimiterOptions.SimpleSpace
                FeedDeliminatorComboBox.SelectedIndex = 1
            Case Is = Settings.FeedDelimiterOptions.NonBreakingSpace
                FeedDeliminatorComboBox.SelectedIndex = 2
            Case Else
                FeedDeliminatorComboBox.SelectedIndex = 0
        End Select

        ' A Height of -1 or less counts as no saved value and leaves the default placement. The
        ' size check below works the same way.
        If My.Settings.OptionDialogLocation.Height > -1 Then
            Me.Location = My.Settings.OptionDialogLocation
        End If

        If My.Settings.OptionDialogSize.Height > -1 Then
            Me.Size = My.Settings.OptionDialogSize
        End If

    End Sub

End Class

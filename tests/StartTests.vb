''' <summary>
''' Checks the main window as startup builds it from command-line sources: its title, minimum size
''' and icon, the source list filled from the arguments, a message for a file that cannot be opened,
''' a prefixed file argument, and the About dialog closing from its own button.
''' </summary>
Public Class StartTests
    Public Sub New()
        Support.Reset()
    End Sub

    <Fact>
    Public Sub StartOpensTheMainWindowWithTheCommandLineSource()
        Dim form As FileTreeForm = StartMainForm(FatImage)
        Try
            Assert.Equal(AppInfo.Title, form.Text)
            Assert.Equal(New Drawing.Size(600, 480), form.MinimumSize)
            Assert.NotNull(form.Icon)
            Dim item As ListViewItem = Assert.Single(form.SourceListView.Items.Cast(Of ListViewItem)())
            ' The list item's Tag is the same object held in SourceList.Items.
            Assert.Same(SourceList.Items(0), item.Tag)
            Assert.Equal("fat.img", item.Text)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub StartTellsOfASourceThatCannotBeOpened()
        ' Modal is started before the window, because the message box appears while the window is
        ' being created.
        Using modal As New Modal()
            Dim form As FileTreeForm = StartMainForm(Path.Combine(Folder, "missing.img"))
            form.Close()
            Assert.Single(modal.Messages)
        End Using
        Assert.Empty(SourceList.Items)
    End Sub

    <Fact>
    Public Sub JoinedFileArgumentIsOpenedAsASource()
        ' A prefix string joined to the path must still open the image itself as a source.
        Dim form As FileTreeForm = StartMainForm(StringTable.dbz(-1496899946) & FatImage)
        form.Close()
        Assert.Equal("fat.img", Assert.Single(SourceList.Items).Name())
    End Sub

    <Fact>
    Public Sub AboutClosesOnItsCloseButton()
        Dim form As FileTreeForm = StartMainForm()
        Dim about As AboutDialog = Nothing
        ' The About dialog lies outside the WinForms namespace, so Modal hands it to this callback
        ' once, which presses its close button.
        Using modal As New Modal(onForm:=Sub(shown)
                                             about = CType(shown, AboutDialog)
                                             about.ConfirmButton.PerformClick()
                                         End Sub)
            form.ToolStripMenuItem6.PerformClick()
        End Using
        form.Close()
        Assert.NotNull(about)
        ' Pressing the button hid the dialog.
        Assert.False(about.Visible)
    End Sub
End Class

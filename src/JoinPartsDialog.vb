' Lets the user join files that were split into numbered parts. On load, each entry in
' SplitParts.FirstParts starts a group, and same-length siblings in its folder whose names share
' its base name are added to it. Each group gets a row with a label listing the shortened paths, a
' size total and a join button tagged with the first part. A join click, under the
' VolumeContext.SyncRoot lock, collects the parts again, orders them by number, reads each part's
' data from its volume into a LayoutParser.SeparatorItem, writes it to a new file and starts a new
' instance of the program with that file. While the dialog is open every other open form is
' disabled, and closing it re-enables them all.
Partial Public NotInheritable Class JoinPartsDialog

    Private Sub JoinPartsDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Rows are built only when the user has not opted out or when the main form's join button
        ' is visible; otherwise the form loads with nothing rebuilt.
        If SplitParts.DontAsk = False OrElse AppHost.GetCurrent().GetMainForm.JoinPartsButton.Visible = True Then
            DetailsLinkLabel.Links.Clear()

            ' The first 20 characters of the label become the link, and
            ' DetailsLinkLabel_LinkClicked reads its LinkData.
            DetailsLinkLabel.Links.Add(0, 20).LinkData = StringTable.dbz(-1496901359)
            IconPictureBox.Image = System.Drawing.SystemIcons.Information.ToBitmap()
            IconPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage

            ' Finds a table nested inside another by control names; DirectCast throws if either
            ' control is missing or is not a TableLayoutPanel.
            Dim partsTable As TableLayoutPanel = DirectCast(DirectCast(Me.Controls.Item(StringTable.dbz(-1496947636)), TableLayoutPanel).Controls.Item(StringTable.dbz(-1496946921)), TableLayoutPanel)

            ' Clears the rows and resets the height to a base of 230, so each load rebuilds from
            ' scratch; every row then adds its group box height plus 7.
            partsTable.Controls.Clear()
            partsTable.RowStyles.Clear()
            partsTable.RowCount = 0
            Me.Height = 230
            ' Keyed by entry, so a duplicate entry in SplitParts.FirstParts makes Add throw.
            Dim groupTexts As New Dictionary(Of FileEntry, String)
            Dim groupSizes As New Dictionary(Of FileEntry, Long)
            ' Each first part seeds its group with its own path and size, and matching siblings
            ' are appended to both totals.
            For Each entry As FileEntry In SplitParts.FirstParts
                groupTexts.Add(entry, String.Concat(ShortenText(entry.GetPath()), StringTable.dbz(-1496887839)))
                groupSizes.Add(entry, entry.SizeInBytes)
                Dim entryName As String = entry.Name
                Dim suffixLength As Integer = 0
                ' Only the base name is used here; suffixLength is ignored during grouping.
                Dim baseName As String = SplitPartName(entryName, suffixLength)

                Dim folder As uz.FolderEntry = entry.GetParent()
                If folder IsNot Nothing Then
                    For Each sibling As FileEntry In folder.Children
                        If TypeOf sibling Is uz.FolderEntry Then Continue For
                        ' A sibling joins the group only if its name has the same length and
                        ' starts with the base name, ignoring case. If the base name is empty,
                        ' Left returns an empty string, so every same-length file in the folder
                        ' matches.
                        If sibling.Name.Length = entry.Name.Length Then
                            If Not sibling.Equals(entry) AndAlso
                            Microsoft.VisualBasic.Left(sibling.Name, baseName.Length).ToLower() =
                                baseName.ToLower() Then
                                Dim siblingText As String = ShortenText(sibling.GetPath())
                                groupTexts(entry) += String.Concat(siblingText, StringTable.dbz(-1496887839))
                                groupSizes(entry) += sibling.SizeInBytes
                            End If
                        End If
                    Next
                End If
            Next
            Dim rowIndex As Integer = 0
            For Each group As KeyValuePair(Of FileEntry, String) In groupTexts
                partsTable.RowStyles.Add(New RowStyle(SizeType.Absolute))
                partsTable.RowCount += 1
                ' Groups are numbered from 1 in the order of SplitParts.FirstParts.
                Dim groupBox As New GroupBox With {.Text = String.Concat(StringTable.dbz(-1496947034), CStr(rowIndex + 1), StringTable.dbz(-1496888215), EventPump.FormatBytes(groupSizes(group.Key))),
                    .Dock = DockStyle.Fill, .AutoSize = True
                }
                ' The group box goes in column 0 and the join button in column 1 of the row just
                ' added, at index RowCount - 1.
                partsTable.Controls.Add(groupBox, 0, partsTable.RowCount - 1)
                Dim groupLabel As New Label With {
                                        .Text = group.Value, .Name = String.Concat(StringTable.dbz(-1496947119), partsTable.RowCount),
                                                .AutoSize = True, .Dock = DockStyle.Fill,
                                .Padding = New Padding(15, 5, 5, 0)
                                    }
                groupBox.Controls.Add(groupLabel)
                Dim joinButton As New Button With {
                    .Text = StringTable.dbz(-1496947122), .Name = String.Concat(StringTable.dbz(-1496947081), partsTable.RowCount), .Anchor = AnchorStyles.None, .Width = 150, .Height = 30
                }
                ' The Tag carries the first part to JoinButton_Click, which rebuilds the group
                ' from it rather than from the label text.
                joinButton.Tag = group.Key
                AddHandler joinButton.Click, AddressOf JoinButton_Click
                partsTable.Controls.Add(joinButton, 1, partsTable.RowCount - 1)

                groupLabel.TextAlign = ContentAlignment.MiddleCenter
                Dim textGraphics As Graphics = groupLabel.CreateGraphics()
                ' Measures the text wrapped at the group box width, and the row is made 50 pixels
                ' taller than the text; for example, text 40 pixels high gives a 90-pixel row.
                Dim textSize As System.Drawing.SizeF = textGraphics.MeasureString(group.Value, groupLabel.Font, groupBox.Width)
                Dim pixelSize As System.Drawing.Size = textSize.ToSize()
                partsTable.RowStyles.Item(rowIndex).Height = pixelSize.Height + 50
                partsTable.RowStyles.Item(rowIndex).SizeType = SizeType.Absolute
                Me.Height += (groupBox.Height + 7)
                textGraphics.Dispose()
                rowIndex += 1
            Next

            ' Centers the dialog on the main form. For example, a main form with Left 100 and
            ' Width 800 has its center at 500, so a 400-wide dialog gets Left 300.
            Dim ownerCenterX As Integer = AppHost.GetCurrent().GetMainForm.Left + (AppHost.GetCurrent().GetMainForm.Width \ 2)
            Dim ownerCenterY As Integer = AppHost.GetCurrent().GetMainForm.Top + (AppHost.GetCurrent().GetMainForm.Height \ 2)
            Me.Left = ownerCenterX - (Me.Width \ 2)
            Me.Top = ownerCenterY - (Me.Height \ 2)
            ' The main form becomes the owner only when no owner was already set.
            Owner = CType(IIf(Owner Is Nothing, AppHost.GetCurrent().GetMainForm, Owner), Form)

            ' Disables every open form, including this one, and then re-enables only this dialog
            ' so it behaves modally; JoinPartsDialog_FormClosing reverses this.
            For Each openForm As System.Windows.Forms.Form In Application.OpenForms
                openForm.Enabled = False
            Next
            Enabled = True
            ' The check box shows only while the main form's join button is hidden, and
            ' DontAskCheckBox_CheckedChanged keeps the two in step.
            DontAskCheckBox.Visible = Not AppHost.GetCurrent().GetMainForm.JoinPartsButton.Visible
            EventPump.DoEvents()
        End If
    End Sub

    ''' <summary>Returns the file name without its numbered extension and sets the extension length (empty if no extension is found)</summary>
    Private Function SplitPartName(ByVal name As String, ByRef suffixLength As Integer) As String
        Dim baseName As String = String.Empty
        ' The default suffix length is 3, used when the marker sits four characters from the end.
        suffixLength = 3
        ' A name shorter than 4 characters gives an empty base name and keeps suffixLength at 3.
        If name.Length < 4 Then Return baseName

        ' If the character fourth from the end matches either marker, the last 4 characters are
        ' dropped; a 10-character name is tested at index 6 and keeps its first 6 characters.
        If name(name.Length - 4) = StringTable.dbz(-1496889570) Or name(name.Length - 4) = StringTable.dbz(-1496947097) Then
            baseName = Microsoft.VisualBasic.Left(name, name.Length - 4)
        End If

        ' A marker sixth from the end overrides the first test and sets a five-character suffix; a
        ' 12-character name is tested at index 6 and keeps 6 characters.
        If name.Length > 6 AndAlso name(name.Length - 6) = StringTable.dbz(-1496947097) Then
            baseName = Microsoft.VisualBasic.Left(name, name.Length - 6)
            suffixLength = 5
        End If

        Return baseName
    End Function

    Private Function ShortenText(ByVal text As String) As String
        ' Estimates how many characters fit at 7 pixels each in the width left after the button
        ' column and a 45-pixel margin. For example, Width 600 with a 150-wide column gives (600 -
        ' 195) \ 7 = 57.
        Dim maxLength As Integer = (Me.Width - (PartsLayout.ColumnStyles.Item(1).Width + 45)) \ 7
        If text.Length > maxLength Then
            ' Keeps maxLength \ 2 characters from each end around a middle marker; with 57, that
            ' is 28 from the start and 28 from the end.
            text = Microsoft.VisualBasic.Left(text, maxLength \ 2) & StringTable.dbz(-1496897971) & Microsoft.VisualBasic.Right(text, maxLength \ 2)
        End If
        Return text
    End Function

    Private Sub DontAskCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DontAskCheckBox.CheckedChanged
        ' After every change, SplitParts.DontAsk and the main form's join button visibility hold
        ' the same value.
        SplitParts.DontAsk = DontAskCheckBox.Checked

        AppHost.GetCurrent().GetMainForm.JoinPartsButton.Visible = SplitParts.DontAsk
    End Sub

    Friend Sub JoinButton_Click(sender As Object, eventArgs As EventArgs)
        ' Holds the lock for the whole join, so the volume reads and the output write happen under
        ' one lock.
        SyncLock VolumeContext.SyncRoot

            Try

                Dim clickedEntry As FileEntry = DirectCast(DirectCast(sender, Button).Tag, FileEntry)
                If clickedEntry Is Nothing Then
                    Log.Info(StringTable.dbz(-1496947169))
                    Return
                End If

                Dim folder As uz.FolderEntry = clickedEntry.GetParent
                If folder Is Nothing Then
                    Log.Info(StringTable.dbz(-1496947200))
                    Return
                End If

                ' Paired with CancellationCheck.Finish after the write and in the Catch.
                CancellationCheck.ReportStatus(StringTable.dbz(-1496947160), False, True, Nothing, False)

                Dim suffixLength As Integer = 0

                Dim baseName As String = SplitPartName(clickedEntry.Name, suffixLength)

                Log.Info(StringTable.dbz(-1496948245), baseName, suffixLength, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                ' SortedList keys the parts by number so they are appended in ascending order; a
                ' second candidate with the same number makes Add throw, which lands in the Catch.
                Dim parts As New SortedList(Of Integer, FileEntry)
                For Each candidate As FileEntry In folder.Children
                    If TypeOf candidate Is uz.FolderEntry Then Continue For
                    If candidate.Name.Length = clickedEntry.Name.Length Then
                        Log.Info(StringTable.dbz(-1496948341), candidate.Name(baseName.Length), candidate.Name, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        Dim partNumber As Integer = 0
                        ' A name with this ending keeps part number 0; a name whose other suffix is
                        ' not a number is no part and is skipped.
                        If Not Microsoft.VisualBasic.Right(candidate.Name.ToLower(), 4) = StringTable.dbz(-1496906955) Then
                            ' Mid takes the last suffixLength characters; for a 9-character name
                            ' and suffixLength 3, that is characters 7 to 9.
                            If Not IsNumeric(Microsoft.VisualBasic.Mid(candidate.Name, candidate.Name.Length - suffixLength + 1, suffixLength)) Then Continue For
                            partNumber = CInt(Microsoft.VisualBasic.Mid(candidate.Name, candidate.Name.Length - suffixLength + 1, suffixLength))
                        End If
                        Log.Info(StringTable.dbz(-1496948303), partNumber, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        ' The base-name check runs after the number is parsed, so a non-matching
                        ' file is parsed but never added.
                        If Microsoft.VisualBasic.Left(candidate.Name, baseName.Length).ToLower() = baseName.ToLower() Then
                            parts.Add(partNumber, candidate)
                        End If
                    End If
                Next

                ' Returns when no candidate matched, so nothing is written.
                If parts.Count = 0 Then Return

                Dim layout As New LayoutParser.SeparatorItem
                layout.SetLabel(StringTable.dbz(-1496880259))
                For Each part As FileEntry In parts.Values
                    ' Each chunk holds SizeInBytes bytes read from the part's DataOffset on the
                    ' volume at VolumeIndex.
                    Dim chunk As New ud.DataChunk(part.SizeInBytes, VolumeContext.Volumes(part.VolumeIndex).ReadRange(part.DataOffset, part.SizeInBytes, False))
                    Log.Info(StringTable.dbz(-1496948314), clickedEntry.Name, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    layout.AddItem(chunk)
                Next
                ' The output name is the base name, a marker, the number of parts and an ending;
                ' three parts give the count 3.
                Dim outputPath As String = String.Concat(baseName, StringTable.dbz(-1496947097), CStr(parts.Count), StringTable.dbz(-1496948401))

                ' FileMode.Create overwrites an existing file of that name, and the path is
                ' relative to the current directory.
                Checkpoint.OutputStream = New System.IO.FileStream(outputPath, System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite, System.IO.FileShare.ReadWrite)
                e.WriteLayout(layout)
                ' The stream is closed before the new process is started on the file.
                Checkpoint.OutputStream.Close()
                CancellationCheck.Finish()
                Log.Info(String.Concat(StringTable.dbz(-1496899946), outputPath))
                DiagnosticLog.Write(StringTable.dbz(-1496948353), baseName, layout.Capacity, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Starts a new instance of the tool with the joined file as its one quoted argument.
                Diagnostics.Process.Start(Application.ExecutablePath, String.Concat("""", StringTable.dbz(-1496899946), outputPath, """"))

                ' The dialog closes itself only when its layout has exactly one row style.
                If PartsLayout.RowStyles.Count = 1 Then
                    Me.Close()
                End If

            Catch ex As Exception
                ' Ends the progress display started before the write, but only if it is still
                ' visible.
                If AppHost.GetCurrent().Progress.Visible Then CancellationCheck.Finish()
                If Checkpoint.OutputStream IsNot Nothing Then Checkpoint.OutputStream.Close()
                Log.Info(StringTable.dbz(-1496948467), ex.Message, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Clears the busy cursor, since the normal path does not reach this point.
                EventPump.WaitCursor.SetBusy(False)
            End Try
        End SyncLock
    End Sub

    Private Sub DetailsLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles DetailsLinkLabel.LinkClicked
        ' Opens the LinkData set at load with the system's default handler for it.
        Diagnostics.Process.Start(e.Link.LinkData.ToString())
        DiagnosticLog.Write(StringTable.dbz(-1496948445))
    End Sub

    Private Sub CancelActionButton_Click(sender As Object, e As EventArgs) Handles CancelActionButton.Click
        Close()
    End Sub

    Private Sub JoinPartsDialog_FormClosing(sender As System.Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Re-enables every form that the load step disabled, whichever way the dialog closes.
        For Each openForm As System.Windows.Forms.Form In Application.OpenForms
            openForm.Enabled = True
        Next
        AppHost.GetCurrent().GetMainForm.BringToFront()

        ' Pumps pending messages so the re-enabled forms repaint before the dialog goes away.
        EventPump.DoEvents()

    End Sub

End Class

Friend Enum DialogOutcome
    None
    Search
End Enum

''' <summary>How the words of a search combine; in the order of the dialog's list.</summary>
Friend Enum KindFilter As Byte
    [OR]
    [AND]
    [NOT]
End Enum

''' <summary>Which part of a file the words are matched against; in the order of the dialog's list.</summary>
Friend Enum ScopeFilter As Byte
    FileName
    FileExtension
    FilePath
End Enum

Partial Class SearchFilterForm
    ''' <summary>The dialog is kept, with its last search, for the next one.</summary>
    Friend Shared RememberSearch As Boolean = True
End Class

''' <summary>
''' A search over the found files: -1 for a size bound not in use, Date.MinValue for a date not
''' in use, Nothing for the folder to search all volumes.
''' </summary>
Friend Class SearchQuery
    Friend ReadOnly Words() As String
    Friend ReadOnly Kind As KindFilter
    Friend ReadOnly Folder As FolderEntry
    Friend ReadOnly Scope As ScopeFilter
    Friend ReadOnly MinBytes, MaxBytes As Long
    Friend ReadOnly ModifiedSince, CreatedSince, UnusedSince As Date

    Friend Sub New(ByVal searchText As String, ByVal kind As KindFilter, ByVal folder As FolderEntry, ByVal scope As ScopeFilter, ByVal minBytes As Long, ByVal maxBytes As Long, ByVal modifiedSince As Date, ByVal createdSince As Date, ByVal unusedSince As Date)
        Words = searchText.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Me.Kind = kind
        Me.Folder = folder
        Me.Scope = scope
        Me.MinBytes = minBytes
        Me.MaxBytes = maxBytes
        Me.ModifiedSince = modifiedSince
        Me.CreatedSince = createdSince
        Me.UnusedSince = unusedSince
    End Sub

    ''' <summary>The files below the folder, or below each root when no folder is set, that match.</summary>
    Friend Function Apply(ByVal roots As IEnumerable(Of FolderEntry)) As List(Of FileEntry)
        Dim found As New List(Of FileEntry)
        For Each root As FolderEntry In If(Folder Is Nothing, roots, New FolderEntry() {Folder})
            Collect(root, found)
        Next
        Return found
    End Function

    Private Sub Collect(ByVal folder As FolderEntry, ByVal found As List(Of FileEntry))
        For Each entry As FileEntry In folder.Children
            If TypeOf entry Is FolderEntry Then
                Collect(CType(entry, FolderEntry), found)
            ElseIf Matches(entry) Then
                found.Add(entry)
            End If
        Next
    End Sub

    Friend Function Matches(ByVal entry As FileEntry) As Boolean
        If MinBytes >= 0 AndAlso entry.SizeInBytes < MinBytes Then Return False
        If MaxBytes >= 0 AndAlso entry.SizeInBytes > MaxBytes Then Return False
        If ModifiedSince <> Date.MinValue AndAlso entry.Modified < ModifiedSince.Date Then Return False
        If CreatedSince <> Date.MinValue AndAlso entry.Created < CreatedSince.Date Then Return False
        If UnusedSince <> Date.MinValue AndAlso entry.Accessed >= UnusedSince Then Return False
        If Words.Length = 0 Then Return True
        Dim text As String = entry.Name
        If Scope = ScopeFilter.FileExtension Then text = IO.Path.GetExtension(text).TrimStart("."c)
        If Scope = ScopeFilter.FilePath Then text = entry.GetPath()
        Dim hits As Integer = Words.Count(Function(word) text.IndexOf(word, StringComparison.OrdinalIgnoreCase) >= 0)
        Select Case Kind
            Case KindFilter.AND : Return hits = Words.Length
            Case KindFilter.NOT : Return hits = 0
            Case Else : Return hits > 0
        End Select
    End Function
End Class

Imports System.Text.RegularExpressions

''' <summary>Files split into numbered parts (name.001, name.002, ...) found by a scan.</summary>
Friend Module SplitParts
    ''' <summary>The first part of each group found.</summary>
    Friend FirstParts As New List(Of FileEntry)
    ''' <summary>Don't ask again to join parts before recovering.</summary>
    Friend DontAsk As Boolean

    ''' <summary>Adds the first part of each group of two or more numbered parts below folder.</summary>
    Friend Sub FindGroups(ByVal folder As FolderEntry)
        Dim groups As New Dictionary(Of String, List(Of FileEntry))(StringComparer.OrdinalIgnoreCase)
        For Each entry As FileEntry In folder.Children
            If TypeOf entry Is FolderEntry Then
                FindGroups(CType(entry, FolderEntry))
                Continue For
            End If
            Dim part As Match = Regex.Match(entry.Name, "^(.+)\.\d{3}$")
            If Not part.Success Then Continue For
            If Not groups.ContainsKey(part.Groups(1).Value) Then groups.Add(part.Groups(1).Value, New List(Of FileEntry))
            groups(part.Groups(1).Value).Add(entry)
        Next
        For Each group As List(Of FileEntry) In groups.Values
            If group.Count < 2 Then Continue For
            FirstParts.Add(group.OrderBy(Function(entry) entry.Name, StringComparer.OrdinalIgnoreCase).First())
        Next
    End Sub

    ''' <summary>
    ''' Shows the join dialog when parts were found and asking is on, or when forced; True when
    ''' it was shown, so the caller stops.
    ''' </summary>
    Friend Function AskToJoin(ByVal force As Boolean) As Boolean
        If FirstParts.Count = 0 OrElse (DontAsk AndAlso Not force) Then Return False
        Using dialog As New JoinPartsDialog()
            dialog.ShowDialog(AppHost.GetCurrent().GetMainForm)
        End Using
        Return True
    End Function
End Module

Imports System.Text.RegularExpressions

''' <summary>Files split into numbered parts (name.001, name.002, ...) found by a scan.</summary>
Friend Module uk
    ''' <summary>The first part of each group found.</summary>
    Friend gmj As New List(Of FileEntry)
    ''' <summary>Don't ask again to join parts before recovering.</summary>
    Friend gmm As Boolean

    ''' <summary>Adds the first part of each group of two or more numbered parts below folder.</summary>
    Friend Sub FindGroups(ByVal folder As FolderEntry)
        Dim groups As New Dictionary(Of String, List(Of FileEntry))(StringComparer.OrdinalIgnoreCase)
        For Each entry As FileEntry In folder.__n84ba479adf95a5e15d9e507a
            If TypeOf entry Is FolderEntry Then
                FindGroups(CType(entry, FolderEntry))
                Continue For
            End If
            Dim part As Match = Regex.Match(entry.__nae538b7355117840bb55ac80, "^(.+)\.\d{3}$")
            If Not part.Success Then Continue For
            If Not groups.ContainsKey(part.Groups(1).Value) Then groups.Add(part.Groups(1).Value, New List(Of FileEntry))
            groups(part.Groups(1).Value).Add(entry)
        Next
        For Each group As List(Of FileEntry) In groups.Values
            If group.Count < 2 Then Continue For
            gmj.Add(group.OrderBy(Function(entry) entry.__nae538b7355117840bb55ac80, StringComparer.OrdinalIgnoreCase).First())
        Next
    End Sub

    ''' <summary>
    ''' Shows the join dialog when parts were found and asking is on, or when forced; True when
    ''' it was shown, so the caller stops.
    ''' </summary>
    Friend Function gmp(ByVal force As Boolean) As Boolean
        If gmj.Count = 0 OrElse (gmm AndAlso Not force) Then Return False
        Using dialog As New xr()
            dialog.ShowDialog(AppHost.GetCurrent().GetMainForm)
        End Using
        Return True
    End Function
End Module

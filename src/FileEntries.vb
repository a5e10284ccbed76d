''' <summary>A node of the found tree; SizeInBytes is its size in bytes, a folder's counting all below it.</summary>
Friend Class FoundNode
    Friend SizeInBytes As Long
End Class

Namespace uz

    Friend Enum EntryState
        None
    End Enum

    ''' <summary>Counts the files of a folder that were dropped from a transfer.</summary>
    Friend Class EntryCounter
        Friend Count As Integer

        Friend Sub Increment()
            Count += 1
        End Sub
    End Class

    ''' <summary>A found file: its data starts at byte DataOffset of volume VolumeIndex (VolumeContext.Volumes).</summary>
    Friend Class FileEntry
        Inherits FoundNode
        Friend VolumeIndex As Integer
        Friend DataOffset As Long
        Friend Created, Modified, Accessed As Date
        Friend State As EntryState
        Private ReadOnly _name As String
        Private ReadOnly _parent As FolderEntry

        Friend Sub New(ByVal name As String, ByVal size As Long, ByVal parent As FolderEntry, ByVal volume As Integer, ByVal offset As Long)
            _name = name
            SizeInBytes = size
            _parent = parent
            VolumeIndex = volume
            DataOffset = offset
            If parent IsNot Nothing Then parent.Children.Add(Me)
            Do While parent IsNot Nothing
                parent.SizeInBytes += size
                parent = parent.GetParent()
            Loop
        End Sub

        Friend ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Friend Function GetParent() As FolderEntry
            Return _parent
        End Function

        ''' <summary>The path from the volume's root folder down to this entry.</summary>
        Friend Function GetPath() As String
            If _parent Is Nothing Then Return _name
            Return IO.Path.Combine(_parent.GetPath(), _name)
        End Function
    End Class

    Friend Class FolderEntry
        Inherits FileEntry
        Friend Children As New List(Of FileEntry)
        Friend DroppedFiles As New EntryCounter

        Friend Sub New(ByVal name As String, ByVal parent As FolderEntry, ByVal volume As Integer)
            MyBase.New(name, 0, parent, volume, 0)
        End Sub

        Friend Sub SetState(ByVal value As EntryState, ByVal recursive As Boolean)
            State = value
            For Each child As FileEntry In Children
                If recursive AndAlso TypeOf child Is FolderEntry Then
                    CType(child, FolderEntry).SetState(value, True)
                Else
                    child.State = value
                End If
            Next
        End Sub
    End Class

End Namespace

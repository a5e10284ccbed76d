''' <summary>A node of the found tree; fdx is its size in bytes, a folder's counting all below it.</summary>
Friend Class tn
    Friend fdx As Long
End Class

Namespace uz

    Friend Enum vb
        None
    End Enum

    ''' <summary>Counts the files of a folder that were dropped from a transfer.</summary>
    Friend Class EntryCounter
        Friend Count As Integer

        Friend Sub eje()
            Count += 1
        End Sub
    End Class

    ''' <summary>A found file: its data starts at byte bgl of volume bhn (VolumeContext.gjc).</summary>
    Friend Class FileEntry
        Inherits tn
        Friend bhn As Integer
        Friend bgl As Long
        Friend Created, Modified, Accessed As Date
        Friend State As vb
        Private ReadOnly _name As String
        Private ReadOnly _parent As FolderEntry

        Friend Sub New(ByVal name As String, ByVal size As Long, ByVal parent As FolderEntry, ByVal volume As Integer, ByVal offset As Long)
            _name = name
            fdx = size
            _parent = parent
            bhn = volume
            bgl = offset
            If parent IsNot Nothing Then parent.__n84ba479adf95a5e15d9e507a.Add(Me)
            Do While parent IsNot Nothing
                parent.fdx += size
                parent = parent.__n46f26c6aebcb8396da75bf1c()
            Loop
        End Sub

        Friend ReadOnly Property __nae538b7355117840bb55ac80 As String
            Get
                Return _name
            End Get
        End Property

        Friend Function __n851b10762aed03264f09c3a6() As Long
            Return fdx
        End Function

        Friend Function __n46f26c6aebcb8396da75bf1c() As FolderEntry
            Return _parent
        End Function

        ''' <summary>The path from the volume's root folder down to this entry.</summary>
        Friend Function bhp() As String
            If _parent Is Nothing Then Return _name
            Return IO.Path.Combine(_parent.bhp(), _name)
        End Function
    End Class

    Friend Class FolderEntry
        Inherits FileEntry
        Friend __n84ba479adf95a5e15d9e507a As New List(Of FileEntry)
        Friend fdb As New EntryCounter

        Friend Sub New(ByVal name As String, ByVal parent As FolderEntry, ByVal volume As Integer)
            MyBase.New(name, 0, parent, volume, 0)
        End Sub

        Friend Sub SetState(ByVal value As vb, ByVal recursive As Boolean)
            State = value
            For Each child As FileEntry In __n84ba479adf95a5e15d9e507a
                If recursive AndAlso TypeOf child Is FolderEntry Then
                    CType(child, FolderEntry).SetState(value, True)
                Else
                    child.State = value
                End If
            Next
        End Sub
    End Class

End Namespace

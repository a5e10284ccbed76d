Imports System.IO
Imports System.Runtime.InteropServices

Namespace e

    Friend Enum NodeKind
        None
        FolderWith
    End Enum

    <Flags()> _
    Friend Enum PartitionFlag
        None = 0
        sourceGpt = 1
        sourceMbr = 2
        sourceBKP = 4
    End Enum

    ''' <summary>
    ''' A source, or a part of one: a run of 512-byte sectors. Every read goes through ReadAt,
    ''' which each kind of item gives from its own data.
    ''' </summary>
    Friend Class LayoutItem
        Friend Distance As Long
        Friend EndOffsets As New List(Of Long)
        Friend Role As NodeKind
        Friend bto As String = String.Empty
        Friend btq As String = String.Empty
        Friend Flags As PartitionFlag
        Protected _name As String = String.Empty
        Protected _key As String = String.Empty
        Protected _label As String = String.Empty
        Protected _length As Long

        ''' <summary>Length in bytes.</summary>
        Friend Overridable ReadOnly Property Capacity As Long
            Get
                Return _length
            End Get
        End Property

        Friend ReadOnly Property SectorCount As Long
            Get
                Return (Capacity + 511) \ 512
            End Get
        End Property

        Friend Function BytesPerSector() As Long
            Return 512
        End Function

        Friend Overridable Function Key() As String
            Return _key
        End Function

        Friend Function Name() As String
            Return _name
        End Function

        Friend Function Description() As String
            Return String.Concat(_name, " ", _label, " ", SectorCount, "x512")
        End Function

        Friend Function Label() As String
            Return _label
        End Function

        Friend Sub SetLabel(ByVal label As String)
            _label = label
        End Sub

        Friend Sub AddFlag(ByVal flag As PartitionFlag)
            Flags = Flags Or flag
        End Sub

        ''' <summary>Reads up to count bytes at position; returns how many were read.</summary>
        Friend Overridable Function ReadAt(ByVal position As Long, ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            Return 0
        End Function

        ''' <summary>The bytes from position to at most position + length, fewer at the end.</summary>
        Friend Function ReadRange(ByVal position As Long, ByVal length As Long, ByVal flag As Boolean) As Byte()
            Dim n As Long = Math.Max(0, Math.Min(length, Capacity - position))
            Dim data(CInt(n) - 1) As Byte
            Dim done As Integer = 0
            Do While done < n
                Dim got As Integer = ReadAt(position + done, data, done, CInt(n) - done)
                If got <= 0 Then Exit Do
                done += got
            Loop
            If done < n Then ReDim Preserve data(done - 1)
            Return data
        End Function

        ''' <summary>The optional arguments are kept in the callers' form; the read does not use them.</summary>
        Friend Function ReadBytes(ByVal sector As Long, ByVal offset As Integer, ByVal length As Long, Optional ByVal progress As Object = Nothing, Optional ByVal whole As Boolean = True, Optional ByVal raw As Boolean = False) As Byte()
            Return ReadRange(sector * 512 + offset, length, raw)
        End Function

        ''' <summary>Fills buffer with one sector; False, and buffer untouched, past either end.</summary>
        Friend Function ReadSector(ByVal sector As Long, ByRef buffer As SectorBuffer, ByVal flag As Boolean) As Boolean
            If sector < 0 OrElse sector >= SectorCount Then Return False
            Dim data As Byte() = ReadRange(sector * 512, 512, flag)
            buffer = New SectorBuffer()
            Array.Copy(data, buffer.Data, data.Length)
            Return True
        End Function

        Public Overrides Function ToString() As String
            Return If(_label = String.Empty, _name, String.Concat(_name, " ", _label))
        End Function
    End Class

    ''' <summary>One 512-byte sector.</summary>
    Friend Class SectorBuffer
        Friend Data As Byte() = New Byte(511) {}

        Friend Function ByteAt(ByVal index As Integer) As Byte
            Return Data(index)
        End Function

        ''' <summary>Copies length bytes from offset into a StructLayout class.</summary>
        Friend Sub ReadStructure(ByVal offset As Integer, ByVal length As Integer, ByVal target As Object)
            Dim size As Integer = Math.Max(length, Marshal.SizeOf(target))
            Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
            Try
                Marshal.Copy(New Byte(size - 1) {}, 0, ptr, size)
                Marshal.Copy(Data, offset, ptr, length)
                Try
                    Marshal.PtrToStructure(ptr, target)
                Catch ex As ArgumentException
                    ' Mono reads ANSI text as UTF-8 and refuses bytes that Windows would map; in
                    ' the ANSI text fields those bytes are read as "?".
                    If target.GetType().StructLayoutAttribute.CharSet = CharSet.Unicode Then Throw
                    For Each field As Reflection.FieldInfo In target.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
                        Dim text As MarshalAsAttribute = CType(Attribute.GetCustomAttribute(field, GetType(MarshalAsAttribute)), MarshalAsAttribute)
                        If text Is Nothing OrElse text.Value <> UnmanagedType.ByValTStr Then Continue For
                        Dim start As Integer = CType(Attribute.GetCustomAttribute(field, GetType(FieldOffsetAttribute)), FieldOffsetAttribute).Value
                        For i As Integer = start To start + text.SizeConst - 1
                            If Marshal.ReadByte(ptr, i) >= &H80 Then Marshal.WriteByte(ptr, i, &H3F)
                        Next
                    Next
                    Marshal.PtrToStructure(ptr, target)
                End Try
            Finally
                Marshal.FreeHGlobal(ptr)
            End Try
        End Sub
    End Class

    ''' <summary>A disk image file as a source.</summary>
    Friend Class ImageLayoutItem
        Inherits LayoutItem
        Private ReadOnly _stream As FileStream

        Friend Sub New(ByVal fileName As String)
            _stream = New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            _name = Path.GetFileName(fileName)
            _key = Path.GetFullPath(fileName)
            _length = _stream.Length
        End Sub

        Friend Overrides Function ReadAt(ByVal position As Long, ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            SyncLock _stream
                _stream.Position = position
                Return _stream.Read(buffer, offset, count)
            End SyncLock
        End Function

        ''' <summary>Sectors read at a time when the image is copied: 64 KiB, or the whole of a smaller one.</summary>
        Friend Function BufferSectorCount() As Long
            Return Math.Max(1, Math.Min(128, SectorCount))
        End Function

        ''' <summary>Keeps other programs from writing to the image while it is copied.</summary>
        Friend Sub StartLock()
            Try
                _stream.Lock(0, _stream.Length)
            Catch ex As IOException
                Log.Info(ex.Message)
            End Try
        End Sub
    End Class

    ''' <summary>Writes a layout's bytes, child after child, to Checkpoint.OutputStream.</summary>
    Friend Module LayoutWriter
        Friend Sub WriteLayout(ByVal layout As LayoutItem)
            Dim buffer(1048575) As Byte
            Dim position As Long = 0
            Do While position < layout.Capacity
                Dim got As Integer = layout.ReadAt(position, buffer, 0, CInt(Math.Min(buffer.Length, layout.Capacity - position)))
                If got <= 0 Then Exit Do
                Checkpoint.OutputStream.Write(buffer, 0, got)
                position += got
                CancellationCheck.SetProgress(position / layout.Capacity)
            Loop
        End Sub
    End Module

End Namespace

Namespace ud

    ''' <summary>Bytes held in memory, such as one part of a split file.</summary>
    Friend Class DataChunk
        Inherits e.LayoutItem
        Private ReadOnly _data As Byte()

        Friend Sub New(ByVal length As Long, ByVal data As Byte())
            _data = data
            _length = Math.Min(length, data.Length)
        End Sub

        Friend Overrides Function ReadAt(ByVal position As Long, ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            Dim n As Integer = CInt(Math.Max(0, Math.Min(count, _length - position)))
            If n > 0 Then Array.Copy(_data, position, buffer, offset, n)
            Return n
        End Function
    End Class

End Namespace

Friend Module DiskModel
    ''' <summary>A new zeroed sector each time.</summary>
    Friend ReadOnly Property EmptySector As SectorBuffer
        Get
            Return New SectorBuffer()
        End Get
    End Property
End Module

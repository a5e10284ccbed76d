Imports System.Runtime.InteropServices.ComTypes

' Stand-in for the virtual-file SDK's .NET wrapper (a native DLL that can't be had here). It has
' no native part to start, so Init refuses, and the callers fall back as they are written to.
Namespace BoxedAppSDK
    Friend NotInheritable Class NativeMethods
        Friend Enum EFileAccess As UInteger
            GenericWrite = &H40000000UI
        End Enum

        Friend Enum EFileShare As UInteger
            Read = 1
        End Enum

        Friend Enum ECreationDisposition As UInteger
            [New] = 1
        End Enum

        Friend Enum EFileAttributes As UInteger
            Normal = &H80
        End Enum

        Private Shared _context As String

        Friend Shared Sub BoxedAppSDK_SetContext(ByVal context As String)
            _context = context
        End Sub

        Friend Shared Sub BoxedAppSDK_Init()
            Throw New PlatformNotSupportedException("The virtual-file SDK is not available here.")
        End Sub

        Friend Shared Sub BoxedAppSDK_Exit()
        End Sub

        ''' <summary>
        ''' Throws as well, where the SDK would return a handle to a virtual file backed by the
        ''' stream, so the stream given here is never read.
        ''' </summary>
        Friend Shared Function BoxedAppSDK_CreateVirtualFileBasedOnIStream(ByVal path As String, ByVal access As EFileAccess, ByVal share As EFileShare, ByVal securityAttributes As IntPtr, ByVal disposition As ECreationDisposition, ByVal attributes As EFileAttributes, ByVal templateFile As IntPtr, ByVal stream As IStream) As IntPtr
            Throw New PlatformNotSupportedException("The virtual-file SDK is not available here.")
        End Function
    End Class
End Namespace

''' <summary>A Stream seen through the COM IStream interface that the SDK takes.</summary>
Friend NotInheritable Class StreamComAdapter
    Implements IStream
    Private ReadOnly _stream As IO.Stream

    Friend Sub New(ByVal stream As IO.Stream)
        _stream = stream
    End Sub

    Public Sub Read(ByVal pv() As Byte, ByVal cb As Integer, ByVal pcbRead As IntPtr) Implements IStream.Read
        Dim n As Integer = _stream.Read(pv, 0, cb)
        If pcbRead <> IntPtr.Zero Then Runtime.InteropServices.Marshal.WriteInt32(pcbRead, n)
    End Sub

    Public Sub Write(ByVal pv() As Byte, ByVal cb As Integer, ByVal pcbWritten As IntPtr) Implements IStream.Write
        _stream.Write(pv, 0, cb)
        If pcbWritten <> IntPtr.Zero Then Runtime.InteropServices.Marshal.WriteInt32(pcbWritten, cb)
    End Sub

    Public Sub Seek(ByVal dlibMove As Long, ByVal dwOrigin As Integer, ByVal plibNewPosition As IntPtr) Implements IStream.Seek
        Dim position As Long = _stream.Seek(dlibMove, CType(dwOrigin, IO.SeekOrigin))
        If plibNewPosition <> IntPtr.Zero Then Runtime.InteropServices.Marshal.WriteInt64(plibNewPosition, position)
    End Sub

    Public Sub SetSize(ByVal libNewSize As Long) Implements IStream.SetSize
        _stream.SetLength(libNewSize)
    End Sub

    Public Sub Stat(ByRef pstatstg As STATSTG, ByVal grfStatFlag As Integer) Implements IStream.Stat
        ' Only the type and the size are filled and grfStatFlag is ignored; the other fields a
        ' full IStream reports, such as times and access mode, stay zero.
        pstatstg = New STATSTG With {.type = 2, .cbSize = _stream.Length}
    End Sub

    Public Sub CopyTo(ByVal pstm As IStream, ByVal cb As Long, ByVal pcbRead As IntPtr, ByVal pcbWritten As IntPtr) Implements IStream.CopyTo
        Throw New NotSupportedException()
    End Sub

    Public Sub Commit(ByVal grfCommitFlags As Integer) Implements IStream.Commit
        _stream.Flush()
    End Sub

    Public Sub Revert() Implements IStream.Revert
        Throw New NotSupportedException()
    End Sub

    Public Sub LockRegion(ByVal libOffset As Long, ByVal cb As Long, ByVal dwLockType As Integer) Implements IStream.LockRegion
        Throw New NotSupportedException()
    End Sub

    Public Sub UnlockRegion(ByVal libOffset As Long, ByVal cb As Long, ByVal dwLockType As Integer) Implements IStream.UnlockRegion
        Throw New NotSupportedException()
    End Sub

    Public Sub Clone(ByRef ppstm As IStream) Implements IStream.Clone
        Throw New NotSupportedException()
    End Sub
End Class

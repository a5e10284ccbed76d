Imports System.IO

''' <summary>Trace output: a message and the values it reports.</summary>
Friend Module Log
    Friend Sub Info(ByVal message As String, ByVal ParamArray values() As Object)
        Trace.WriteLine(Compose(message, values))
    End Sub

    Friend Function Compose(ByVal message As String, ByVal values() As Object) As String
        Dim parts As New List(Of String) From {message}
        For Each value As Object In values
            If value IsNot Nothing Then parts.Add(value.ToString())
        Next
        Return String.Join(" ", parts)
    End Function
End Module

''' <summary>The diagnostic trace, kept apart from the ordinary one by its category.</summary>
Friend Module DiagnosticLog
    Friend Sub Write(ByVal message As String, ByVal ParamArray values() As Object)
        Trace.WriteLine(Log.Compose(message, values), "diagnostic")
    End Sub
End Module

Friend Module TraceSettings
    ''' <summary>Trace switch; the start's initialisation runs under it.</summary>
    Friend Enabled As Boolean = True
End Module

Friend Module Startup
    ''' <summary>Initialisation at the start.</summary>
    Friend Sub Initialize()
        BoxedAppBridge.InitializeSdk()
    End Sub
End Module

Friend Module AppInfo
    ''' <summary>The window title.</summary>
    Friend ReadOnly Property Title As String
        Get
            Return String.Concat(Application.ProductName, " ", Application.ProductVersion)
        End Get
    End Property
End Module

Friend Module AppIcon
    ''' <summary>The program icon (a blank placeholder) as the bytes of an .ico file.</summary>
    Friend ReadOnly Property Data As Byte()
        Get
            Using icon As Stream = GetType(AppIcon).Assembly.GetManifestResourceStream("App.ico"), copy As New MemoryStream()
                icon.CopyTo(copy)
                Return copy.ToArray()
            End Using
        End Get
    End Property
End Module

''' <summary>Virtual disk images as sources.</summary>
Friend Module VirtualDisks
    Friend Enum DiskKind
        Whole
        Diff
    End Enum

    ''' <summary>A virtual disk; a differencing one (Diff) is paired with its parent in Parent.</summary>
    Friend Class VirtualDiskItem
        Inherits LayoutItem
        Friend Kind As DiskKind
        Friend Parent As VirtualDiskItem
        Private ReadOnly _disk As DiscUtils.VirtualDisk
        Friend ReadOnly ParentPaths As New List(Of String)

        Friend Sub New(ByVal disk As DiscUtils.VirtualDisk, ByVal fileName As String)
            _disk = disk
            _name = Path.GetFileName(fileName)
            _key = Path.GetFullPath(fileName)
            _length = disk.Capacity
            Dim layer As DiscUtils.VirtualDiskLayer = disk.Layers.First()
            If layer.NeedsParent Then
                Kind = DiskKind.Diff
                For Each location As String In layer.GetParentLocations()
                    ParentPaths.Add(Path.GetFullPath(Path.Combine(Path.GetDirectoryName(_key), location)))
                Next
            End If
        End Sub

        Friend Sub SetParent(ByVal other As VirtualDiskItem)
            Parent = other
        End Sub

        Friend Overrides Function ReadAt(ByVal position As Long, ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            SyncLock _disk
                _disk.Content.Position = position
                Return _disk.Content.Read(buffer, offset, count)
            End SyncLock
        End Function
    End Class

    Friend Function ToIcon(ByVal data As Byte()) As Icon
        Return New Icon(New MemoryStream(data))
    End Function

    Friend Function OpenVhd(ByVal fileName As String) As LayoutItem
        Return New VirtualDiskItem(New DiscUtils.Vhd.Disk(fileName, FileAccess.Read), fileName)
    End Function

    ''' <summary>The item in the list that is item's parent disk.</summary>
    Friend Function FindParent(ByVal items As List(Of LayoutItem), ByVal item As VirtualDiskItem) As LayoutItem
        For Each other As LayoutItem In items
            If other IsNot item AndAlso item.ParentPaths.Contains(other.Key()) Then Return other
        Next
        Return Nothing
    End Function
End Module

Friend Module DiskFormats
    ''' <summary>A virtual disk of any format that DiscUtils opens, Nothing for an unknown one.</summary>
    Friend Function OpenDisk(ByVal fileName As String) As LayoutItem
        Dim disk As DiscUtils.VirtualDisk = DiscUtils.VirtualDisk.OpenDisk(fileName, FileAccess.Read)
        If disk Is Nothing Then Return Nothing
        Return New VirtualDisks.VirtualDiskItem(disk, fileName)
    End Function
End Module

''' <summary>Text to show for a string of the table.</summary>
Friend Module oz
    Friend Function eqr(ByVal text As String) As String
        Return text
    End Function
End Module

Friend Module lk
    Friend Function kj(ByVal text As String) As String
        Return text
    End Function
End Module

''' <summary>The sources.</summary>
Friend Module SourceList
    Friend Items As New List(Of LayoutItem)
End Module

''' <summary>The UI pump and the formatting of values.</summary>
Friend Module EventPump
    ''' <summary>The scan waits; its progress shows in blue.</summary>
    Friend ScanWaiting As Boolean
    ''' <summary>Control states are held as they are.</summary>
    Friend HoldControlStates As Boolean
    Friend WaitCursor As New CursorState

    Friend Enum StatusMode
        Normal
    End Enum

    Friend Class UniqueSet(Of T)
        Inherits HashSet(Of T)
    End Class

    Friend Class CursorState
        Friend Sub SetBusy(ByVal busy As Boolean)
            Application.UseWaitCursor = busy
        End Sub
    End Class

    Friend Sub DoEvents()
        Application.DoEvents()
    End Sub

    Friend Function FormatSeconds(ByVal seconds As Double) As String
        Return TimeSpan.FromSeconds(Math.Round(seconds)).ToString()
    End Function

    Friend Function FormatBytes(ByVal bytes As Long) As String
        Dim units() As String = {"B", "KB", "MB", "GB", "TB"}
        Dim value As Double = bytes
        Dim unit As Integer = 0
        Do While value >= 1024 AndAlso unit < units.Length - 1
            value /= 1024
            unit += 1
        Loop
        Return String.Concat(Math.Round(value, 1), " ", units(unit))
    End Function

    ''' <summary>A big-endian 32-bit value, as the APM map stores it, in machine order.</summary>
    Friend Function FromBigEndian(ByVal value As UInteger) As UInteger
        Return (value << 24) Or ((value And &HFF00UI) << 8) Or ((value >> 8) And &HFF00UI) Or (value >> 24)
    End Function

    ''' <summary>The destination folder, made if missing.</summary>
    Friend Function CreateFolder(ByVal path As String) As String
        Return Directory.CreateDirectory(path).FullName
    End Function

    ''' <summary>Asks for the folder files are recovered into.</summary>
    Friend Function ChooseDestination(ByRef destination As String, ByRef saveDialog As SaveFileDialog, ByRef folderDialog As FolderBrowserDialog) As Boolean
        If folderDialog.ShowDialog() <> DialogResult.OK Then Return False
        destination = folderDialog.SelectedPath
        Return destination <> String.Empty
    End Function
End Module

''' <summary>The run state of a scan.</summary>
Friend Module ul
    ''' <summary>Sectors of the source the scan has read.</summary>
    Friend SectorsRead As Long
    ''' <summary>The scan needs the highest edition.</summary>
    Friend gmw As Boolean
    ''' <summary>A stop is under way.</summary>
    Friend Stopping As Boolean
    ''' <summary>A stop was asked for.</summary>
    Friend StopRequested As Boolean
    ''' <summary>Files were held back from the last recovery.</summary>
    Friend FilesHeldBack As Boolean

    ''' <summary>A new run: no stop asked for.</summary>
    Friend Sub Reset()
        StopRequested = False
        Stopping = False
    End Sub
End Module

Friend Module kz
    Friend Enum la
        AllOK
        FatAll
        Ext2
    End Enum

    ''' <summary>The highest edition the last recovery needed.</summary>
    Friend ejf As la
End Module

Friend Module FileSystems
    Friend Enum FsType
        FAT
        exFAT
        NTFS
        ReFS
        ReFs_v2
        Hfs
        HfsPlus
        APFS
        UfsBE
        UfsLE
        Xfs
        Ext
        Btrfs
    End Enum
End Module

''' <summary>The file systems found, counted by type.</summary>
Friend Module DiskInfo
    Private ReadOnly _counts As New Dictionary(Of FileSystems.FsType, Long)

    Friend Sub Add(ByVal type As FileSystems.FsType)
        _counts(type) = bxk(type) + 1
    End Sub

    Friend Sub Clear()
        _counts.Clear()
    End Sub

    Friend Function bxk(ByVal type As FileSystems.FsType) As Long
        Dim count As Long = 0
        _counts.TryGetValue(type, count)
        Return count
    End Function

    Friend Function GetFsCount(ByVal type As FileSystems.FsType) As Long
        Return bxk(type)
    End Function
End Module

''' <summary>Scan checkpoints, and the stream a joined file is written to.</summary>
Friend Module Checkpoint
    Friend OutputStream As FileStream
    ''' <summary>Checkpoints are written.</summary>
    Friend Enabled As Boolean = True
    ''' <summary>The folder the last checkpoint is kept in.</summary>
    Friend SavedFolder As String = Path.Combine(AppSettings.WorkFolder, "saved")
    ''' <summary>The checkpoint file.</summary>
    Friend FilePath As String = String.Empty
    ''' <summary>Percent done, and time, at the last checkpoint.</summary>
    Friend LastPercent As Integer
    Friend LastTime As Date = Now
    ''' <summary>Percent, and hours, between checkpoints.</summary>
    Friend PercentStep As Integer = 10
    Friend HoursStep As Double = 1

    Friend Sub Write()
        LastPercent = CInt(VolumeContext.DoneFraction * 100)
        LastTime = Now
        If Not Enabled Then Return
        Try
            FilePath = Path.Combine(AppSettings.WorkFolder, "scan", "checkpoint.txt")
            Directory.CreateDirectory(Path.GetDirectoryName(FilePath))
            File.WriteAllText(FilePath, CheckpointText())
        Catch ex As IOException
            Enabled = False
        End Try
    End Sub

    Private Function CheckpointText() As String
        Dim source As String = If(VolumeContext.ScannedSource Is Nothing, String.Empty, VolumeContext.ScannedSource.Key())
        Return String.Join(vbLf, source, LastPercent, VolumeContext.FilesFound)
    End Function

    ''' <summary>The hash of a checkpoint file.</summary>
    Friend Function HashOfFile(ByVal path As String) As String
        Return Hash(File.ReadAllBytes(path))
    End Function

    ''' <summary>The hash of the current checkpoint.</summary>
    Friend Function CurrentHash() As String
        Return Hash(System.Text.Encoding.UTF8.GetBytes(CheckpointText()))
    End Function

    Private Function Hash(ByVal data As Byte()) As String
        Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
            Return BitConverter.ToString(md5.ComputeHash(data))
        End Using
    End Function
End Module

''' <summary>Totals of the files found.</summary>
Friend Module FoundTotals
    Friend Folders As Long
    Friend Files As Long
    Friend Bytes As Long
End Module

''' <summary>Settings.</summary>
Friend Module AppSettings
    ''' <summary>The program's working folder.</summary>
    Friend WorkFolder As String = Path.Combine(Path.GetTempPath(), Application.ProductName)

    Friend Sub Save(ByVal key As String, ByVal index As Integer, ByVal value As String)
        SaveSetting(Application.ProductName, "Settings", key & index, value)
    End Sub
End Module

Friend Module au
    Friend alr As Boolean
End Module

''' <summary>Tells that a source can't be read.</summary>
Friend Class SourceErrorMessage
    Private ReadOnly _device As LayoutItem

    Friend Sub New(ByVal device As LayoutItem)
        _device = device
    End Sub

    Friend Sub Show()
        MessageBox.Show(AppHost.GetCurrent().GetMainForm, _device.Description(), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
End Class

Namespace id
    ''' <summary>A volume that tells whether a folder lies on it.</summary>
    Friend Class VolumeItem
        Inherits LayoutItem

        Friend Function HoldsFolder(ByVal folder As FolderEntry) As Boolean
            Return VolumeContext.Volumes.IndexOf(Me) = folder.VolumeIndex
        End Function
    End Class
End Namespace

Namespace ib
    ''' <summary>How recovered folders are laid out.</summary>
    Friend Enum FolderLayout
        KeepFolders
        Flat
    End Enum
End Namespace

Namespace hb
    ''' <summary>The recovery settings of a layout: MakeFolders makes each folder a folder.</summary>
    Friend Class RecoverySettings
        Friend MakeFolders As Boolean
    End Class
End Namespace

Namespace lc
    ''' <summary>Writes one recovered file, counting what all writers wrote since ResetWritten.</summary>
    Friend Class RecoveredFileWriter
        Inherits FileStream
        Friend Shared Written As Long

        Friend Sub New(ByVal path As String)
            MyBase.New(path, FileMode.Create, FileAccess.Write)
        End Sub

        Public Overrides Sub Write(ByVal array() As Byte, ByVal offset As Integer, ByVal count As Integer)
            MyBase.Write(array, offset, count)
            Written += count
        End Sub

        Friend Shared Sub ResetWritten()
            Written = 0
        End Sub
    End Class
End Namespace

' Copies every sector of a LayoutItem into a file the user picks, using native Win32 file calls.
' SaveFile asks for the path and can check free space against the disk's capacity. It locks image
' items, then reads in buffer-sized chunks, falling back to one-sector reads when a chunk comes
' back short. After each chunk it reports progress and checks CancellationCheck, and a Finally
' block releases the native buffers and the handle.
Imports System.IO
Imports System.Runtime.InteropServices

Friend Module FileExporter
    ''' <summary>
    ''' When True, the dump is refused if the target volume has fewer free bytes than the disk's
    ''' capacity.
    ''' </summary>
    Private checkFreeSpace As Boolean = True

    Friend Function SaveFile(ByVal file As SaveFileDialog, ByVal disk As LayoutItem, ByVal owner As System.Windows.Forms.Form) As Boolean
        Dim file_opener As FileInfo
        Dim file_handle As UInteger
        Dim buff_ptr As IntPtr
        Dim dump_ptr As IntPtr
        Dim cache As Byte()
        Dim CurrentSector As Int64
        Dim size As Int64
        Dim BytesRead As Integer
        Dim BuffSizeInSectors As Int64

        If file.ShowDialog() = DialogResult.OK Then
            CurrentSector = 0
            BuffSizeInSectors = 128

            If (TypeOf disk Is ImageLayoutItem) Then
                BuffSizeInSectors = CType(disk, ImageLayoutItem).BufferSectorCount()
            End If

            ' With the default 128 sectors this is 128 * 512 = 65,536 bytes per chunk; image items
            ' may supply a different sector count.
            size = BuffSizeInSectors * 512

            Try
                file_opener = New FileInfo(file.FileName)
                If checkFreeSpace Then
                    Dim size_of_fs As UInt64
                    Dim free_space As UInt64
                    Dim user_space As UInt64

                    ' The space check runs only when the API call succeeds; if it fails, the dump
                    ' goes ahead unchecked.
                    If NativeFileMethods.GetDiskFreeSpaceEx(file_opener.Directory.FullName, free_space, size_of_fs, user_space) AndAlso (free_space < disk.Capacity) Then
                        Throw New Exception("Not enough free space to dump file system.")
                    End If
                End If

                If (TypeOf disk Is ImageLayoutItem) Then
                    CType(disk, ImageLayoutItem).StartLock()
                End If

                ' Write access, read sharing for other handles, and create-always disposition, so
                ' an existing file is truncated.
                file_handle = NativeFileMethods.CreateFile(file.FileName, &H40000000, 1, _
                        IntPtr.Zero, 2, 0, IntPtr.Zero)

                If file_handle = NativeFileMethods.InvalidHandleValue Then
                    Throw New Exception("Error creating destination file." & Marshal.GetLastWin32Error())
                End If

                buff_ptr = Marshal.AllocHGlobal(CInt(size))
                ' Scratch buffer for a single 512-byte sector, used only on the per-sector path.
                dump_ptr = Marshal.AllocHGlobal(512)

                Dim starttime As DateTime = Now
                CancellationCheck.SetProgress(0)
                CancellationCheck.ReportStatus("Starting dump using 64KByte read buffer.", True, True, Nothing, False)

                Try
                    Do While CurrentSector < disk.SectorCount
                        EventPump.DoEvents()
                        cache = disk.ReadBytes(CurrentSector, 0, size, Nothing, True, False)
                        ' A full-length chunk goes out in one write; anything shorter is re-read
                        ' one sector at a time.
                        If (cache.Length = size) Then
                            Marshal.Copy(cache, 0, buff_ptr, cache.Length)
                            NativeFileMethods.WriteFile(file_handle, buff_ptr, cache.Length, BytesRead, IntPtr.Zero)
                            If BytesRead <> cache.Length Then
                                Throw New Exception("Error reading from disk.")
                            End If
                            CurrentSector += BuffSizeInSectors
                        Else
                            ' The bound stops at the last sector, e.g. SectorCount 1000 and
                            ' CurrentSector 896 give Min(128, 104) = 104 reads, indices 0 to 103.
                            For sectorindex As Int64 = 0 To Math.Min(BuffSizeInSectors, disk.SectorCount - CurrentSector) - 1
                                Dim sector As SectorBuffer = DiskModel.EmptySector
                                disk.ReadSector(CurrentSector, sector, False)
                                Marshal.Copy(sector.Data, 0, dump_ptr, 512)
                                NativeFileMethods.WriteFile(file_handle, dump_ptr, 512, BytesRead, IntPtr.Zero)
                                If BytesRead <> 512 Then
                                    Throw New Exception("Error reading from disk.")
                                End If
                                CurrentSector += 1
                            Next
                        End If
                        ' Fraction from 0 to 1 of sectors written so far.
                        CancellationCheck.SetProgress(CDbl(CurrentSector) / CDbl(disk.SectorCount))
                        ' Leaving on cancel still runs the Finally block, and SaveFile then
                        ' returns False because not all sectors were written.
                        If CancellationCheck.IsCancelled() Then Exit Do
                    Loop

                Finally
                    ' Runs on success, cancel or exception, before the outer Catch shows the error
                    ' message.
                    Marshal.FreeHGlobal(buff_ptr)
                    Marshal.FreeHGlobal(dump_ptr)
                    NativeFileMethods.CloseHandle(file_handle)

                    CancellationCheck.Finish()

                    Log.Info("Time in minutes to dump finished: ", (Now.Subtract(starttime)).TotalMinutes, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                End Try


            Catch ex As Exception
                MessageBox.Show(owner, "Error dumping file system data: " & ex.Message, "KaDet - All Drives", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            ' True only when the loop reached the last sector, not when it was cancelled.
            Return CurrentSector >= disk.SectorCount
        End If

        Return False
    End Function
End Module

''' <summary>
''' Scans disk layout items for partition tables by probing many sector positions and reading three
''' kinds of table record: 128-byte GUID table entries read into GptEntry, 16-byte boot-sector slots
''' parsed by ScanMbr, and map entries with big-endian fields read into ApmEntry. CollectGptEntries,
''' ScanPartitionSectors and ScanApmPartitions each walk a list of e.LayoutItem, read sectors with
''' ReadSector, and turn accepted records into LayoutParser.LinkItem results that carry a label and
''' a source flag. As a side effect they append the end position of found table entries to the
''' scanned item's EndOffsets list, adding each value once; that list is the state the scanners
''' share. CollectGptEntries, ScanApmPartitions and ScanMbr check CancellationCheck.IsCancelled as
''' they go and return early with what they have. Display names come from the FindTypeName and
''' GetMbrTypeName lookup tables.
''' </summary>
Module PartitionScanner
    ''' <summary>
    ''' Maps one 128-byte table entry: two 16-byte identifiers, three 64-bit values, and a
    ''' 36-character UTF-16 name filling bytes 56 to 127 (36 times 2 is 72). CollectGptEntries
    ''' creates a single instance and refills it from each 128-byte sector slice, so these methods
    ''' only ever see the most recently read entry.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit, Pack:=1, CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
    Private NotInheritable Class GptEntry
        ' offset size field
        '      0   16  Kind
        <System.Runtime.InteropServices.FieldOffset(0), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Private kind() As Byte = New Byte(15) {}

        '     16   16  PartitionId
        <System.Runtime.InteropServices.FieldOffset(16), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Private partitionId() As Byte = New Byte(15) {}

        '     32    8  FirstLba
        <System.Runtime.InteropServices.FieldOffset(32)> Friend FirstLba As Long

        '     40    8  EndingOffset
        <System.Runtime.InteropServices.FieldOffset(40)> Private endingOffset As Long

        '     48    8  PartitionNumber
        <System.Runtime.InteropServices.FieldOffset(48)> Private partitionNumber As Long

        '     56   72  PartitionName
        <System.Runtime.InteropServices.FieldOffset(56), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=36)> Friend PartitionName As String

        ''' <summary>
        ''' An entry is accepted only when FirstLba is not negative, endingOffset is strictly
        ''' greater than FirstLba, the span is at most 2199023255552, and the kind is in the set
        ''' below. Example: FirstLba 2048 with endingOffset 2048 fails, so a one-sector entry never
        ''' passes.
        ''' </summary>
        Friend Function IsValidRange() As Boolean
            If FirstLba < 0 Then Return False
            If endingOffset <= FirstLba Then Return False
            If endingOffset - FirstLba > 2199023255552D Then Return False

            ' The accepted kinds are rebuilt on every call. Only membership is tested, so the
            ' order of the adds has no effect.
            Dim goodkinds As New EventPump.UniqueSet(Of String)
            goodkinds.Add(StringTable.dbz(-1496854460))
            goodkinds.Add(StringTable.dbz(-1496854497))
            goodkinds.Add(StringTable.dbz(-1496854486))
            goodkinds.Add(StringTable.dbz(-1496853563))
            goodkinds.Add(StringTable.dbz(-1496853616))
            goodkinds.Add(StringTable.dbz(-1496853589))
            goodkinds.Add(StringTable.dbz(-1496853690))
            goodkinds.Add(StringTable.dbz(-1496853743))
            goodkinds.Add(StringTable.dbz(-1496853716))
            goodkinds.Add(StringTable.dbz(-1496853817))
            goodkinds.Add(StringTable.dbz(-1496853870))
            goodkinds.Add(StringTable.dbz(-1496853843))
            goodkinds.Add(StringTable.dbz(-1496853896))
            goodkinds.Add(StringTable.dbz(-1496853997))
            goodkinds.Add(StringTable.dbz(-1496853970))
            goodkinds.Add(StringTable.dbz(-1496850951))
            goodkinds.Add(StringTable.dbz(-1496851052))
            goodkinds.Add(StringTable.dbz(-1496854486))
            goodkinds.Add(StringTable.dbz(-1496851025))
            goodkinds.Add(StringTable.dbz(-1496851078))
            goodkinds.Add(StringTable.dbz(-1496851179))

            Try
                ' New Guid(Byte()) throws when kind is not exactly 16 bytes, and the Catch turns
                ' that into a rejection. ToString gives the hyphenated form in lowercase, so
                ' ToUpper is needed: set entries only match if they are in that uppercased form.
                Return goodkinds.Contains(New Guid(kind).ToString.ToUpper)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Each of the six kinds here also appears in IsValidRange's list, and IsValidRange is
        ''' required as well, so a True result here always implies IsValidRange is True.
        ''' </summary>
        Friend Function IsWellKnownType() As Boolean
            Try
                Dim wellKnownKinds As New EventPump.UniqueSet(Of String)
                wellKnownKinds.Add(StringTable.dbz(-1496854497))
                wellKnownKinds.Add(StringTable.dbz(-1496853563))
                wellKnownKinds.Add(StringTable.dbz(-1496853743))
                wellKnownKinds.Add(StringTable.dbz(-1496853716))
                wellKnownKinds.Add(StringTable.dbz(-1496853843))
                wellKnownKinds.Add(StringTable.dbz(-1496853896))

                Return IsValidRange() AndAlso wellKnownKinds.Contains(New Guid(kind).ToString.ToUpper)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' endingOffset is counted as the last sector, which makes the range inclusive. Example:
        ''' FirstLba 2048 and endingOffset 4095 give 2048 sectors.
        ''' </summary>
        Friend Function GetSectorCount() As Long
            Return endingOffset - FirstLba + 1
        End Function

        ''' <summary>
        ''' This has no Try around the Guid constructor. CollectGptEntries only calls it after
        ''' IsValidRange has already built a Guid from the same bytes. Kinds without a case in
        ''' FindTypeName give an empty string.
        ''' </summary>
        Friend Function GetTypeName() As String
            Return FindTypeName(New Guid(kind))
        End Function
    End Class

    ''' <summary>
    ''' Explicit 116-byte layout: the last 4-byte field sits at offset 112. The two 32-character
    ''' names use the default one-byte character set because no CharSet is given. The numeric fields
    ''' hold the bytes as read, and the getters pass them through EventPump.FromBigEndian.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit, Pack:=1)> _
    Private NotInheritable Class ApmEntry
        <System.Runtime.InteropServices.FieldOffset(0)> Private signature As UInteger
        <System.Runtime.InteropServices.FieldOffset(4)> Private mapEntries As UInteger
        <System.Runtime.InteropServices.FieldOffset(8)> Private startBlock As UInteger
        <System.Runtime.InteropServices.FieldOffset(12)> Private blockCount As UInteger
        <System.Runtime.InteropServices.FieldOffset(16), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=32)> Private entryName As String
        <System.Runtime.InteropServices.FieldOffset(48), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=32)> Private entryType As String
        <System.Runtime.InteropServices.FieldOffset(80)> Private dataStart As UInteger
        <System.Runtime.InteropServices.FieldOffset(84)> Private dataCount As UInteger
        <System.Runtime.InteropServices.FieldOffset(88)> Private status As UInteger
        <System.Runtime.InteropServices.FieldOffset(92)> Private bootStart As UInteger
        <System.Runtime.InteropServices.FieldOffset(96)> Private bootSize As UInteger
        <System.Runtime.InteropServices.FieldOffset(100)> Private bootAddress As UInteger
        <System.Runtime.InteropServices.FieldOffset(104)> Private bootAddress2 As UInteger
        <System.Runtime.InteropServices.FieldOffset(108)> Private bootEntry As UInteger
        <System.Runtime.InteropServices.FieldOffset(112)> Private bootEntry2 As UInteger

        ''' <summary>
        ''' The start and count are returned as Long, so the start-plus-count sum in
        ''' ScanApmPartitions is done in 64-bit arithmetic.
        ''' </summary>
        Friend Function GetStartSector() As Long
            Return EventPump.FromBigEndian(startBlock)
        End Function

        Friend Function GetSectorCountValue() As Long
            Return EventPump.FromBigEndian(blockCount)
        End Function

        ''' <summary>
        ''' The type is trimmed and uppercased first. A 6-character prefix is stripped when the
        ''' first six characters match the table value. The five listed names are then blanked out.
        ''' An empty result makes IsValidPartition reject the entry, so a non-empty return is what
        ''' ScanApmPartitions uses in its label.
        ''' </summary>
        Friend Function GetCleanTypeName() As String
            Dim typeName As String = entryType.Trim.ToUpper
            If typeName.Length = 0 Then Return String.Empty

            If Left(typeName, 6) = StringTable.dbz(-1496854309) Then
                typeName = typeName.Remove(0, 6)
            End If

            If typeName = StringTable.dbz(-1496854328) OrElse typeName = StringTable.dbz(-1496854276) OrElse typeName = StringTable.dbz(-1496854295) OrElse typeName = StringTable.dbz(-1496854376) OrElse typeName = StringTable.dbz(-1496854381) Then
                Return String.Empty
            End If

            Return typeName
        End Function

        ''' <summary>
        ''' The checks run in a fixed order, and the first failure logs its own message and returns
        ''' False. An entry passes only when all four checks succeed.
        ''' </summary>
        Friend Function IsValidPartition() As Boolean
            ' signature is compared as read, without the FromBigEndian conversion the other fields go
            ' through.
            If signature <> 19792 Then Return False

            If EventPump.FromBigEndian(mapEntries) = 0 Then
                Log.Info(StringTable.dbz(-1496854399))
                Return False
            End If

            If EventPump.FromBigEndian(startBlock) = 0 Then
                Log.Info(StringTable.dbz(-1496854338))
                Return False
            End If

            ' Both values are converted before comparing. Example: a dataCount of 10 with a
            ' blockCount of 8 is rejected; equal values pass.
            If EventPump.FromBigEndian(dataCount) > EventPump.FromBigEndian(blockCount) Then
                Log.Info(StringTable.dbz(-1496854358), EventPump.FromBigEndian(dataCount), EventPump.FromBigEndian(blockCount), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Return False
            End If

            If GetCleanTypeName() = String.Empty Then
                Log.Info(StringTable.dbz(-1496854448))
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Only surrounding whitespace is removed; case is kept, unlike GetCleanTypeName.
        ''' </summary>
        Friend Function GetPartitionName() As String
            Return entryName.Trim
        End Function
    End Class

    ''' <summary>
    ''' Looks up the uppercased hyphenated GUID form and returns the matching name, or an empty
    ''' string if no case matches. Select Case takes the first matching case. Some names are
    ''' returned for more than one key.
    ''' </summary>
    Private Function FindTypeName(ByVal typeId As Guid) As String
        Select Case typeId.ToString.ToUpper
            Case StringTable.dbz(-1496851168) : Return StringTable.dbz(-1496851594)
            Case StringTable.dbz(-1496851205) : Return StringTable.dbz(-1496851613)
            Case StringTable.dbz(-1496851306) : Return StringTable.dbz(-1496851689)
            Case StringTable.dbz(-1496851295) : Return StringTable.dbz(-1496851662)
            Case StringTable.dbz(-1496851332) : Return StringTable.dbz(-1496851678)
            Case StringTable.dbz(-1496851433) : Return StringTable.dbz(-1496851768)
            Case StringTable.dbz(-1496854497) : Return StringTable.dbz(-1496851727)
            Case StringTable.dbz(-1496854460) : Return StringTable.dbz(-1496851812)
            Case StringTable.dbz(-1496851422) : Return StringTable.dbz(-1496851786)
            Case StringTable.dbz(-1496850435) : Return StringTable.dbz(-1496851879)
            Case StringTable.dbz(-1496850552) : Return StringTable.dbz(-1496851896)
            Case StringTable.dbz(-1496850525) : Return StringTable.dbz(-1496851861)
            Case StringTable.dbz(-1496850562) : Return StringTable.dbz(-1496851942)
            Case StringTable.dbz(-1496850679) : Return StringTable.dbz(-1496851957)
            Case StringTable.dbz(-1496853870) : Return StringTable.dbz(-1496851905)
            Case StringTable.dbz(-1496853563) : Return StringTable.dbz(-1496851930)
            Case StringTable.dbz(-1496850652) : Return StringTable.dbz(-1496848937)
            Case StringTable.dbz(-1496853843) : Return StringTable.dbz(-1496848904)
            Case StringTable.dbz(-1496850689) : Return StringTable.dbz(-1496848916)
            Case StringTable.dbz(-1496851052) : Return StringTable.dbz(-1496848994)
            Case StringTable.dbz(-1496854486) : Return StringTable.dbz(-1496849023)
            Case StringTable.dbz(-1496853997) : Return StringTable.dbz(-1496848972)
            Case StringTable.dbz(-1496851025) : Return StringTable.dbz(-1496848985)
            Case StringTable.dbz(-1496851078) : Return StringTable.dbz(-1496849071)
            Case StringTable.dbz(-1496853970) : Return StringTable.dbz(-1496849028)
            Case StringTable.dbz(-1496853616) : Return StringTable.dbz(-1496849034)
            Case StringTable.dbz(-1496853589) : Return StringTable.dbz(-1496849055)
            Case StringTable.dbz(-1496853690) : Return StringTable.dbz(-1496848985)
            Case StringTable.dbz(-1496850951) : Return StringTable.dbz(-1496849028)
            Case StringTable.dbz(-1496853716) : Return StringTable.dbz(-1496849124)
            Case StringTable.dbz(-1496853743) : Return StringTable.dbz(-1496849139)
            Case StringTable.dbz(-1496850806) : Return StringTable.dbz(-1496849098)
            Case StringTable.dbz(-1496850779) : Return StringTable.dbz(-1496849113)
            Case StringTable.dbz(-1496850832) : Return StringTable.dbz(-1496849207)
            Case StringTable.dbz(-1496853817) : Return StringTable.dbz(-1496849173)
            Case StringTable.dbz(-1496850933) : Return StringTable.dbz(-1496849260)
            Case StringTable.dbz(-1496850906) : Return StringTable.dbz(-1496849273)
            Case StringTable.dbz(-1496851983) : Return StringTable.dbz(-1496849238)
            Case StringTable.dbz(-1496852084) : Return StringTable.dbz(-1496849315)
            Case StringTable.dbz(-1496852057) : Return StringTable.dbz(-1496849342)
            Case StringTable.dbz(-1496852110) : Return StringTable.dbz(-1496849291)
            Case StringTable.dbz(-1496852211) : Return StringTable.dbz(-1496849383)
            Case StringTable.dbz(-1496852264) : Return StringTable.dbz(-1496849407)
            Case StringTable.dbz(-1496852237) : Return StringTable.dbz(-1496849357)
            Case StringTable.dbz(-1496852338) : Return StringTable.dbz(-1496849363)
            Case StringTable.dbz(-1496852391) : Return StringTable.dbz(-1496849369)
            Case StringTable.dbz(-1496852364) : Return StringTable.dbz(-1496848439)
            Case StringTable.dbz(-1496852465) : Return StringTable.dbz(-1496848397)
            Case StringTable.dbz(-1496851494) : Return StringTable.dbz(-1496848486)
            Case StringTable.dbz(-1496851467) : Return StringTable.dbz(-1496848512)
            Case StringTable.dbz(-1496851584) : Return StringTable.dbz(-1496848458)
            Case StringTable.dbz(-1496851621) : Return StringTable.dbz(-1496848546)
            Case StringTable.dbz(-1496853896) : Return StringTable.dbz(-1496848562)
            Case Else : Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' True exactly when FindTypeName has a case for the identifier.
    ''' </summary>
    Friend Function IsKnownPartitionType(ByVal typeId As Guid) As Boolean
        Return FindTypeName(typeId) <> String.Empty
    End Function

    ''' <summary>
    ''' Unlisted identifiers are returned as their uppercased hyphenated text, so the result is
    ''' never empty.
    ''' </summary>
    Friend Function GetPartitionTypeLabel(ByVal typeId As Guid) As String
        Dim name As String = FindTypeName(typeId)
        If name = String.Empty Then Return typeId.ToString.ToUpper
        Return name
    End Function

    ''' <summary>
    ''' For each item, looks for GUID table entries at positions 0 to 4000 and in the last 1000.
    ''' Entries with a valid range and listed type go to the result; well-known types and unused
    ''' gaps also go to physicalOffsets. Each entry's end offset is added to the item's EndOffsets list. On
    ''' cancellation the partial result is returned.
    ''' </summary>
    Friend Function CollectGptEntries(ByVal partitions As List(Of e.LayoutItem), ByVal physicalOffsets As List(Of e.LayoutItem)) As List(Of e.LayoutItem)
        ' Collects entries from all items. A second duplicate pass runs across items before
        ' returning.
        Dim partitionsOut As New List(Of e.LayoutItem)

        ' One buffer variable is reused for every ReadSector call in this function. Its bytes are
        ' only inspected after ReadSector returns True.
        Dim first As e.SectorBuffer = Nothing
        ' A single GptEntry is refilled for every 128-byte slot, so any value needed later is
        ' copied into a LinkItem straight away.
        Dim header As New GptEntry

        For Each partition As e.LayoutItem In partitions
            Trace.Assert(partition IsNot Nothing)

            ' Holds per-item results so duplicate removal, sorting and gap finding happen within
            ' one item before anything is merged into partitionsOut.
            Dim subpartitions As New List(Of LayoutParser.LinkItem)

            ' The default scale is BytesPerSector() divided by 512, using integer division.
            ' Example: 4096 gives 8, 512 gives 1, and anything below 512 gives 0.
            Dim bytePerLN As Long = partition.BytesPerSector() \ 512

            ' Probes positions 1 to 15 for the 8-byte header signature. On the first match the
            ' scale becomes that position instead of the value computed above. Example: a header
            ' found at position 8 sets bytePerLN to 8; if nothing matches, the default stays.
            For i As Integer = 1 To 15
                If partition.ReadSector(i, first, False) AndAlso _
                    first.ByteAt(0) = 69 AndAlso _
                    first.ByteAt(1) = 70 AndAlso _
                    first.ByteAt(2) = 73 AndAlso _
                    first.ByteAt(3) = 32 AndAlso _
                    first.ByteAt(4) = 80 AndAlso _
                    first.ByteAt(5) = 65 AndAlso _
                    first.ByteAt(6) = 82 AndAlso _
                    first.ByteAt(7) = 84 Then 'EFI PART

                    bytePerLN = i

                    Exit For
                End If
            Next

            ' for every possible primary LBA from the first to 4,000 and up to 1,000 before the end, plus the last (add LBAs)
            Dim possibleLogicalBlockAddresses As New List(Of Long)(10000)

            ' for every possible logical block address from the first to 4,000
            For logicalBlockAddress As Long = 0 To 4000
                ' Adds 4001 positions, 0 to 4000 inclusive.
                possibleLogicalBlockAddresses.Add(logicalBlockAddress)
            Next

            ' Adds the last 1000 positions. When SectorCount is 5000 or less these overlap the
            ' first range. When SectorCount is below 1000 some are negative, and ReadSector
            ' decides what happens for those. Repeats caused by the overlap are removed later by
            ' RemoveDuplicates.
            For logicalBlockAddress As Long = partition.SectorCount - 1000 To partition.SectorCount - 1
                possibleLogicalBlockAddresses.Add(logicalBlockAddress)
            Next

            For Each possibleLogicalBlockAddress In possibleLogicalBlockAddresses
                EventPump.DoEvents()
                ' The partial result holds only earlier items: this item's finds are still in
                ' subpartitions, which are copied into partitionsOut only after the sweep
                ' finishes.
                If CancellationCheck.IsCancelled() Then Return partitionsOut

                ' if there's no GPT at this lba, then don't sweat about it
                If partition.ReadSector(possibleLogicalBlockAddress, first, False) Then
                    For i As Integer = 0 To 3
                        ' The four slots sit at byte offsets 0, 128, 256 and 384 of the sector.
                        first.ReadStructure(i * 128, 128, header)

                        ' make sure it's not:
                        ' 1) a lba mirror
                        ' 2) some filesystem that matches GUID partition format by accident ...
                        If header.IsValidRange() Then
                            If header.IsWellKnownType() Then

                                ' Well-known kinds are also recorded in physicalOffsets, without a
                                ' flag or label. Example: FirstLba 2048, endingOffset 4095 and
                                ' bytePerLN 8 give a start of 16384 and a length of 16384.
                                physicalOffsets.Add(New LayoutParser.LinkItem(header.FirstLba * bytePerLN, header.GetSectorCount() * bytePerLN, partition, String.Empty, String.Empty))

                            End If

                            Dim emptyPartition As New LayoutParser.LinkItem(header.FirstLba * bytePerLN, header.GetSectorCount() * bytePerLN, partition, String.Empty, String.Empty)
                            ' Only the copy kept in the per-item list gets the source flag and the
                            ' label.
                            emptyPartition.AddFlag(e.PartitionFlag.sourceGpt)
                            ' Labelling rules: an empty name takes the type name; a name equal to
                            ' the type name is used alone; otherwise the label is the name, then a
                            ' separator, then the type name. The type name is empty when
                            ' FindTypeName has no case for the kind.
                            If header.PartitionName = String.Empty Then
                                emptyPartition.SetLabel(header.GetTypeName())
                            ElseIf header.PartitionName = header.GetTypeName() Then
                                emptyPartition.SetLabel(header.PartitionName)
                            Else
                                emptyPartition.SetLabel(header.PartitionName + StringTable.dbz(-1496881977) + header.GetTypeName())
                            End If
                            subpartitions.Add(emptyPartition)
                        End If
                    Next
                End If
            Next

            ' The same table read at several probed positions produces repeated items. The first
            ' item for each Key() is kept.
            RemoveDuplicates(subpartitions)

            ' FindFreeRanges measures gaps between neighbours in list order, so it depends on this
            ' sort having run first.
            subpartitions.Sort()

            For Each subpartition In subpartitions
                partitionsOut.Add(subpartition)

                ' The end position is start plus count. The Contains check keeps EndOffsets free
                ' of repeats, including values already added by other scanners.
                Dim lba As Long = subpartition.FirstSector() + subpartition.SectorCount
                If Not partition.EndOffsets.Contains(lba) Then
                    partition.EndOffsets.Add(lba)
                End If
            Next

            ' Gaps are computed from the sorted, de-duplicated list and reported through
            ' physicalOffsets.
            physicalOffsets.AddRange(FindFreeRanges(subpartitions, partition))
        Next

        ' Removes repeats across items, where different items produced equal keys.
        RemoveDuplicates(partitionsOut)

        Return partitionsOut
    End Function

    ''' <summary>
    ''' Keeps the first item for each Key() key and removes later ones in
    ''' place, preserving order.
    ''' </summary>
    Private Sub RemoveDuplicates(ByVal partitions As List(Of LayoutParser.LinkItem))
        Dim partitionKeys As New EventPump.UniqueSet(Of String)

        Dim i As Integer = 0
        ' The index advances only when an item is kept, because RemoveAt shifts the next item into
        ' the current slot.
        Do While i < partitions.Count
            If partitionKeys.Contains(partitions(i).Key()) Then
                partitions.RemoveAt(i)
                Continue Do
            End If

            partitionKeys.Add(partitions(i).Key())
            i += 1
        Loop
    End Sub

    ''' <summary>
    ''' Same first-wins logic for e.LayoutItem lists. Example: for [A, B, C] where C has A's key,
    ''' the result is [A, B].
    ''' </summary>
    Friend Sub RemoveDuplicates(ByVal partitions As List(Of e.LayoutItem))
        Dim partitionKeys As New EventPump.UniqueSet(Of String)

        Dim i As Integer = 0
        Do While i < partitions.Count
            If partitionKeys.Contains(partitions(i).Key()) Then
                partitions.RemoveAt(i)
                Continue Do
            End If

            partitionKeys.Add(partitions(i).Key())
            i += 1
        Loop
    End Sub

    ''' <summary>
    ''' Reports gaps over 2097152 units between neighbours and after the last item up to
    ''' SectorCount. A gap of exactly 2097152 is not reported, and overlapping
    ''' neighbours give a negative gap, also not reported. Space before the first item is never
    ''' checked.
    ''' </summary>
    Private Function FindFreeRanges(ByVal partitions As List(Of LayoutParser.LinkItem), ByVal partition As e.LayoutItem) As List(Of e.LayoutItem)
        Dim freerange As New List(Of e.LayoutItem)

        Dim deltaBytesPerSector As Long
        ' With no entries, the whole item from 0 to SectorCount is returned as one range, with no
        ' size threshold applied.
        If partitions.Count = 0 Then
            freerange.Add(New LayoutParser.LinkItem(0, partition.SectorCount, partition, String.Empty, String.Empty))
            Return freerange
        End If

        For i As Integer = 0 To partitions.Count - 2
            ' The gap is the next start minus this entry's end. Example: an entry at 2048 with
            ' 10000 sectors ends at 12048; a next start of 3000000 gives 2987952, which is
            ' reported as a range starting at 12048.
            deltaBytesPerSector = partitions(i + 1).FirstSector() - (partitions(i).FirstSector() + partitions(i).SectorCount)
            If deltaBytesPerSector > 2097152 Then
                freerange.Add(New LayoutParser.LinkItem(partitions(i).FirstSector() + partitions(i).SectorCount, deltaBytesPerSector, partition, String.Empty, String.Empty))
            End If
        Next

        Dim final As LayoutParser.LinkItem = partitions(partitions.Count - 1)
        ' The tail gap is measured from the end of the last entry after sorting to SectorCount.
        deltaBytesPerSector = partition.SectorCount - (final.FirstSector() + final.SectorCount)
        If deltaBytesPerSector > 2097152 Then
            freerange.Add(New LayoutParser.LinkItem(final.FirstSector() + final.SectorCount, deltaBytesPerSector, partition, String.Empty, String.Empty))
        End If

        Return freerange
    End Function

    ''' <summary>
    ''' Parses the table in the sector at Depth. Entries of type 5 or &amp;HF are followed
    ''' recursively, and Remaining carries the base position that chained entries are added to.
    ''' Entries of types &amp;H83, &amp;H8E and &amp;HFD go to subpartitions; labelled entries go to
    ''' freespace. level counts the nesting depth.
    ''' </summary>
    Private Sub ScanMbr(ByVal Partition As e.LayoutItem, ByVal Depth As Long, ByVal Remaining As Long, ByVal subpartitions As List(Of e.LayoutItem), ByVal freespace As List(Of e.LayoutItem), ByVal level As Integer, ByVal discardUndetected As Boolean)
        Trace.Assert(Partition IsNot Nothing, StringTable.dbz(-1496848534))

        ' avoids false positive infinite recursions ...
        ' but it will still end up chomping up a ton of time poorly ...
        If level > 100 Then Return
        ' Comparing a numeric with Nothing means comparing with zero here, so this logs for any
        ' nested call and for a top-level call at position 0.
        If level > Nothing OrElse Depth = Nothing Then
            Log.Info(String.Format(StringTable.dbz(-1496848541), Depth, Remaining, level))
        End If

        EventPump.DoEvents()
        ' Returning here records nothing for this table or for any of its chained tables.
        If CancellationCheck.IsCancelled() Then Return

        Dim mbr As e.SectorBuffer = Nothing
        Dim partitions(3) As MbrEntry
        ' A failed read ends this branch silently.
        If Not Partition.ReadSector(Depth, mbr, False) Then Return
        ' Accepts byte 510 of 85 or 222 together with byte 511 of 170, 187 or 173. Any mix is
        ' allowed, which is looser than HasMbrSignature: for example 85 with 173 passes here but
        ' not there.
        If mbr.ByteAt(510) = 85 OrElse mbr.ByteAt(510) = 222 Then
            If mbr.ByteAt(511) = 170 OrElse mbr.ByteAt(511) = 187 OrElse mbr.ByteAt(511) = 173 Then
                ' The first pass validates all four slots. Any bad slot returns before anything is
                ' recorded, so a table is either taken whole or not at all.
                For i As Integer = 0 To 3
                    ' Each slot is 16 bytes starting at 446. Example: slot 2 spans bytes 478 to
                    ' 493, with its type at 482, its start at 486 and its count at 490.
                    Dim physicalEntryOffset As Byte = mbr.Data(446 + i * 16)
                    partitions(i).PartitionType = mbr.Data(446 + i * 16 + 4)
                    ' Start and count are 32-bit values read by BitConverter in machine byte
                    ' order, then scaled by BytesPerSector() over 512. The multiply
                    ' comes first, so the integer division drops less. Example: a stored start of
                    ' 256 with 4096 from that call gives 2048.
                    partitions(i).StartSector = (CLng(BitConverter.ToUInt32(mbr.Data, 446 + i * 16 + 8)) * Partition.BytesPerSector()) \ 512
                    partitions(i).SectorCount = (CLng(BitConverter.ToUInt32(mbr.Data, 446 + i * 16 + 12)) * Partition.BytesPerSector()) \ 512
                    Log.Info(StringTable.dbz(-1496848587), i, partitions(i).PartitionType, partitions(i).StartSector, partitions(i).SectorCount, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                    If partitions(i).PartitionType = Nothing Then
                        ' does it seek to irrelevant nothingness? It can be more than one case; this is a major tarpit of badness
                        If partitions(i).StartSector > Nothing OrElse partitions(i).SectorCount > Nothing Then Return

                        ' is it just planning another random branching path? This is a serious tarpit of confusion and garbage chasing
                        If physicalEntryOffset <> Nothing Then Return
                    Else
                        ' A used slot needs a nonzero start not beyond
                        ' SectorCount, at least 63 sectors, and a first byte of
                        ' zero or &H80.
                        If partitions(i).StartSector = Nothing OrElse partitions(i).StartSector > Partition.SectorCount OrElse partitions(i).SectorCount < 63 OrElse (physicalEntryOffset <> Nothing AndAlso physicalEntryOffset <> &H80) Then Return
                    End If
                Next

                ' Writes to DiagnosticLog only for a top-level call at a nonzero position, which
                ' happens when ScanPartitionSectors' sweep finds a table away from position 0.
                If Depth <> Nothing AndAlso level = Nothing Then
                    DiagnosticLog.Write(StringTable.dbz(-1496848700), Depth, Partition.Name(), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                End If

                ' The second pass runs only after all four slots have passed validation.
                For i As Integer = 0 To 3
                    Dim pi = partitions(i)

                    If pi.PartitionType = Nothing Then Continue For

                    ' The nested table is read at Remaining plus the entry start. At level 0 the
                    ' new Remaining becomes that same position; deeper levels keep the Remaining
                    ' they were given. Example: Remaining 0 with start 1000 gives Depth 1000 and
                    ' Remaining 1000; a chained start of 500 then gives Depth 1500, and Remaining
                    ' stays 1000.
                    If pi.PartitionType = 5 Or pi.PartitionType = &HF Then
                        ScanMbr(Partition, Remaining + pi.StartSector, CLng(IIf(level = Nothing, Remaining + pi.StartSector, Remaining)), subpartitions, freespace, level + 1, discardUndetected)
                        Continue For
                    End If

                    ' The name serves both as the freespace label and as input to the name-based
                    ' skip below.
                    Dim type As String = GetMbrTypeName(pi.PartitionType)

                    ' These types go to subpartitions, and their end offset to Partition.EndOffsets,
                    ' before the discardUndetected filter below, so they are kept even when that
                    ' filter skips them.
                    Select Case pi.PartitionType
                        Case &H83, &H8E, &HFD       ' LVM type 1 (plaintext), RAID type "fd"

                            ' The position is relative to this table's own sector (Depth), unlike
                            ' the recursion above, which uses Remaining.
                            subpartitions.Add(New LayoutParser.LinkItem(Depth + pi.StartSector, pi.SectorCount, Partition, String.Empty, String.Empty))

                            Dim subpartitionOffset As Long = Depth + pi.StartSector + pi.SectorCount
                            If Not Partition.EndOffsets.Contains(subpartitionOffset) Then
                                Partition.EndOffsets.Add(subpartitionOffset)
                            End If
                    End Select

                    ' When discardUndetected is False, entries of type &H42 or &HFD are skipped,
                    ' as is any type whose name contains the table string. When it is True,
                    ' nothing is skipped here.
                    If Not discardUndetected Then
                        Select Case pi.PartitionType
                            Case &H42, &HFD
                                Continue For

                            Case Else
                                If type.Contains(StringTable.dbz(-1496881781)) Then Continue For
                        End Select
                    End If

                    ' Type &HEE entries never reach freespace or the log.
                    If pi.PartitionType <> &HEE Then
                        Dim physicalOffset As New LayoutParser.LinkItem(Depth + pi.StartSector, pi.SectorCount, Partition, String.Empty, String.Empty)
                        physicalOffset.SetLabel(type)
                        physicalOffset.AddFlag(e.PartitionFlag.sourceMbr)
                        freespace.Add(physicalOffset)

                        ' The size is shown as the count times 512, whatever BytesPerSector()
                        ' reports.
                        Log.Info(String.Format(StringTable.dbz(-1496848741), Depth, i, Depth + pi.StartSector, EventPump.FormatBytes(pi.SectorCount * 512), type, pi.StartSector))
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Types 6 and 14 map to the same name. Unlisted types are formatted with their numeric value,
    ''' so the result is never empty.
    ''' </summary>
    Friend Function GetMbrTypeName(ByVal typeId As Byte) As String
        Select Case typeId
            Case 4 : Return StringTable.dbz(-1496848824)
            Case 5 : Return StringTable.dbz(-1496848774)
            Case 6 : Return StringTable.dbz(-1496848871)
            Case 7 : Return StringTable.dbz(-1496848875)
            Case 11 : Return StringTable.dbz(-1496848835)
            Case 12 : Return StringTable.dbz(-1496848849)
            Case 14 : Return StringTable.dbz(-1496848871)
            Case 15 : Return StringTable.dbz(-1496849957)
            Case 60 : Return StringTable.dbz(-1496849980)
            Case 131 : Return StringTable.dbz(-1496878843)
            Case 132 : Return StringTable.dbz(-1496849942)
            Case 165 : Return StringTable.dbz(-1496850048)
            Case 175 : Return StringTable.dbz(-1496849986)
            Case 168 : Return StringTable.dbz(-1496850013)
            Case 253 : Return StringTable.dbz(-1496851930)
            Case &H42 : Return StringTable.dbz(-1496850093)
            Case 238 : Return StringTable.dbz(-1496850069)
            Case 251 : Return StringTable.dbz(-1496850166)
            Case Else : Return String.Format(StringTable.dbz(-1496850116), typeId)
        End Select
    End Function

    ''' <summary>
    ''' Tries a boot-sector table at every position from 0 to 8192 of each item, 8193 reads per
    ''' item, so tables away from the start are found too. Found entries go to the result and their
    ''' end offsets to the item's EndOffsets list.
    ''' </summary>
    Friend Function ScanPartitionSectors(ByVal partitions As List(Of e.LayoutItem), ByVal offsets As List(Of e.LayoutItem), ByVal discardUndetected As Boolean) As List(Of e.LayoutItem)
        Dim Remaining As Long
        Dim mbrParts As List(Of e.LayoutItem)
        Dim partition As e.LayoutItem

        Dim result As New List(Of e.LayoutItem)
        mbrParts = New List(Of e.LayoutItem)

        Trace.Assert(partitions IsNot Nothing, StringTable.dbz(-1496850221))

        For Each partition In partitions
            Log.Info(partition.Description())

            ' Each item's sweep restarts at position 0.
            Remaining = Nothing

            Do
                ' Cleared for each position, so only that position's items are copied into result
                ' and scanned for end offsets.
                mbrParts.Clear()

                ' The caller's offsets list is passed as ScanMbr's subpartitions argument, so
                ' entries of types &H83, &H8E and &HFD go straight into offsets. mbrParts receives
                ' the labelled freespace items. Depth and Remaining both start at the probe
                ' position, and the level starts at zero.
                ScanMbr(partition, Remaining, Remaining, offsets, mbrParts, Nothing, discardUndetected)
                result.AddRange(mbrParts)

                For Each part In mbrParts
                    ' Every item ScanMbr adds is a LinkItem, so the cast holds for this list.
                    Dim newCachedBlocks As Long = CType(part, LayoutParser.LinkItem).FirstSector() + CType(part, LayoutParser.LinkItem).SectorCount
                    If Not partition.EndOffsets.Contains(newCachedBlocks) Then
                        partition.EndOffsets.Add(newCachedBlocks)
                    End If
                Next

                ' The test sits at the bottom of the loop, so positions 0 through 8192 are all
                ' tried. This loop does not check cancellation itself: after cancellation each
                ' remaining ScanMbr call returns right away.
                Remaining += 1
            Loop While Remaining <= 8192
        Next

        Return result
    End Function

    ''' <summary>
    ''' Checks positions 0 to 1000 of each item, two entries per sector at offsets 0 and 256. Only
    ''' entries ending before SectorCount are kept; each gets sourceBKP, and its
    ''' end offset goes to EndOffsets.
    ''' </summary>
    Friend Function ScanApmPartitions(ByVal partitions As List(Of e.LayoutItem)) As List(Of e.LayoutItem)
        Dim first As e.SectorBuffer = Nothing

        Dim result As New List(Of e.LayoutItem)
        For Each partition As e.LayoutItem In partitions

            ' Probes 1001 positions, 0 to 1000. Unlike CollectGptEntries, finds are added to
            ' result immediately, so a cancelled run still returns this item's earlier finds.
            For i As Integer = 0 To 1000
                EventPump.DoEvents()
                If CancellationCheck.IsCancelled() Then Return result

                If partition.ReadSector(i, first, False) Then
                    ' A fresh entry per sector, refilled for each of the two slots.
                    Dim entry As New ApmEntry
                    For j As Integer = 0 To 1
                        ' Reads 116 bytes, the Marshal.SizeOf of the explicit layout, at byte
                        ' offsets 0 and 256.
                        first.ReadStructure(j * 256, System.Runtime.InteropServices.Marshal.SizeOf(entry), entry)

                        If entry.IsValidPartition() Then
                            ' An entry whose end reaches or passes SectorCount is skipped.
                            ' Example: start 100 with count 900 on a 1000-sector item gives 1000,
                            ' which is rejected. Continue For moves on to the next slot in this
                            ' sector.
                            If entry.GetStartSector() + entry.GetSectorCountValue() >= partition.SectorCount Then
                                Log.Info(StringTable.dbz(-1496850227), entry.GetStartSector(), entry.GetSectorCountValue(), partition.SectorCount, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                                Continue For
                            End If

                            ' Start and count are used as read, with no BytesPerSector() scaling,
                            ' unlike ScanMbr.
                            Dim physicalOffset As New LayoutParser.LinkItem(entry.GetStartSector(), entry.GetSectorCountValue(), partition, String.Empty, String.Empty)
                            ' The type part is never empty here, because IsValidPartition has
                            ' already rejected entries whose cleaned type is empty.
                            physicalOffset.SetLabel(entry.GetPartitionName() + StringTable.dbz(-1496882168) + entry.GetCleanTypeName())
                            physicalOffset.AddFlag(e.PartitionFlag.sourceBKP)
                            result.Add(physicalOffset)

                            Dim newCachedBlocks As Long = physicalOffset.FirstSector() + physicalOffset.SectorCount
                            If Not partition.EndOffsets.Contains(newCachedBlocks) Then
                                partition.EndOffsets.Add(newCachedBlocks)
                            End If

                            Log.Info(StringTable.dbz(-1496850205))
                        End If
                    Next    'Map entries in sector
                End If
            Next
        Next

        Return result
    End Function

    ''' <summary>
    ''' Accepts exactly two byte pairs at 510 and 511; mixed combinations fail.
    ''' </summary>
    Friend Function HasMbrSignature(ByVal mbr As e.SectorBuffer) As Boolean
        If mbr.ByteAt(510) = 85 AndAlso mbr.ByteAt(511) = 170 Then Return True
        If mbr.ByteAt(510) = 222 AndAlso mbr.ByteAt(511) = 173 Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Same two pairs for a raw array. Arrays shorter than 512 bytes throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Friend Function HasMbrSignature(ByVal mbr As Byte()) As Boolean
        If mbr(510) = 85 AndAlso mbr(511) = 170 Then Return True
        If mbr(510) = 222 AndAlso mbr(511) = 173 Then Return True

        Return False
    End Function

    ''' <summary>
    ''' A value type, so the four-slot array in ScanMbr starts out zeroed, and Dim pi =
    ''' partitions(i) works on a copy.
    ''' </summary>
    Private Structure MbrEntry
        Friend PartitionType As Byte
        Friend StartSector As Long          ' sector offset from start of partition
        Friend SectorCount As Long
    End Structure

    Friend Delegate Sub MessageCallback(ByVal message As String, ByVal detail As String)
End Module

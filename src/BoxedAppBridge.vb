' Sorts file extensions into broad kinds, renders a stream as hex-dump text, and uses the BoxedApp
' SDK to expose an in-memory stream under a file name that the main form's media player then
' opens. InitializeSdk sets IsSdkInitialized, which MountStreamAsVirtualFile and ShutdownSdk check
' before they touch the SDK, so it has to run first. EmbedMediaPlayer builds the player control
' only when the registry reports the player as installed. MountStreamAsVirtualFile returns False
' while the main form's MediaPlayer is Nothing. OperationSucceeded is module-wide state that is
' reset at the start of each mount and returned as its result.
Imports System.IO
Imports System.Web
Imports System.Security.Cryptography
Imports System.Text
Imports System.Media
Imports Microsoft.Win32
Imports System.Drawing

Friend Module BoxedAppBridge

#Region "Enums"

    ''' <summary>
    ''' Result type of ClassifyExtension; Other is the fallback for any value that no Case matches.
    ''' </summary>
    Public Enum FileKind
        Other = 0
        Document = 1
        Image = 2
        Archive = 3
        Audio = 4
        Video = 5
        Data = 6
    End Enum
#End Region

#Region "Members"

    ''' <summary>
    ''' Set to True at the start of every MountStreamAsVirtualFile call and returned as its success
    ''' value, so anything that clears it during the mount changes that result.
    ''' </summary>
    Friend OperationSucceeded As Boolean = True
    ''' <summary>
    ''' Written only by InitializeSdk; MountStreamAsVirtualFile and ShutdownSdk do nothing with the
    ''' SDK while it is False.
    ''' </summary>
    Friend IsSdkInitialized As Boolean = False
#End Region
#Region "Functions"

    Friend Function ClassifyExtension(ByVal extension As String) As FileKind
        ' Lower-casing and trimming dots at both ends makes ".JPG." and "jpg" compare the same. A
        ' Nothing argument throws here.
        Dim value As String = extension.ToLower().Trim("."c)

        ' Cases are tested top to bottom and the first match wins, so a value listed in two groups
        ' gets the earlier kind.
        Select Case value

            Case StringTable.dbz(-1496904914),
StringTable.dbz(-1496905006),
StringTable.dbz(-1496906749),
StringTable.dbz(-1496905012),
StringTable.dbz(-1496905018),
StringTable.dbz(-1496904976),
StringTable.dbz(-1496904982),
StringTable.dbz(-1496904988),
StringTable.dbz(-1496905859),
StringTable.dbz(-1496850364),
StringTable.dbz(-1496905085),
StringTable.dbz(-1496905027),
StringTable.dbz(-1496905911),
StringTable.dbz(-1496905033),
StringTable.dbz(-1496905094),
StringTable.dbz(-1496905197),
StringTable.dbz(-1496905172),
StringTable.dbz(-1496905178),
StringTable.dbz(-1496902192),
StringTable.dbz(-1496902204),
StringTable.dbz(-1496902146),
StringTable.dbz(-1496905734),
StringTable.dbz(-1496902168),
StringTable.dbz(-1496902252),
StringTable.dbz(-1496902216),
StringTable.dbz(-1496902326),
StringTable.dbz(-1496902332),
StringTable.dbz(-1496902274),
StringTable.dbz(-1496905832),
StringTable.dbz(-1496902296),
StringTable.dbz(-1496902302),
StringTable.dbz(-1496902343)
                ClassifyExtension = FileKind.Image
                Exit Function

            Case StringTable.dbz(-1496850306),
StringTable.dbz(-1496850327),
StringTable.dbz(-1496850332),
StringTable.dbz(-1496850403),
StringTable.dbz(-1496850422),
StringTable.dbz(-1496885233),
StringTable.dbz(-1496850428),
StringTable.dbz(-1496850370),
StringTable.dbz(-1496850392),
StringTable.dbz(-1496850397),
StringTable.dbz(-1496849443),
StringTable.dbz(-1496849450),
StringTable.dbz(-1496849472),
StringTable.dbz(-1496849414),
StringTable.dbz(-1496849422),
StringTable.dbz(-1496849427),
StringTable.dbz(-1496849433),
StringTable.dbz(-1496849519),
StringTable.dbz(-1496849525),
StringTable.dbz(-1496849531),
StringTable.dbz(-1496849473),
StringTable.dbz(-1496849495),
StringTable.dbz(-1496849501),
StringTable.dbz(-1496849570),
StringTable.dbz(-1496849592),
StringTable.dbz(-1496849598),
StringTable.dbz(-1496849540),
StringTable.dbz(-1496849546),
StringTable.dbz(-1496849553),
StringTable.dbz(-1496849639),
StringTable.dbz(-1496849645)
                ClassifyExtension = FileKind.Document
                Exit Function

            Case StringTable.dbz(-1496905746)
                ClassifyExtension = FileKind.Archive
                Exit Function

            Case StringTable.dbz(-1496849664)
                ClassifyExtension = FileKind.Audio
                Exit Function

            Case StringTable.dbz(-1496905792)
                ClassifyExtension = FileKind.Video
                Exit Function

            Case StringTable.dbz(-1496849606),
StringTable.dbz(-1496906697),
StringTable.dbz(-1496906691),
StringTable.dbz(-1496849612),
StringTable.dbz(-1496905807),
StringTable.dbz(-1496849618),
StringTable.dbz(-1496905813),
StringTable.dbz(-1496902198),
StringTable.dbz(-1496902385),
StringTable.dbz(-1496905837),
StringTable.dbz(-1496849704),
StringTable.dbz(-1496905770),
StringTable.dbz(-1496905849),
StringTable.dbz(-1496849710),
StringTable.dbz(-1496905166),
StringTable.dbz(-1496905203),
StringTable.dbz(-1496849716),
StringTable.dbz(-1496905191)
                ClassifyExtension = FileKind.Data
                Exit Function

            Case Else
                ClassifyExtension = FileKind.Other
                Exit Function
        End Select
    End Function


#Region "Other Class and Functions"

    ''' <summary>
    ''' Reads the whole stream from its start into one array, so the stream must support Length and
    ''' Seek. An empty stream returns an empty string. Each output line holds an offset, the hex
    ''' bytes and a text column.
    ''' </summary>
    Friend Function BuildHexDump(ByVal input As Stream) As String
        If input.Length = 0 Then Return String.Empty


        Dim bytes(input.Length - 1) As Byte


        input.Seek(0, SeekOrigin.Begin)
        input.Read(bytes, 0, bytes.Length)


        'Return format of this similar to "xxd" command of Linux.
        Dim sb As New System.Text.StringBuilder(CInt(input.Length * 6.1))
        Dim LineNumber As Integer
        Const BytesPerLine As Integer = 16


        For LineNumber = 0 To (bytes.Length - 1) \ BytesPerLine


            sb.Append((LineNumber * 16).ToString(StringTable.dbz(-1496881735)))
            sb.Append(StringTable.dbz(-1496849722))


            For ByteInLine As Integer = 0 To BytesPerLine - 1


                Dim ByteIndex As Integer = (LineNumber * 16) + ByteInLine


                ' On a short last line, each missing byte gets a filler string in place of its hex
                ' value.
                If ByteIndex > UBound(bytes) Then


                    sb.Append(StringTable.dbz(-1496888193))


                Else


                    sb.Append(bytes(ByteIndex).ToString(StringTable.dbz(-1496879946)))
                    sb.Append(" "c)


                End If


            Next


            sb.Append(StringTable.dbz(-1496903749))


            'Append stream
            For StrItem As Integer = 0 To BytesPerLine - 1
                Dim ByteIndex As Integer = (LineNumber * 16) + StrItem
                ' Missing bytes add nothing to the text column. Zero shows as a space, other
                ' values below 32 show as ".", and the rest go through Chr. For example, 0x41
                ' gives "A" and 0x0A gives ".".
                If ByteIndex <= UBound(bytes) Then
                    If bytes(ByteIndex) = 0 Then
                        sb.Append(" "c)
                    ElseIf bytes(ByteIndex) < 32 Then
                        sb.Append("."c)
                    Else
                        sb.Append(Chr(bytes(ByteIndex)))
                    End If
                End If
            Next


            sb.Append(StringTable.dbz(-1496887839))
        Next

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Returns False without any SDK call when the SDK flag is off or the main form has no
    ''' MediaPlayer. Otherwise it invokes a method on the player by late binding, creates a virtual
    ''' file named fileName whose contents come from content through StreamComAdapter, and assigns
    ''' fileName to a player property by name. Any exception returns False.
    ''' </summary>
    Friend Function MountStreamAsVirtualFile(ByVal content As MemoryStream, ByVal fileName As String) As Boolean
        BoxedAppBridge.OperationSucceeded = True
        If BoxedAppBridge.IsSdkInitialized = False Then Return False
        If AppHost.GetCurrent().GetMainForm().MediaPlayer Is Nothing Then Return False

        Try
            CallByName(AppHost.GetCurrent().GetMainForm().MediaPlayer, StringTable.dbz(-1496849665), CallType.Method)
            BoxedAppSDK.NativeMethods.BoxedAppSDK_Init()
            ' The handle is owned by the SafeFileHandle (True), so it is closed when the Using
            ' block ends, right after the player property has been set.
            Using virtualFile = New Microsoft.Win32.SafeHandles.SafeFileHandle(BoxedAppSDK.NativeMethods.BoxedAppSDK_CreateVirtualFileBasedOnIStream(fileName, BoxedAppSDK.NativeMethods.EFileAccess.GenericWrite, BoxedAppSDK.NativeMethods.EFileShare.Read, IntPtr.Zero,
                                                             BoxedAppSDK.NativeMethods.ECreationDisposition.New, BoxedAppSDK.NativeMethods.EFileAttributes.Normal, IntPtr.Zero,
                                                             New StreamComAdapter(content)), True)


                CallByName(AppHost.GetCurrent().GetMainForm().MediaPlayer, StringTable.dbz(-1496849686), CallType.Let, fileName)
                Return OperationSucceeded
            End Using

        Catch
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Sets the SDK context before Init. If either call throws, the flag stays False and later
    ''' mounts return False.
    ''' </summary>
    Friend Sub InitializeSdk()
        Try
            BoxedAppSDK.NativeMethods.BoxedAppSDK_SetContext(StringTable.dbz(-1496849691))
            BoxedAppSDK.NativeMethods.BoxedAppSDK_Init()
            BoxedAppBridge.IsSdkInitialized = True

        Catch
            BoxedAppBridge.IsSdkInitialized = False
        End Try
    End Sub

    ''' <summary>
    ''' Skips Exit when initialization never succeeded. It leaves IsSdkInitialized unchanged.
    ''' </summary>
    Friend Sub ShutdownSdk()
        If BoxedAppBridge.IsSdkInitialized = False Then Return
        BoxedAppSDK.NativeMethods.BoxedAppSDK_Exit()
    End Sub

    ''' <summary>
    ''' player is ByRef, so the caller's variable receives the new control, or Nothing if anything
    ''' in the Try throws.
    ''' </summary>
    Friend Sub EmbedMediaPlayer(ByRef player As Object, ByVal owner As Form, ByVal page As TabPage)
        Try

            Dim playerInstalled As Boolean = False
            Dim key As RegistryKey
            ' The key is opened read-only, as only its values are read. A missing key makes the
            ' next line throw, and the Catch then leaves the player Nothing.
            key = Registry.LocalMachine.OpenSubKey(StringTable.dbz(-1496849744), False)

            ' The second subkey is consulted only when the first is absent. If the first exists
            ' but its value is not 1, the player counts as not installed.
            If key.OpenSubKey(StringTable.dbz(-1496849797)) IsNot Nothing Then
                ' A missing value makes GetValue return Nothing, and CInt turns that into 0, so it
                ' reads as not installed.
                If CInt(key.OpenSubKey(StringTable.dbz(-1496849797)).GetValue(StringTable.dbz(-1496849912))) = 1 Then
                    playerInstalled = True
                End If
            ElseIf key.OpenSubKey(StringTable.dbz(-1496849862)) IsNot Nothing Then
                If CInt(key.OpenSubKey(StringTable.dbz(-1496849862)).GetValue(StringTable.dbz(-1496849912))) = 1 Then
                    playerInstalled = True
                End If
            End If
            key.Close()

            If playerInstalled = True Then
                player = New AxWMPLib.AxWindowsMediaPlayer
                ' The control is added to owner first, then setting Parent moves it into page,
                ' where Dock Fill sizes it to the tab.
                owner.Controls.Add(DirectCast(player, AxWMPLib.AxWindowsMediaPlayer))
                DirectCast(player, AxWMPLib.AxWindowsMediaPlayer).Parent = page
                DirectCast(player, AxWMPLib.AxWindowsMediaPlayer).Dock = DockStyle.Fill
                DirectCast(player, AxWMPLib.AxWindowsMediaPlayer).enableContextMenu = True
                DirectCast(player, AxWMPLib.AxWindowsMediaPlayer).fullScreen = False
                DirectCast(player, AxWMPLib.AxWindowsMediaPlayer).uiMode = StringTable.dbz(-1496846889)
                DirectCast(player, AxWMPLib.AxWindowsMediaPlayer).Ctlenabled = True
            End If
        Catch
            player = Nothing
        End Try
    End Sub

#End Region


#End Region

End Module

' Stand-in for the Windows Media Player ActiveX control (AxInterop.WMPLib), which can't be had
' here: a plain control with the members the preview sets. It plays nothing.
Namespace AxWMPLib
    Friend Class AxWindowsMediaPlayer
        Inherits Control
        Friend Property enableContextMenu As Boolean
        Friend Property fullScreen As Boolean
        Friend Property uiMode As String
        Friend Property Ctlenabled As Boolean
    End Class
End Namespace

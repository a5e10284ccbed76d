''' <summary>
''' Offers a message method whose calls are kept only in builds that define DEBUG.
''' </summary>
Friend NotInheritable Class DebugTrace

  <Conditional("DEBUG")>
  Public Shared Sub WriteDebugMessage(ByVal message As String)
  End Sub

End Class

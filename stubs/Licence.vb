' Stand-in for the program's licence and edition check. There is no licence key and none is
' made, so no edition is licensed and recovery is always refused.
Friend Module es
    ''' <summary>The highest edition licensed: none beyond the free one.</summary>
    Friend Function brl() As kz.la
        Return kz.la.AllOK
    End Function

    ''' <summary>An edition's name.</summary>
    Friend Function brm(ByVal level As kz.la) As String
        Return level.ToString()
    End Function

    ''' <summary>Whether recovering files is licensed: never.</summary>
    Friend Function brf() As Boolean
        Return False
    End Function
End Module

' Stand-in for the program's hidden string table: every key is given back as its decimal text,
' so the hidden strings stay distinct. Nothing is decoded.
Friend NotInheritable Class StringTable
    Friend Shared Function dbz(ByVal id As Integer) As String
        Return id.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    Friend Shared Function GetString(ByVal id As Integer) As String
        Return dbz(id)
    End Function
End Class

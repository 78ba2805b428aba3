' STAND-IN: the licence check. The algorithm that accepts a registration key is not in this
' source, so this plain stand-in refuses every key. Tests that need a registered copy set
' gbRegValid themselves.
Partial Module modRegOps

    Friend Function RegValid(ByVal id As String, ByVal name As String, ByVal company As String, ByVal key As String, ByVal product As String) As Boolean
        Return False
    End Function

End Module

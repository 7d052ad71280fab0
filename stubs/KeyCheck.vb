''' <summary>
''' Stand-in for the vendor's registration key check, which is not part of this code. It refuses
''' every key, so the program stays unregistered and the trial check stays in force.
''' </summary>
Public Module KeyCheck
    Public Function IsValidKey(ByVal name As String, ByVal key As String) As Boolean
        Return False
    End Function
End Module

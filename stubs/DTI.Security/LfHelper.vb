' Stand-in for the maker's DTI.Security library, which reads the protected LF file that holds
' the OTMaster secret. It reads and decodes nothing and always refuses with an empty array.
Public Enum LFH_SKGETVARCHAR
    Photo
End Enum

Public Class LfHelper
    Public Shared Function GetLfStrings(key As LFH_SKGETVARCHAR) As String()
        Return New String() {}
    End Function
End Class

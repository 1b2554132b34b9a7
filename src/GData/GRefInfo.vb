' Holds an info code with its reference type and label, and stores itself through
' MPrinting.AddNewRefInfo.
Option Strict Off
Option Explicit On

Class GRefInfo

    Public Code As GDeclaration.EInfoCode
    Public Type As GDeclaration.ERefInfoType
    Public Label As String

    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = GGlobal.MPrinting.AddNewRefInfo(Me, GCommit)
    End Function

End Class

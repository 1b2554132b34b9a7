''' <summary>
''' The enumerations shared by the suite. A module, so that they are reached both as
''' GBasic.GDeclaration.X and as GBasic.X.
''' </summary>
Public Module GDeclaration

    Public Enum EDBDriverType
        EDBDriverTypeAccess = 1
        EDBDriverTypeSQLServer = 2
    End Enum

    Public Enum EDBJob
        EDBJobRW = 0
    End Enum

    Public Enum EErrorLevel
        ELNone = 0
        ELInfo = 1
        ELWarning = 2
        ELError = 3
        ELFatal = 4
    End Enum

End Module

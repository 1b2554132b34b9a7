''' <summary>
''' The enumerations of GSafe, reached as GSafe.GDeclaration.X.
''' </summary>
Public Module GDeclaration

    ''' <summary>
    ''' The level of a service in the tree of rights, given by its flag: a department (category),
    ''' a service under it, or a mnemo (an action on the service, as "Upd").
    ''' </summary>
    Public Enum EGSServiceLevel
        EGSService_Department = 1
        EGSService_Service = 2
        EGSService_Mnemo = 3
        EGS_S_Category = 1
        EGS_S_SubCategory = 2
        EGS_S_Service = 3
    End Enum

End Module

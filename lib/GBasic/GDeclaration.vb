''' <summary>
''' The enumerations shared by the suite. A module, so that they are reached both as
''' GBasic.GDeclaration.X and as GBasic.X.
''' </summary>
Public Module GDeclaration

    Public Enum EDBDriverType
        EDBDriverTypeAccess = 1
        GDBOSQLServer = 2
    End Enum

    Public Enum EDBJob
        EDBJobRW = 0
    End Enum

    ''' <summary>
    ''' How many rows a query that looks for one row found.
    ''' </summary>
    Public Enum EQueryNumberOfRecords
        Zero = 0
        One = 1
    End Enum

    Public Enum EErrorLevel
        ENone = 0
        EInfo = 1
        EHSmallWarning = 2
        ELError = 3
        Fatal = 4
    End Enum

    ''' <summary>
    ''' The root of a registry key (the Windows value).
    ''' </summary>
    Public Enum HKEY_REGISTRY
        HKEY_USERS = &H80000003
    End Enum

    ''' <summary>
    ''' The format ConvertPicture writes: BNB, a black and white bitmap.
    ''' </summary>
    Public Enum EPictureFormat
        BNB = 1
    End Enum

    ''' <summary>
    ''' The kind of session a component runs in; the batch session's number is also the message
    ''' domain of the errors it reports.
    ''' </summary>
    Public Enum ESession
        EBatchSession = 2
    End Enum

    Public Enum ESortDirection
        ASC = 0
        DESC = 1
    End Enum

    ''' <summary>
    ''' How an amount is brought to a precision: left as it is, to the nearest step, down or up.
    ''' </summary>
    Public Enum ERoundDoubleMode
        ERDMIgnore = 0
        ERDMNearest = 1
        ERDMLowest = 2
        ERDMHighest = 3
    End Enum

    ''' <summary>
    ''' The PFType of a ticket's printing format link (GData's EPFType: 2 is the cancel receipt).
    ''' </summary>
    Public Enum ERackPFType
        rackpfConfirmationCancel = 2
    End Enum

End Module

''' <summary>
''' The answer of a question box (the values of MsgBoxResult).
''' </summary>
Public Enum GReturnAction
    VBCancel = 2
    VBYes = 6
End Enum

''' <summary>
''' The Type of a row of Ticket; GSNormal is GData's ETicketType.ETTSimpleTicket.
''' </summary>
Public Enum GSTypeTicket
    GSNormal = 1
End Enum


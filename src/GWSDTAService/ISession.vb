' Declares a session that is opened for a contractor service, optionally with an authentication
' header, and closed again, exposes its control type, and records audit entries at one of the four
' levels below.
Imports GDta
Imports GWSDTACommon

Public Interface ISession

    Sub Open(Service As GDeclaration.EContractorService)

    Sub Open(Service As GDeclaration.EContractorService, ahv As AuthenticationHeader)

    Sub Close()

    ReadOnly Property ControlType() As GDta.GDeclaration.EControlType

    Sub AddNewAuditLog(level As LogLevel, ex As Exception)

    Sub AddNewAuditLog(level As LogLevel, state As String)

    Sub AddNewAuditLog(level As LogLevel, state As String, ex As Exception)
End Interface

Public Enum LogLevel
    Verbose
    Info
    Warning
    [Error]
End Enum

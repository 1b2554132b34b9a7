' Holds the module-wide state shared by the Key Duo driver: the COM port number, the configuration
' and message objects, and the expired-level deletion flag. It also provides trace helpers bound
' to the GDrvKeyDuo trace source.
Imports SelraLia
Imports GBasic


Module GGlobal

  Public Enum DriverMode
    EConfigTest=0
  End Enum

  Private _trace As New GTrace(TraceSourceEnum.GDrvKeyDuo)
#Region "Public"
  Public NumPortKD As Short
  Public ReadingUnitsInternal As Short
  Public bDeleteExpiredlevels As Boolean
  Public Config As GConfig
  Public MMessage As GMMessage

#End Region

  Public Sub ReadConfig(ByRef Config As GBasic.GConfig)
    ' DeleteExpired defaults to True when the key is missing, and the result lands in
    ' bDeleteExpiredlevels, which Edit passes to every keycard encode.
    Config.ReadBoolean("Param", "DeleteExpired", True, bDeleteExpiredlevels)
  End Sub

  Public Sub Trace(ByVal level As TraceLevel, ByVal format As String, ByVal ParamArray params() As Object)
    _trace.Print(level, format, params)
  End Sub

  Public Sub Trace(ByVal level As TraceLevel, ByVal msg As String)
    _trace.Print(level, msg)
  End Sub
End Module

' Shares setup state across GGICRide instances: the success flag, configuration, messages and
' current instance.
Option Strict Off
Option Explicit On

Module GGlobal
  '
  Public InitOK As Boolean
  Public MMessage As GBasic.GMMessage
  Public Config As GBasic.GConfig
  '
  Public Const CONTROL As Short = 1
  '
  Public GICRI As GGICRide
  '
End Module

' Holds state shared by all instances, including the setup flag, the message file and the current
' instance.
Option Strict Off

Friend Module GGlobal

  Public InitOK As Boolean
  '
  ' *********************************  Public Dictionnary *********************************
  '
  Public MMessage As GBasic.GMMessage

  Public Const CONTROL As Short = 1

  Public DATEFORM As String

  Public GICRI As GGICReservation
End Module

' Application-wide shared objects: message catalog, configuration, flags and names.
Option Explicit
Module GGlobal

Public GlobMMessage As New GBasic.GMMessage

Public Config As New GBasic.GConfig

Public InitOK As Boolean

Public GUII As GGUI

Public callingExeName As String
End Module

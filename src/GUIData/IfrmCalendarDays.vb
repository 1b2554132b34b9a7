' Declares what a container control must expose to be used through this interface: two GBString
' codes, an AxSchedOCX scheduling control and a Boolean cancel flag.
Option Strict On
Option Explicit On

Imports VB = GUI.GRSys
Imports GSafe
Imports GData
Imports GDevice
Imports GBasic
Imports SCHEDOCXLib
Imports System.Drawing.Drawing2D

Friend Interface IfrmCalendarDays
    Inherits System.Windows.Forms.IContainerControl

    Property CalendarCode() As GBasic.GBString
    Property CalendarCompanyCode() As GBasic.GBString
    Property Cal() As AxSCHEDOCXLib.AxSchedOCX
    Property CalCancel() As Boolean

End Interface

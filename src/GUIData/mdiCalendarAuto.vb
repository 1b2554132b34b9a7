Option Strict Off
Option Explicit On
''' <summary>
''' The editor of the automatic calendars (activity, event allocation): the calendar editor, which
''' also takes their periods and days.
''' </summary>
Friend Class mdiCalendarAuto
	Inherits mdiCalendar
End Class

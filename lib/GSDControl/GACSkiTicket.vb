''' <summary>
''' The ski-control ticket that a G7 ticket is reloaded as on a keycard (the kiosk's reload
''' tickets hold one); no member of it is read yet.
''' </summary>
Public Class GACSkiTicket
End Class

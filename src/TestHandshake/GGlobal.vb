' Shares one GBGlobal's GB object project-wide; InitGlobal returns False, after a message box,
' when its InitFromWebService call fails.
Imports GBasic

Module GGlobal
    Private GBGlob As New GBGlobal
    Friend GB As GGBasic = GBGlob.GB

    Friend Function InitGlobal() As Boolean
        If GB.InitFromWebService() = False Then
            MsgBox("Erreur init GBasic")
            Return False
        End If
        Return True
    End Function

End Module

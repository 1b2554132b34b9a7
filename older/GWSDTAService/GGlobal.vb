' Holds the module-wide GB helper and the shared LogMaker instance.
Imports GBasic

Module GGlobal
    Private MyGBGlobal As New GBGlobal()

    Friend GB As GGBasic = MyGBGlobal.GB
    Friend LogMaker As GLogMaker
End Module

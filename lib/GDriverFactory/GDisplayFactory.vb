''' <summary>
''' Makes the driver of the customer display that the configuration names, in the same way as
''' GPrinterFactory does for printers: a type with no driver shows a message and gives Nothing.
''' </summary>
Public Module GDisplayFactory

    Public Function CreateDisplayDriver(ByVal Display As GDevice.GDisplay) As GDevice.GDisplayDriver
        Select Case Display.DisplayType.Code
            Case GDevice.GDeclaration.EDisplayType.EDTEpson, GDevice.GDeclaration.EDisplayType.EDTCitizen
                ' 011's driver is the Citizen's as well (it names itself GGDCitizen).
                Return New GDisplayEpson.GGDisplayEpson(Display)
            Case GDevice.GDeclaration.EDisplayType.EDTKC350
                Return New Kc350Driver.Kc350DisplayDriver(Display)
            Case Else
                MsgBox("DisplayType not supported yet : " & Display.DisplayType.Code.ToString())
                Return Nothing
        End Select
    End Function

End Module

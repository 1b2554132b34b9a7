''' <summary>
''' Gives a reader the driver of its type and starts it, in the same way as GDisplayFactory does
''' for displays. No reader driver is part of the suite, so every type shows that it is not
''' supported and the reader keeps no driver.
''' </summary>
Public Module GReaderFactory

    ''' <summary>
    ''' True when Reader.ReaderDriver holds a driver that Init has accepted; the caller then
    ''' releases it with Reader.DisposeDriver.
    ''' </summary>
    Public Function InitReaderDriver(ByVal Reader As GDevice.GReader) As Boolean
        Select Case Reader.ReaderType.Code
            Case Else
                MsgBox("ReaderType not supported yet : " & Reader.ReaderType.Code.ToString())
                Return False
        End Select
    End Function

End Module

''' <summary>
''' Gives a reader the driver of its type and starts it, in the same way as GDisplayFactory does
''' for displays: a reader of printer type reads through its printer (GDrvPReader); a type with no
''' driver shows that it is not supported and the reader keeps no driver.
''' </summary>
Public Module GReaderFactory

    ''' <summary>
    ''' True when Reader.ReaderDriver holds a driver that Init has accepted; the caller then
    ''' releases it with Reader.DisposeDriver.
    ''' </summary>
    Public Function InitReaderDriver(ByVal Reader As GDevice.GReader) As Boolean
        Select Case Reader.ReaderType.Code
            Case GDevice.GDeclaration.EReaderType.ERDPrinter
                Reader.ReaderDriver = New GDrvPReader.GGDrvPReader()
            Case Else
                MsgBox("ReaderType not supported yet : " & Reader.ReaderType.Code.ToString())
                Return False
        End Select
        If Reader.ReaderDriver.Init(Reader) Then Return True
        Reader.DisposeDriver()
        Return False
    End Function

End Module

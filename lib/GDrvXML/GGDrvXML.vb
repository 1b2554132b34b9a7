Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' Driver of the generic XML printer (EPTBGenericXML), created by
''' GPrinterFactory.CreatePrinterDriver. Each ticket is the request as XML, as the print queue
''' stores it.
''' </summary>
Public Class GGDrvXML
    Inherits GPortPrinterDriver

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
    End Sub

    Protected Overrides Function Render(ByVal Request As GDevice.GRequest) As Byte()
        Using xml As New MemoryStream()
            Dim serializer As New XmlSerializer(GetType(GDevice.GSerializeRequest))
            serializer.Serialize(xml, New GDevice.GSerializeRequest(Request))
            Return xml.ToArray()
        End Using
    End Function
End Class

' Abstract base for printer drivers, each bound to one GPrinter. Subclasses implement
' initialization, configuration testing, status, editing a GRequest into a string to print,
' cancelling, and disposal.
Imports sd = TorvoZo

Public MustInherit Class GPrinterDriver
    Implements IDisposable

    Public Printer As GPrinter

    Public Sub New(Printer As GPrinter)
        Me.Printer = Printer
    End Sub

    Public MustOverride Function Init(bBatch As Boolean, ByRef errorMsg As String) As Boolean

    Public MustOverride Function ConfigureAndTest(allowConfig As Boolean) As Boolean

    ''' <summary>
    ''' Does nothing by default; drivers that keep their own configuration can override it.
    ''' </summary>
    Public Overridable Sub DeleteConfig()
    End Sub

    Public MustOverride Function GetStatus() As GDeclaration.ERequestStatus

    Public MustOverride Function Edit(Request As GRequest, ByRef StringToPrint As String) As GDeclaration.ERequestStatus

    Public MustOverride Function Cancel(Request As GRequest) As GDeclaration.ERequestStatus

    Public MustOverride Sub Dispose() Implements IDisposable.Dispose
End Class

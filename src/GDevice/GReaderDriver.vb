''' <summary>
''' Abstract card reader driver. An instance is held in GReader.ReaderDriver, gets its reader
''' through Init, and is released by GReader.DisposeDriver, which calls Dispose and then clears that
''' field.
''' </summary>
Public MustInherit Class GReaderDriver
    Implements IDisposable

    Public MustOverride Function Init(ByVal Reader As GReader) As Boolean
    Public MustOverride Function InsertCard(ByVal PaperSource As GDeclaration.EPaperSource) As Boolean
    Public MustOverride Function EjectCard(ByVal PaperSource As GDeclaration.EPaperSource) As Boolean
    Public MustOverride Function FollowEjectCard(ByVal PaperSource As GDeclaration.EPaperSource) As Boolean
    ''' <summary>
    ''' strData and SerialNumber are ByRef, so read results come back through them, apart from the
    ''' Boolean result.
    ''' </summary>
    Public MustOverride Function ReadCard(ByVal PaperSource As GDeclaration.EPaperSource, ByRef strData As String, ByRef SerialNumber As String, ByVal bWithEject As Boolean) As Boolean
    Public MustOverride Function WriteCard(ByVal PaperSource As GDeclaration.EPaperSource, ByVal strData As String, ByRef SerialNumber As String, ByVal bWithEject As Boolean) As Boolean
    Public MustOverride Function InputReader(ByVal Messages As Collection, ByRef value As String) As Boolean
    Public MustOverride Function DisplayReader(ByVal Messages As Collection) As Boolean
    Public MustOverride Function ConfigureAndTest(ByVal allowConfig As Boolean) As Boolean

    Public MustOverride Sub Dispose() Implements IDisposable.Dispose
End Class

''' <summary>
''' The last error of a component: the message (from a message catalogue or given as text), its
''' level, where it happened and what the system said.
''' </summary>
Public Class GError

    Public message As New GMessage
    Public Level As GDeclaration.EErrorLevel
    Public [Class] As String = ""
    Public Method As String = ""
    Public Info As String = ""
    Public System As String = ""
    Public ErrNumber As Integer
    Public Source As String = ""

    ''' <summary>
    ''' The error whose text is message Code of Domain in the catalogue MMessage.
    ''' </summary>
    Public Sub Init(ByVal MMessage As GMMessage, ByVal Domain As Integer, Optional ByVal Code As Integer = 0, Optional ByVal Level As GDeclaration.EErrorLevel = GDeclaration.EErrorLevel.ELError, Optional ByVal ClassName As String = "", Optional ByVal Method As String = "", Optional ByVal Info As String = "", Optional ByVal System As String = "", Optional ByVal ErrNumber As Integer = 0, Optional ByVal Source As String = "")
        Dim text As String = ""
        If MMessage IsNot Nothing Then text = MMessage.FindMessage(Domain, Code)
        InitWithString(text, Level, ClassName, Method, Info, System, ErrNumber, Source)
        message.Domain = Domain
        message.Code = Code
    End Sub

    ''' <summary>
    ''' No error any more.
    ''' </summary>
    Public Sub Init()
        InitWithString("", GDeclaration.EErrorLevel.ENone)
    End Sub

    Public Sub InitWithString(ByRef Text As String, Optional ByVal Level As GDeclaration.EErrorLevel = GDeclaration.EErrorLevel.ELError, Optional ByVal ClassName As String = "", Optional ByVal Method As String = "", Optional ByVal Info As String = "", Optional ByVal System As String = "", Optional ByVal ErrNumber As Integer = 0, Optional ByVal Source As String = "")
        message = New GMessage
        message.Message = Text
        Me.Level = Level
        Me.Class = ClassName
        Me.Method = Method
        Me.Info = Info
        Me.System = System
        Me.ErrNumber = ErrNumber
        Me.Source = Source
    End Sub

    ''' <summary>
    ''' InitWithString, and the error written to the GBasicError trace at TraceLevel.
    ''' </summary>
    Public Sub InitWithStringAndLog(ByVal TraceLevel As SelraLia.TraceLevel, ByVal Text As String, Optional ByVal ClassName As String = "", Optional ByVal Method As String = "", Optional ByVal Info As String = "")
        InitWithString(Text, GDeclaration.EErrorLevel.ELError, ClassName, Method, Info)
        SelraLia.GTrace.GetTrace(SelraLia.TraceSourceEnum.GBasicError, True).Print(TraceLevel, ToString())
    End Sub

    ''' <summary>
    ''' What the system said about the error, when it said more than the message.
    ''' </summary>
    Public ReadOnly Property MoreDetails() As String
        Get
            Return System
        End Get
    End Property

    Public Overrides Function ToString() As String
        Dim s As String = message.Message
        If Info <> "" Then s &= " (" & Info & ")"
        If System <> "" Then s &= " " & System
        If [Class] <> "" OrElse Method <> "" Then s &= " [" & [Class] & "." & Method & "]"
        Return s
    End Function

End Class

''' <summary>
''' One text of a message catalogue.
''' </summary>
Public Class GMessage
    Public Domain As Integer
    Public Code As Integer
    Public Message As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal Domain As Integer, ByVal Code As Integer, ByVal Message As String)
        Me.Domain = Domain
        Me.Code = Code
        Me.Message = Message
    End Sub

    ''' <summary>The text, as a list or combo of messages shows it.</summary>
    Public Overrides Function ToString() As String
        Return Message
    End Function
End Class

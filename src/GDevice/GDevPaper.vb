''' <summary>
''' Links a company code and a paper source to a paper code. The constructor creates both GBString
''' fields.
''' </summary>
Public Class GDevPaper
    Public CompanyCode As GBasic.GBString
    Public PaperSourceCode As GDeclaration.EPaperSource
    Public PaperCode As GBasic.GBString

    Public Sub New()
        CompanyCode = New GBasic.GBString
        PaperCode = New GBasic.GBString
    End Sub
End Class

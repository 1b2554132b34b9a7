' GLimitCriteria holds one criterion belonging to a limit: company code, limit code, which
' advanced criterion applies, the comparison, the compared value and a type. It also carries a
' Modified flag and a linked GRefCriteria. The enum-typed properties are stored in Short or Byte
' fields and converted implicitly under Option Strict Off.
Option Strict Off
Option Explicit On
Imports GGCardSystem.GDeclaration
Imports GBasic.GDeclaration


<System.Runtime.InteropServices.ProgId("GLimitCriteria_NET.GLimitCriteria")>
Public Class GLimitCriteria

    Private mvarCompanyCode As New GBasic.GBString 'local copy
    Private mvarLimit_Code As New GBasic.GBString 'local copy
    Private mvarCriteria As Short 'local copy
    ''' <summary>
    ''' A new criterion starts with comparison value 2. Because the field is a Byte, an enum value
    ''' outside 0 to 255 overflows on assignment.
    ''' </summary>
    Private mvarComparison As Byte = 2
    Private mvarVal As New GBasic.GBString 'local copy
    Private mvarLCType As Byte 'local copy
    ''' <summary>
    ''' Nothing in this class sets or reads Modified; it is a plain public flag.
    ''' </summary>
    Public Modified As Boolean
    Public RefCriteria As GRefCriteria

    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode

        End Get
        Set(ByVal Value As GBasic.GBString)

            mvarCompanyCode = Value

        End Set

    End Property

    Public Property Limit_Code() As GBasic.GBString
        Get
            Limit_Code = mvarLimit_Code

        End Get
        Set(ByVal Value As GBasic.GBString)

            ' Keeps the caller's GBString reference, so the caller and this criterion share one
            ' object.
            mvarLimit_Code = Value

        End Set

    End Property

    Public Property Criteria() As ERefCriteriaAdvanced
        Get
            Criteria = mvarCriteria
        End Get

        Set(ByVal Value As ERefCriteriaAdvanced)

            mvarCriteria = Value

        End Set

    End Property

    Public Property Comparison() As EComparison
        Get
            Comparison = mvarComparison
        End Get

        Set(ByVal Value As EComparison)

            mvarComparison = Value

        End Set

    End Property

    Public Property Val() As GBasic.GBString
        Get
            Val = mvarVal

        End Get
        Set(ByVal Value As GBasic.GBString)

            ' Shares the caller's object, as the other GBString setters in this class do.
            mvarVal = Value

        End Set

    End Property

    Public Property LCType() As ELimitCriteriaType
        Get
            LCType = mvarLCType
        End Get

        Set(ByVal Value As ELimitCriteriaType)

            ' Stored as a Byte, so the same 0 to 255 range applies as for Comparison.
            mvarLCType = Value

        End Set

    End Property

End Class

''' <summary>
''' Holds the print heating settings for one coder family, support type and cash desk, and passes
''' itself to GGlobal.MPrinting to be added, updated, deleted or found. The two cash desk properties
''' turn an empty or Nothing value into a stored marker, @@@@@ for the company code and @@ for the
''' desk code, and turn that marker back into an empty string when read. The constructor sets both
''' to empty, so a new object stores the markers. The Friend fields hold the stored value, marker
''' included, and are visible across the assembly. GetDefault builds an object from the coder
''' family's default print and erase strobe values, and takes its default pressure only when the
''' family defines one; otherwise Pressure, like FastEraseStrobe, stays 0.
''' </summary>
Public Class GCoderHeating

    Public Sub New()
        CashDesk_CompanyCode = ""
        cashDesk_Code = ""
    End Sub

    Public Property CoderFamily() As GDevice.CoderFamily

        Get
            Return _coderFamily
        End Get
        Set(ByVal value As GDevice.CoderFamily)
            _coderFamily = value
        End Set

    End Property
    Private _coderFamily As GDevice.CoderFamily
    Private Const GLOBAL_CASH_DESK_COMPANY_CODE As String = "@@@@@"
    Public Property CashDesk_CompanyCode() As String
        Get
            If _cashDesk_CompanyCode = GLOBAL_CASH_DESK_COMPANY_CODE Then
                Return ""
            Else
                Return _cashDesk_CompanyCode
            End If
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                _cashDesk_CompanyCode = GLOBAL_CASH_DESK_COMPANY_CODE
            Else
                _cashDesk_CompanyCode = value
            End If
        End Set
    End Property
    Friend _cashDesk_CompanyCode As String

    Private Const GLOBAL_CASH_DESK_CODE As String = "@@"
    Public Property cashDesk_Code() As String
        Get
            If _cashDesk_Code = GLOBAL_CASH_DESK_CODE Then
                Return ""
            Else
                Return _cashDesk_Code
            End If
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                _cashDesk_Code = GLOBAL_CASH_DESK_CODE
            Else
                _cashDesk_Code = value
            End If
        End Set
    End Property
    Friend _cashDesk_Code As String
    Public SupportType_CompanyCode As String
    Public SupportType_Code As String
    Public UseMetamorphosis As Boolean
    Public PrintStrobe As Integer
    Public EraseStrobe As Integer
    Public FastEraseStrobe As Integer
    Public Pressure As Integer

#Region "Add, Update, Delete"

    Public Function AddNew(GCommit As Boolean) As Boolean
        Return GGlobal.MPrinting.AddNewCoderHeating(Me, GCommit)
    End Function

    Public Function Update(GCommit As Boolean) As Boolean
        Return GGlobal.MPrinting.UpdateCoderHeating(Me, GCommit)
    End Function

    Public Function Delete(GCommit As Boolean) As Boolean
        Return GGlobal.MPrinting.DeleteCoderHeating(Me, GCommit)
    End Function


    Public Shared Function Find(SupportType As GBasic.GCodeAndCompany, CoderFamily As GDevice.CoderFamily, cashDesk As GBasic.GCodeAndCompany) As GCoderHeating
        Return GGlobal.MPrinting.FindCoderHeating(SupportType, CoderFamily, cashDesk)
    End Function

    Public Shared Function GetDefault(coderFamily As GDevice.CoderFamily) As GCoderHeating
        Dim result As New GCoderHeating

        With result
            .CoderFamily = coderFamily
            .UseMetamorphosis = False
            .PrintStrobe = coderFamily.PrintStrobe.DefaultValue
            .EraseStrobe = coderFamily.EraseStrobe.DefaultValue
            If Not coderFamily.Pressure Is Nothing Then .Pressure = coderFamily.Pressure.DefaultValue
        End With

        Return result

    End Function

#End Region

End Class

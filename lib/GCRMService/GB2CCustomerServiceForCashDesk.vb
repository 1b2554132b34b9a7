Option Explicit On
Option Strict On

''' <summary>
''' The customers of the CRM as the cash desk (013) takes them for a sale: a person with its
''' company and its family. The family the cashier prefers (the group of the quick group wizard,
''' the family of the customer picked in a pad) is kept per cashier; a customer comes with it while
''' the customer is one of its members, else with its own family.
''' </summary>
Public Class GB2CCustomerServiceForCashDesk
    Inherits Torvozo.CashDeskServices.B2CCustomerService

    Private Shared _myInstance As GB2CCustomerServiceForCashDesk
    Public Shared ReadOnly Property MyInstance() As GB2CCustomerServiceForCashDesk
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GB2CCustomerServiceForCashDesk()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    ' The preferred family of each cashier, FormatId(company, code).
    Private ReadOnly _preferredFamilies As New Dictionary(Of String, String)

    Public Overrides Function GetB2CCustomer(ByVal login As Torvozo.CashDeskServices.LoginView, ByVal b2CCustomerId As String) As Torvozo.CashDeskServices.B2CCustomerView
        Dim customer As B2CCustomerView = TryCast(GB2CCustomerService.MyInstance.GetFullView(login.GetServicesLogin(), b2CCustomerId), B2CCustomerView)
        If customer Is Nothing Then Return Nothing
        Dim familyId As String = customer.FamilyId
        Dim preferred As String = Nothing
        Dim member As New DallaBex.GMember()
        If _preferredFamilies.TryGetValue(If(login.UserId, ""), preferred) AndAlso GGlobal.MyGGC.FindMember(GBasic.GGBasic.GetCompanyCodeFromId(preferred),
                GBasic.GGBasic.GetCodeFromId(preferred), GBasic.GGBasic.GetCodeFromId(customer.Id), member) Then
            familyId = preferred
        End If
        Return New Torvozo.CashDeskServices.B2CCustomerView(customer.Id, customer.StringRepresentation, customer.B2BCustomerId, familyId)
    End Function

    ''' <summary>
    ''' The family (by its id or by its group's id) becomes the cashier's preferred family; none
    ''' clears it. A family DallaBex does not hold is refused.
    ''' </summary>
    Public Overrides Function SetPreferredFamily(ByVal login As Torvozo.CashDeskServices.LoginView, ByVal b2cCustomer As Torvozo.CashDeskServices.B2CCustomerView, ByVal familyId As String) As ValidationView
        If String.IsNullOrEmpty(familyId) Then
            _preferredFamilies.Remove(If(login.UserId, ""))
            Return New ValidationView(True)
        End If
        Dim family As New DallaBex.GFamily()
        If Not GGlobal.MyGGC.FindFamily(GBasic.GGBasic.GetCompanyCodeFromId(familyId), GBasic.GGBasic.GetCodeFromId(familyId), family) Then
            Return New ValidationView(False, GGlobal.GetExceptionString())
        End If
        _preferredFamilies(If(login.UserId, "")) = GBasic.GGBasic.FormatId(family.CompanyCode.Value.Trim(), family.Code.Value.Trim())
        Return New ValidationView(True)
    End Function

End Class

''' <summary>
''' Stand-in for the SD370 centralized access control (the ski-gate system and its central data),
''' which can't be had here. GGSDControl loads it when GSDControl.ini names AccessControl=SD370.
''' It answers a key card's permissions from GPath\Ini\GACSD370.ini: a section per card
''' ("chip-serial") with lines PermissionN=UPID,domain,ticket code,usage,start,end,label (dates
''' yyyy-MM-dd, the ticket of the asking company). A card without a section is unknown to it.
''' </summary>
Public Class GAccessControlSD370
    Inherits GSDControl.GAccessControl

    Public Sub New()
        m_AccessControlType = AccessControlTypeEnum.CentralizedAccessControl
    End Sub

    Public Overrides Function GetKeycardPermissions(ByVal CompanyCode As String, ByVal DataCarrier As GKDLibCS.RFDataCarrier) As GSDControl.PermissionResponseView
        Dim card As New GSDControl.DataCarrierIdView(DataCarrier.Descriptor)
        Dim config As New GBasic.GConfig(New GBasic.GBGlobal().GB.GPath & "\Ini\GACSD370.ini")
        Dim permissions As New GSDControl.GPermissionCollection
        Dim line As String = ""
        While config.ReadString(card.ToString(), "Permission" & (permissions.Count + 1), "", line)
            Dim f() As String = line.Split(","c)
            permissions.Add(New GACSki370.GPermissionSkiKC(card) With {.Id = f(0), .DomainNumber = CInt(f(1)),
                .TicketCompanyCode = CompanyCode, .TicketCode = f(2), .TicketUsage = CShort(f(3)),
                .IsKnownStartValididityDate = True, .StartValididityDate = Date.ParseExact(f(4), "yyyy-MM-dd", Nothing),
                .EndValidityDate = Date.ParseExact(f(5), "yyyy-MM-dd", Nothing), .Label = f(6)})
        End While
        If permissions.Count = 0 Then
            Return New GSDControl.PermissionResponseView With {.RequestStatus = New GSDControl.ValidationView(False, "Unknown data carrier " & card.ToString())}
        End If
        Return New GSDControl.PermissionResponseView With {.RequestStatus = New GSDControl.ValidationView(True), .Permissions = permissions}
    End Function
End Class

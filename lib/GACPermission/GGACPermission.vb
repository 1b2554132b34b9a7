Imports GSDControl

Public Class GGACPermission

    ''' <summary>
    ''' A permission read from a keycard takes the usage and end of validity that the access
    ''' control's own database holds for it (the card's copy may be older). Left as it is when the
    ''' database does not know it.
    ''' </summary>
    Public Shared Sub UpdatePermissionWithRemoteDatabase(ByVal Permission As PermissionView, ByVal DataCarrierId As DataCarrierIdView)
        If GAccessControl.CurrentAccessControl Is Nothing Then Return
        Dim response As PermissionResponseView = GAccessControl.CurrentAccessControl.GetPermissions(Permission.IssuerG7CompanyCode, DataCarrierId.ToString())
        If response Is Nothing OrElse response.Permissions Is Nothing Then Return
        For Each remote As PermissionView In response.Permissions
            If remote.Id = Permission.Id Then
                Permission.IsAlreadyUsed = remote.IsAlreadyUsed
                Permission.LastUseDate = remote.LastUseDate
                Permission.EndValidityDate = remote.EndValidityDate
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads the key card at PaperSource through the reader; with WithEject the card is given back
    ''' at once, otherwise the caller ends the read with EndReadPermission.
    ''' </summary>
    Public Shared Function ReadPermissions(ByVal Reader As IReaderPermission, ByVal CompanyCode As String, ByVal PaperSource As GDevice.GDeclaration.EPaperSource, ByVal WithEject As Boolean) As IReaderPermission.ReadPermissionData
        Dim Data As IReaderPermission.ReadPermissionData = Reader.ReadPermission(CompanyCode, PaperSource)
        If WithEject Then Reader.EndReadPermission(PaperSource)
        Return Data
    End Function
End Class

''' <summary>
''' The licence dongle of the machine (GB.Dongle). No dongle can be read here: every check fails.
''' </summary>
Public Class GDongle

    ''' <summary>
    ''' Checks the dongle of the company; fails, and says so in a box unless Silent.
    ''' </summary>
    Public Function CheckDongleMsgBox(ByVal CompanyID As Short, ByVal Silent As Boolean, ByVal Flags As Integer) As Boolean
        GBGlobal.Instance.Error.InitWithString("Dongle not available", GDeclaration.EErrorLevel.ELError, "GDongle", "CheckDongleMsgBox", CStr(CompanyID))
        If Not Silent Then MsgBox(GBGlobal.Instance.Error.ToString(), MsgBoxStyle.Critical)
        Return False
    End Function

    Public Function GetDongleId(ByRef Id As Double) As Boolean
        Id = 0
        Return False
    End Function

    Public Function ReadDongle(ByRef CompanyID As Short, ByRef DongleType As Boolean) As Boolean
        Return False
    End Function

End Class

Option Strict Off
Option Explicit On

''' <summary>
''' An advert printed on tickets (Advert), with its messages by start date (AdvertPeriod). Records
''' are stored through GGlobal.MPrinting.
''' </summary>
Public Class GAdvert

    Public CompanyCode As New GBasic.GBString
    Public Code As New GBasic.GBString
    Public Label As New GBasic.GBString
    Public ExternalRef As New GBasic.GBString

    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MPrinting.AddNewAdvert(Me, GCommit)
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MPrinting.UpdateAdvert(Me, GCommit)
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MPrinting.DeleteAdvert(Me, GCommit)
    End Function

    Public Function AddNewPeriod(ByVal StartDate As GBasic.GBDate, ByVal Message As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MPrinting.AddNewAdvertPeriod(Me, StartDate, Message, GCommit)
    End Function

    Public Function DeleteAllPeriod(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MPrinting.DeleteAllAdvertPeriod(Me, GCommit)
    End Function

End Class

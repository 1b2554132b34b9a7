Option Strict Off
Option Explicit On

''' <summary>
''' A background image of a printer type (Background), printed under the fields of a layout.
''' Records are stored through GGlobal.MPrinting.
''' </summary>
Public Class GBackground

    Public CompanyCode As New GBasic.GBString
    Public PrinterType_Code As Byte
    Public Code As New GBasic.GBString
    Public Label As New GBasic.GBString
    Public InsertDate As New GBasic.GBDate
    Public UpdateDate As New GBasic.GBDate

    ''' <summary>
    ''' InsertDate is stamped here; UpdateDate is stamped by the manager on every write.
    ''' </summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        InsertDate.Value = Now
        UpdateDate.Value = InsertDate.Value
        Return GGlobal.MPrinting.AddNewBackground(Me, GCommit)
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MPrinting.UpdateBackground(Me, GCommit)
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MPrinting.DeleteBackground(Me, GCommit)
    End Function

    ''' <summary>
    ''' Adds this background, by its code, to the backgrounds of the print request.
    ''' </summary>
    Public Function PrepareToEdit(ByRef r As GDevice.GRequest, Optional ByRef test As Boolean = False) As Boolean
        Dim B As New GDevice.GRBackground
        B.BackgroundCode = Code.Value
        r.RBackGrounds.Add(B, Nothing, Nothing, Nothing)
        Return True
    End Function

End Class

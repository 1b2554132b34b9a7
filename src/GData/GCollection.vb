''' <summary>
''' Declares typed collections over GBasic.GGenericCollection, one per domain type; only the
''' company-code collection adds members. That collection turns its codes into a SQL comparison.
''' With two or more codes it builds IN (...) or NOT IN (...) from each code's VBtoSQL text joined
''' by commas. With one code it returns that code's own VBtoSQLEgal or VBtoSQLDiff, and with none it
''' returns that of a new empty GBString. Items are indexed from 1, as the loop bounds and Item(1)
''' show. The two methods differ only in the keyword and in which GBString method the single and
''' empty cases call.
''' </summary>
Public Class GCollectionGProductType
    Inherits GBasic.GGenericCollection(Of GProductType)
    
End Class

Public Class GCollectionGCustomerType
    Inherits GBasic.GGenericCollection(Of GCustomerType)
    
End Class

Public Class GCollectionGCashDesk
    Inherits GBasic.GGenericCollection(Of GCashDesk)
    
End Class

Public Class GCollectionGCurrency
    Inherits GBasic.GGenericCollection(Of GCurrency)
    
End Class

Public Class GCollectionGCompany
    Inherits GBasic.GGenericCollection(Of GCompany)
    
End Class

Public Class GCollectionGContractCustomer
    Inherits GBasic.GGenericCollection(Of GContractCustomer)
    
End Class

Public Class GCollectionGCashier
    Inherits GBasic.GGenericCollection(Of GCashier)
    
End Class

Public Class GCollectionGUnit
    Inherits GBasic.GGenericCollection(Of GUnit)
End Class

Public Class GCollectionGPeriod
    Inherits GBasic.GGenericCollection(Of GPeriod)

End Class

Public Class GCollectionGAbstractGContract
    Inherits GBasic.GGenericCollection(Of GAbstractGContract)

End Class

Public Class GCollectionGAbstractGDCComponent
    Inherits GBasic.GGenericCollection(Of GAbstractGDCComponent)

End Class

Public Class GCollectionGTicket
    Inherits GBasic.GGenericCollection(Of GTicket)

End Class

Public Class GCollectionGPaymentType
    Inherits GBasic.GGenericCollection(Of GPaymentType)
End Class

Public Class GCollectionGPriceGroup
    Inherits GBasic.GGenericCollection(Of GPriceGroup)
End Class

Public Class GCollectionGMoreInfo
    Inherits GBasic.GGenericCollection(Of GMoreInfo)
End Class

Public Class GCollectionGAbstractGPaylaterContract
    Inherits GBasic.GGenericCollection(Of GAbstractGPaylaterContract)
End Class

Public Class GCollectionGCompanyCode
    Inherits GBasic.GGenericCollection(Of GBasic.GBString)

    Public Function VBToSQLEgal() As String
        Dim result As String = ""
        If Me.Count > 1 Then
            result = " IN ("
            Dim i As Integer = 1
            While i <= Me.Count
                result &= Me(i).VBtoSQL
                If i < Me.Count Then result &= ","
                i += 1
            End While
            result &= ")"
        ElseIf Me.Count = 0 Then
            Dim l As New GBasic.GBString
            result = l.VBtoSQLEgal
        Else
            result = Me.Item(1).VBtoSQLEgal
        End If
        Return result
    End Function


    Public Function VBToSQLDiff() As String
        Dim result As String = ""
        If Me.Count > 1 Then
            result = " NOT IN ("
            Dim i As Integer = 1
            While i <= Me.Count
                result &= Me(i).VBtoSQL
                If i < Me.Count Then result &= ","
                i += 1
            End While
            result &= ")"
        ElseIf Me.Count = 0 Then
            Dim l As New GBasic.GBString
            result = l.VBtoSQLDiff
        Else
            result = Me.Item(1).VBtoSQLDiff
        End If
        Return result
    End Function

End Class

''' <summary>
''' Start of the export tool: initialises the export component, logs the user in under the company
''' of GData (as the host did before calling the component) and opens the batch list.
''' </summary>
Module Start
    Sub Main()
        Application.EnableVisualStyles()
        Dim Login As New GUI.GPassword
        With BririRixGlobal_definst.GGEXP
            If .Init(False) Then
                Login.AskWithLogin(False)
                If Not Login.canceled AndAlso GDataGDGlobal_definst.GD.FindCompany(GDataGDGlobal_definst.GD.CompanyCode, .Company) _
                    AndAlso GDataGDGlobal_definst.GD.Connect(.Company.Code, New GBString(Login.Login), New GBString(Login.Password), False, .Cashier, New GData.GCashDesk) _
                    AndAlso .ConnectDBUnderCompany() Then
                    .ShowBatchList()
                End If
            End If
        End With
    End Sub
End Module

Public Class SmokeTests
    <Fact>
    Public Sub Smoke()
        GGlobal.UI = New GGUIData()
        Assert.True(GGlobal.UI.Init())
        Dim f As New frmConnect
        f.Show() : Application.DoEvents()
        f.GComboExp.BoundText = "01" : f.mskUserCode.Text = "ADMIN" : f.mskPassword.Text = "<ADMIN_PASSWORD>"
        f.cmdOK.PerformClick() : Application.DoEvents()
        GGlobal.mdiMainForm = New frmData : GGlobal.mdiMainForm.Show() : Application.DoEvents()
        Dim errs As New List(Of String)
        For Each t As Type In {GetType(frmTicketList), GetType(frmPriceGroupList), GetType(frmGroupList), GetType(frmInfoListList), GetType(frmPrintingFormatList), GetType(frmPictureLoadedList), GetType(frmProductTypeList), GetType(frmProfileList), GetType(frmCalendarList), GetType(frmUnitList), GetType(frmCustomerTypeList), GetType(frmParamTicketList), GetType(frmCurrencyList), GetType(frmTaxList), GetType(frmPaperList), GetType(frmSupportList), GetType(frmUserList), GetType(frmCashDeskList), GetType(frmCashDeskModelList), GetType(frmMoreInfoList)}
            Try
                Dim x As Form = CType(Activator.CreateInstance(t), Form)
                x.Show() : Application.DoEvents()
                x.Close() : Application.DoEvents()
            Catch ex As Exception
                errs.Add(t.Name & ": " & ex.GetType().Name & " " & ex.Message & " " & ex.StackTrace.Split(Chr(10)).FirstOrDefault())
            End Try
        Next
        For Each t As Type In {GetType(mdiCashDesk), GetType(mdiUnit), GetType(mdiPrintingFormat), GetType(mdiCalendarAuto), GetType(mdiPriceGroupDiscount)}
            Try
                Dim x As Form = CType(Activator.CreateInstance(t), Form)
                t.GetField("Create")?.SetValue(x, True)
                x.Show() : Application.DoEvents()
                x.Dispose() : Application.DoEvents()
            Catch ex As Exception
                errs.Add(t.Name & ": " & ex.GetType().Name & " " & ex.Message & " " & ex.StackTrace.Split(Chr(10)).FirstOrDefault())
            End Try
        Next
        Assert.True(errs.Count = 0, String.Join(vbLf, errs))
    End Sub
End Class

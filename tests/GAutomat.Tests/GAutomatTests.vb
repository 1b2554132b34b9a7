''' <summary>
''' The kiosk engine through its facade GAut, on the databases made by db/setup (company 1 of
''' GData), with the kiosk cash desk K1 and the ordinary cash desk K2 that the tests write and
''' remove. The kiosk's cash desk is named by SetSpecialFlags, as the front end does on a test
''' machine; the login of its cashier still needs the dongle's lock key, which no machine here has.
''' </summary>
Public Class GAutomatTests
    Implements IDisposable

    Private ReadOnly Data As New GMDB
    Private ReadOnly Aut As New GAut

    Public Sub New()
        Assert.True(Data.Init("GData"), "DSN GData: run db/setup")
        CleanUp()
        Exec("INSERT INTO CashDesk (CompanyCode, Code, Label, Sale, AutomatType, AutomatUserCode, AutomatCaskDeskModelCode) VALUES ('1', 'K1', 'Kiosk', 1, 1, 'K1', 'K1')")
        Exec("INSERT INTO CashDesk (CompanyCode, Code, Label, Sale, AutomatType) VALUES ('1', 'K2', 'Desk', 1, 0)")
        Exec("INSERT INTO CashDeskModel (CompanyCode, Code, Label, Valid) VALUES ('1', 'K1', 'Kiosk', 1)")
        Exec("INSERT INTO Cashier (CompanyCode, Code, Name, Valid, Profile_CompanyCode, Profile_Code) VALUES ('1', 'K1', 'Kiosk', 1, '1', 'K1')")
        Exec("INSERT INTO Profile (CompanyCode, Code, Label) VALUES ('1', 'K1', 'Kiosk')")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CleanUp()
        Data.Dispose()
    End Sub

    Private Sub CleanUp()
        For Each t As String In New String() {"CashDesk WHERE Code IN ('K1', 'K2')", "CashDeskModel WHERE Code='K1'", "Cashier WHERE Code='K1'", "Profile WHERE Code='K1'"}
            Exec("DELETE FROM " & t)
        Next
    End Sub

    Private Sub Exec(ByVal Sql As String)
        Assert.True(Data.ExecuteQuery(Sql), Sql)
    End Sub

    ''' <summary>
    ''' The sale starts with Init: it takes the kiosk cash desk K1 and its settings, opens the
    ''' local sale database, and stops at the cashier's login, which needs the lock key. Nothing
    ''' after it (shift, sale, issuing, transaction) can run.
    ''' </summary>
    <Fact>
    Public Sub TheSaleStopsAtTheLockKey()
        Aut.SetSpecialFlags("K1", False, False, False)

        Assert.False(Aut.Init(False, True, New GConfigAutomat))

        Assert.Contains("Lock key", Aut.GetLastError())
        Assert.Equal("K1", Aut.GetCashDeskCode())
    End Sub

    <Fact>
    Public Sub ACashDeskThatIsNoKioskIsRefused()
        Aut.SetSpecialFlags("K2", False, False, False)

        Assert.False(Aut.Init(False, True, New GConfigAutomat))

        Assert.Contains("not a Vending Machine", Aut.GetLastError())
    End Sub

    ''' <summary>
    ''' A barcode that the access control (Handshake-2, Ini\GSDControl.ini) can't take is refused:
    ''' no permission is loaded and nothing is offered for reload or pay later.
    ''' </summary>
    <Fact>
    Public Sub ARefusedBarcodeOffersNothing()
        Aut.SetSpecialFlags("K1", False, False, False)
        Aut.Init(False, True, New GConfigAutomat)

        Dim card As ReadKCView = Aut.ReadBarcode("12345", GDeclaration.ELanguageAutomat.en)

        Assert.Equal(CheckKCStatus.InvalidBarcode, card.ReadStatus.Status)
        Assert.Empty(card.Permissions)
        Assert.Equal(ReloadStatusEnum.NotApplicable, card.ReloadStatus)
        Assert.Equal(PayLaterStatusEnum.NotApplicable, card.PaylaterStatus)
    End Sub

End Class

Option Strict Off
Option Explicit On

''' <summary>
''' The objects that every class of GData shares: the GGData created by GDGlobal, the database,
''' the message catalogue and one instance of each data manager.
''' </summary>
Friend Module GGlobal

    Public GDI As GGData
    Public InitOK As Boolean
    Public MDB As GBasic.GMDB
    Public MMessage As GBasic.GMMessage
    ' The field type of the text field that GTextField is converting for a print request.
    Public FType As GDevice.GDeclaration.EFieldType

    Public MTicket As New GMTicket
    Public MTicketGroup As New GMTicketGroup
    Public MPriceGroup As New GMPriceGroup
    Public MCashDesk As New GMCashDesk
    Public MCashier As New GMCashier
    Public MCompany As New GMCompany
    Public MPayment As New GMPayment
    Public MPrinting As New GMPrinting
    Public MMoreInfo As New GMMoreInfo
    Public MContractCustomer As New GMContractCustomer
    Public MPlanning As New GMPlanning
    Public MPaylaterLinearContract As New GMPaylaterLinearContract
    Public MPaylaterNoLinearContract As New GMPaylaterNoLinearContract
    Public MActionPad As New GMActionPad
    Public MDataPresentation As New GMDataPresentation

    Public ReadOnly Property GB() As GBasic.GGBasic
        Get
            Return UpgradeSupport.GBasicGBGlobal_definst.GB
        End Get
    End Property

End Module

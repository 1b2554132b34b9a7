''' <summary>
''' The applications of the product, as the programs name themselves for titles, icons, about
''' boxes, splash screens and shortcuts.
''' </summary>
Public Enum ApplicationEnum
    Undefined = 0
    GuiDTA
    GuiCAG
    GuiAPP
    GuiGAR
    GuiINV
    GuiEXP
    GuiIMP
    GuiDTA_Sqlserver
    GuiGAL
    TskKTReader
    GuiGCL
    GuiAMM
    GuiCRD
    GuiDRV
    GuiGRE
    GuiSale
    GuiINVOICE
    GuiTransmission
    GuiSTO
    TskPrinting
    TskRental
    GuiInfo
    TskPhotoArchive
    GuiBD
    TskTraceViewer
    GuiGPP
    TskCheckUpdate
    CAL
    ApplicationProcessManagement
    BOAdmin
    BririRix
    InventoryService
    cDAPICrystalAPISample
    ' Names that some programs give to the applications above.
    GUIData = GuiDTA
    gmGUIDevice = GuiDRV
    KDReader = GuiBD
End Enum

''' <summary>
''' The product and application catalogue. Its texts are those of the message catalogue
''' Message\GMGPLApplication.mdb (as GPath\INI\GPLApplication.ini may name it otherwise): domain
''' 0 holds the product (1 name, 2 copyright, 3 disclaimer, 4 protection law), domains 1 to 4 the
''' name, title, about text and shortcut name of each application, with the application's number
''' as code. Every application shows the icon of the product.
''' </summary>
Public Class GGPLApplication

    Private Enum EDomain
        EDProduct = 0
        EDName = 1
        EDTitle = 2
        EDAboutText = 3
        EDShortcutName = 4
    End Enum

    Private Enum EProduct
        EPName = 1
        EPCopyright = 2
        EPDisclaimer = 3
        EPProtectionLaw = 4
    End Enum

    Private Shared ReadOnly MMessage As New GBasic.GMMessage
    Private Shared mIsInitOk As Boolean

    Public ReadOnly Property IsInitOk() As Boolean
        Get
            Return mIsInitOk
        End Get
    End Property

    ''' <summary>
    ''' Reads the texts of the catalogue; False when they can't be read.
    ''' </summary>
    Public Function Init() As Boolean
        Dim gb As GBasic.GGBasic = New GBasic.GBGlobal().GB
        Dim config As New GBasic.GConfig(gb.GPath & "\INI\GPLApplication.ini")
        Dim sBase As String = Nothing
        config.ReadString("Database", "Message", "Message\GMGPLApplication.mdb", sBase)
        mIsInitOk = MMessage.Init(gb.G7Path & "\" & sBase)
        Return mIsInitOk
    End Function

    Public Function GetProductName() As String
        Return MMessage.FindMessage(EDomain.EDProduct, EProduct.EPName)
    End Function

    Public Function GetCopyright() As String
        Return MMessage.FindMessage(EDomain.EDProduct, EProduct.EPCopyright)
    End Function

    Public Function GetDisclaimer() As String
        Return MMessage.FindMessage(EDomain.EDProduct, EProduct.EPDisclaimer)
    End Function

    Public Function GetProtectionLaw() As String
        Return MMessage.FindMessage(EDomain.EDProduct, EProduct.EPProtectionLaw)
    End Function

    Public Function GetApplicationName(ByVal Application As ApplicationEnum) As String
        Return MMessage.FindMessage(EDomain.EDName, Application)
    End Function

    Public Function GetApplicationTitle(ByVal Application As ApplicationEnum) As String
        Return MMessage.FindMessage(EDomain.EDTitle, Application)
    End Function

    Public Function GetApplicationAboutText(ByVal Application As ApplicationEnum) As String
        Return MMessage.FindMessage(EDomain.EDAboutText, Application)
    End Function

    Public Function GetApplicationShortcutName(ByVal Application As ApplicationEnum) As String
        Return MMessage.FindMessage(EDomain.EDShortcutName, Application)
    End Function

    ''' <summary>
    ''' A new icon of the application (the caller disposes it).
    ''' </summary>
    Public Function GetApplicationIcon(ByVal Application As ApplicationEnum) As Icon
        Using stream As IO.Stream = GetType(GGPLApplication).Assembly.GetManifestResourceStream("GPLApplication.Application.ico")
            Return New Icon(stream)
        End Using
    End Function

    Public Function GetApplicationImage(ByVal Application As ApplicationEnum) As Image
        Using icon As Icon = GetApplicationIcon(Application)
            Return icon.ToBitmap()
        End Using
    End Function

    Public Function GetApplicationLogoSmall(ByVal Application As ApplicationEnum) As Image
        Return GetApplicationImage(Application)
    End Function

    Public Function GetApplicationLogoBig(ByVal Application As ApplicationEnum) As Image
        Return GetApplicationImage(Application)
    End Function

End Class

''' <summary>
''' The catalogue shared by the programs.
''' </summary>
Public Module GPLApplication

    Public ReadOnly GPLApp As New GGPLApplication

    Public Function GetApplicationIcon(ByVal Application As ApplicationEnum) As Icon
        Return GPLApp.GetApplicationIcon(Application)
    End Function

End Module

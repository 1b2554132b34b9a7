Imports System.IO
Imports System.Reflection

''' <summary>Each caller makes one; all share the same GGSDC and GGSDHS2.</summary>
Public Class GSDGlobal
    Private Shared ReadOnly m_GGSDC As New GGSDControl
    Private Shared ReadOnly m_GGSDHS2 As New GGSDHS2
    Private Shared ReadOnly m_GGSD370 As New GGSD370

    Public ReadOnly Property GGSDC() As GGSDControl
        Get
            Return m_GGSDC
        End Get
    End Property

    Public ReadOnly Property GGSDHS2() As GGSDHS2
        Get
            Return m_GGSDHS2
        End Get
    End Property

    Public ReadOnly Property GGSD370() As GGSD370
        Get
            Return m_GGSD370
        End Get
    End Property
End Class

Public Class GDeclaration
    ''' <summary>What the duration of a controlled product counts.</summary>
    Public Enum ELawControl
        NUMBER_OF_UNITS = 0
        UNITSTICKET_UNIT = 1
        POINTTICKET_POINT = 2
        TIME_TICKET = 3
        ''' <summary>No law control (a ticket that is not controlled).</summary>
        cNolaw = 4
        PASSEIZEDEBUTANT = 5
        PASSEIZEJEUNE = 6
    End Enum
End Class

''' <summary>The settings shared by the drivers ([Param] of GSDControl.ini).</summary>
Public Class GCommonConfig
    ''' <summary>Paper tickets get an HS2 barcode permission.</summary>
    Public UseBarCode As Boolean
    ''' <summary>The coders only read the serial number.</summary>
    Public ReadOnlyModeForCoder As Boolean
    Public MoreInfoPhotoControl As String = ""

    Friend Sub Read(ByVal Config As GBasic.GConfig)
        Config.ReadBoolean("Param", "UseBarCode", False, UseBarCode)
        Config.ReadBoolean("Param", "ReadOnlyModeForCoder", False, ReadOnlyModeForCoder)
        Config.ReadString("Param", "MoreInfoPhotoControl", "", MoreInfoPhotoControl)
    End Sub

    Public Function Update() As Boolean
        Dim config As GBasic.GConfig = GGSDControl.OpenConfig()
        Return config.WriteBoolean("Param", "UseBarCode", UseBarCode) AndAlso
               config.WriteBoolean("Param", "ReadOnlyModeForCoder", ReadOnlyModeForCoder) AndAlso
               config.WriteString("Param", "MoreInfoPhotoControl", MoreInfoPhotoControl)
    End Function
End Class

''' <summary>
''' Reads GPath\Ini\GSDControl.ini and creates the access-control driver it names: [Param]
''' AccessControl=X loads the class GACX.GAccessControlX from GACX.dll beside this library (HSH2 for
''' Handshake-2, DTA for GACDTA). No name, no driver: CurrentAccessControl stays Nothing.
''' </summary>
Public Class GGSDControl
    Public [Error] As New GBasic.GError
    Public CommonConfig As New GCommonConfig
    Private m_InitOK As Boolean

    Friend Shared Function OpenConfig() As GBasic.GConfig
        Return New GBasic.GConfig(New GBasic.GBGlobal().GB.GPath & "\Ini\GSDControl.ini")
    End Function

    ''' <summary>True when an access-control driver is in use.</summary>
    Public ReadOnly Property bSDControl() As Boolean
        Get
            Return GAccessControl.CurrentAccessControl IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property MoreInfoPhotoControl() As String
        Get
            Return CommonConfig.MoreInfoPhotoControl
        End Get
    End Property

    Public Function Init() As Boolean
        If m_InitOK Then Return True
        Dim config As GBasic.GConfig = OpenConfig()
        CommonConfig.Read(config)
        Dim code As String = ""
        config.ReadString("Param", "AccessControl", "", code)
        If code <> "" Then
            Dim driver As GAccessControl
            Try
                Dim folder As String = Path.GetDirectoryName(GetType(GGSDControl).Assembly.Location)
                Dim asm As Assembly = Assembly.LoadFrom(Path.Combine(folder, "GAC" & code & ".dll"))
                driver = CType(Activator.CreateInstance(asm.GetType("GAC" & code & ".GAccessControl" & code, True)), GAccessControl)
            Catch ex As Exception
                [Error].InitWithString("Access control driver GAC" & code & " not loaded", GBasic.GDeclaration.EErrorLevel.ELError, "GGSDControl", "Init", ex.Message)
                Return False
            End Try
            If Not driver.Init() Then
                [Error].InitWithString("Access control driver GAC" & code & " not initialised", GBasic.GDeclaration.EErrorLevel.ELError, "GGSDControl", "Init", "")
                Return False
            End If
            GAccessControl.CurrentAccessControl = driver
        End If
        m_InitOK = True
        Return True
    End Function

    ''' <summary>GSDControl keeps no connection of its own (each lookup opens the GData database).</summary>
    Public Function ConnectDB() As Boolean
        Return True
    End Function

    Public Sub DisconnectDB()
    End Sub

    ''' <summary>
    ''' The permission serial number of a permission on a data carrier: its UPID and the carrier
    ''' (chip-serial) joined by "_", e.g. "D_C_5" on "12-34567" gives "D_C_5_12-34567"; "" when
    ''' either is missing.
    ''' </summary>
    Public Function MakePSNR(ByVal UPID As String, ByVal CTNUM As String) As String
        If String.IsNullOrEmpty(UPID) OrElse String.IsNullOrEmpty(CTNUM) Then Return ""
        Return UPID & "_" & CTNUM
    End Function

    Public Function ConnectDBAll() As Boolean
        Return GAccessControl.CurrentAccessControl Is Nothing OrElse GAccessControl.CurrentAccessControl.ConnectDB()
    End Function

    Public Sub DisconnectDBAll()
        If GAccessControl.CurrentAccessControl IsNot Nothing Then GAccessControl.CurrentAccessControl.DisconnectDB()
    End Sub

    ''' <summary>
    ''' The SD370 control data of the ticket TicketCode of the request: the ski customer type it is
    ''' linked to under the request's company, and the ski-control company that this company
    ''' issues for. False (Answer unchanged) when either is missing.
    ''' </summary>
    Public Function FindControlData(ByVal Request As GDevice.GRequest, ByVal TicketCode As String, ByRef Answer As GFindControlDataSki370Answer) As Boolean
        Dim found As New GFindControlDataSki370Answer
        Dim company As New GACSkiCompany
        If Not found.ACSkiCustomerType.Find(Request.CompanyCode, TicketCode) Then Return False
        If Not company.Find(Request.CompanyCode) OrElse Not found.ACSkiDomainEmit.Find(company.SDCompanyCode) Then Return False
        Answer = found
        Return True
    End Function

    ''' <summary>
    ''' The SD370 control data of a G7 ticket code (code and usage, e.g. AB1) of a company: its
    ''' ski customer type and its ski validity. False (Answer unchanged) when either is missing.
    ''' The four answers of the other control systems are not filled here.
    ''' </summary>
    Public Function FindControlDataFromG7(ByVal CompanyCode As GBasic.GBString, ByVal TicketCode As GBasic.GBString, ByRef Answer1 As Object, ByRef Answer2 As Object, ByRef Answer3 As Object, ByRef Answer4 As Object, ByRef Answer As GFindControlDataSki370Answer) As Boolean
        Dim found As New GFindControlDataSki370Answer
        If Not found.ACSkiCustomerType.Find(CompanyCode, TicketCode.Value) Then Return False
        If Not found.ACSkiValidity.Find(CompanyCode, TicketCode.Value) Then Return False
        Answer = found
        Return True
    End Function

    ''' <summary>
    ''' A keycard number written chip-serial-check (after an optional tag and _), e.g. 1-1234567-3:
    ''' True when chip and serial are numbers and check is their Luhn digit; ChipId, SerialNumber
    ''' and Luhn are then set from it.
    ''' </summary>
    Public Shared Function CheckSerialNumber(ByVal Value As String, ByRef ChipId As String, ByRef SerialNumber As String, ByRef Luhn As Integer) As Boolean
        Dim parts() As String = If(Value, "").Substring(If(Value, "").LastIndexOf("_"c) + 1).Split("-"c)
        Dim chip, serial As ULong
        Dim check As Integer
        If parts.Length <> 3 OrElse Not ULong.TryParse(parts(0).Trim, chip) OrElse Not ULong.TryParse(parts(1).Trim, serial) OrElse Not Integer.TryParse(parts(2).Trim, check) Then Return False
        If check <> GBasic.GGBasic.LuhnCheck(chip.ToString(), serial.ToString()) Then Return False
        ChipId = parts(0).Trim
        SerialNumber = parts(1).Trim
        Luhn = check
        Return True
    End Function

    ''' <summary>
    ''' Where the HS2 barcode goes on a paper ticket: [BarCode] XPos, YPos, XDim, YDim and Style of
    ''' GSDControl.ini. False when no position is set.
    ''' </summary>
    Public Shared Function SDBCPosition(ByVal Request As GDevice.GRequest, ByVal Field As GDevice.GRField) As Boolean
        Dim config As GBasic.GConfig = OpenConfig()
        Dim x, y, w, h As Integer
        Dim notFound As Boolean
        config.ReadInteger("BarCode", "XPos", 0, x, notFound)
        If notFound Then Return False
        config.ReadInteger("BarCode", "YPos", 0, y)
        config.ReadInteger("BarCode", "XDim", 0, w)
        config.ReadInteger("BarCode", "YDim", 0, h)
        config.ReadInteger("BarCode", "Style", 1, Field.Style)
        Field.XPos = CShort(x)
        Field.YPos = CShort(y)
        Field.XDim = CShort(w)
        Field.YDim = CShort(h)
        Return True
    End Function
End Class

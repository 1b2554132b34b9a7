' Sets up this component once per process through shared state in GGlobal, then serves lookups for
' each instance. Construction creates Config and MMessage while setup has not yet succeeded, and
' registers the instance as GGlobal.GICRI. Init then initializes the basic, data, invoicing,
' account and access-control layers in order, loads GICRide.ini and the message file, and stores
' the outcome in GGlobal.InitOK. Later Init calls only find the company and reread the price-group
' setting. LoadConfig and GetRideDetailReportName read the shared Config, so they rely on Init
' having loaded it first.
Option Strict Off
Option Explicit On

Public Class GGICRide
  Public Error_Renamed As GBasic.GError
  Public Company As GData.GCompany
  Public PriceGroup As New GBasic.GBBoolean
  Public Log As New SelraLia.GTrace(SelraLia.TraceSourceEnum.GICRide)
  '
  Dim PathFile As String
  '
  Public Function Init(ByRef CompanyCode As GBasic.GBString) As Boolean
    Dim A As Boolean
    '
    '
    Init = True
    '
    If Not GGlobal.InitOK Then
      Dim mnyPriceGroup As GSDControl.ValidationView
      Init = GBasicGBGlobal_definst.GB.Init(True, "", "")
      Error_Renamed = GBasicGBGlobal_definst.GB.Error
      '
      A = True
      If Init Then
        Init = GDataGDGlobal_definst.GD.Init()
        If Init Then
          Init = GDataGDGlobal_definst.GD.FindCompany(CompanyCode, Company)
        End If
      End If
      If Init Then
        Init = GInvoicingGIGlobal_definst.GI.Init(CompanyCode)
      End If
      If Init Then
        Init = GAccountGAGlobal_definst.GA.Init(CompanyCode)
      End If
      If Init Then
        Init = GSDControlGSDGlobal_definst.GGSDC.Init()
      End If
      If Init Then
        ' The access-control connection counts as successful only if the Value of the returned
        ' ValidationView is True.
        mnyPriceGroup = GSDControl.GAccessControl.CurrentAccessControl.Connect(CompanyCode.Value)
        Init = mnyPriceGroup.Value
      End If
      If Init Then
        ' Config must point at the ini file before LoadConfig and the message-path read below can
        ' find their keys.
        GGlobal.Config.Init(GBasicGBGlobal_definst.GB.GPath & "\Ini\GICRide.ini")
        Call LoadConfig()
      End If

      'Load Message file
      If Init Then
        ' The Database/Message key holds a path relative to G7Path; if it is missing, a config
        ' error naming GICRide.ini is reported.
        Init = GGlobal.Config.ReadString("Database", "Message", "", PathFile, False)
        If Not Init Then GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMConfigError) & " GICRide.ini", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")

        If Init Then
          Init = GGlobal.MMessage.Init(GBasicGBGlobal_definst.GB.G7Path & "\" & PathFile)
          If Not Init Then GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMMessageError) & " GICRide", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End If
      End If

      ' Set whatever Init returned, so once it has succeeded later calls skip the block above.
      GGlobal.InitOK = Init
    Else
      ' Setup already succeeded: this instance only looks up its company and reads its setting.
      Init = GDataGDGlobal_definst.GD.FindCompany(CompanyCode, Company)
      Call LoadConfig()
    End If
  End Function

  ''' <summary>
  ''' Fills the contract customer, then the contract named by that customer's company and contract
  ''' code, then the group-out data. The order matters because each step reads what the one before
  ''' it filled in. The result is False at the first failing step.
  ''' </summary>
  Public Function FindContractFollowup(ByRef CompanyCode As GBasic.GBString, ByRef ContractCustomerCode As GBasic.GBString, ByRef ContractFollowUp As GContractFollowup) As Boolean

    FindContractFollowup = True

    FindContractFollowup = GDataGDGlobal_definst.GD.FindContractCustomer(CompanyCode, ContractCustomerCode, ContractFollowUp.ContractCustomer)
    If FindContractFollowup Then FindContractFollowup = GDataGDGlobal_definst.GD.GDCRide.FindContract(ContractFollowUp.ContractCustomer.Contract_CompanyCode, ContractFollowUp.ContractCustomer.Contract_Code, ContractFollowUp.Contract)

    If FindContractFollowup Then FindContractFollowup = ContractFollowUp.GetGroupOut()

  End Function

  ''' <summary>
  ''' Config and MMessage are recreated only before setup has succeeded, so a failed Init can be
  ''' retried with fresh objects.
  ''' </summary>
  Private Sub Class_Initialize_Renamed()
    If Not GGlobal.InitOK Then
      GGlobal.Config = New GBasic.GConfig
      GGlobal.MMessage = New GBasic.GMMessage
    End If
    Company = New GData.GCompany
    ' The most recently constructed instance becomes the shared one; Config and MMessage are
    ' replaced only while setup has not succeeded.
    GGlobal.GICRI = Me
  End Sub

  Public Sub New()
    MyBase.New()
    Class_Initialize_Renamed()
  End Sub
  '
  Public Sub ShowConfig(ByRef Cashier As GData.GCashier)
    Dim Frm As New frmConfig
    Frm.showMe(Cashier)
  End Sub
  Public Function GetRideDetailReportName() As String
    GetRideDetailReportName = ""
    ' Returns the Report/RideDetail value, or DesignReport\IRideDetail.rpt when the key is absent;
    ' the success flag of ReadString is not checked.
    Call GGlobal.Config.ReadString("Report", "RideDetail", "DesignReport\IRideDetail.rpt", GetRideDetailReportName, False)
  End Function

  Private Sub LoadConfig()
    Dim Value As Short
    Dim RetVal As Boolean

    RetVal = GGlobal.Config.ReadInteger("InvoiceConfig", "PriceGroup", 0, Value)
    ' PriceGroup becomes True only when the stored integer is exactly 1; for example, 0 (the
    ' default when the key is absent) or 2 both give False.
    PriceGroup.Value = Value = 1

  End Sub
  ''' <summary>
  ''' Returns the value that DecodePermissionId writes into its third argument; the ControlNo output
  ''' is not used.
  ''' </summary>
  Public Shared Function GetControlNumber(PermissionId As String) As Integer
    Dim RetVal As Integer
    Dim ControlNo As Integer
    Call GSDControl.GAccessControl.CurrentAccessControl.DecodePermissionId(PermissionId, ControlNo, RetVal)
    GetControlNumber = RetVal
  End Function
End Class

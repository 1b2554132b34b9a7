' Sets up the reservation component for one company and looks up contract follow-up data. Init
' starts the basic, data, resource and invoicing globals in turn, stopping at the first failure.
' It then reads GICReservation.ini for the message file name and the price group flag. Once the
' module-wide InitOK is set, later instances skip straight to the company lookup. The constructor
' creates Config and Company, creates a fresh MMessage until setup has succeeded, and registers
' itself in GICRI. FindContractFollowup chains three lookups, each running only if the previous
' one succeeded.
Option Strict Off

Public Class GGICReservation

  Private PathFile      As String

  '
  ' *********************************  Public Dictionnary *********************************
  '
  Public Error_Renamed  As GBasic.GError
  Public Company        As GData.GCompany
  Public PriceGroup     As New GBasic.GBBoolean
  Public Config         As GBasic.GConfig

  '
  ' *********************************** Methods ***********************************
  '
  Public Function Init(ByRef companyCode As GBasic.GBString) As Boolean
    Init = True

    ' InitOK is module-wide, so after any instance sets it, later calls only look up the
    ' company.
    If InitOK Then
      ' On this path Config is never read and Error_Renamed is not assigned, so only Company is
      ' filled.
      Init = GDataGDGlobal_definst.GD.FindCompany(companyCode, Company)
      Exit Function
    End If

    Init = GBasicGBGlobal_definst.GB.Init(True, "", "")
    Error_Renamed = GBasicGBGlobal_definst.GB.Error

    If Init Then
      Init = GDataGDGlobal_definst.GD.Init()
      If Init Then Init = GDataGDGlobal_definst.GD.FindCompany(companyCode, Company)
    End If
    If Init Then Init = GGResourceGGRGlobal_definst.GGR.Init()
    If Init Then Init = GInvoicingGIGlobal_definst.GI.Init(companyCode) ' get the context of the company

    ' Config.Init's result is not checked; the ReadString below decides whether setup continues.
    If Init Then Call Config.Init(GBasicGBGlobal_definst.GB.GPath & "\Ini\GICReservation.ini")
    If Init Then
      ' PathFile receives the message file name, which is joined to G7Path with a backslash.
      Init = Config.ReadString("Database", "Message", "", PathFile, False)
      If Init = False Then
        Call GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMConfigError) & " GICReservation.ini", Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
      End If

      If Init Then
        Init = MMessage.Init(GBasicGBGlobal_definst.GB.G7Path & "\" & PathFile) 'G7 message file
        If Init = False Then
          Call GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMMessageError) & " GICReservation", Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End If
      End If
    End If
    If Init Then
      Dim retBool As Boolean
      Dim PriceGroupInt As Short

      retBool = Config.ReadInteger("InvoiceConfig", "PriceGroup", 0, PriceGroupInt)
      ' A failed read or a zero value turns price groups off; a stored 2, for example, turns them
      ' on.
      If retBool = False Or PriceGroupInt = 0 Then
        PriceGroup.Value = False
      Else
        PriceGroup.Value = True
      End If
    End If
    ' This is assigned even on failure, so a failed Init leaves InitOK False and the next call
    ' repeats the full setup.
    InitOK = Init ' OK!!!!
  End Function

  Public Function FindContractFollowup(ByRef companyCode As GBasic.GBString, ByRef ContractCustomerCode As GBasic.GBString, ByRef ContractFollowUp As GContractFollowup) As Boolean

    FindContractFollowup = True

    FindContractFollowup = GDataGDGlobal_definst.GD.FindContractCustomer(companyCode, ContractCustomerCode, ContractFollowUp.ContractCustomer)
    If FindContractFollowup Then FindContractFollowup = GDataGDGlobal_definst.GD.GDCReservation.FindContract(ContractFollowUp.ContractCustomer.Contract_CompanyCode,
                                                                                                ContractFollowUp.ContractCustomer.Contract_Code,
                                                                                                ContractFollowUp.Contract)
    ' Once both the contract customer and the contract are loaded, GetGroupOut's result becomes
    ' the return value.
    If FindContractFollowup Then FindContractFollowup = ContractFollowUp.GetGroupOut

  End Function

  '
  ' *********************************  Private *********************************
  '
  Private Sub Class_Initialize_Renamed()
    Config = New GBasic.GConfig
    ' MMessage is module-wide and is replaced only while setup has not succeeded.
    If Not InitOK Then MMessage = New GBasic.GMMessage
    Company = New GData.GCompany
    GICRI = Me
  End Sub
  Public Function InitDateFormat() As String

    ' Passing True lets the user's overrides of the current culture shape the short date pattern.
    Dim dateTimeFormatInfo As System.Globalization.DateTimeFormatInfo = New System.Globalization.CultureInfo(System.Globalization.CultureInfo.CurrentCulture.Name, True).DateTimeFormat

    InitDateFormat = dateTimeFormatInfo.ShortDatePattern
  End Function


  '
  ' *********************************  Object *********************************
  '
  Public Sub New()
    MyBase.New()
    Class_Initialize_Renamed()
  End Sub
  Protected Overrides Sub Finalize()
    Class_Terminate_Renamed()
    MyBase.Finalize()
  End Sub
  Private Sub Class_Terminate_Renamed()

    Config = Nothing
    Company = Nothing
    ' The shared reference is cleared only if a newer instance has not replaced it.
    If GICRI Is Me Then GICRI = Nothing
    PriceGroup = Nothing

  End Sub
End Class

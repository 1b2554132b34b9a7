' Sets up the shared libraries, configuration and message file once, then looks up a company for
' each caller. FindContractFollowup fills a follow-up object from the contract customer, its
' contract and its group data. Init chains the setup steps so that a failed step skips the rest,
' and it records success in the module-wide InitOK flag. That flag also decides whether
' constructing an instance recreates the shared Config and MMessage objects. An instance must be
' constructed before Init runs, because the constructor creates the Config and MMessage that Init
' then uses.
Option Strict Off
Option Explicit On

Imports GData

Public Class GGICBedDay

    Public Error_Renamed As GBasic.GError
    Public Company As GData.GCompany

    Private PathFile As String

    ''' <summary>
    ''' Returns False at the first failed step. Error_Renamed is read only once, right after the
    ''' basic library's setup.
    ''' </summary>
    Public Function Init(ByRef CompanyCode As GBasic.GBString) As Boolean

        Dim Ok As Boolean

        Ok = True

        ' InitOK is module-wide, so this setup runs until it succeeds once; later calls only look
        ' up the company.
        If Not InitOK Then
            Ok = GBasicGBGlobal_definst.GB.Init(True, "", "")
            Error_Renamed = GBasicGBGlobal_definst.GB.Error

            If Ok Then
                Ok = GDataGDGlobal_definst.GD.Init
                If Ok Then
                    Ok = GDataGDGlobal_definst.GD.FindCompany(CompanyCode, Company)
                End If
            End If

            If Ok Then
                Ok = GInvoicingGIGlobal_definst.GI.Init(CompanyCode)
            End If

            If Ok Then
                Ok = GAccountGAGlobal_definst.GA.Init(CompanyCode)
            End If

            If Ok Then
                ' Load the configuration information
                Config.Init(GBasicGBGlobal_definst.GB.GPath & "\Ini\GICBedDay.ini")
            End If

            ' If the Message entry is missing, setup fails and a config error naming GICBedDay.ini
            ' is reported.
            If Ok Then
                ' Define the message file to load
                Ok = Config.ReadString("Database", "Message", "", PathFile, False)

                If Not Ok Then
                    GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMConfigError) & " GICBedDay.ini", Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
                End If
            End If

            ' The message path read from the ini is joined to G7Path, whereas the ini itself was
            ' found under GPath.
            If Ok Then
                ' Load Message file
                Ok = MMessage.Init(GBasicGBGlobal_definst.GB.G7Path & "\" & PathFile)

                If Not Ok Then
                    GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMMessageError) & " GICBedDay", Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
                End If
            End If
            ' Any failure leaves InitOK False, so the next call runs the full setup again.
            InitOK = Ok
        Else
            Ok = GDataGDGlobal_definst.GD.FindCompany(CompanyCode, Company)
        End If

        Init = Ok

    End Function

    ''' <summary>
    ''' The contract customer is looked up first, because its Contract_CompanyCode and Contract_Code
    ''' are the keys for the contract lookup. GetGroupOut then runs on the filled object. The method
    ''' stops at the first lookup that fails. ContractFollowUp must not be Nothing, since its
    ''' members are written through it.
    ''' </summary>
    Public Function FindContractFollowup(ByRef CompanyCode As GBasic.GBString, ByRef ContractCustomerCode As GBasic.GBString, ByRef ContractFollowUp As GContractFollowup) As Boolean

        Dim Ok As Boolean

        Ok = True

        Ok = GDataGDGlobal_definst.GD.FindContractCustomer(CompanyCode, ContractCustomerCode, ContractFollowUp.ContractCustomer)

        If Ok Then
            Ok = GDataGDGlobal_definst.GD.GDCBedDay.FindContract(ContractFollowUp.ContractCustomer.Contract_CompanyCode, ContractFollowUp.ContractCustomer.Contract_Code, ContractFollowUp.Contract)
        End If

        If Ok Then
            Ok = ContractFollowUp.GetGroupOut
        End If

        FindContractFollowup = Ok

    End Function

    ''' <summary>
    ''' Config and MMessage are module-wide, so a new instance replaces them only while setup has
    ''' not succeeded; GICBDI refers to the latest instance.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        If Not InitOK Then
            Config = New GBasic.GConfig
            MMessage = New GBasic.GMMessage
        End If

        ' Company starts as a new object, which Init later passes to FindCompany.
        Company = New GData.GCompany

        GICBDI = Me

    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class

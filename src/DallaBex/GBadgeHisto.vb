' Holds one client badge history record (company, client code, badge number, dates, validity
' flags, card system and type, miles owner) and passes it to GGlobal.MClient for storage. AddNew,
' Update and Delete each run a private validation first and call the matching MClient method only
' when it passes, handing on the GCommit flag. Recycle skips validation, can open its own
' transaction through GGlobal.GGCI, deletes linked miles badge histories when the client's miles
' card defines the contract, then deletes this record and closes the transaction with the combined
' result. ValidateDelete refuses to delete a miles card in that same case and records an error.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<ProgId("GBadgeHisto_NET.GBadgeHisto")> Public Class GBadgeHisto

    ' GBadgeHisto : Badge d'historique de passage

    Private Enum Error_Renamed
        EMilesOwnerCardUsedCannotBeDeleted = 0
    End Enum

    ' Propriétés
    Private mvarCompanyCode As New GBasic.GBString
    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Private mvarInternalRef As New GBasic.GBString
    Public Property InternalRef() As GBasic.GBString
        Get
            InternalRef = mvarInternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarInternalRef = Value
        End Set
    End Property

    Private mvarClient_Code As New GBasic.GBString
    Public Property Client_Code() As GBasic.GBString
        Get
            Client_Code = mvarClient_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarClient_Code = Value
        End Set
    End Property

    Private mvarNumBadge As New GBasic.GBString
    Public Property NumBadge() As GBasic.GBString
        Get
            NumBadge = mvarNumBadge
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarNumBadge = Value
        End Set
    End Property

    Private mvarCreationDate As New GBasic.GBDate
    Public Property CreationDate() As GBasic.GBDate
        Get
            CreationDate = mvarCreationDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarCreationDate = Value
        End Set
    End Property

    Private mvarDeliveryDate As New GBasic.GBDate
    Public Property DeliveryDate() As GBasic.GBDate
        Get
            DeliveryDate = mvarDeliveryDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarDeliveryDate = Value
        End Set
    End Property

    Private mvarEndValidityDate As New GBasic.GBDate
    Public Property EndValidityDate() As GBasic.GBDate
        Get
            EndValidityDate = mvarEndValidityDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarEndValidityDate = Value
        End Set
    End Property

    Private mvarValid As New GBasic.GBBoolean
    Public Property Valid() As GBasic.GBBoolean
        Get
            Valid = mvarValid
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarValid = Value
        End Set
    End Property

    Private mvarCauseDate As New GBasic.GBDate
    Public Property CauseDate() As GBasic.GBDate
        Get
            CauseDate = mvarCauseDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarCauseDate = Value
        End Set
    End Property

    Private mvarCause_ListCode As New GBasic.GBString
    Public Property Cause_ListCode() As GBasic.GBString
        Get
            Cause_ListCode = mvarCause_ListCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCause_ListCode = Value
        End Set
    End Property

    Private mvarCashState_InternalRef As New GBasic.GBString
    Public Property CashState_InternalRef() As GBasic.GBString
        Get
            CashState_InternalRef = mvarCashState_InternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCashState_InternalRef = Value
        End Set
    End Property

    Private mvarManual As New GBasic.GBBoolean
    Public Property Manual() As GBasic.GBBoolean
        Get
            Manual = mvarManual
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarManual = Value
        End Set
    End Property

    Private mvarMain_NumBadge As New GBasic.GBString
    Public Property Main_NumBadge() As GBasic.GBString
        Get
            Main_NumBadge = mvarMain_NumBadge
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarMain_NumBadge = Value
        End Set
    End Property

    ''' <summary>
    ''' Enum fields need no New; the constructor sets this to ecCSNone.
    ''' </summary>
    Private mvarCardSystemCode As GGCardSystem.GDeclaration.ECardSystem
    Public Property CardSystemCode() As GGCardSystem.GDeclaration.ECardSystem
        Get
            CardSystemCode = mvarCardSystemCode
        End Get
        Set(ByVal Value As GGCardSystem.GDeclaration.ECardSystem)
            mvarCardSystemCode = Value
        End Set
    End Property

    Private mvarCardType As GData.GDeclaration.ECardType
    Public Property CardType() As GData.GDeclaration.ECardType
        Get
            CardType = mvarCardType
        End Get
        Set(ByVal Value As GData.GDeclaration.ECardType)
            mvarCardType = Value
        End Set
    End Property

    Private mvarContractCode As New GBasic.GBString
    Public Property ContractCode() As GBasic.GBString
        Get
            ContractCode = mvarContractCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarContractCode = Value
        End Set
    End Property

    Private mvarUnpaidCard As New GBasic.GBBoolean
   Public Property UnpaidCard() As GBasic.GBBoolean
       Get
           UnpaidCard = mvarUnpaidCard
       End Get
       Set(ByVal Value As GBasic.GBBoolean)
           mvarUnpaidCard = Value
       End Set
   End Property

   Private mvarFavourite As New GBasic.GBBoolean
   Public Property Favourite() As GBasic.GBBoolean
       Get
           Favourite = mvarFavourite
       End Get
       Set(ByVal Value As GBasic.GBBoolean)
           mvarFavourite = Value
       End Set
   End Property

   Private mvarMilesOwner_CompanyCode As New GBasic.GBString
   Public Property MilesOwner_CompanyCode() As GBasic.GBString
       Get
           MilesOwner_CompanyCode = mvarMilesOwner_CompanyCode
       End Get
       Set(ByVal Value As GBasic.GBString)
           mvarMilesOwner_CompanyCode = Value
       End Set
   End Property

   Private mvarMilesOwner_Code As New GBasic.GBString
   Public Property MilesOwner_Code() As GBasic.GBString
       Get
           MilesOwner_Code = mvarMilesOwner_Code
       End Get
       Set(ByVal Value As GBasic.GBString)
           mvarMilesOwner_Code = Value
       End Set
   End Property

    ' Méthodes
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Dim Ok As Boolean

        ' CreationDate is stamped with local Now only after validation passes, and before the
        ' MClient call, so the stored row carries the stamp.
        Ok = ValidateAddNew()
        If Ok Then
            Me.CreationDate.Value = Now
            Ok = GGlobal.MClient.AddNewBadgeHisto(Me, GCommit)
        End If

        AddNew = Ok

    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Dim Ok As Boolean

        ' If ValidateDelete refuses a miles card, MClient is never called and False is returned
        ' with the error already set.
        Ok = ValidateDelete()
        If Ok Then
            Ok = GGlobal.MClient.DeleteBadgeHisto(Me, GCommit)
        End If

        Delete = Ok

    End Function

    ''' <summary>
    ''' Unlike Delete, this does not call ValidateDelete, so it removes a miles owner card even when
    ''' that card defines the contract, and takes the linked cards with it.
    ''' </summary>
    Public Function Recycle(ByVal Gcommit As Boolean) As Boolean
        Dim Ok As Boolean

        Ok = True
        ' With Gcommit the transaction is opened here, and every delete below passes False so that
        ' all deletes share this one transaction. Without Gcommit the caller owns the transaction.
        If Gcommit Then Ok = GGlobal.GGCI.BeginTransaction()

        If Me.CardType = GData.GDeclaration.ECardType.ELOYALTY_MILES Then

            If Ok Then
            ' Linked cards are removed only when this client's miles card defines the contract on
            ' the linked miles cards.
            If GGlobal.MClient.UniqueMilesCardOwnerDefinesContractOnLinkedMilesCards(Me.CompanyCode, Me.Client_Code) Then
                Dim GBadgeHistos As New List(Of GBadgeHisto)
                Dim GClient As New GClient

                ' If the client is not found, Ok becomes False, the final self delete is skipped,
                ' and False reaches EndTransaction.
                Ok = GGlobal.MClient.FindClient(Me.CompanyCode, Me.Client_Code, GClient)
                ' If FindAllLinkedMilesBadgeHisto returns False, Ok stays True, and this record is
                ' still deleted.
                If Ok AndAlso GGlobal.MClient.FindAllLinkedMilesBadgeHisto(GClient, GBadgeHistos) Then
                        For Each linkedBadgeHisto As GBadgeHisto In GBadgeHistos
                            ' The loop stops at the first failed delete. Earlier deletes in the
                            ' loop stay inside the open transaction.
                            Ok = GGlobal.MClient.DeleteBadgeHisto(linkedBadgeHisto, False)
                            If Not Ok Then Exit For
                        Next
                End If
                End If
            End If

        End If

        ' This record is deleted last, and only if every earlier step succeeded.
        If Ok Then Ok = GGlobal.MClient.DeleteBadgeHisto(Me, False)

        ' EndTransaction receives the final outcome, so one failure anywhere is reported for the
        ' whole transaction.
        If Gcommit Then GGlobal.GGCI.EndTransaction(Ok)

        Return Ok
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Dim Ok As Boolean

        Ok = ValidateUpdate()
        If Ok Then
          ' The GCommit flag is passed through, so MClient decides whether this update commits by
          ' itself.
          Ok = GGlobal.MClient.UpdateBadgeHisto(Me, GCommit)
        End If
            
        Update = Ok

    End Function

    ' Gestion du listing
    Private Function Mandatory() As Boolean
        ' Required field checks for both insert and update. It always returns True, so
        ' ValidateAddNew and ValidateUpdate never fail.
        Dim Ok As Boolean

        Ok = True

        Mandatory = Ok

    End Function

#Region "Validations"
   
  Private Function ValidateAddNew() As Boolean
      Dim Ok As Boolean

      Ok = Mandatory()

      ValidateAddNew = Ok

  End Function

  Private Function ValidateDelete() As Boolean
    Dim Ok As Boolean


    Ok = True
    ' Non miles cards always pass this check.
    If Me.CardType = GData.GDeclaration.ECardType.ELOYALTY_MILES Then
      ' Example: a miles card whose owner defines the contract makes the call return True, so Ok
      ' is False and the delete is refused.
      Ok = Not GGlobal.MClient.UniqueMilesCardOwnerDefinesContractOnLinkedMilesCards(Me.CompanyCode, Me.Client_Code)
    End If

    ' Records the refusal in the shared error object with domain EGGCGBadgeHisto, code
    ' EMilesOwnerCardUsedCannotBeDeleted and error level, so callers can read why Delete returned
    ' False.
    If Not Ok Then GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGBadgeHisto, Error_Renamed.EMilesOwnerCardUsedCannotBeDeleted, GBasic.GDeclaration.EErrorLevel.ELError, "GBadgeHisto", "ValidateDelete", "", "", 0, "")

    ValidateDelete = Ok

  End Function

  Private Function ValidateUpdate() As Boolean
      Dim Ok As Boolean

      Ok = Mandatory()

      ValidateUpdate = Ok

  End Function

#End Region

#Region "Constructeur et destructeur de classe"

    ''' <summary>
    ''' Resets every property to its empty state. Strings become "", booleans become False and dates
    ''' are set to null, so CreationDate stays null until AddNew stamps it.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        Me.CompanyCode.Value = ""
        Me.InternalRef.Value = ""
        Me.Client_Code.Value = ""
        Me.NumBadge.Value = ""
        Me.CreationDate.SetDateTimeNull()
        Me.DeliveryDate.SetDateTimeNull()
        Me.EndValidityDate.SetDateTimeNull()
        Me.Valid.Value = False
        Me.CauseDate.SetDateTimeNull()
        Me.Cause_ListCode.Value = ""
        Me.CashState_InternalRef.Value = ""
        Me.Manual.Value = False
        Me.Main_NumBadge.Value = ""
        Me.UnpaidCard.Value = False
        Me.Favourite.Value = False
        Me.MilesOwner_CompanyCode.Value = ""
        Me.MilesOwner_Code.Value = ""

        Me.CardSystemCode = GGCardSystem.GDeclaration.ECardSystem.ecCSNone
        ' Assigning Nothing to an enum gives its zero value.
        Me.CardType = Nothing
        Me.ContractCode.Value = ""

    End Sub
    Public Sub New()
        MyBase.New()
        ' New runs the initializer so a fresh object never carries leftover values into AddNew.
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Drops the wrapper object references when the object is finalized. The enum fields are value
    ''' types and are left as they are.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()

        mvarCompanyCode = Nothing
        mvarInternalRef = Nothing
        mvarClient_Code = Nothing
        mvarNumBadge = Nothing
        mvarCreationDate = Nothing
        mvarDeliveryDate = Nothing
        mvarEndValidityDate = Nothing
        mvarValid = Nothing
        mvarCauseDate = Nothing
        mvarCause_ListCode = Nothing
        mvarCashState_InternalRef = Nothing
        mvarManual = Nothing
        mvarMain_NumBadge = Nothing
        mvarContractCode = Nothing
        mvarMilesOwner_CompanyCode = Nothing
        mvarMilesOwner_Code = Nothing

    End Sub
    ''' <summary>
    ''' Called by the garbage collector. It clears the references before the base finalizer runs.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
#End Region

End Class

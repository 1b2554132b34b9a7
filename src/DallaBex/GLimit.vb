' GLimit models one limit record: company code, code, label, criteria type, comment and a list of
' its criteria. Almost every operation passes the instance itself to the shared MLimit or
' MLimitCriteria object and returns that object's result unchanged. This covers lookup, loading
' criteria, building SQL text and saving. AddNew and Update first run Mandatory, which reports the
' first missing field through GGCI.Error with MMessage; on failure the save is skipped and False
' is returned. The queryConcerning* functions group advanced criteria by subject area using
' UseCriteria.
Option Strict Off
Option Explicit On
Imports GGCardSystem.GDeclaration
Imports GBasic.GDeclaration
Imports GData.GDeclaration
Imports GSale.GDeclaration

<System.Runtime.InteropServices.ProgId("GLimit_NET.GLimit")>
Public Class GLimit

    ''' <summary>
    ''' Each value is passed to GGCI.Error.Init as the error code, so its number comes from its
    ''' position: 0 through 3 in this order.
    ''' </summary>
    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
        EMandatoryCriteriaTypeCode
    End Enum

    ''' <summary>
    ''' The GBString fields are created up front, so the getters return a usable object until a
    ''' setter assigns Nothing.
    ''' </summary>
    Private mvarCompanyCode As New GBasic.GBString 'local copy
    Private mvarCode As New GBasic.GBString 'local copy
    Private mvarLabel As New GBasic.GBString 'local copy
    Private mvarCriteriaTypeCode As Short 'local copy
    Private mvarComment As New GBasic.GBString 'local copy
    Public CriteriaList As New GCollectionGLimitCriteria
    'local variable to hold collection


    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode

        End Get
        Set(ByVal Value As GBasic.GBString)

            ' Stores the caller's object itself, so later changes to it are seen here; Code and
            ' Label instead copy only the Value text into their own objects.
            mvarCompanyCode = Value

        End Set

    End Property

    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode

        End Get
        Set(ByVal Value As GBasic.GBString)

            ' Copies the text, so the caller's GBString and this field stay separate objects.
            mvarCode.Value = Value.Value

        End Set

    End Property

    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel

        End Get
        Set(ByVal Value As GBasic.GBString)

            mvarLabel.Value = Value.Value

        End Set

    End Property


    Public Property CriteriaTypeCode() As ERefCriteriaType
        Get
            ' The field is a Short, and the enum is converted to and from it implicitly under
            ' Option Strict Off.
            CriteriaTypeCode = mvarCriteriaTypeCode
        End Get

        Set(ByVal Value As ERefCriteriaType)

            mvarCriteriaTypeCode = Value

        End Set

    End Property


    Public Property Comment() As GBasic.GBString
        Get
            Comment = mvarComment

        End Get
        Set(ByVal Value As GBasic.GBString)

            ' Like CompanyCode, this keeps the caller's reference instead of copying the text.
            mvarComment = Value

        End Set

    End Property


    ''' <summary>
    ''' The arguments and this instance go to the shared MLimit, which receives Me as the target of
    ''' the lookup.
    ''' </summary>
    Public Function Find(ByRef CompanyCode As GBasic.GBString, ByRef Code As GBasic.GBString, ByRef CriteriaTypeCode As ERefCriteriaType) As Boolean

        Find = MLimit.Find(CompanyCode, Code, CriteriaTypeCode, Me)

    End Function

    ''' <summary>
    ''' Hands this limit to the shared MLimitCriteria loader and returns its success flag.
    ''' </summary>
    Function GetAllCriteria() As Boolean

        GetAllCriteria = MLimitCriteria.GetAllCriteriaFromLimit(Me)

    End Function

    ''' <summary>
    ''' Each MakeQuery function passes Me and its arguments to the MLimit method of the same name
    ''' and returns that method's SQL text.
    ''' </summary>
    Function MakeQueryLimitNumeric(ByRef Criteria As ERefCriteriaAdvanced, ByRef Field As String, ByRef BaseType As EDBDriverType) As String

        MakeQueryLimitNumeric = MLimit.MakeQueryLimitNumeric(Me, Criteria, Field, BaseType)

    End Function

    Function MakeQueryLimit(ByRef Criteria As ERefCriteriaAdvanced, ByRef Field As String) As String

        MakeQueryLimit = MLimit.MakeQueryLimit(Me, Criteria, Field)

    End Function

    Function MakeQueryLimitBoolean(ByRef Criteria As ERefCriteriaAdvanced, ByRef Field As String) As String

        MakeQueryLimitBoolean = MLimit.MakeQueryLimitBoolean(Me, Criteria, Field)

    End Function

    Function MakeQueryLimitWithNull(ByRef Criteria As ERefCriteriaAdvanced, ByRef Field As String, Optional ByRef List As Boolean = False) As String

        MakeQueryLimitWithNull = MLimit.MakeQueryLimitWithNull(Me, Criteria, Field, List)

    End Function

    Function MakeQueryTicketLimit(ByRef Table As String) As String

        MakeQueryTicketLimit = MLimit.MakeQueryTicketLimit(Me, Table)

    End Function

    ''' <summary>
    ''' Unlike the other builders, the arguments are ByVal, so MLimit cannot change the caller's
    ''' variables.
    ''' </summary>
    Function MakeQueryLimitMax(ByVal Criteria As ERefCriteriaAdvanced, ByVal BaseType As EDBDriverType, ByVal Table As String, ByVal Field As String, ByVal OperatingField As String, Optional ByVal NotExists As Boolean = False) As String

        MakeQueryLimitMax = MLimit.MakeQueryLimitMax(Me, Criteria, BaseType, Table, Field, OperatingField, NotExists)
    End Function


    Function MakeQueryTs() As String

        MakeQueryTs = MLimit.MakeQueryTs(Me)

    End Function

    Function MakeQueryLimitCount(ByRef Criteria As ERefCriteriaAdvanced, ByRef Table As String, ByRef Field As String, Optional ByRef NotExists As Boolean = False) As String

        MakeQueryLimitCount = MLimit.MakeQueryLimitCount(Me, Criteria, Table, Field, NotExists)

    End Function

    Function MakeQueryLimitSum(ByRef Criteria As ERefCriteriaAdvanced, ByRef Table As String, ByRef Field As String, Optional ByRef NotExists As Boolean = False) As String

        MakeQueryLimitSum = MLimit.MakeQueryLimitSum(Me, Criteria, Table, Field, NotExists)

    End Function

    ''' <summary>
    ''' This is the single check used by all queryConcerning* groups below.
    ''' </summary>
    Function UseCriteria(ByVal Criteria As ERefCriteriaAdvanced) As Boolean

        UseCriteria = MLimit.UseCriteria(Me, Criteria)

    End Function

    Public Function queryConcerningTheCard() As Boolean

        ' Or, not OrElse, is used, so every UseCriteria call runs even after one has returned
        ' True.
        queryConcerningTheCard = UseCriteria(ERefCriteriaAdvanced.ERCANumCard) _
        Or UseCriteria(ERefCriteriaAdvanced.ERCAClientCardType) _
        Or UseCriteria(ERefCriteriaAdvanced.ERCABadgeHistoValid) _
        Or UseCriteria(ERefCriteriaAdvanced.ERCAEndValidityCard) _
        Or UseCriteria(ERefCriteriaAdvanced.ERCACardCreationDate)

    End Function

    Public Function queryConcerningTheSale() As Boolean

        queryConcerningTheSale = UseCriteria(ERefCriteriaAdvanced.ERCASaleDate) _
        Or UseCriteria(ERefCriteriaAdvanced.ERCAAccountDate) _
        Or UseCriteria(ERefCriteriaAdvanced.ERCAPriceGroup) _
        Or UseCriteria(ERefCriteriaAdvanced.ERCATicket) _
        Or UseCriteria(ERefCriteriaAdvanced.ERCASummonSales) _
        Or UseCriteria(ERefCriteriaAdvanced.ERCASummonBoughtTime)

    End Function

    Public Function queryConcerningThePayment() As Boolean

        queryConcerningThePayment = UseCriteria(ERefCriteriaAdvanced.ERCAPaymentType) _
         Or UseCriteria(ERefCriteriaAdvanced.ERCASummonPayments)

    End Function

    Public Function queryConcerningTheFamily() As Boolean

        queryConcerningTheFamily = UseCriteria(ERefCriteriaAdvanced.ERCAFamilyExternalRef) _
         Or UseCriteria(ERefCriteriaAdvanced.ERCAFamilyChef) _
         Or UseCriteria(ERefCriteriaAdvanced.ERCANumberOfMember)

    End Function

    ''' <summary>
    ''' This group overlaps others: AccountDate and SaleDate are also sale criteria, and
    ''' CardCreationDate and EndValidityCard are also card criteria. A limit that uses only SaleDate
    ''' therefore makes both queryConcerningTheSale and queryConcerningTheDate True.
    ''' </summary>
    Public Function queryConcerningTheDate() As Boolean

        queryConcerningTheDate = UseCriteria(ERefCriteriaAdvanced.ERCAAccountDate) _
         Or UseCriteria(ERefCriteriaAdvanced.ERCABirthDate) _
         Or UseCriteria(ERefCriteriaAdvanced.ERCACardCreationDate) _
         Or UseCriteria(ERefCriteriaAdvanced.ERCAClientCreationDate) _
         Or UseCriteria(ERefCriteriaAdvanced.ERCAEndValidityCard) _
         Or UseCriteria(ERefCriteriaAdvanced.ERCASaleDate) _
         Or UseCriteria(ERefCriteriaAdvanced.ERCAELastMilesDate)

    End Function

    Public Function queryConcerningTheOrderSales() As Boolean

        queryConcerningTheOrderSales = UseCriteria(ERefCriteriaAdvanced.ERCAOrderTicket) _
        Or UseCriteria(ERefCriteriaAdvanced.ERCASummonOrders)

    End Function

    Public Function queryConcerningTheMileHisto() As Boolean

        queryConcerningTheMileHisto = UseCriteria(ERefCriteriaAdvanced.ERCAELastMilesDate) _
        Or UseCriteria(ERefCriteriaAdvanced.ERCAEMilesAmount)

    End Function

    ''' <summary>
    ''' When validation fails, the If skips the assignment, so the function returns the Boolean
    ''' default False; the error has already been recorded by Mandatory.
    ''' </summary>
    Function AddNew(ByRef GCommit As Boolean) As Boolean

        Dim ValidationOk As Boolean

        ValidationOk = ValidateAddNew()

        If ValidationOk Then _
             AddNew = _
                MLimit.AddNew( _
                    Me, _
                    GCommit)

    End Function


    Function Update(ByRef GCommit As Boolean) As Boolean

        Dim ValidationOk As Boolean

        ValidationOk = ValidateUpdate()

        If ValidationOk Then _
            Update = _
                MLimit.Update( _
                    Me, _
                    GCommit)

    End Function

    ''' <summary>
    ''' No validation runs here, so a limit with empty fields is still passed to MLimit.Delete.
    ''' </summary>
    Function Delete(ByRef GCommit As Boolean) As Boolean

        Delete = _
            MLimit.Delete( _
                Me, _
                GCommit)


    End Function

    ''' <summary>
    ''' The result is whatever Mandatory returns; the earlier True is always overwritten.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean

        Dim ValidationOk As Boolean

        ValidationOk = True


        ValidationOk = Mandatory()

        ValidateAddNew = ValidationOk

    End Function

    ''' <summary>
    ''' Updates apply exactly the same required-field rules as additions.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean

        Dim ValidationOk As Boolean

        ValidationOk = True


        ValidationOk = Mandatory()

        ValidateUpdate = ValidationOk

    End Function

    ''' <summary>
    ''' The checks run in a fixed order, and each later check is guarded by ValidationOk, so only
    ''' the first missing field is reported. For example, an empty CompanyCode together with an
    ''' empty Label raises only EMandatoryCompanyCode.
    ''' </summary>
    Private Function Mandatory() As Boolean

        Dim ValidationOk As Boolean

        ValidationOk = True

        If (mvarCompanyCode.Value = "") Then

            GGCI.Error.Init(MMessage, _
                            EGGCDomain.EGGCGLimit, _
                            EError.EMandatoryCompanyCode, _
                            EErrorLevel.ELError, _
                            "GLimit", _
                            "Mandatory", "", "", 0, "")

            ValidationOk = False

        End If

        If (ValidationOk) And (mvarCode.Value = "") Then

            GGCI.Error.Init(MMessage, _
                            EGGCDomain.EGGCGLimit, _
                            EError.EMandatoryCode, _
                            EErrorLevel.ELError, _
                            "GLimit", _
                            "Mandatory", "", "", 0, "")

            ValidationOk = False

        End If

        If (ValidationOk) And (mvarLabel.Value = "") Then

            GGCI.Error.Init(MMessage, _
                            EGGCDomain.EGGCGLimit, _
                            EError.EMandatoryLabel, _
                            EErrorLevel.ELError, _
                            "GLimit", _
                            "Mandatory", "", "", 0, "")

            ValidationOk = False

        End If

        ' A criteria type of 0 counts as not set, so no enum member with value 0 can be saved.
        If (ValidationOk) And (mvarCriteriaTypeCode = 0) Then

            GGCI.Error.Init(MMessage, _
                            EGGCDomain.EGGCGLimit, _
                            EError.EMandatoryCriteriaTypeCode, _
                            EErrorLevel.ELError, _
                            "GLimit", _
                            "Mandatory", "", "", 0, "")

            ValidationOk = False

        End If

        Mandatory = ValidationOk

    End Function


    ''' <summary>
    ''' Drops the object references; mvarCriteriaTypeCode is a value type and is left as it is.
    ''' </summary>
    Private Sub Class_Terminate()

        mvarCompanyCode = Nothing
        mvarCode = Nothing
        mvarLabel = Nothing
        CriteriaList = Nothing
        mvarComment = Nothing

    End Sub
End Class

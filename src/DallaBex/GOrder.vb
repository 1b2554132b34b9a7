' Represents one order as a set of GBasic-wrapped fields. Every persistence call goes to
' GGlobal.MOrder and every sub-order query goes to GGlobal.MSOOrder, passing this instance as the
' record to fill or write. WorkTable selects which order table the instance belongs to and starts
' as EOWTCurrent. Sub-orders are read with a FindFirst/FindNext cursor, then grouped by
' LoadOrderItems into GOrderItem trees, each a main sub-order plus the sub-orders whose
' MainInternalRef points at it. PrepareOrderForReedition uses those trees to delete every
' sub-order of an order on the edit table and rewrite it split into printed and not-printed parts,
' optionally inside its own transaction.
Imports GBasic.GDeclaration
Imports GDeclaration

Public Class GOrder
    ''' <summary>
    ''' Each field is created with its wrapper already allocated, so a freshly built order returns
    ''' an allocated object, not Nothing, from every wrapper property until a setter replaces it.
    ''' </summary>
    Dim mvarCompanyCode As New GBasic.GBString              '  dim to store Company_Code
    Dim mvarCode As New GBasic.GBString              '  dim to store Code
    Dim mvarClient_Code As New GBasic.GBString              '  dim to store Client_Code
    Dim mvarOrderDate As New GBasic.GBDate                '  dim to store OrderDate
    Dim mvarOrderSource_ListCode As New GBasic.GBString              '  dim to store OrderSource_ListCode
    Dim mvarSendToHome As New GBasic.GBBoolean             '  dim to store SendToHome
    Dim mvarSaleCashDeskModel As New GBasic.GBString              '  dim to store SaleCashDeskModel
    Dim mvarAddress1 As New GBasic.GBString              '  dim to store Address1
    Dim mvarAddress2 As New GBasic.GBString              '  dim to store Address2
    Dim mvarAddress3 As New GBasic.GBString              '  dim to store Address3
    Dim mvarPostCode As New GBasic.GBString              '  dim to store PostCode
    Dim mvarTown As New GBasic.GBString              '  dim to store Town
    Dim mvarCountry_ListCode As New GBasic.GBString              '  dim to store Country_ListCode
    Dim mvarExpectedSaleDate As New GBasic.GBDate                '  dim to store ExpectedSaleDate
    Dim mvarEditionDate As New GBasic.GBDate                '  dim to store EditionDate
    Dim mvarInsertDate As New GBasic.GBDate                '  dim to store InsertDate
    Dim mvarCancelDate As New GBasic.GBDate                '  dim to store CancelDate
    Dim mvarCancelReason_ListCode As New GBasic.GBString              '  dim to store CancelReason_ListCode
    Dim mvarTotalAmount As New GBasic.GBDouble              '  dim to store TotalAmount
    Dim mvarExternalRef As New GBasic.GBString              '  dim to store ExternalRef
    Dim mvarComment As New GBasic.GBString              '  dim to store Comment
    Dim mvarStatus_ListCode As New GBasic.GBString              '  dim to store Status_ListCode
    ''' <summary>
    ''' This is a plain Byte rather than a wrapper, so it starts at 0 and is read and written
    ''' directly.
    ''' </summary>
    Dim mvarInternalStatus As Byte                     '  dim to store InternalStatus
    Dim mvarContractCustomer_Code As New GBasic.GBString '  dim to store ContractCustomer_Code
    Dim mvarContractCustomer_CompanyCode As New GBasic.GBString '  dim to store ContractCustomer_CompanyCode
    Dim mvarVoucher As New GBasic.GBString '  dim to store Voucher

    ''' <summary>
    ''' This public field holds the table this order is associated with. The constructor sets it to
    ''' EOWTCurrent, and PrepareOrderForReedition refuses to run unless it is EOWTEdit.
    ''' </summary>
    Public WorkTable As EOrderWorkTable

    ''' <summary>
    ''' Each property below is a plain pass-through to its mvar field; nothing is validated or
    ''' recomputed on get or set.
    ''' </summary>
    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property

    Public Property Client_Code() As GBasic.GBString
        Get
            Client_Code = mvarClient_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarClient_Code = Value
        End Set
    End Property

    Public Property OrderDate() As GBasic.GBDate
        Get
            OrderDate = mvarOrderDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarOrderDate = Value
        End Set
    End Property

    Public Property OrderSource_ListCode() As GBasic.GBString
        Get
            OrderSource_ListCode = mvarOrderSource_ListCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarOrderSource_ListCode = Value
        End Set
    End Property

    Public Property SendToHome() As GBasic.GBBoolean
        Get
            SendToHome = mvarSendToHome
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarSendToHome = Value
        End Set
    End Property

    Public Property SaleCashDeskModel() As GBasic.GBString
        Get
            SaleCashDeskModel = mvarSaleCashDeskModel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarSaleCashDeskModel = Value
        End Set
    End Property

    Public Property Address1() As GBasic.GBString
        Get
            Address1 = mvarAddress1
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarAddress1 = Value
        End Set
    End Property

    Public Property Address2() As GBasic.GBString
        Get
            Address2 = mvarAddress2
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarAddress2 = Value
        End Set
    End Property

    Public Property Address3() As GBasic.GBString
        Get
            Address3 = mvarAddress3
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarAddress3 = Value
        End Set
    End Property

    Public Property PostCode() As GBasic.GBString
        Get
            PostCode = mvarPostCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPostCode = Value
        End Set
    End Property

    Public Property Town() As GBasic.GBString
        Get
            Town = mvarTown
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTown = Value
        End Set
    End Property

    Public Property Country_ListCode() As GBasic.GBString
        Get
            Country_ListCode = mvarCountry_ListCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCountry_ListCode = Value
        End Set
    End Property

    Public Property ExpectedSaleDate() As GBasic.GBDate
        Get
            ExpectedSaleDate = mvarExpectedSaleDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarExpectedSaleDate = Value
        End Set
    End Property

    Public Property EditionDate() As GBasic.GBDate
        Get
            EditionDate = mvarEditionDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarEditionDate = Value
        End Set
    End Property

    Public Property InsertDate() As GBasic.GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    Public Property CancelDate() As GBasic.GBDate
        Get
            CancelDate = mvarCancelDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarCancelDate = Value
        End Set
    End Property

    Public Property CancelReason_ListCode() As GBasic.GBString
        Get
            CancelReason_ListCode = mvarCancelReason_ListCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCancelReason_ListCode = Value
        End Set
    End Property

    Public Property TotalAmount() As GBasic.GBDouble
        Get
            TotalAmount = mvarTotalAmount
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarTotalAmount = Value
        End Set
    End Property

    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
    End Property

    Public Property Comment() As GBasic.GBString
        Get
            Comment = mvarComment
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarComment = Value
        End Set
    End Property

    Public Property Status_ListCode() As GBasic.GBString
        Get
            Status_ListCode = mvarStatus_ListCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarStatus_ListCode = Value
        End Set
    End Property

    Public Property InternalStatus() As Byte
        Get
            InternalStatus = mvarInternalStatus
        End Get
        Set(ByVal Value As Byte)
            mvarInternalStatus = Value
        End Set
    End Property

    Public Property ContractCustomer_Code() As GBasic.GBString
        Get
            ContractCustomer_Code = mvarContractCustomer_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarContractCustomer_Code = Value
        End Set
    End Property

    Public Property ContractCustomer_CompanyCode() As GBasic.GBString
        Get
            ContractCustomer_CompanyCode = mvarContractCustomer_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarContractCustomer_CompanyCode = Value
        End Set
    End Property

    Public Property Voucher() As GBasic.GBString
        Get
            Voucher = mvarVoucher
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarVoucher = Value
        End Set
    End Property


    ''' <summary>
    ''' Sets the default table; New calls it, so every instance starts on EOWTCurrent.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        WorkTable = EOrderWorkTable.EOWTCurrent
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ' Ajoute une commande
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        ' Passes this order and GCommit straight to GGlobal.MOrder and returns whatever the module
        ' reports; the other persistence wrappers below follow the same pattern.
        AddNew = GGlobal.MOrder.AddNew(Me, GCommit)
    End Function


    ' Supprime la commande
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        ' Delete is routed to MOrder.DeleteAllOrder rather than to a module method of the same
        ' name.
        Delete = GGlobal.MOrder.DeleteAllOrder(Me, GCommit)
    End Function


    ' Supprimer toutes les sousordres
    Public Function DeleteAllSOOrder(ByRef GCommit As Boolean) As Boolean
        DeleteAllSOOrder = GGlobal.MOrder.DeleteAllSOOrder(Me, GCommit)
    End Function


    ' Met à jour la commande
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = GGlobal.MOrder.Update(Me, GCommit)
    End Function


    ' Cherche par code
    Public Function Find(ByRef WorkTable As EOrderWorkTable, ByRef CompanyCode As GBasic.GBString, ByRef Code As GBasic.GBString) As Boolean
        ' The WorkTable parameter shadows the field of the same name, so the table searched is the
        ' caller's argument, not this instance's current WorkTable; Me is passed as the record to
        ' fill.
        Find = GGlobal.MOrder.Find(WorkTable, CompanyCode, Code, Me)
    End Function


    ' Cherche par ref
    Public Function FindFromRef(ByVal WorkTable As EOrderWorkTable, ByVal CompanyCode As GBasic.GBString, ByVal Ref As GBasic.GBString) As Boolean
        ' This is the same lookup by external reference, but its parameters are ByVal, so unlike
        ' Find the call cannot change the caller's variables.
        FindFromRef = GGlobal.MOrder.FindFromRef(WorkTable, CompanyCode, Ref, Me)
    End Function


    ' Transférer une commande sur une autre table
    Public Function Transfer(ByRef NewWorkTable As EOrderWorkTable, ByRef GCommit As Boolean) As Boolean
        ' Moves the order to NewWorkTable through MOrder.Transfer, under the same GCommit
        ' convention as AddNew.
        Transfer = GGlobal.MOrder.Transfer(Me, NewWorkTable, GCommit)
    End Function


    Public Function GetTableName(ByRef WorkTable As EOrderWorkTable) As String
        ' Resolves the table name for the WorkTable argument, which shadows the field, so this
        ' instance's state is not read.
        GetTableName = GGlobal.MOrder.GetTableName(WorkTable)
    End Function

#Region "Gestion des SOOrder"
    Public Function FindFirstSOOrder(ByRef SOOrder As GSOOrder) As Boolean
        ' Starts the sub-order cursor for this order. FindNextSOOrder receives no order, so it
        ' depends on state left by a preceding FindFirstSOOrder call; the two must be called in
        ' that sequence.
        Return GGlobal.MSOOrder.FindFirstSOOrderFromOrder(Me, SOOrder)
    End Function


    Public Function FindNextSOOrder(ByRef SOOrder As GSOOrder) As Boolean
        Return GGlobal.MSOOrder.FindNextSOOrderFromOrder(SOOrder)
    End Function

    Public Function FindSOOrder(ByRef InternalRef As GBasic.GBDouble, ByRef SOOrder As GSOOrder) As Boolean
        Return GGlobal.MSOOrder.FindSOOrderFromOrder(Me, InternalRef, SOOrder)
    End Function

    Public Function CountSOOrder(ByRef nbr As Integer, Optional ByRef OnlyNotEdited As Boolean = False) As Boolean
        ' nbr receives the count, and OnlyNotEdited is forwarded as given (False by default).
        Return GGlobal.MSOOrder.CountSOOrderFromOrder(Me, nbr, OnlyNotEdited)
    End Function

    Public Function CalculateTotalAmount(ByRef TotalAmount As GBasic.GBDouble) As Boolean
        ' TotalAmount is an output argument filled by MSOOrder; mvarTotalAmount is not updated
        ' here.
        Return GGlobal.MSOOrder.CalculateTotalAmountFromOrder(Me, TotalAmount)
    End Function


    ''' <summary>
    ''' Collects every sub-order with the cursor. A fresh GSOOrder is allocated before each FindNext
    ''' because the list keeps references, and reusing one object would leave every entry pointing
    ''' at the last row read. Returns an empty array when FindFirst finds nothing.
    ''' </summary>
    Public Function GetSOOrders() As GSOOrder()
        Dim tmpSOOrder As New GSOOrder
        Dim ret As New System.Collections.Generic.List(Of GSOOrder)
        Dim find As Boolean = Me.FindFirstSOOrder(tmpSOOrder)
        Do While find
            ret.Add(tmpSOOrder)
            tmpSOOrder = New GSOOrder
            find = Me.FindNextSOOrder(tmpSOOrder)
        Loop
        Return ret.ToArray
    End Function


    ''' <summary>
    ''' Flattens the printable operations of all order items in grouping order. A grouping failure
    ''' yields an empty array, the same result as an order with nothing printable.
    ''' </summary>
    Public Function GetSOOrdersForReedition() As GSOOrder()
        Dim orderItems As GOrderItem() = Nothing
        If Not Me.LoadOrderItems(orderItems) Then Return New GSOOrder() {}
        Dim soOrders As New System.Collections.Generic.List(Of GSOOrder)
        For Each orderItem As GOrderItem In orderItems
            soOrders.AddRange(orderItem.GetPrintableOperations)
        Next
        Return soOrders.ToArray
    End Function

    Public Function PrepareOrderForReedition(ByVal GCommit As Boolean) As Boolean
        'selon la configuration
        'Supprimer les sous-commandes dans la table sso_order en ordinaire
        'et les livraisons associées
        'Aucune sous commande dans la table sso_order_edit
        'Régénérer les sous-commandes courantes (remplacer sso_order par sso_order_edit)
        'Mettre a jour toutes les sous commandes (InsertNum)


        If Me.WorkTable <> EOrderWorkTable.EOWTEdit Then
            ' Reedition runs only for an order held in the edit table. The error is recorded on
            ' GGlobal.GGCI.Error with the class and method name before returning False.
            GGlobal.GGCI.Error.InitWithString("Cannot reedit this order: must be in EOWTEdit state", , Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End If

        'find linked operations
        Dim orderItems As GOrderItem() = Nothing
        ' Grouping happens before any transaction is opened, so a failure here returns False with
        ' no transaction to close.
        If Not LoadOrderItems(orderItems) Then Return False

        'check if something is printed
        Dim nothingPrinted As Boolean = True
        For Each orderItem As GOrderItem In orderItems
            If orderItem.GetPrintableOperations.Length > 0 Then
                nothingPrinted = False
                Exit For
            End If
        Next
        ' When no item has any operation left to print, the order is returned as it is and no
        ' transaction is opened.
        If nothingPrinted Then Return True


        ' With GCommit False no transaction is opened here, so the caller owns it and must handle
        ' a False result itself; the inner Delete and AddNew calls all pass False.
        If GCommit Then
            'begin user transaction
            If Not GGlobal.GGCI.BeginTransaction Then Return False
        End If

        'delete operations
        For Each orderItem As GOrderItem In orderItems
            ' All items are deleted before any is rewritten. The first failure jumps to
            ' COMPLETE_NOK and leaves the remaining items as they were.
            If Not orderItem.DeleteAll Then GoTo COMPLETE_NOK
        Next

        ' This counter is shared across all items through RewriteAll's ByRef argument, so
        ' InsertNum runs 1, 2, 3 across the whole order. For example, an item split into printed
        ' and not-printed rows takes 1 and 2, and the next item starts at 3.
        Dim insertNum As Integer = 0

        'rewrite operation
        For Each orderItem As GOrderItem In orderItems
            If Not orderItem.RewriteAll(insertNum) Then GoTo COMPLETE_NOK
        Next

        'commit user transaction
        If GCommit Then GGlobal.GGCI.EndTransaction(True)

        Return True


COMPLETE_NOK:
        ' Rolls back only a transaction opened above; with GCommit False, partial deletions and
        ' inserts remain for the caller to deal with.
        If GCommit Then GGlobal.GGCI.EndTransaction(False)
        Return False
    End Function

    Private Function LoadOrderItems(ByRef orderItems As GOrderItem()) As Boolean
        ' Works on a copy of the sub-order list so that entries can be removed as they are
        ' assigned to an item.
        Dim mainSOO As New System.Collections.Generic.List(Of GSOOrder)(Me.GetSOOrders)
        Dim ret As New System.Collections.Generic.List(Of GOrderItem)


        'order items ?
        Do While mainSOO.Count > 0
            ' The first remaining sub-order becomes a main item. This relies on main sub-orders
            ' coming before their linked ones in GetSOOrders order; otherwise a linked sub-order
            ' taken first becomes a main item of its own.
            Dim mainO As GSOOrder = mainSOO(0)
            mainSOO.Remove(mainO)

            'find linked operations
            Dim linkedSOO As New System.Collections.Generic.List(Of GSOOrder)
            ' Iterates a snapshot array because removing from a List while enumerating it throws.
            ' Example: A (InternalRef 1), B (MainInternalRef 1) and C (InternalRef 3, unlinked)
            ' yield items [A with B] and [C].
            For Each soo As GSOOrder In mainSOO.ToArray
                If soo.MainInternalRef = mainO.InternalRef Then
                    linkedSOO.Add(soo)
                    mainSOO.Remove(soo)
                End If
            Next
            ' Only one level of linking is grouped: a sub-order pointing at B rather than A is not
            ' attached to A's item and later becomes a main item itself.
            Dim item As New GOrderItem(mainO)
            ' A failed Init aborts the whole grouping and leaves orderItems as the caller passed
            ' it.
            If Not item.Init(linkedSOO) Then Return False
            ret.Add(item)
        Loop
        orderItems = ret.ToArray()
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Determine if the current order is concerned or not by the basket filling
    ''' </summary>
    Public Function IsBasketFiller() As Boolean
        ' An empty or missing source never qualifies, whatever the configured queue source is.
        ' Otherwise the order qualifies only when its source code equals CConfig.OSourceForQueue.
        If String.IsNullOrEmpty(Me.mvarOrderSource_ListCode.Value) Then Return False
        If Me.mvarOrderSource_ListCode.Value = GGlobal.GGCI.CConfig.OSourceForQueue.Value Then Return True
        Return False
    End Function

End Class

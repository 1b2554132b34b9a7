' Models one main sub-order of an order together with its price group, ticket, attribute rows and
' child items for the sub-orders linked to it. It uses that tree to decide what is still printable
' and to rebuild the sub-orders. GOrder creates a top-level item per main sub-order and calls
' Init, which loads the same data for each linked sub-order as a child item one level deep. For
' reedition the caller runs DeleteAll on every item before RewriteAll. RewriteAll reinserts each
' operation as up to two rows, one for the quantity already printed and one for the remainder,
' numbered by a shared insertion counter.
Imports GData.GDataProxy
Imports GBasic.GDeclaration

Friend Class GOrderItem

    ''' <summary>
    ''' The sub-order this item stands for; linked sub-orders live in child items, not here.
    ''' </summary>
    Private _operation As GSOOrder
    Private _Ticket As GData.GTicket
    Private _PriceGroup As GData.GPriceGroup
    Private _Attributes As New System.Collections.Generic.List(Of GSMIOrder)
    Private _LinkedOperations As New System.Collections.Generic.List(Of GOrderItem)
    Private _Parent As GOrderItem
    ''' <summary>
    ''' Set only for child items: True when the matching link ticket is not printed on the main
    ''' ticket, and False otherwise or when no link matches.
    ''' </summary>
    Private _LinkPrintable As Boolean

    ''' <summary>
    ''' Top-level constructor: with no parent, IsPrintable depends only on the ticket. Init must run
    ''' before the item is used, since _Ticket stays Nothing until then.
    ''' </summary>
    Public Sub New(ByVal so As GSOOrder)
        Me.New(so, Nothing, False)
    End Sub

    Private Sub New(ByVal so As GSOOrder, ByVal parent As GOrderItem, ByVal linkPrintable As Boolean)
        Me._operation = so
        Me._Parent = parent
        Me._LinkPrintable = linkPrintable
    End Sub

    Friend Function Init(ByVal linkedOperations As System.Collections.Generic.List(Of GSOOrder)) As Boolean
        ' Price group and ticket are both required. A missing one makes Init return False, which
        ' GOrder.LoadOrderItems treats as a failure of the whole grouping.
        Me._PriceGroup = GData.GDataProxy.GetPriceGroup(Me._operation.CompanyCode, Me._operation.PriceGroupCode)
        If Me._PriceGroup Is Nothing Then Return False

        Me._Ticket = GData.GDataProxy.GetTicket(Me._PriceGroup.PriceGroupCodeAndCompany, New GBasic.GTicketCodeUsage(Me._operation.CompanyCode.Value, Me._operation.TicketCode.Value, Me._operation.TicketUsage))
        If Me._Ticket Is Nothing Then Return False

        Dim attributes As New GSMIOrder
        ' Reads attribute rows with the sub-order's own FindFirst/FindNext cursor, allocating a
        ' new object for each row so the stored entries stay distinct.
        Dim success As Boolean = Me._operation.FindFirstSMIOrder(attributes)
        Do While success
            Me._Attributes.Add(attributes)
            attributes = New GSMIOrder
            success = Me._operation.FindNextSMIOrder(attributes)
        Loop

        ' Children are initialised with Nothing, so linked operations never get links of their own
        ' and the tree is at most two levels deep.
        If Not linkedOperations Is Nothing Then
            Dim links As GData.GLinkTicket() = Me._Ticket.FindAllLinkTicketsInPG(Me._PriceGroup)
            For Each linkedOperation As GSOOrder In linkedOperations
                Dim linkPrintable As Boolean = False
                If Not links Is Nothing Then
                    For Each link As GData.GLinkTicket In links
                        ' A link matches on ticket code, company and minimum unit, and the first
                        ' match decides. AndAlso binds looser than And here, so the minimum unit
                        ' is compared only when code and company both match.
                        If linkedOperation.TicketCode.Value = link.Ticket.Code.Value And linkedOperation.CompanyCode.Value = link.Ticket.CompanyCode.Value AndAlso linkedOperation.TicketMinUnit = link.Ticket.MinUnit Then
                            linkPrintable = Not link.PrintedOnMainTicket
                            Exit For
                        End If
                    Next
                End If
                Dim op As New GOrderItem(linkedOperation, Me, linkPrintable)
                If Not op.Init(Nothing) Then Return False
                Me._LinkedOperations.Add(op)
            Next
        End If
        Return True
    End Function

    Public ReadOnly Property Operation() As GSOOrder
        Get
            Return Me._operation
        End Get
    End Property

    Public ReadOnly Property Attributes() As GSMIOrder()
        Get
            Return Me._Attributes.ToArray
        End Get
    End Property

    Public ReadOnly Property IsPrintable() As Boolean
        Get
            ' A top-level item is printable when its ticket is. A child also needs its link to
            ' allow separate printing, so a child whose link prints on the main ticket is never
            ' printable itself.
            If Me._Parent Is Nothing Then
                Return Not Me._Ticket Is Nothing AndAlso Me._Ticket.Printable.Value
            Else
                Return Me._LinkPrintable AndAlso Not Me._Ticket Is Nothing AndAlso Me._Ticket.Printable.Value
            End If
        End Get
    End Property

    Public ReadOnly Property LinkedOperations() As GOrderItem()
        Get
            Return Me._LinkedOperations.ToArray
        End Get
    End Property

    Public ReadOnly Property MainAndLinkedOperations() As GOrderItem()
        Get
            Dim ret As New System.Collections.Generic.List(Of GOrderItem)
            ' The main item comes first, then the children in the order they were linked.
            ret.Add(Me)
            ret.AddRange(Me._LinkedOperations)
            Return ret.ToArray
        End Get
    End Property

    Friend Function GetPrintableOperations() As GSOOrder()
        Dim printableOperations As New System.Collections.Generic.List(Of GSOOrder)
        Dim mainPrintable As Boolean = SomethingToPrint()
        If mainPrintable Then printableOperations.Add(Me.Operation)
        For Each linkedOperationItem As GOrderItem In Me.LinkedOperations
            ' Example: a printable main with 3 of 5 copies printed adds its operation. A
            ' non-printable child then rides along with it, while a printable child is added only
            ' if it has copies of its own left to print.
            If (mainPrintable And Not linkedOperationItem.IsPrintable) Or linkedOperationItem.SomethingToPrint Then
                printableOperations.Add(linkedOperationItem.Operation)
            End If
        Next
        Return printableOperations.ToArray

    End Function

    Friend Function SomethingToPrint() As Boolean
        ' True while fewer copies have been printed than ordered; for example, Quantity 4 with
        ' RealNumberOfPrinted 4 gives False.
        Return Me.IsPrintable And Me.Operation.RealNumberOfPrinted < Me.Operation.Quantity
    End Function

    Friend Function DeleteAll() As Boolean
        'find main operation
        If Not Me.Operation.Delete(False) Then Return False
        'find linked operations
        Dim linkedOperation As GOrderItem
        ' Deletes pass False, so no commit happens here. The first failure stops the loop, and
        ' this method does not undo earlier deletions.
        For Each linkedOperation In Me.LinkedOperations
            If Not linkedOperation.Operation.Delete(False) Then
                Return False
            End If
        Next

        Return True
    End Function

    Friend Function RewriteAll(ByRef insertNum As Integer) As Boolean
        ' This is the entry point for a top-level item: there is no main row to bind to, and both
        ' the printed and not-printed parts are wanted.
        Return Me.RewriteOperation(insertNum, Nothing, 0, RewriteOperationModeEnum.All)
    End Function

    ''' <summary>
    ''' Flags enum: All is Printed Or NotPrinted, so each part is selected with a bitwise And test.
    ''' </summary>
    <Flags()> Private Enum RewriteOperationModeEnum
        Printed = 1
        NotPrinted = 2
        All = 3
    End Enum
    ''' <summary>
    ''' insertNum is ByRef and incremented before each insert, so numbering continues across
    ''' recursive calls and across items.
    ''' </summary>
    Private Function RewriteOperation(ByRef insertNum As Integer, ByVal main As GSOOrder, ByVal mainRealPrinted As Short, ByVal mode As RewriteOperationModeEnum) As Boolean
        'verify main real printed
        Dim realPrinted As Short = Me.Operation.RealNumberOfPrinted
        ' A non-printable child prints with its main, so its printed count is derived as
        ' mainRealPrinted × LinkQuantity, capped at Quantity; for example, 3 × 2 = 6 becomes 5
        ' when Quantity is 5.
        If Not main Is Nothing And Not Me.IsPrintable Then
            realPrinted = mainRealPrinted * Me.Operation.LinkQuantity
            If realPrinted > Me.Operation.Quantity Then realPrinted = Me.Operation.Quantity
        End If

        'printed part
        If (mode And RewriteOperationModeEnum.Printed) = RewriteOperationModeEnum.Printed And realPrinted > 0 Then
            Dim printedOp As New GSOOrder
            ' The printed part is a clone with a fresh InternalRef from GB.InternalRef, quantity
            ' and printed count both set to realPrinted, and its amount recomputed as quantity
            ' times ticket price.
            Me.Operation.Clone(printedOp)
            insertNum += 1
            printedOp.InsertNum = insertNum
            printedOp.Quantity = realPrinted
            printedOp.RealNumberOfPrinted = realPrinted
            printedOp.InternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef
            printedOp.Amount.Value = printedOp.Quantity * printedOp.TicketPrice.Value
            ' A child row is bound to the newly inserted printed row of its main, while a
            ' top-level row has its link fields cleared.
            If Not main Is Nothing Then
                'rebind linked part
                printedOp.MainInternalRef = main.InternalRef
            Else
                'rebind main part
                printedOp.LinkQuantity = 0
                printedOp.MainInternalRef = 0
            End If
            If Not printedOp.AddNew(False) Then Return False
            'rewrite attributes
            If Not Me.RewriteAttributes(printedOp, 1, realPrinted) Then Return False

            'rewrite linked part
            For Each ot As GOrderItem In Me.LinkedOperations
                ' Only non-printable children follow the printed part, since their printed count
                ' derives from it; the final loop handles printable children.
                If ot.IsPrintable Then Continue For
                If Not ot.RewriteOperation(insertNum, printedOp, realPrinted, RewriteOperationModeEnum.Printed) Then Return False
            Next

        End If

        'not printed part
        Dim notPrintedQuantity As Short = Me.Operation.Quantity - realPrinted
        ' Example: Quantity 5 with realPrinted 2 gives a printed row of 2 and a not-printed row of
        ' 3. A non-printable child with LinkQuantity 1 and Quantity 5 is split the same way, each
        ' half bound to the matching parent row.
        If (mode And RewriteOperationModeEnum.NotPrinted) = RewriteOperationModeEnum.NotPrinted And notPrintedQuantity > 0 Then
            Dim notPrintedOp As New GSOOrder
            Me.Operation.Clone(notPrintedOp)
            insertNum += 1
            notPrintedOp.InsertNum = insertNum
            notPrintedOp.Quantity = notPrintedQuantity
            ' The not-printed row restarts its print counters: printed count, NumFirstTicket and
            ' NumControlTicket go to 0, and SCashState_InternalRef is cleared.
            notPrintedOp.RealNumberOfPrinted = 0
            notPrintedOp.InternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef
            notPrintedOp.Amount.Value = notPrintedOp.Quantity * notPrintedOp.TicketPrice.Value
            notPrintedOp.NumFirstTicket = 0
            notPrintedOp.NumControlTicket = 0
            notPrintedOp.SCashState_InternalRef.Value = ""
            If Not main Is Nothing Then
                'relink to previous printed
                notPrintedOp.MainInternalRef = main.InternalRef
            Else
                'rebind main part
                notPrintedOp.LinkQuantity = 0
                notPrintedOp.MainInternalRef = 0
            End If
            If Not notPrintedOp.AddNew(False) Then Return False
            'rewrite attributes
            If Not Me.RewriteAttributes(notPrintedOp, realPrinted + 1, Me.Operation.Quantity) Then Return False

            'linked part
            For Each ot As GOrderItem In Me.LinkedOperations
                ' And binds tighter than Or, so a child follows the not-printed row when it is not
                ' printable, or when neither it nor this operation has printed anything yet. The
                ' other children are rewritten on their own below.
                If Not (Not ot.IsPrintable Or ot.Operation.RealNumberOfPrinted = 0 And realPrinted = 0) Then Continue For
                If Not ot.RewriteOperation(insertNum, notPrintedOp, realPrinted, RewriteOperationModeEnum.NotPrinted) Then Return False
            Next
        End If

        'rewrite linked operations
        For Each ot As GOrderItem In Me.LinkedOperations
            ' This is the complement of the test above. Printable children with printed copies of
            ' their own, or under a printed main, are rewritten as independent top-level rows (no
            ' main, mode All), so their MainInternalRef ends up as 0.
            If Not ot.IsPrintable Or ot.Operation.RealNumberOfPrinted = 0 And realPrinted = 0 Then Continue For
            If Not ot.RewriteOperation(insertNum, Nothing, 0, RewriteOperationModeEnum.All) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Copies the attribute rows whose NumOrder falls between minNumOrder and maxNumOrder onto
    ''' soOrder, renumbered from 1. Clones are inserted so the loaded attributes keep their numbers
    ''' for the other part.
    ''' </summary>
    Private Function RewriteAttributes(ByVal soOrder As GSOOrder, ByVal minNumOrder As Integer, ByVal maxNumOrder As Integer) As Boolean
        For Each attribute As GSMIOrder In Me.Attributes
            If attribute.NumOrder >= minNumOrder And attribute.NumOrder <= maxNumOrder Then
                Dim newa As GSMIOrder = attribute.Clone
                ' Example: the range 3 to 5 maps NumOrder 3, 4, 5 to 1, 2, 3.
                newa.NumOrder = attribute.NumOrder - minNumOrder + 1
                If Not soOrder.AddNewSMIOrder(newa, False) Then Return False
            End If
        Next
        Return True
    End Function

End Class

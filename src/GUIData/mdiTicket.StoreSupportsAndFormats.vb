' Copies the user's support and printing-format choices from the form onto a ticket object, which
' is either a GData.GTicket or a GData.GParamTicket passed as Object. StoreSupports and
' StoreFormats are the entry points; they call small dispatcher functions that test the runtime
' type and forward to the same-named members of whichever ticket class it is. For supports, the
' order of steps is fixed: optionally clear, then normalize the start state, then set the
' preferred support, then link every listed support, then normalize the end state. That last step
' sets the variable-support flag. Every link call passes GCommit as False, so persisting the
' changes is left to the ticket objects or their callers.
#Region " Imports "

Imports System.Data.SqlTypes

Imports GUI.FctUtils
Imports GUI.DocumentationUtils
Imports GUI.LocalizationTools

Imports GData.GDeclaration
Imports GData.GConstantes
Imports GData.GFormulas

Imports GBasic.TypesProperties

#End Region

Partial Friend Class mdiTicket
    Inherits System.Windows.Forms.Form

#Region " Global Variables "


    '// Array of Characteristic Formats  

    '// Number of Formats for characteristics
    '// Number of Formats for concession

#End Region

#Region " Link Type Management "

    ''' <summary>
    ''' Forwards a ticket link to GTicket.LinkTicket or GParamTicket.LinkTicket with all arguments
    ''' unchanged, including GCommit. The result is the callee's result.
    ''' </summary>
    Private Function AddNewLinkTicket(ByVal t As Object, ByVal linkTicketKey As GBasic.GTicketCodeUsage, ByVal LinkTicketType As GData.GDeclaration.ELinkTicketType, ByVal LOnePrinting As GBasic.GBBoolean, ByVal LFreeLink As GBasic.GBBoolean, ByVal LQuantityDeducted As GBasic.GBBoolean, ByVal LQuantity As Short, ByVal LMoreInfoLink As GBasic.GBBoolean, ByVal LSupportUsed As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean

        ' Stays False when t is neither ticket class, for example Nothing or any other type, so
        ' callers see such input as a failed link.
        AddNewLinkTicket = False

        If TypeOf t Is GData.GTicket Then

            AddNewLinkTicket = DirectCast(t, GData.GTicket).LinkTicket(linkTicketKey, LinkTicketType, LOnePrinting, LFreeLink, LQuantityDeducted, LQuantity, LMoreInfoLink, LSupportUsed, GCommit)

        ElseIf TypeOf t Is GData.GParamTicket Then

            AddNewLinkTicket = DirectCast(t, GData.GParamTicket).LinkTicket(linkTicketKey, LinkTicketType, LOnePrinting, LFreeLink, LQuantityDeducted, LQuantity, LMoreInfoLink, LSupportUsed, GCommit)

        End If

    End Function

#End Region

#Region " Support Used "

#Region " Stores Supports "

    ''' <summary>
    ''' Writes either the Simple or the Concession supports, chosen by SupportType, onto t. The
    ''' Simple list is lstSupportIn with SupportEditionMode, and the Concession list is
    ''' lstCSupportIn with CSupportEditionMode. The call returns False at the first failed delete,
    ''' link or normalization step. Earlier changes stay in place, because every call uses GCommit
    ''' False and nothing is rolled back here.
    ''' </summary>
    Private Function StoreSupports(ByVal t As Object, ByVal SupportType As GData.GDeclaration.ETicketSupportType) As Boolean

        Dim EditionMode As GUI.GDeclaration.ELinkEditionMode

        ' For a SupportType other than Simple or Concession, EditionMode keeps the enum's default
        ' value, and neither list is read below.
        Select Case SupportType

            Case GData.GDeclaration.ETicketSupportType.Simple

                EditionMode = SupportEditionMode

            Case GData.GDeclaration.ETicketSupportType.Concession

                EditionMode = CSupportEditionMode

        End Select

        ' The preferred pair is blanked before the linked list is emptied. Because of this,
        ' NormalizeSupportDataBegin finds no preferred pair and re-adds nothing, so in this mode
        ' only the list contents survive.
        If EditionMode = GUI.GDeclaration.ELinkEditionMode.ClearOldAndAddNew Then

            DeletePreferredSupport(t, SupportType)

            If Not DeleteAllSupports(t, SupportType, False) Then

                Return False

            End If

        End If

        ' Links the existing preferred pair if it is missing from the linked supports, so that it
        ' is counted by NormalizeSupportDataEnd. In the update and preserve modes, an old
        ' preferred support therefore stays linked even when a new one replaces it below.
        If Not NormalizeSupportDataBegin(t, SupportType) Then

            Return False

        End If

        Dim oPreferredSupportItem As GBasic.GItem = Nothing

        Select Case SupportType

            Case GData.GDeclaration.ETicketSupportType.Simple

                ' The returned index is used only when it is non-negative. A negative value leaves
                ' oPreferredSupportItem as Nothing, and the preferred pair on t is then left
                ' untouched.
                Dim iIndex As Short = GU.ExclusiveCheckList.FindSelectedItem(lstSupportIn)

                If iIndex >= 0 Then

                    oPreferredSupportItem = CType(lstSupportIn.Items(iIndex), GBasic.GItem)

                End If

            Case GData.GDeclaration.ETicketSupportType.Concession

                Dim iIndex As Short = GU.ExclusiveCheckList.FindSelectedItem(lstCSupportIn)

                If iIndex >= 0 Then

                    oPreferredSupportItem = CType(lstCSupportIn.Items(iIndex), GBasic.GItem)

                End If

        End Select

        If Not oPreferredSupportItem Is Nothing Then

            ' For example, with a checked item whose Suffix is A and Code is 7: ClearOldAndAddNew
            ' always writes (A,7); AddNewAndUpdateOld blanks any current pair and then writes
            ' (A,7); AddNewAndPreserveOld writes (A,7) only if t has no complete preferred pair.
            Select Case EditionMode

                Case GUI.GDeclaration.ELinkEditionMode.ClearOldAndAddNew

                    ' No existence check is needed here, because the preferred pair was already
                    ' blanked before the deletion above.
                    AddNewPreferredSupport(t, SupportType, New GBasic.GBString(oPreferredSupportItem.Suffix), New GBasic.GBString(oPreferredSupportItem.Code), False)

                Case GUI.GDeclaration.ELinkEditionMode.AddNewAndUpdateOld

                    If IsExistPreferredSupport(t, SupportType) Then
                        DeletePreferredSupport(t, SupportType)
                    End If

                    AddNewPreferredSupport(t, SupportType, New GBasic.GBString(oPreferredSupportItem.Suffix), New GBasic.GBString(oPreferredSupportItem.Code), False)

                Case GUI.GDeclaration.ELinkEditionMode.AddNewAndPreserveOld

                    If Not IsExistPreferredSupport(t, SupportType) Then
                        AddNewPreferredSupport(t, SupportType, New GBasic.GBString(oPreferredSupportItem.Suffix), New GBasic.GBString(oPreferredSupportItem.Code), False)
                    End If

            End Select

        End If

        ' The same two GBString objects are reused on every pass. Only their Value is overwritten,
        ' with the item's Suffix as company code and its Code as support code.
        Dim oSupportCompanyCode, oSupportCode As GBasic.GBString

        oSupportCompanyCode = New GBasic.GBString
        oSupportCode = New GBasic.GBString

        ' IIf evaluates both counts, but only the one for SupportType sets the bound. An empty
        ' list gives 0 To -1, so the loop body never runs.
        For i As Integer = 0 To CInt(IIf(SupportType = GData.GDeclaration.ETicketSupportType.Simple, lstSupportIn.Items.Count - 1, lstCSupportIn.Items.Count - 1))

            Select Case SupportType

                Case GData.GDeclaration.ETicketSupportType.Simple

                    oSupportCompanyCode.Value = CType(lstSupportIn.Items(i), GBasic.GItem).Suffix
                    oSupportCode.Value = CType(lstSupportIn.Items(i), GBasic.GItem).Code

                Case GData.GDeclaration.ETicketSupportType.Concession

                    oSupportCompanyCode.Value = CType(lstCSupportIn.Items(i), GBasic.GItem).Suffix
                    oSupportCode.Value = CType(lstCSupportIn.Items(i), GBasic.GItem).Code

            End Select

            ' Skips pairs that are already linked, including the preferred pair that
            ' NormalizeSupportDataBegin may have added, so no duplicate links are created.
            If Not IsExistSupport(t, SupportType, oSupportCompanyCode, oSupportCode) Then

                If Not AddNewSupport(t, SupportType, oSupportCompanyCode, oSupportCode, False) Then

                    Return False

                End If

            End If

        Next

        ' Runs after every listed support is linked, because the variable-support flag and the
        ' pruning of the link list depend on the final number of linked supports.
        If Not NormalizeSupportDataEnd(t, SupportType) Then

            Return False

        End If

        Return True

    End Function

#End Region

#Region " Generic Supports Object Interface "

    ''' <summary>
    ''' Forwards to the ticket class's DeleteAllSupports for the given type. The result is False
    ''' when t is neither ticket class.
    ''' </summary>
    Private Function DeleteAllSupports(ByVal t As Object, ByVal SupportType As GData.GDeclaration.ETicketSupportType, ByVal GCommit As Boolean) As Boolean

        If TypeOf t Is GData.GTicket Then

            Return DirectCast(t, GData.GTicket).DeleteAllSupports(SupportType, GCommit)

        ElseIf TypeOf t Is GData.GParamTicket Then

            Return DirectCast(t, GData.GParamTicket).DeleteAllSupports(SupportType, GCommit)

        End If

        Return False

    End Function

    ''' <summary>
    ''' Clears the preferred company code and support code for the given type by setting both to the
    ''' empty-key constant. It returns False when t is neither ticket class.
    ''' </summary>
    Private Function DeletePreferredSupport(ByVal t As Object, ByVal SupportType As GData.GDeclaration.ETicketSupportType) As Boolean

        If TypeOf t Is GData.GTicket Then

            Select Case SupportType

                Case GData.GDeclaration.ETicketSupportType.Simple

                    DirectCast(t, GData.GTicket).Support_CompanyCode.Value = GUI.CstDB1EmptyKey
                    DirectCast(t, GData.GTicket).Support_Code.Value = GUI.CstDB1EmptyKey

                Case GData.GDeclaration.ETicketSupportType.Concession

                    DirectCast(t, GData.GTicket).CSupport_CompanyCode.Value = GUI.CstDB1EmptyKey
                    DirectCast(t, GData.GTicket).CSupport_Code.Value = GUI.CstDB1EmptyKey

            End Select

        ElseIf TypeOf t Is GData.GParamTicket Then

            Select Case SupportType

                Case GData.GDeclaration.ETicketSupportType.Simple

                    DirectCast(t, GData.GParamTicket).Support_CompanyCode.Value = GUI.CstDB1EmptyKey
                    DirectCast(t, GData.GParamTicket).Support_Code.Value = GUI.CstDB1EmptyKey

                Case GData.GDeclaration.ETicketSupportType.Concession

                    DirectCast(t, GData.GParamTicket).CSupport_CompanyCode.Value = GUI.CstDB1EmptyKey
                    DirectCast(t, GData.GParamTicket).CSupport_Code.Value = GUI.CstDB1EmptyKey

            End Select

        Else

            Return False

        End If

    End Function

    ''' <summary>
    ''' Tests whether the company/support code pair is already among the linked supports of the
    ''' given type, using the ticket's FindLinkSupport. Any other object yields False.
    ''' </summary>
    Private Function IsExistSupport(ByVal t As Object, ByVal SupportType As GData.GDeclaration.ETicketSupportType, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString) As Boolean

        If TypeOf t Is GData.GTicket Then

            Return DirectCast(t, GData.GTicket).FindLinkSupport(SupportType, SupportCompanyCode, SupportCode)

        ElseIf TypeOf t Is GData.GParamTicket Then

            Return DirectCast(t, GData.GParamTicket).FindLinkSupport(SupportType, SupportCompanyCode, SupportCode)

        End If

        Return False

    End Function

    ''' <summary>
    ''' A preferred support counts as present only when both the company code and the support code
    ''' differ from the empty-key constant. A half-filled pair yields False. Because And is used
    ''' instead of AndAlso, both sides are always evaluated.
    ''' </summary>
    Private Function IsExistPreferredSupport(ByVal t As Object, ByVal SupportType As GData.GDeclaration.ETicketSupportType) As Boolean

        If TypeOf t Is GData.GTicket Then

            Select Case SupportType

                Case GData.GDeclaration.ETicketSupportType.Simple

                    Return (DirectCast(t, GData.GTicket).Support_CompanyCode.Value <> GUI.CstDB1EmptyKey And DirectCast(t, GData.GTicket).Support_Code.Value <> GUI.CstDB1EmptyKey)

                Case GData.GDeclaration.ETicketSupportType.Concession

                    Return (DirectCast(t, GData.GTicket).CSupport_CompanyCode.Value <> GUI.CstDB1EmptyKey And DirectCast(t, GData.GTicket).CSupport_Code.Value <> GUI.CstDB1EmptyKey)

            End Select

        ElseIf TypeOf t Is GData.GParamTicket Then

            Select Case SupportType

                Case GData.GDeclaration.ETicketSupportType.Simple

                    Return (DirectCast(t, GData.GParamTicket).Support_CompanyCode.Value <> GUI.CstDB1EmptyKey And DirectCast(t, GData.GParamTicket).Support_Code.Value <> GUI.CstDB1EmptyKey)

                Case GData.GDeclaration.ETicketSupportType.Concession

                    Return (DirectCast(t, GData.GParamTicket).CSupport_CompanyCode.Value <> GUI.CstDB1EmptyKey And DirectCast(t, GData.GParamTicket).CSupport_Code.Value <> GUI.CstDB1EmptyKey)

            End Select

        End If

        Return False

    End Function

    ''' <summary>
    ''' Adds a company/support code pair to the ticket's linked supports via LinkSupport. The result
    ''' is False when t is neither ticket class.
    ''' </summary>
    Private Function AddNewSupport(ByVal t As Object, ByVal SupportType As GData.GDeclaration.ETicketSupportType, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean

        If TypeOf t Is GData.GTicket Then

            Return DirectCast(t, GData.GTicket).LinkSupport(SupportType, SupportCompanyCode, SupportCode, GCommit)

        ElseIf TypeOf t Is GData.GParamTicket Then

            Return DirectCast(t, GData.GParamTicket).LinkSupport(SupportType, SupportCompanyCode, SupportCode, GCommit)

        End If

        Return False

    End Function

    ''' <summary>
    ''' Copies only the Value strings into the ticket's existing preferred-support fields, so the
    ''' caller's GBString objects are not stored. It returns True for either ticket class, even when
    ''' SupportType matches neither case and nothing is written.
    ''' </summary>
    Private Function AddNewPreferredSupport(ByVal t As Object, ByVal SupportType As GData.GDeclaration.ETicketSupportType, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean

        If TypeOf t Is GData.GTicket Then

            Select Case SupportType

                Case GData.GDeclaration.ETicketSupportType.Simple

                    DirectCast(t, GData.GTicket).Support_CompanyCode.Value = SupportCompanyCode.Value
                    DirectCast(t, GData.GTicket).Support_Code.Value = SupportCode.Value

                Case GData.GDeclaration.ETicketSupportType.Concession

                    DirectCast(t, GData.GTicket).CSupport_CompanyCode.Value = SupportCompanyCode.Value
                    DirectCast(t, GData.GTicket).CSupport_Code.Value = SupportCode.Value

            End Select

            Return True

        ElseIf TypeOf t Is GData.GParamTicket Then

            Select Case SupportType

                Case GData.GDeclaration.ETicketSupportType.Simple

                    DirectCast(t, GData.GParamTicket).Support_CompanyCode.Value = SupportCompanyCode.Value
                    DirectCast(t, GData.GParamTicket).Support_Code.Value = SupportCode.Value

                Case GData.GDeclaration.ETicketSupportType.Concession

                    DirectCast(t, GData.GParamTicket).CSupport_CompanyCode.Value = SupportCompanyCode.Value
                    DirectCast(t, GData.GParamTicket).CSupport_Code.Value = SupportCode.Value

            End Select

            Return True

        End If

        Return False

    End Function

#End Region

#Region " Support Normalization "

    ''' <summary>
    ''' Ensures that a complete preferred pair already on t is also present in the linked supports
    ''' before new items are processed. An empty or half-empty pair is ignored.
    ''' </summary>
    Private Function NormalizeSupportDataBegin(ByVal t As Object, ByVal SupportType As GData.GDeclaration.ETicketSupportType) As Boolean

        If TypeOf t Is GData.GTicket Then

            With CType(t, GData.GTicket)

                Select Case SupportType

                    Case GData.GDeclaration.ETicketSupportType.Simple

                        ' AndAlso short-circuits the chain, so AddNewSupport runs only when both
                        ' codes are set and the pair is not yet linked. False is returned only
                        ' when that add fails. For example, preferred (A,7) with links [(B,2)]
                        ' links (A,7); with links [(A,7)] nothing is done.
                        If .Support_CompanyCode.Value <> GUI.CstDB1EmptyKey AndAlso .Support_Code.Value <> GUI.CstDB1EmptyKey AndAlso Not IsExistSupport(t, SupportType, .Support_CompanyCode, .Support_Code) AndAlso Not AddNewSupport(t, SupportType, .Support_CompanyCode, .Support_Code, False) Then

                            Return False

                        End If

                    Case GData.GDeclaration.ETicketSupportType.Concession

                        If .CSupport_CompanyCode.Value <> GUI.CstDB1EmptyKey AndAlso .CSupport_Code.Value <> GUI.CstDB1EmptyKey AndAlso Not IsExistSupport(t, SupportType, .CSupport_CompanyCode, .CSupport_Code) AndAlso Not AddNewSupport(t, SupportType, .CSupport_CompanyCode, .CSupport_Code, False) Then

                            Return False

                        End If

                End Select

            End With

            Return True

        ElseIf TypeOf t Is GData.GParamTicket Then

            With CType(t, GData.GParamTicket)

                Select Case SupportType

                    Case GData.GDeclaration.ETicketSupportType.Simple

                        If .Support_CompanyCode.Value <> GUI.CstDB1EmptyKey AndAlso .Support_Code.Value <> GUI.CstDB1EmptyKey AndAlso Not IsExistSupport(t, SupportType, .Support_CompanyCode, .Support_Code) AndAlso Not AddNewSupport(t, SupportType, .Support_CompanyCode, .Support_Code, False) Then

                            Return False

                        End If

                    Case GData.GDeclaration.ETicketSupportType.Concession

                        If .CSupport_CompanyCode.Value <> GUI.CstDB1EmptyKey AndAlso .CSupport_Code.Value <> GUI.CstDB1EmptyKey AndAlso Not IsExistSupport(t, SupportType, .CSupport_CompanyCode, .CSupport_Code) AndAlso Not AddNewSupport(t, SupportType, .CSupport_CompanyCode, .CSupport_Code, False) Then

                            Return False

                        End If

                End Select

            End With

            Return True

        End If

        Return False

    End Function

    ''' <summary>
    ''' Sets the variable-support flag from the final link count and removes the link list when it
    ''' holds only the preferred support. A ticket whose single support is its preferred one
    ''' therefore keeps no link rows.
    ''' </summary>
    Private Function NormalizeSupportDataEnd(ByVal t As Object, ByVal SupportType As GData.GDeclaration.ETicketSupportType) As Boolean

        Dim oSupports As List(Of GData.GSupport)

        oSupports = New List(Of GData.GSupport) ' STRUCTURE TO STORE ALL SUPPORTS.

        If TypeOf t Is GData.GTicket Then

            Dim oTicket As GData.GTicket

            oTicket = CType(t, GData.GTicket)

            ' FindAllSupports fills oSupports with the linked supports of this type. If it fails,
            ' the method returns False before any flag is changed.
            If Not oTicket.FindAllSupports(SupportType, oSupports) Then

                Return False

            End If

            ' Two or more linked supports always mean a variable support. The preferred pair was
            ' already linked by NormalizeSupportDataBegin whenever it was complete.
            If oSupports.Count > 1 Then

                ' THE ARRAY OF CONFIGURED SUPPORTS IS GREATER THAN 1 THEN
                ' SET VARIABLE-SUPPORT FLAG TO TRUE.

                Select Case SupportType

                    Case GData.GDeclaration.ETicketSupportType.Simple

                        oTicket.VariableSupport.Value = True

                    Case GData.GDeclaration.ETicketSupportType.Concession

                        oTicket.CVariableSupport.Value = True

                End Select

            ElseIf oSupports.Count = 1 Then

                ' ONLY ONE SUPPORT IS CONFIGURED FOR THIS TICKET.
                ' SO CHECK IF SUPPORT IS THE SAME THAN LINKED ONE,
                '   IF YES DELETE AND SET VARIABLE_SUPPORT TO FALSE
                '   IF NOT ADD THE LINKED ONE AND SET VARIABLE_SUPPORT TO TRUE.

                Select Case SupportType

                    Case GData.GDeclaration.ETicketSupportType.Simple

                        ' Example: links [(A,7)] with preferred (A,7) clears the links and sets
                        ' the flag to False. Links [(A,7)] with preferred (B,2) links (B,2) as
                        ' well, giving two entries, and sets the flag to True.
                        If oSupports(0).Code.Value = oTicket.Support_Code.Value AndAlso oSupports(0).CompanyCode.Value = oTicket.Support_CompanyCode.Value Then

                            ' Deletes every link of this type, not just the matching one. This is
                            ' correct here because the count was exactly 1.
                            If Not oTicket.DeleteAllSupports(SupportType, False) Then

                                Return False

                            End If

                            oTicket.VariableSupport.Value = False

                        Else

                            If Not AddNewSupport(t, SupportType, oTicket.Support_CompanyCode, oTicket.Support_Code, False) Then

                                Return False

                            End If

                            oTicket.VariableSupport.Value = True

                        End If

                    Case GData.GDeclaration.ETicketSupportType.Concession

                        If oSupports(0).Code.Value = oTicket.CSupport_Code.Value AndAlso oSupports(0).CompanyCode.Value = oTicket.CSupport_CompanyCode.Value Then

                            If Not oTicket.DeleteAllSupports(SupportType, False) Then

                                Return False

                            End If

                            oTicket.CVariableSupport.Value = False

                        Else

                            If Not AddNewSupport(t, SupportType, oTicket.CSupport_CompanyCode, oTicket.CSupport_Code, False) Then

                                Return False

                            End If

                            oTicket.CVariableSupport.Value = True

                        End If

                End Select

            Else

                ' NO SUPPORT IS CONFIGURED. SET VARIABLE_SUPPORT TO FALSE.

                Select Case SupportType

                    Case GData.GDeclaration.ETicketSupportType.Simple

                        oTicket.VariableSupport.Value = False

                    Case GData.GDeclaration.ETicketSupportType.Concession

                        oTicket.CVariableSupport.Value = False

                End Select

            End If

            Return True

        ElseIf TypeOf t Is GData.GParamTicket Then

            Dim oParamTicket As GData.GParamTicket

            oParamTicket = CType(t, GData.GParamTicket)

            ' The GParamTicket branch applies the same three-way rule: more than one link, exactly
            ' one link, or none. It uses that class's own members.
            If Not oParamTicket.FindAllSupports(SupportType, oSupports) Then

                Return False

            End If

            If oSupports.Count > 1 Then

                ' THE ARRAY OF CONFIGURED SUPPORTS IS GREATER THAN 1 THEN
                ' SET VARIABLE-SUPPORT FLAG TO TRUE.

                Select Case SupportType

                    Case GData.GDeclaration.ETicketSupportType.Simple

                        oParamTicket.VariableSupport.Value = True

                    Case GData.GDeclaration.ETicketSupportType.Concession

                        oParamTicket.CVariableSupport.Value = True

                End Select

            ElseIf oSupports.Count = 1 Then

                ' ONLY ONE SUPPORT IS CONFIGURED FOR THIS TICKET.
                ' SO CHECK IF SUPPORT IS THE SAME THAN LINKED ONE,
                '   IF YES DELETE AND SET VARIABLE_SUPPORT TO FALSE
                '   IF NOT ADD THE LINKED ONE AND SET VARIABLE_SUPPORT TO TRUE.

                Select Case SupportType

                    Case GData.GDeclaration.ETicketSupportType.Simple

                        ' The comparison uses both Code and CompanyCode. A link that matches on
                        ' only one of them is treated as different and leads to the preferred pair
                        ' being linked.
                        If oSupports(0).Code.Value = oParamTicket.Support_Code.Value AndAlso oSupports(0).CompanyCode.Value = oParamTicket.Support_CompanyCode.Value Then

                            If Not oParamTicket.DeleteAllSupports(SupportType, False) Then

                                Return False

                            End If

                            oParamTicket.VariableSupport.Value = False

                        Else

                            If Not AddNewSupport(t, SupportType, oParamTicket.Support_CompanyCode, oParamTicket.Support_Code, False) Then

                                Return False

                            End If

                            oParamTicket.VariableSupport.Value = True

                        End If

                    Case GData.GDeclaration.ETicketSupportType.Concession

                        If oSupports(0).Code.Value = oParamTicket.CSupport_Code.Value AndAlso oSupports(0).CompanyCode.Value = oParamTicket.CSupport_CompanyCode.Value Then

                            If Not oParamTicket.DeleteAllSupports(SupportType, False) Then

                                Return False

                            End If

                            oParamTicket.CVariableSupport.Value = False

                        Else

                            If Not AddNewSupport(t, SupportType, oParamTicket.CSupport_CompanyCode, oParamTicket.CSupport_Code, False) Then

                                Return False

                            End If

                            oParamTicket.CVariableSupport.Value = True

                        End If

                End Select

            Else

                ' NO SUPPORT IS CONFIGURED. SET VARIABLE_SUPPORT TO FALSE.

                Select Case SupportType

                    Case GData.GDeclaration.ETicketSupportType.Simple

                        oParamTicket.VariableSupport.Value = False

                    Case GData.GDeclaration.ETicketSupportType.Concession

                        oParamTicket.CVariableSupport.Value = False

                End Select

            End If

            Return True

        End If

        Return False

    End Function

#End Region

#End Region

#Region " Printing Formats Management "

#Region " Store Formats "

    ''' <summary>
    ''' Links printing formats of the Sale or Cancel type to t. The rows come from ArrayPrint with
    ''' NbrPrint for Sale, or from ArrayCPrint with NbrCPrint for Cancel. It returns False on the
    ''' first failed delete or link. There is no normalization step like the one for supports.
    ''' </summary>
    Private Function StoreFormats(ByVal t As Object, ByVal FormatType As GData.GDeclaration.EPFType) As Boolean

        Dim EditionMode As GUI.GDeclaration.ELinkEditionMode

        ' Only the edition mode that belongs to FormatType can trigger the clear. A Sale call in
        ' ClearOldAndAddNew mode leaves Cancel formats untouched, and the reverse is also true.
        If (FormatType = GData.GDeclaration.EPFType.EPFTSale AndAlso FormatEditionMode = GUI.GDeclaration.ELinkEditionMode.ClearOldAndAddNew) OrElse (FormatType = GData.GDeclaration.EPFType.EPFTCancel AndAlso CFormatEditionMode = GUI.GDeclaration.ELinkEditionMode.ClearOldAndAddNew) Then

            If Not DeleteAllFormats(t, FormatType, False) Then

                Return False

            End If

        End If

        ' The bound comes from the row count and not from the array's size. A count of 0 gives 0
        ' To -1, so nothing is linked, although any clear above has already happened.
        For i As Integer = 0 To CInt(IIf(FormatType = GData.GDeclaration.EPFType.EPFTSale, NbrPrint - 1, NbrCPrint - 1))

            ' New GBString objects are created on every pass, so each link call receives its own
            ' pair of objects.
            Dim oFormatCompanyCode, oFormatCode As GBasic.GBString

            oFormatCompanyCode = New GBasic.GBString
            oFormatCode = New GBasic.GBString

            Select Case FormatType

                Case GData.GDeclaration.EPFType.EPFTSale

                    ' EditionMode is assigned on each pass from the type-specific mode, and it is
                    ' read only by the skip test below.
                    EditionMode = FormatEditionMode
                    ' In each array row, column 1 holds the format code and column 0 holds the
                    ' company code.
                    oFormatCode.Value = CStr(ArrayPrint.Value(i, 1))
                    oFormatCompanyCode.Value = CStr(ArrayPrint.Value(i, 0))

                Case GData.GDeclaration.EPFType.EPFTCancel

                    EditionMode = CFormatEditionMode
                    oFormatCode.Value = CStr(ArrayCPrint.Value(i, 1))
                    oFormatCompanyCode.Value = CStr(ArrayCPrint.Value(i, 0))

            End Select

            ' An existing link is skipped only in AddNewAndPreserveOld mode. In all other modes,
            ' AddNewFormat is called for every row whether or not the link already exists.
            If EditionMode = GUI.GDeclaration.ELinkEditionMode.AddNewAndPreserveOld AndAlso IsExistFormat(t, FormatType, oFormatCode, oFormatCompanyCode) Then

            Else

                If Not AddNewFormat(t, FormatType, oFormatCode, oFormatCompanyCode, False) Then

                    Return False

                End If

            End If

        Next i

        Return True

    End Function

#End Region

#Region " Generic Formats Object Interface "

    ''' <summary>
    ''' Forwards to the ticket class's DeleteAllPrintingFormats for the given format type. The
    ''' result is False when t is neither ticket class.
    ''' </summary>
    Private Function DeleteAllFormats(ByVal t As Object, ByVal FormatType As GData.GDeclaration.EPFType, ByVal GCommit As Boolean) As Boolean

        If TypeOf t Is GData.GTicket Then

            Return DirectCast(t, GData.GTicket).DeleteAllPrintingFormats(FormatType, GCommit)

        ElseIf TypeOf t Is GData.GParamTicket Then

            Return DirectCast(t, GData.GParamTicket).DeleteAllPrintingFormats(FormatType, GCommit)

        End If

        Return False

    End Function

    ''' <summary>
    ''' Looks up a linked printing format via FindLinkPrintingFormat, passing the two codes in the
    ''' order they are received. Any other object yields False.
    ''' </summary>
    Private Function IsExistFormat(ByVal t As Object, ByVal FormatType As GData.GDeclaration.EPFType, ByVal FormatCompanyCode As GBasic.GBString, ByVal FormatCode As GBasic.GBString) As Boolean

        If TypeOf t Is GData.GTicket Then

            Return DirectCast(t, GData.GTicket).FindLinkPrintingFormat(FormatType, FormatCompanyCode, FormatCode)

        ElseIf TypeOf t Is GData.GParamTicket Then

            Return DirectCast(t, GData.GParamTicket).FindLinkPrintingFormat(FormatType, FormatCompanyCode, FormatCode)

        End If

        Return False

    End Function

    ''' <summary>
    ''' Links a printing format via LinkPrintingFormat, passing both codes and GCommit through in
    ''' the order they are received. The result is False when t is neither ticket class.
    ''' </summary>
    Private Function AddNewFormat(ByVal t As Object, ByVal FormatType As GData.GDeclaration.EPFType, ByVal FormatCompanyCode As GBasic.GBString, ByVal FormatCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean

        If TypeOf t Is GData.GTicket Then

            Return DirectCast(t, GData.GTicket).LinkPrintingFormat(FormatType, FormatCompanyCode, FormatCode, GCommit)

        ElseIf TypeOf t Is GData.GParamTicket Then

            Return DirectCast(t, GData.GParamTicket).LinkPrintingFormat(FormatType, FormatCompanyCode, FormatCode, GCommit)

        End If

        Return False

    End Function

#End Region

#End Region


End Class

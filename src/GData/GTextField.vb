' Holds the layout, font, colour and content settings of one text field in a printing format,
' checks and stores them through GGlobal.MPrinting, and turns them into GDevice.GRField objects
' that are added to a GRequest. PrepareToEdit is the entry point. A plain field gets a single
' MakeTextField call. Fixed text that contains caret macros is expanded one macro at a time: the
' method sets Info, InfoCode and DisplayFormat on this same instance, calls MakeTextField, then
' restores them. MakeTextField resolves the value from the shared edit state in GGlobal.GDI,
' chooses the field type in GGlobal.FType, applies date, substring and case rules, and writes the
' result back into Info. Several codes read list entries at running indexes in GGlobal.GDI and
' advance them, so the order of calls decides which entry each field prints.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports Microsoft.VisualBasic.Compatibility
Imports GBasic.GDeclaration

Public Class GTextField
    ''' <summary>
    ''' Domain passed to GGlobal.GDI.Error.Init with each EError code, so the errors reported here
    ''' can be told apart from those of other objects.
    ''' </summary>
    Private Const MyDomain As EGDDomain = EGDDomain.EGDDGTextField

#Region "Interface"

    ''' <summary>
    ''' Mandatory rejects an empty value, so AddNew and Update fail until it is set.
    ''' </summary>
    Public CompanyCode As New GBasic.GBString
    ''' <summary>
    ''' Overwritten by ValidateAddNew with the global GB.InternalRef on every AddNew, whether or not
    ''' the rest of the validation passes; Update leaves it as it is.
    ''' </summary>
    Public InternalRef As Double
    ''' <summary>
    ''' Mandatory; checked only after CompanyCode has passed.
    ''' </summary>
    Public Label As New GBasic.GBString
    ''' <summary>
    ''' Combined with YPos into a PointF for the field Location, so the Double is narrowed to
    ''' Single.
    ''' </summary>
    Public XPos As Double
    Public YPos As Double
    ''' <summary>
    ''' Copied to FontWidth of the produced field.
    ''' </summary>
    Public XDim As Double 'font width
    ''' <summary>
    ''' Copied to FontHeight of the produced field.
    ''' </summary>
    Public YDim As Double 'font height
    ''' <summary>
    ''' Combined with FrameHeight into a SizeF for the field Frame.
    ''' </summary>
    Public FrameWidth As Double
    Public FrameHeight As Double
    ''' <summary>
    ''' Passed unchanged to the produced field, as is LineAlignment below.
    ''' </summary>
    Public Alignment As StringAlignment
    Public LineAlignment As StringAlignment
    ''' <summary>
    ''' Configured text of the field. MakeTextField overwrites it with the resolved, cut and recased
    ''' value, and the macro path in PrepareToEdit later restores the original text.
    ''' </summary>
    Public Info As New GBasic.GBString
    Public InfoType As ETextFieldInfoType
    ''' <summary>
    ''' Chooses where MakeTextField reads the value from. It takes priority over MoreInfo, Advert
    ''' and Ticket. EICNone together with a caret in Info marks the text as a macro template.
    ''' </summary>
    Public InfoCode As EInfoCode
    ''' <summary>
    ''' 1-based start position for Mid when the value is cut. MakeTextField changes 0 to 1 on the
    ''' object itself.
    ''' </summary>
    Public FirstChar As Short
    ''' <summary>
    ''' Number of characters kept from FirstChar; 0 keeps the rest of the text.
    ''' </summary>
    Public NumberOfChar As Short
    ''' <summary>
    ''' Selects a VB6.Format date pattern or an ISO 8601 conversion in MakeTextField, and is copied
    ''' to the field Format.
    ''' </summary>
    Public DisplayFormat As EFieldDisplayFormat
    ''' <summary>
    ''' Passed to the produced field as an Integer, in the same way as TextColor.
    ''' </summary>
    Public BackColor As Integer
    Public TextColor As Integer
    ''' <summary>
    ''' Passed unchanged to the produced field.
    ''' </summary>
    Public WritingDirection As GDevice.GDeclaration.EFieldWritingDirection

    'Font style :
    '''''''''''''''''
    '0 : Normal
    '1 : Bold
    '2 : Italique
    '4 : Underline
    Public Style As Short
    ''' <summary>
    ''' Font name, copied as a plain string into the field.
    ''' </summary>
    Public Font As New GBasic.GBString

    ''' <summary>
    ''' Case rule applied to the final value. The constructor sets it to lower case, so text is
    ''' lowercased unless this is changed.
    ''' </summary>
    Public ULCase As EFieldULCase
    ''' <summary>
    ''' Copied to the field AutoIncr without being read here.
    ''' </summary>
    Public AutoIncr As Short
    Public Editable As New GBasic.GBBoolean
    ''' <summary>
    ''' Mandatory; checked last in Mandatory.
    ''' </summary>
    Public PrintingFormat_Code As New GBasic.GBString
    Public MoreInfo_CompanyCode As New GBasic.GBString
    ''' <summary>
    ''' When InfoCode is EICNone, a non-empty value makes MakeTextField read the matching more-info
    ''' value from the request. The value "CTNUM" also selects one of the card field types.
    ''' </summary>
    Public MoreInfo_Code As New GBasic.GBString
    Public Advert_CompanyCode As New GBasic.GBString
    ''' <summary>
    ''' When InfoCode is EICNone and no MoreInfo_Code is set, a non-empty value makes the field
    ''' print the advert message found for the start validity date.
    ''' </summary>
    Public Advert_Code As New GBasic.GBString
    'may be empty string
    Public Ticket_CompanyCode As New GBasic.GBString
    'may be empty string
    Public Ticket_Code As New GBasic.GBString
    ''' <summary>
    ''' Must equal the MinUnit of a linked ticket, together with Ticket_Code, for that ticket to be
    ''' printed.
    ''' </summary>
    Public Ticket_MinUnit As New GBasic.GBInteger
    ''' <summary>
    ''' Chooses which property of the main ticket, linked ticket or more-info item is printed, and
    ''' which field type a "CTNUM" field gets.
    ''' </summary>
    Public TicketInfoType As ETicketInfoType

    ''' <summary>
    ''' Returns False without reaching MPrinting when validation fails. ValidateAddNew also stamps
    ''' InternalRef first. GCommit is passed by reference to AddNewTextField unchanged.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean

        AddNew = ValidateAddNew()
        If AddNew Then AddNew = GGlobal.MPrinting.AddNewTextField(Me, GCommit)

    End Function


    ''' <summary>
    ''' ValidateDelete always returns True, so the result is whatever DeleteTextField returns.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean

        Delete = ValidateDelete()
        If Delete Then Delete = GGlobal.MPrinting.DeleteTextField(Me, GCommit)

    End Function

    ''' <summary>
    ''' Checks CompanyCode, Label and PrintingFormat_Code in that order and stops at the first empty
    ''' one. Only that one error is sent to GDI.Error.Init, so with both CompanyCode and Label empty
    ''' only EMandatoryCompanyCode is reported.
    ''' </summary>
    Private Function Mandatory() As Boolean

        Mandatory = True

        'Company Code
        If (CompanyCode.Value = "") Then
            ' Reports the error through the global error object with this class and method name;
            ' only the flag return value tells the caller that it failed.
            Call GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GTextField", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

        'Label
        If (Mandatory) Then
            If (Label.Value = "") Then
                Call GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GTextField", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
        End If


        'PrintingFormat_Code
        If (Mandatory) Then
            If (PrintingFormat_Code.Value = "") Then
                Call GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryPrintingFormat_Code, GBasic.GDeclaration.EErrorLevel.ELError, "GTextField", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
        End If

    End Function

#End Region

#Region "Macro functions"

    ''' <summary>
    ''' Builds the macro syntax that PrepareToEdit parses. Both enums are concatenated as their
    ''' numeric values, so a code of 7 and a format of 2 give "^{7,2}".
    ''' </summary>
    Public Shared Function MakeMacro(ByVal infoCode As EInfoCode, ByVal displayFormat As EFieldDisplayFormat) As String
        Return "^{" & infoCode & "," & displayFormat & "}"
    End Function

    ''' <summary>
    ''' Doubles every caret so that PrepareToEdit reads it as a literal caret and not as the start
    ''' of a macro. For example, "a^b" becomes "a^^b", which expands back to "a^b".
    ''' </summary>
    Public Shared Function MakeFixedText(ByVal text As String) As String
        Return text.Replace("^", "^^")
    End Function

#End Region

#Region "Request"

    ''' <summary>
    ''' Adds one field to r.RFields. The macro path runs only when test and runMacro allow it, Info
    ''' is not empty, InfoCode is EICNone and Info contains a caret. Any other case, including test
    ''' mode, adds the result of a single MakeTextField call.
    ''' </summary>
    Public Sub PrepareToEdit(ByVal r As GDevice.GRequest, ByVal test As Boolean, ByVal runMacro As Boolean)

        If Not test AndAlso runMacro _
        AndAlso Not String.IsNullOrEmpty(Info.Value) _
        AndAlso InfoCode = EInfoCode.EICNone _
        AndAlso Info.Value.IndexOf("^"c) >= 0 Then
            'this is not a simple field but a text containing macros

            Dim txt = Info.Value
            ' Format of the last macro whose field type was EFDTF3. It stays 0 if only the base
            ' field had that type.
            Dim initialType As Integer
            Dim isFirstTxtType As Boolean
            isFirstTxtType = False
            ' Creates the base field that carries layout, font and colour. The text is copied to
            ' txt beforehand because this call rewrites Info.Value with substring and case rules.
            Dim texteField = MakeTextField(r, test)

            If texteField IsNot Nothing Then

                ' Records whether the base field is of type EFDTF3, so that type can be put back
                ' after the loop.
                If texteField.FieldType = GDevice.GDeclaration.EFieldType.EFDTF3 Then
                    isFirstTxtType = True
                End If

                ' Added before its text is built. Because GRField is a reference type, the appends
                ' below still reach the field held by the request.
                r.RFields.Add(texteField)

                ' The text is rebuilt from txt; the value MakeTextField produced for the base
                ' field is discarded.
                texteField.Info = ""

                ' Position in txt of the first character not yet copied or parsed.
                Dim textIndex = 0
                Do
                    ' Finds the next caret. With none left, the remaining text is literal and ends
                    ' the loop.
                    Dim macroIndex = txt.IndexOf("^"c, textIndex)
                    If macroIndex < 0 Then
                        texteField.Info &= txt.Substring(textIndex)
                        Exit Do
                    End If

                    ' Copies the literal text between the previous stop and this caret.
                    If macroIndex > textIndex Then
                        texteField.Info &= txt.Substring(textIndex, macroIndex - textIndex)
                    End If
                    ' Skips the caret itself; the characters after it decide what it means.
                    textIndex = macroIndex + 1

                    ' When fewer than three characters follow the caret, the rest is copied as is
                    ' and this caret is dropped. Example: "Total^{5}" has length 9, the caret is
                    ' at 5 and textIndex becomes 6; 6 + 2 < 9, so the macro is expanded, also at
                    ' the end of the text. "a^^b" ends
                    ' here and gives "a^b".
                    If textIndex + 2 >= txt.Length Then
                        texteField.Info &= txt.Substring(textIndex)
                        Exit Do
                    End If

                    'test
                    Dim next1 = txt(textIndex)
                    Dim isMacro = False

                    ' "^^" emits one literal caret, and textIndex moves past the second one so it
                    ' cannot start a new sequence.
                    If next1 = "^"c Then
                        'caret, def of soft return: "^^"
                        isMacro = True
                        texteField.Info &= "^"
                        textIndex += 1
                    ElseIf next1 = "{"c Then
                        ' Searches for the closing brace from the opening one. Text inside up to
                        ' the first closing brace is the macro body.
                        Dim endId = txt.IndexOf("}"c, textIndex)
                        If endId >= 0 AndAlso endId <> textIndex Then
                            'it is a macro
                            Dim split = txt.Substring(textIndex + 1, endId - textIndex - 1).Split(","c)
                            ' More than two parts is not a macro. The caret is put back and the
                            ' rest is copied as text on the next pass.
                            If split.Length <= 2 Then
                                Dim macroInfoCode As Integer
                                ' The first part must parse as an Integer. A non-numeric part
                                ' falls through to notAMacro with isMacro still False.
                                If Integer.TryParse(split(0), macroInfoCode) Then
                                    Dim macroDisplayFormat As EFieldDisplayFormat = EFieldDisplayFormat.EFDFNone
                                    ' A missing second part leaves the display format at EFDFNone.
                                    ' A second part that does not parse makes the whole sequence
                                    ' literal text.
                                    If split.Length = 2 Then
                                        ' Option Strict Off lets TryParse write through its ByRef
                                        ' Integer parameter into the enum variable.
                                        If Not Integer.TryParse(split(1), macroDisplayFormat) Then
                                            GoTo notAMacro
                                        End If
                                    End If

                                    'yes, it is a macro
                                    isMacro = True
                                    ' Moves past the closing brace, so the next search starts
                                    ' after the macro.
                                    textIndex = endId + 1
                                    ' Sets this instance up as a simple field of the macro's code
                                    ' and format. MakeTextField then resolves it, also applying
                                    ' this object's FirstChar, NumberOfChar and ULCase to the
                                    ' macro value.
                                    Me.Info.Value = ""
                                    Me.InfoCode = macroInfoCode
                                    Me.DisplayFormat = macroDisplayFormat

                                    'get replacement
                                    Dim rText = MakeTextField(r, False)
                                    ' A later EFDTF3 macro overwrites initialType, so the last one
                                    ' wins.
                                    If rText.FieldType = GDevice.GDeclaration.EFieldType.EFDTF3 Then
                                        isFirstTxtType = True
                                        initialType = rText.Format
                                    End If
                                    texteField.Info &= rText.Info

                                End If

                            End If
                        End If
                    End If

' Jump target for a second part that does not parse; every pass of the loop also arrives here.
notAMacro:

                    ' Re-emits the caret of an unrecognised sequence. textIndex still points just
                    ' after it, so the following characters are copied literally. For example,
                    ' "a^{x}" comes out unchanged.
                    If Not isMacro Then
                        texteField.Info &= "^" ' add the caret to the info
                    End If


                Loop While textIndex < txt.Length

                ' Gives the combined field the EFDTF3 type and format found above, overriding the
                ' type of the base field.
                If isFirstTxtType Then
                    texteField.FieldType = GDevice.GDeclaration.EFieldType.EFDTF3
                    texteField.Format = initialType
                End If

                ' Restores the template and clears the macro settings so the same object can be
                ' prepared again with the same result.
                Me.Info.Value = txt
                Me.InfoCode = EInfoCode.EICNone
                Me.DisplayFormat = EFieldDisplayFormat.EFDFNone
            End If

        Else
            'simple field or test
            Dim texteField = MakeTextField(r, test)

            If texteField IsNot Nothing Then
                r.RFields.Add(texteField)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns a new GRField built from this object. Outside test mode it first resolves the value
    ''' into Info from InfoCode, then MoreInfo_Code, Advert_Code or Ticket_Code, in that priority.
    ''' It then sets GGlobal.FType and applies the date format, the substring and the case rule.
    ''' Side effects: it changes Info and maybe FirstChar on this object, GGlobal.FType, and the
    ''' running list indexes in GGlobal.GDI.
    ''' </summary>
    Private Function MakeTextField(ByVal r As GDevice.GRequest, ByVal test As Boolean) As GDevice.GRField

        Dim sFtype As String
        Dim returnValue1 As Boolean
        Dim returnValue2 As Boolean
        ' Empty lookup targets filled by the Find calls of the matching cases below.
        Dim MyCashDeskModel As New GCashDeskModel
        Dim MyCashDesk As New GCashDesk
        Dim MyCashier As New GCashier
        Dim MyCompany As New GCompany

        Dim MyContractCustomer As New GContractCustomer
        Dim MyCustomerType As New GCustomerType
        Dim MyCalendar As New GCalendar
        Dim MyPeriodType As New GPeriodType
        Dim MyAdvert As New GAdvert
        Dim MyUnit As New GUnit
        Dim MyProductType As New GProductType
        Dim MyTicket As New GTicket
        Dim MyPriceGroup As New GPriceGroup

        Dim GAdvertMessage As GBasic.GBString
        Dim GAdvertCommercialLine As GBasic.GBDate
        Dim InfoListItem As New GInfoListItem

        ' Stays "" for display formats that have no VB6 pattern in the list further down.
        Dim dateSource As String = ""
        Dim P As New GPrintingFormat
        Dim mField As GDevice.GRField

        Dim MyLabelView As GLabelView
        Dim myRequestMoreInfo As GDevice.GRMoreInfo
        Dim MyMoreInfo As GMoreInfo

        'mField is the field to return

        mField = New GDevice.GRField
        returnValue1 = True

        If Not test Then

            ' Records whether the lookup of the current case succeeded; only some cases check it
            ' before using the result.
            returnValue2 = True

            ' In test mode this whole block is skipped, so the configured Info passes straight
            ' through to formatting.
            If (InfoCode <> EInfoCode.EICNone) Then

                ' Cleared first, so codes with no branch, EICPrintingDate and the conditional
                ' cases that find nothing produce an empty value.
                Info.Value = ""

                Select Case InfoCode

                    Case EInfoCode.EICCompanyCode

                        Info.Value = GGlobal.GDI.CompanyToEdit.Value

                    Case EInfoCode.EICCompanyName

                        returnValue2 = GGlobal.GDI.FindCompany(GGlobal.GDI.CompanyToEdit, MyCompany)
                        Info.Value = MyCompany.Name.Value

                    Case EInfoCode.EICUserCode

                        Info.Value = GGlobal.GDI.UserToEdit.Value

                    Case EInfoCode.EICUserName

                        returnValue2 = GGlobal.GDI.FindCashier(GGlobal.GDI.CompanyToEdit, GGlobal.GDI.UserToEdit, MyCashier)
                        Info.Value = MyCashier.Name.Value

                    Case EInfoCode.EICCashDeskCode

                        Info.Value = GGlobal.GDI.CashDeskToEdit.Value

                    Case EInfoCode.EICCashDeskLabel

                        returnValue2 = GGlobal.GDI.FindCashDesk(GGlobal.GDI.CompanyToEdit, GGlobal.GDI.CashDeskToEdit, MyCashDesk)
                        Info.Value = MyCashDesk.Label.Value

                    Case EInfoCode.EICCashDeskModelCode

                        Info.Value = GGlobal.GDI.CashDeskModelToEdit.Value

                    Case EInfoCode.EICCashDeskModelLabel

                        returnValue2 = GGlobal.GDI.FindCashDeskModel(GGlobal.GDI.CompanyToEdit, GGlobal.GDI.CashDeskModelToEdit, MyCashDeskModel)
                        Info.Value = MyCashDeskModel.Label.Value

                    Case EInfoCode.EICTicketCode

                        Info.Value = GGlobal.GDI.TicketToEdit.Code.Value

                    Case EInfoCode.EICTicketLabel

                        Info.Value = GGlobal.GDI.TicketToEdit.Label.Value

                    Case EInfoCode.EICCustomerType

                        Info.Value = GGlobal.GDI.TicketToEdit.CustomerType_Code.Value

                    Case EInfoCode.EICCustomerTypeLabel

                        returnValue2 = GGlobal.GDI.FindCustomerType(GGlobal.GDI.TicketToEdit.CustomerType_CompanyCode, GGlobal.GDI.TicketToEdit.CustomerType_Code, MyCustomerType)
                        Info.Value = MyCustomerType.Label.Value

                    Case EInfoCode.EICTicketType

                        Info.Value = GGlobal.GDI.TicketToEdit.TType

                    Case EInfoCode.EICUnitTicket

                        Info.Value = GGlobal.GDI.TicketToEdit.Unit_Code.Value

                    Case EInfoCode.EICUseTicket

                        Info.Value = GGlobal.GDI.UseTicketToEdit

                    Case EInfoCode.EICSaleQuantity

                        Info.Value = GGlobal.GDI.QuantitySaleToEdit

                    Case EInfoCode.EICNumTicket

                        ' The configuration flag decides whether the control ticket number or the
                        ' ticket number is printed.
                        If (UpgradeSupport.GDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value) Then

                            Info.Value = GGlobal.GDI.NumControlTicketToEdit

                            'finalement, même chose que EICNumControlTicket
                        Else
                            Info.Value = GGlobal.GDI.NumTicketToEdit
                        End If

                    Case EInfoCode.EICTicketNumberCashierCashDeskModel

                        Info.Value = GGlobal.GDI.NumTicketToEdit

                    ' Both codes print PriceToEdit with the currency symbol; the WithoutSymbol
                    ' codes further down pass False.
                    Case EInfoCode.EICAmount, EInfoCode.EICMainTicketAmount

                        Info.Value = GGlobal.GDI.MainCurrency.FormatCurrency(GGlobal.GDI.PriceToEdit, True)

                    Case EInfoCode.EICLinkTicketCode

                        ' Pattern used by every list-reading case: the running index is compared
                        ' to Count, the entry is read, and the index goes up by one. Each field
                        ' with this code therefore consumes the next entry and prints empty once
                        ' the list is used up. Under On Error Resume Next, a failing read leaves
                        ' Info empty but the index still advances.
                        On Error Resume Next
                        If (GGlobal.GDI.NumLinkTicketCodeToEdit > GGlobal.GDI.LinkTicketCodesToEdit.Count) Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.LinkTicketCodesToEdit(GGlobal.GDI.NumLinkTicketCodeToEdit).Code
                            GGlobal.GDI.NumLinkTicketCodeToEdit += 1
                        End If
                        On Error GoTo 0

                    ' Has its own index, NumLinkTicketLabelToEdit, but checks it against
                    ' LinkTicketCodesToEdit. Code fields and label fields therefore walk the same
                    ' list independently.
                    Case EInfoCode.EICLinkTicketLabel

                        On Error Resume Next
                        If (GGlobal.GDI.NumLinkTicketLabelToEdit > GGlobal.GDI.LinkTicketCodesToEdit.Count) Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.LinkTicketCodesToEdit(GGlobal.GDI.NumLinkTicketLabelToEdit).Label
                            GGlobal.GDI.NumLinkTicketLabelToEdit += 1
                        End If
                        On Error GoTo 0

                    Case EInfoCode.EICStartValidityDate

                        ' A null date prints as empty rather than as a default date.
                        If GGlobal.GDI.StartValidityDateToEdit.DateIsNull Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.StartValidityDateToEdit.Value
                        End If

                    Case EInfoCode.EICStopValidityDate

                        If GGlobal.GDI.StopValidityDateToEdit.DateIsNull Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.StopValidityDateToEdit.Value
                        End If

                    Case EInfoCode.EICAccountingDate

                        Info.Value = GGlobal.GDI.AccountingDateToEdit.Value

                    Case EInfoCode.EICCurrentDate

                        ' Option Strict Off turns the current date and time into text by implicit
                        ' conversion, so the result follows the current culture; TimeOfDay below
                        ' works the same way.
                        Info.Value = Now()

                    Case EInfoCode.EICCurrentHour

                        Info.Value = TimeOfDay

                    ' Chain of lookups: company, then its day calendar, then the period type for
                    ' the start validity date. Any failure leaves the code empty.
                    Case EInfoCode.EICDayCode

                        returnValue2 = GGlobal.MCompany.FindCompany(GGlobal.GDI.CompanyToEdit, MyCompany)
                        If (returnValue2) Then
                            returnValue2 = GGlobal.GDI.FindCalendar(MyCompany.Code, MyCompany.DayCalendar_Code, MyCompany.DayCalendar_Type.Value, MyCalendar)
                        End If

                        If (returnValue2) Then
                            returnValue2 = MyCalendar.FindPeriodType(GGlobal.GDI.StartValidityDateToEdit, MyPeriodType)
                        End If

                        If (returnValue2) Then
                            Info.Value = MyPeriodType.Code.Value
                        Else
                            Info.Value = ""
                        End If

                    Case EInfoCode.EICTransactionAmountEURO

                        Info.Value = GGlobal.GDI.PriceEUROToEdit

                    Case EInfoCode.EICPaymentType

                        On Error Resume Next
                        If (GGlobal.GDI.NumPaymentTypeToEdit > GGlobal.GDI.PaymentTypesToEdit.Count) Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.PaymentTypesToEdit(GGlobal.GDI.NumPaymentTypeToEdit)
                            GGlobal.GDI.NumPaymentTypeToEdit += 1
                        End If
                        On Error GoTo 0

                    Case EInfoCode.EICPaymentAmount

                        On Error Resume Next
                        If (GGlobal.GDI.NumPaymentAmountToEdit > GGlobal.GDI.PaymentAmountsToEdit.Count) Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.PaymentAmountsToEdit(GGlobal.GDI.NumPaymentAmountToEdit)
                            GGlobal.GDI.NumPaymentAmountToEdit += 1
                        End If
                        On Error GoTo 0

                    Case EInfoCode.EICTax

                        Info.Value = GGlobal.GDI.TaxAmountToEdit

                    Case EInfoCode.EICEuroTicketPrice

                        Info.Value = GGlobal.GDI.PriceEUROToEdit

                    Case EInfoCode.EICContractCusTomerCode

                        Info.Value = GGlobal.GDI.ContractCustomerToEdit.Value

                    Case EInfoCode.EICContractCustomerName

                        returnValue2 = GGlobal.GDI.FindContractCustomer(GGlobal.GDI.TicketToEdit.CompanyCode, GGlobal.GDI.ContractCustomerToEdit, MyContractCustomer)
                        Info.Value = MyContractCustomer.Name.Value

                    Case EInfoCode.EICUnitLabel

                        returnValue2 = GGlobal.GDI.FindUnit(GGlobal.GDI.TicketToEdit.Unit_CompanyCode, GGlobal.GDI.TicketToEdit.Unit_Code, MyUnit)
                        Info.Value = MyUnit.Label.Value

                    Case EInfoCode.EICStartSeasonDate

                        Info.Value = GGlobal.GDI.GDConfig.StartDate.Value

                    Case EInfoCode.EICEndSeasonDate

                        Info.Value = GGlobal.GDI.GDConfig.EndDate.DateFormatString

                    Case EInfoCode.EICProductTypeLabel

                        returnValue2 = GGlobal.GDI.FindProductType(GGlobal.GDI.TicketToEdit.ProductType_CompanyCode, GGlobal.GDI.TicketToEdit.ProductType_Code, MyProductType)
                        Info.Value = MyProductType.Label.Value

                    ' Has no value here. The field type set below is EFDDTE, and the date pattern
                    ' itself becomes Info.
                    Case EInfoCode.EICPrintingDate

                    Case EInfoCode.EICCurPaymentAmount

                        ' Uses the same index as EICPaymentAmount and checks it against
                        ' PaymentAmountsToEdit, but reads PaymentCurrencyAmountsToEdit. Fields of
                        ' both codes together advance one shared position.
                        On Error Resume Next
                        If (GGlobal.GDI.NumPaymentAmountToEdit > GGlobal.GDI.PaymentAmountsToEdit.Count) Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.PaymentCurrencyAmountsToEdit(GGlobal.GDI.NumPaymentAmountToEdit)
                            GGlobal.GDI.NumPaymentAmountToEdit += 1
                        End If
                        On Error GoTo 0

                    Case EInfoCode.EICPriceGroupCode

                        Info.Value = GGlobal.GDI.PriceGroupToEdit.Value

                    Case EInfoCode.EICPriceGroupLabel

                        returnValue2 = GGlobal.GDI.FindPriceGroup(GGlobal.GDI.TicketToEdit.CompanyCode, GGlobal.GDI.PriceGroupToEdit, MyPriceGroup)
                        Info.Value = MyPriceGroup.Label.Value


                    Case EInfoCode.EICNumControlTicket

                        Info.Value = GGlobal.GDI.NumControlTicketToEdit

                    Case EInfoCode.EICVoucher

                        Info.Value = GGlobal.GDI.VoucherToEdit.Value

                    Case EInfoCode.EICTicketWithTVA

                        On Error Resume Next
                        If (GGlobal.GDI.NumTicketWithTVAToEdit > GGlobal.GDI.TicketWithTVAsToEdit.Count) Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.TicketWithTVAsToEdit(GGlobal.GDI.NumTicketWithTVAToEdit)
                            GGlobal.GDI.NumTicketWithTVAToEdit += 1
                        End If
                        On Error GoTo 0

                    Case EInfoCode.EICQuantityWithTVA

                        On Error Resume Next
                        If (GGlobal.GDI.NumQuantityWithTVAToEdit > GGlobal.GDI.QuantityWithTVAsToEdit.Count) Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.QuantityWithTVAsToEdit(GGlobal.GDI.NumQuantityWithTVAToEdit)
                            GGlobal.GDI.NumQuantityWithTVAToEdit += 1
                        End If
                        On Error GoTo 0

                    Case EInfoCode.EICAmountWithTVA

                        On Error Resume Next
                        If (GGlobal.GDI.NumAmountWithTVAToEdit > GGlobal.GDI.AmountWithTVAsToEdit.Count) Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.AmountWithTVAsToEdit(GGlobal.GDI.NumAmountWithTVAToEdit)
                            GGlobal.GDI.NumAmountWithTVAToEdit += 1
                        End If
                        On Error GoTo 0

                    Case EInfoCode.EICAmountEUROWithTVA

                        On Error Resume Next
                        If (GGlobal.GDI.NumAmountEUROWithTVAToEdit > GGlobal.GDI.AmountEUROWithTVAsToEdit.Count) Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.AmountEUROWithTVAsToEdit(GGlobal.GDI.NumAmountEUROWithTVAToEdit)
                            GGlobal.GDI.NumAmountEUROWithTVAToEdit += 1
                        End If
                        On Error GoTo 0

                    Case EInfoCode.EICTicketWithoutTVA

                        On Error Resume Next
                        If (GGlobal.GDI.NumTicketWithoutTVAToEdit > GGlobal.GDI.TicketWithoutTVAsToEdit.Count) Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.TicketWithoutTVAsToEdit(GGlobal.GDI.NumTicketWithoutTVAToEdit)
                            GGlobal.GDI.NumTicketWithoutTVAToEdit += 1
                        End If
                        On Error GoTo 0

                    Case EInfoCode.EICQuantityWithoutTVA

                        On Error Resume Next
                        If (GGlobal.GDI.NumQuantityWithoutTVAToEdit > GGlobal.GDI.QuantityWithoutTVAsToEdit.Count) Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.QuantityWithoutTVAsToEdit(GGlobal.GDI.NumQuantityWithoutTVAToEdit)
                            GGlobal.GDI.NumQuantityWithoutTVAToEdit += 1
                        End If
                        On Error GoTo 0

                    Case EInfoCode.EICAmountWithoutTVA

                        On Error Resume Next
                        If (GGlobal.GDI.NumAmountWithoutTVAToEdit > GGlobal.GDI.AmountWithoutTVAsToEdit.Count) Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.AmountWithoutTVAsToEdit(GGlobal.GDI.NumAmountWithoutTVAToEdit)
                            GGlobal.GDI.NumAmountWithoutTVAToEdit += 1
                        End If
                        On Error GoTo 0

                    Case EInfoCode.EICAmountEUROWithoutTVA

                        On Error Resume Next
                        If (GGlobal.GDI.NumAmountEUROWithoutTVAToEdit > GGlobal.GDI.AmountEUROWithoutTVAsToEdit.Count) Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.AmountEUROWithoutTVAsToEdit(GGlobal.GDI.NumAmountEUROWithoutTVAToEdit)
                            GGlobal.GDI.NumAmountEUROWithoutTVAToEdit += 1
                        End If
                        On Error GoTo 0


                    Case EInfoCode.EICTaxRate

                        On Error Resume Next
                        If (GGlobal.GDI.NumTaxRateToEdit > GGlobal.GDI.TaxRatesToEdit.Count) Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.TaxRatesToEdit(GGlobal.GDI.NumTaxRateToEdit)
                            GGlobal.GDI.NumTaxRateToEdit += 1
                        End If
                        On Error GoTo 0

                    Case EInfoCode.EICSubTotalTaxAmount

                        On Error Resume Next
                        If (GGlobal.GDI.NumSubTotalTaxAmountToEdit > GGlobal.GDI.SubTotalTaxAmountsToEdit.Count) Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.SubTotalTaxAmountsToEdit(GGlobal.GDI.NumSubTotalTaxAmountToEdit)
                            GGlobal.GDI.NumSubTotalTaxAmountToEdit += 1
                        End If
                        On Error GoTo 0

                    Case EInfoCode.EICSubTotalTaxAmountEURO

                        On Error Resume Next
                        If (GGlobal.GDI.NumSubTotalTaxAmountEUROToEdit > GGlobal.GDI.SubTotalTaxAmountEUROsToEdit.Count) Then
                            Info.Value = ""
                        Else
                            Info.Value = GGlobal.GDI.SubTotalTaxAmountEUROsToEdit(GGlobal.GDI.NumSubTotalTaxAmountEUROToEdit)
                            GGlobal.GDI.NumSubTotalTaxAmountEUROToEdit += 1
                        End If
                        On Error GoTo 0

                    Case EInfoCode.EICSiretCode

                        returnValue2 = GGlobal.GDI.FindCompany(GGlobal.GDI.CompanyToEdit, MyCompany)
                        Info.Value = MyCompany.ExternRef.Value

                    Case EInfoCode.EICClientCode

                        Info.Value = r.ClientCode.Value

                    Case EInfoCode.EICClientName

                        Info.Value = GGlobal.GDI.ClientNameToEdit.Value

                    Case EInfoCode.EICClientSurname

                        Info.Value = GGlobal.GDI.ClientSurnameToEdit.Value

                    ' TicketInfoType picks the code, followed directly by its MinUnit, or the
                    ' label. An empty code gives an empty value, and any other type gives empty
                    ' too.
                    Case EInfoCode.EICMainTicket

                        Select Case TicketInfoType

                            Case ETicketInfoType.ETITCode
                                If (GGlobal.GDI.MainTicketToEdit.Code.Value <> "") Then
                                    Info.Value = GGlobal.GDI.MainTicketToEdit.Code.Value & GGlobal.GDI.MainTicketToEdit.MinUnit
                                Else
                                    Info.Value = ""
                                End If

                            Case ETicketInfoType.ETITLabel
                                Info.Value = GGlobal.GDI.MainTicketToEdit.Label.Value

                            Case Else
                                Info.Value = ""
                        End Select

                    Case EInfoCode.EICCardGroupLabel

                        Info.Value = GGlobal.GDI.CardGroupLabelToEdit.Value

                    Case EInfoCode.EICLoyaltyContractCode

                        Info.Value = GGlobal.GDI.LoyaltyContractCodeToEdit.Value

                    Case EInfoCode.EICLoyaltyContractLabel

                        Info.Value = GGlobal.GDI.LoyaltyContractLabelToEdit.Value

                    Case EInfoCode.EICLoyaltyCardCreation

                        Info.Value = GGlobal.GDI.LoyaltyCardCreationToEdit.Value

                    Case EInfoCode.EICLoyaltyCardDelivery

                        Info.Value = GGlobal.GDI.LoyaltyCardDeliveryToEdit.Value

                    Case EInfoCode.EICLoyaltyCardExpiration

                        Info.Value = GGlobal.GDI.LoyaltyCardExpirationToEdit.Value

                    Case EInfoCode.EICClientGuaranteeTypeToEdit

                        Info.Value = GGlobal.GDI.ClientGuaranteeTypeToEdit.Value

                    Case EInfoCode.EICClientGuaranteeToEdit

                        Info.Value = GGlobal.GDI.ClientGuaranteeToEdit.Value

                    ' The raw list code is printed unless TicketInfoType asks for the label and
                    ' the "CTYPE" info list has a matching item.
                    Case EInfoCode.EICClientTypeListToEdit

                        Info.Value = GGlobal.GDI.ClientTypeListToEdit.Value

                        If (TicketInfoType = ETicketInfoType.ETITLabel) Then

                            InfoListItem = New GInfoListItem
                            If (GGlobal.GDI.FindInfoListItem(GGlobal.GDI.CompanyCode, New GBasic.GBString("CTYPE"), GGlobal.GDI.ClientTypeListToEdit, InfoListItem)) Then
                                Info.Value = InfoListItem.Label.Value
                            End If

                        End If

                    Case EInfoCode.EICNumMainControlTicket

                        ' Zero or negative numbers leave the field empty.
                        If GGlobal.GDI.NumMainControlTicketToEdit > 0 Then
                            Info.Value = GGlobal.GDI.NumMainControlTicketToEdit
                        End If


                    Case EInfoCode.EICTicketTaxRate

                        ' "\%" is a literal percent sign, so the rate is not multiplied by 100;
                        ' for example, 5.5 prints as "5.50 %". The same applies to the discount
                        ' and ticket tax rates.
                        Info.Value = GGlobal.GDI.TaxRate.ToString("0.00 \%")

                    Case EInfoCode.EICProductUnitPriceTaxIncluded
                        Info.Value = GGlobal.GDI.MainCurrency.FormatCurr(GGlobal.GDI.UnitPrice)

                    Case EInfoCode.EICProductUnitPriceTaxAmount
                        Info.Value = GGlobal.GDI.MainCurrency.FormatCurr(GetUnitPriceTaxAmount())

                    Case EInfoCode.EICProductUnitPriceTaxFree
                        ' The tax-free price is the unit price minus the tax already rounded by
                        ' GetUnitPriceTaxAmount.
                        Info.Value = GGlobal.GDI.MainCurrency.FormatCurr(GGlobal.GDI.UnitPrice - GetUnitPriceTaxAmount())

                    Case EInfoCode.EICValidity

                        ' Unit code followed directly by the use count, with no separator.
                        Info.Value = GGlobal.GDI.TicketToEdit.Unit_Code.Value & GGlobal.GDI.UseTicketToEdit.ToString

                    Case EInfoCode.EICValidityLabel

                        ' Label chosen by GValidity.FindBestLabel for the company, unit, use count
                        ' and default language; left empty if none is found.
                        MyLabelView = New GLabelView
                        If GValidity.FindBestLabel(GGlobal.GDI.CompanyCode, GGlobal.GDI.TicketToEdit.Unit_Code, GGlobal.GDI.UseTicketToEdit, GGlobal.GDI.DefaultLanguage, MyLabelView) Then
                            Info.Value = MyLabelView.Label
                        End If

                    Case EInfoCode.EICB2BAddress1

                        ' Each B2B case looks up the contract customer again and stays empty when
                        ' it is not found.
                        If GGlobal.GDI.FindContractCustomer(GGlobal.GDI.TicketToEdit.CompanyCode, GGlobal.GDI.ContractCustomerToEdit, MyContractCustomer) Then _
                         Info.Value = MyContractCustomer.Address1.Value

                    Case EInfoCode.EICB2BAddress2

                        If GGlobal.GDI.FindContractCustomer(GGlobal.GDI.TicketToEdit.CompanyCode, GGlobal.GDI.ContractCustomerToEdit, MyContractCustomer) Then _
                         Info.Value = MyContractCustomer.Address2.Value

                    Case EInfoCode.EICB2BAddress3

                        If GGlobal.GDI.FindContractCustomer(GGlobal.GDI.TicketToEdit.CompanyCode, GGlobal.GDI.ContractCustomerToEdit, MyContractCustomer) Then _
                         Info.Value = MyContractCustomer.Address3.Value

                    Case EInfoCode.EICB2BCity

                        If GGlobal.GDI.FindContractCustomer(GGlobal.GDI.TicketToEdit.CompanyCode, GGlobal.GDI.ContractCustomerToEdit, MyContractCustomer) Then _
                         Info.Value = MyContractCustomer.Town.Value

                    Case EInfoCode.EICB2BZipCode

                        If GGlobal.GDI.FindContractCustomer(GGlobal.GDI.TicketToEdit.CompanyCode, GGlobal.GDI.ContractCustomerToEdit, MyContractCustomer) Then _
                         Info.Value = MyContractCustomer.PostCode.Value

                    Case EInfoCode.EICB2BCountry

                        If GGlobal.GDI.FindContractCustomer(GGlobal.GDI.TicketToEdit.CompanyCode, GGlobal.GDI.ContractCustomerToEdit, MyContractCustomer) Then _
                         Info.Value = MyContractCustomer.Country.Value

                    Case EInfoCode.EICB2CAddress1

                        Info.Value = GGlobal.GDI.ClientAddress1ToEdit.Value

                    Case EInfoCode.EICB2CAddress2

                        Info.Value = GGlobal.GDI.ClientAddress2ToEdit.Value

                    Case EInfoCode.EICB2CAddress3

                        Info.Value = GGlobal.GDI.ClientAddress3ToEdit.Value

                    Case EInfoCode.EICB2CAddress4

                        Info.Value = GGlobal.GDI.ClientAddress4ToEdit.Value

                    Case EInfoCode.EICB2CCity

                        Info.Value = GGlobal.GDI.ClientCityToEdit.Value

                    Case EInfoCode.EICB2CZipCode

                        Info.Value = GGlobal.GDI.ClientZipCodeToEdit.Value

                    Case EInfoCode.EICB2CBirthDate

                        Info.Value = GGlobal.GDI.ClientBirthDateToEdit.Value

                    Case EInfoCode.EICB2CTitle

                        Info.Value = GGlobal.GDI.ClientTitleToEdit.Value

                    Case EInfoCode.EICB2CNationality

                        Info.Value = GGlobal.GDI.ClientNationalityToEdit.Value

                    Case EInfoCode.EICB2CCountry

                        Info.Value = GGlobal.GDI.ClientCountryToEdit.Value

                    Case EInfoCode.EICOrderNumber
                        Info.Value = GGlobal.GDI.OrderNumberToEdit

                    Case EInfoCode.EICDiscountRate

                        ' A zero rate prints nothing instead of "0.00 %".
                        If GGlobal.GDI.DiscountRateToEdit <> 0.0 Then
                            Info.Value = GGlobal.GDI.DiscountRateToEdit.ToString("0.00 \%")
                        End If

                    Case EInfoCode.EICOperationDate

                        Info.Value = GGlobal.GDI.OperationDateToEdit

                    Case EInfoCode.EICAmountWithoutSymbol
                        Info.Value = GGlobal.GDI.MainCurrency.FormatCurrency(GGlobal.GDI.PriceToEdit, False)

                    Case EInfoCode.EICProductUnitPriceWithoutSymbol
                        Info.Value = GGlobal.GDI.MainCurrency.FormatCurrency(GGlobal.GDI.UnitPrice, False)

                    Case Else

                        'No more info to edit
                End Select

            ElseIf (Me.MoreInfo_Code.Value <> "") Then

                Info.Value = ""
                ' Takes the raw value the request carries for this more-info item. Empty if the
                ' request has none.
                myRequestMoreInfo = r.FindMoreInfo(Me.MoreInfo_CompanyCode.Value, Me.MoreInfo_Code.Value)
                If myRequestMoreInfo IsNot Nothing Then
                    Info.Value = myRequestMoreInfo.Value
                    ' In label mode the raw value is used as a key: a show-type item looks it up
                    ' as a show period type, any other item with an info list looks it up in that
                    ' list. The raw value stays if the lookup fails.
                    If TicketInfoType = ETicketInfoType.ETITLabel Then
                        MyMoreInfo = New GMoreInfo
                        If GGlobal.GDI.FindMoreInfo(Me.MoreInfo_CompanyCode, Me.MoreInfo_Code, MyMoreInfo) Then
                            If MyMoreInfo.MIType = EMoreInfoType.EMITShow Then
                                If GGlobal.GDI.FindPeriodType(MyMoreInfo.InfoList_CompanyCode, MyMoreInfo.InfoListCode, ECalendarType.ECATShow, Me.Info, MyPeriodType) Then
                                    Info.Value = MyPeriodType.Label.Value
                                End If
                            ElseIf MyMoreInfo.InfoListCode.Value <> "" Then
                                If GGlobal.GDI.FindInfoListItem(Me.MoreInfo_CompanyCode, MyMoreInfo.InfoListCode, Info, InfoListItem) Then
                                    Info.Value = InfoListItem.Label.Value
                                End If
                            End If
                        End If
                    End If
                End If
            ElseIf (Me.Advert_Code.Value <> "") Then

                Info.Value = ""

                'The advert message i the same one to the questioning date
                GAdvertCommercialLine = New GBasic.GBDate
                ' The advert message is looked up for the start validity date.
                GAdvertCommercialLine.Value = GGlobal.GDI.StartValidityDateToEdit.Value
                GAdvertMessage = New GBasic.GBString
                GAdvertMessage.Value = ""
                returnValue2 = GGlobal.GDI.FindAdvertMessage(Me.Advert_CompanyCode, Me.Advert_Code, GAdvertCommercialLine, GAdvertMessage)
                If returnValue2 Then Info.Value = GAdvertMessage.Value

            ElseIf (Me.Ticket_Code.Value <> "") Then

                ' Keeps the configured text for ETITFixText before Info is cleared.
                Dim saveFixText As String = Me.Info.Value
                Info.Value = ""

                On Error Resume Next
                ' Checks every linked ticket. Each one matching both code and MinUnit overwrites
                ' Info, so the last match wins, and no match leaves the field empty.
                For Each myRequestTicket In GGlobal.GDI.LinkTicketCodesToEdit
                    If Me.Ticket_Code.Value = myRequestTicket.Code AndAlso Me.Ticket_MinUnit.Value = myRequestTicket.MinUnit Then
                        Select Case Me.TicketInfoType
                            Case ETicketInfoType.ETITCode
                                Info.Value = Me.Ticket_Code.Value & myRequestTicket.MinUnit
                            Case ETicketInfoType.ETITLabel
                                Info.Value = myRequestTicket.Label
                            Case ETicketInfoType.ETITProductTypeLabel
                                ' myRequestTicket doesn't have product type
                                returnValue2 = GGlobal.GDI.FindTicketWithoutKey(New GBasic.GBString(myRequestTicket.CompanyCode), New GBasic.GBString(myRequestTicket.Code), myRequestTicket.MinUnit, MyTicket)
                                If returnValue2 Then returnValue2 = GGlobal.GDI.FindProductType(MyTicket.ProductType_CompanyCode, MyTicket.ProductType_Code, MyProductType)
                                If returnValue2 Then Info.Value = MyProductType.Label.Value
                            Case ETicketInfoType.ETITQteCode
                                ' Quantity, a space, then the code; for example, 2 and "X" give "2
                                ' X".
                                Info.Value = myRequestTicket.Quantity.ToString & " " & Me.Ticket_Code.Value
                            Case ETicketInfoType.ETITQteLabel
                                Info.Value = myRequestTicket.Quantity.ToString & " " & myRequestTicket.Label
                            Case ETicketInfoType.ETITQte
                                Info.Value = myRequestTicket.Quantity.ToString
                            Case ETicketInfoType.ETITUnitPrice
                                Info.Value = GGlobal.GDI.MainCurrency.FormatCurr(myRequestTicket.UnitPrice)
                            Case ETicketInfoType.ETITTaxRate
                                Info.Value = myRequestTicket.TaxRate.ToString("0.00 \%")
                            Case ETicketInfoType.ETITUnitTaxAmount
                                ' Extracts the tax contained in a tax-inclusive unit price, with
                                ' the ticket TaxRate, a percentage, turned into a fraction. Example:
                                ' 12 and 20 give 12 * 0.2 / 1.2 = 2; the line below gives 10.
                                Info.Value = GGlobal.GDI.MainCurrency.FormatCurr(myRequestTicket.UnitPrice * (myRequestTicket.TaxRate / 100) / (1.0 + myRequestTicket.TaxRate / 100))
                            Case ETicketInfoType.ETITUnitPriceWoTax
                                ' Same formula as above, but not rounded to currency precision
                                ' before the subtraction, unlike GetUnitPriceTaxAmount.
                                Info.Value = GGlobal.GDI.MainCurrency.FormatCurr(myRequestTicket.UnitPrice - (myRequestTicket.UnitPrice * (myRequestTicket.TaxRate / 100) / (1.0 + myRequestTicket.TaxRate / 100)))
                            Case ETicketInfoType.ETITFixText
                                Info.Value = saveFixText
                            Case Else
                                Info.Value = ""
                        End Select
                    End If
                Next myRequestTicket
                On Error GoTo 0
            End If
        End If

        'Setting the field type
        'Printing date
        If InfoCode = EInfoCode.EICPrintingDate Then

            'Not evaluated
            GGlobal.FType = GDevice.GDeclaration.EFieldType.EFDDTE

            'UPID
        ElseIf InfoCode = EInfoCode.EICUpid Then
            ' EICUpid produces an image field, and the value is passed through as Info.
            GGlobal.FType = GDevice.GDeclaration.EFieldType.EFDIMG
            'Stop validity date
        ElseIf (InfoCode) = EInfoCode.EICStopValidityDate Then

            ' EICStopValidityDate gets the EFDTF3 type that PrepareToEdit looks for when combining
            ' macros.
            GGlobal.FType = GDevice.GDeclaration.EFieldType.EFDTF3

        ElseIf MoreInfo_Code.Value = "CTNUM" Then

            Select Case TicketInfoType
                Case ETicketInfoType.ETITChipId
                    GGlobal.FType = GDevice.GDeclaration.EFieldType.EFDCTU
                Case ETicketInfoType.ETITSerNum
                    GGlobal.FType = GDevice.GDeclaration.EFieldType.EFDCTS
                Case ETicketInfoType.ETITLuhn
                    GGlobal.FType = GDevice.GDeclaration.EFieldType.EFDLUH
                Case ETicketInfoType.ETITChipIdSerNum
                    GGlobal.FType = GDevice.GDeclaration.EFieldType.EFDUCN
                Case Else
                    GGlobal.FType = GDevice.GDeclaration.EFieldType.EFDCTN
            End Select
        Else
            ' Any other field is plain text.
            GGlobal.FType = GDevice.GDeclaration.EFieldType.EFDTXT

        End If

        'caution, there is bug here if switch between a DTE and a DT3
        'because "‚ÅÑÀÖ‚åã‚ÅÑÀÖÀÆÀÖ+‚Ä¶" will be recognized as a number! Thus the format won't be used!
        If (DisplayFormat <> EFieldDisplayFormat.EFDFNone) Then

            ' These are VB6.Format patterns from the compatibility library, not .NET custom format
            ' strings.
            Select Case DisplayFormat
                Case EFieldDisplayFormat.EFDFDay
                    dateSource = "ddd"
                Case EFieldDisplayFormat.EFDFDayMonth
                    dateSource = "dd mmm"
                Case EFieldDisplayFormat.EFDFMonth
                    dateSource = "mmm"
                Case EFieldDisplayFormat.EFDFMonthYear
                    dateSource = "mmm yyyy"
                Case EFieldDisplayFormat.EFDFYear
                    dateSource = "yyyy"
                Case EFieldDisplayFormat.EFDFDayMonthYear
                    dateSource = "ddd d mmm yyyy"
                Case EFieldDisplayFormat.EFDFDateStd
                    dateSource = "dd/mm/yyyy"
                Case EFieldDisplayFormat.EFDFDate
                    dateSource = "dd/mm/yy"
                Case EFieldDisplayFormat.EFDFHourStd
                    dateSource = "hh:mm:ss"
                Case EFieldDisplayFormat.EFDFHour
                    dateSource = "hh:mm:ss AMPM"
                Case EFieldDisplayFormat.EFDFHourMinutes
                    dateSource = "hh:mm"
                Case EFieldDisplayFormat.EFDFMonthShortYear
                    dateSource = "mmm yy"
                Case EFieldDisplayFormat.EFDFShortYear
                    dateSource = "yy"
                Case EFieldDisplayFormat.EFDFFullDate
                    dateSource = "dddd d mmm yyyy"
                Case EFieldDisplayFormat.EFDFFullDay
                    dateSource = "dddd"
                Case EFieldDisplayFormat.EFDFFullMonth
                    dateSource = "mmmm"
                Case EFieldDisplayFormat.EFDFTextDate
                    dateSource = "dd mmm yy"
            End Select

            ' A date field sends the pattern itself as Info in place of a value.
            If (GGlobal.FType = GDevice.GDeclaration.EFieldType.EFDDTE) Then
                Info.Value = dateSource
            ElseIf (DisplayFormat = EFieldDisplayFormat.EFDFISO8601DateTime) Then
                If (IsDate(Info.Value)) Then
                    GAdvertCommercialLine = New GBasic.GBDate
                    GAdvertCommercialLine.Value = CDate(Info.Value)
                    If InfoCode = 23 Then GAdvertCommercialLine.Value = GAdvertCommercialLine.EndOfDay()
                    Info.Value = GAdvertCommercialLine.ConvertToISO8601DateTime

                End If
            ElseIf (DisplayFormat = EFieldDisplayFormat.EFDFISO8601Date) Then
                If (IsDate(Info.Value)) Then
                    GAdvertCommercialLine = New GBasic.GBDate
                    GAdvertCommercialLine.Value = CDate(Info.Value)
                    Info.Value = GAdvertCommercialLine.ConvertToISO8601Date
                End If
            Else
                ' Only text that parses as a date is reformatted with the pattern, and MonthOnFour
                ' then shortens four-letter month abbreviations.
                If (IsDate(Info.Value)) Then
                    sFtype = CDate(Info.Value)
                    Info.Value = VB6.Format(Info.Value, dateSource)
                    Call MonthOnFour(Info)
                End If
            End If
        End If

        ' The substring is skipped for EFDDTE so the date pattern is not cut. For example,
        ' "ABCDEFG" with FirstChar 3 and NumberOfChar 2 gives "CD", and with NumberOfChar 0 gives
        ' "CDEFG". A start past the end gives "".
        If (GGlobal.FType <> GDevice.GDeclaration.EFieldType.EFDDTE) Then
            ' Fixes FirstChar on the object itself, so Mid never receives a start of 0.
            If FirstChar = 0 Then FirstChar = 1
            If (NumberOfChar) Then
                Info.Value = Mid(Info.Value, FirstChar, NumberOfChar)
            Else
                Info.Value = Mid(Info.Value, FirstChar, Len(Info.Value))
            End If
        End If


        'Upper or lower case changes in the displayed text
        Select Case ULCase

            Case EFieldULCase.EFULCUpper
                Info.Value = UCase(Info.Value)

            Case EFieldULCase.EFULCLower
                Info.Value = LCase(Info.Value)

            ' Lowercases everything and then uppercases the first character: "hELLO wORLD" becomes
            ' "Hello world". A single character is simply uppercased.
            Case EFieldULCase.EFULFirstUpper

                If (Len(Info.Value) > 1) Then
                    Info.Value = Info.Value.ToLower
                    Info.Value = UCase$(Left$(Info.Value, 1)) & Mid$(Info.Value, 2)
                Else
                    Info.Value = Info.Value.ToUpper
                End If

            Case EFieldULCase.EFULCNone

        End Select

        If Not returnValue1 Then
            Info.Value = ""
        End If

        ' Copies the resolved value and the layout into the new field. Format receives the
        ' DisplayFormat enum, and XPos, YPos and the frame size are narrowed to Single.
        With mField
            .FieldType = GGlobal.FType
            .AutoIncr = AutoIncr
            .BackColor = BackColor
            .Font = Font.Value
            .Format = DisplayFormat
            .Info = Info.Value
            .Style = Style
            .TextColor = TextColor

            .WritingDirection = WritingDirection
            .Location = New System.Drawing.PointF(XPos, YPos)

            .Frame = New System.Drawing.SizeF(FrameWidth, FrameHeight)
            .FontHeight = YDim
            .FontWidth = XDim

            .Alignment = Alignment
            .LineAlignment = LineAlignment
        End With

        Return mField

    End Function

    ''' <summary>
    ''' Extracts the tax contained in a tax-inclusive unit price, turning the global TaxRate
    ''' percentage into a fraction, then rounds it to the main currency precision. For example, 12
    ''' at 20 gives 12 * 0.2 / 1.2 = 2.
    ''' </summary>
    Private Function GetUnitPriceTaxAmount() As Double

        Dim taxRateDecimal As Double = GGlobal.GDI.TaxRate / 100
        Return GGlobal.GDI.MainCurrency.RoundCurrencyPrecision(GGlobal.GDI.UnitPrice * taxRateDecimal / (1 + taxRateDecimal))

    End Function

    ''' <summary>
    ''' Finds OnFour anywhere in the text, ignoring case. It replaces from there up to the next
    ''' space with Replace_Renamed and keeps the rest from that space on. For example, "x JANV. y"
    ''' gives "x Jan y". With no space after the match, everything from the match on is replaced.
    ''' Only the first match is changed.
    ''' </summary>
    Private Sub MonthOnThree(ByRef Info As GBasic.GBString, ByRef OnFour As String, ByRef Replace_Renamed As String)

        Dim mPos As Short

        ' InStr returns 0 when there is no match, and the If below treats 0 as False.
        mPos = InStr(1, Info.Value, OnFour, CompareMethod.Text)
        If mPos Then
            If Len(Info.Value) >= 4 Then
                Dim theRest As String
                Dim firstSpace As Short

                theRest = Mid(Info.Value, mPos)
                firstSpace = InStr(1, theRest, " ", CompareMethod.Text)

                Info.Value = Left(Info.Value, mPos - 1) & Replace_Renamed
                If firstSpace Then
                    Info.Value = Info.Value & Mid(theRest, firstSpace)
                End If
            Else
                Info.Value = Replace_Renamed
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs each pair in turn on the same Info. The month abbreviations listed are the French ones
    ''' that have four or more letters; other months are left unchanged.
    ''' </summary>
    Private Sub MonthOnFour(ByRef Info As GBasic.GBString)

        Call MonthOnThree(Info, "JANV", "Jan")
        Call MonthOnThree(Info, "FéVR", "Fév")
        Call MonthOnThree(Info, "MARS", "Mar")
        Call MonthOnThree(Info, "JUIN", "Jun")
        Call MonthOnThree(Info, "JUIL", "Jul")
        Call MonthOnThree(Info, "AOûT", "Aoû")
        Call MonthOnThree(Info, "SEPT", "Sep")

    End Sub

#End Region

#Region "Validate"

    ''' <summary>
    ''' Runs only the Mandatory checks; InternalRef is kept.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean

        Update = ValidateUpdate
        If Update Then Update = GGlobal.MPrinting.UpdateTextField(Me, GCommit)

    End Function

    ''' <summary>
    ''' InternalRef is replaced before Mandatory runs, so it changes even when AddNew then fails.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean

        InternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef
        ValidateAddNew = Mandatory

    End Function

    ''' <summary>
    ''' Has no checks, so Delete always reaches MPrinting.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function

    Private Function ValidateUpdate() As Boolean

        ValidateUpdate = Mandatory

    End Function

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Default values for a new field. FirstChar starts at 1 so the substring keeps the whole text,
    ''' and ULCase starts at lower case.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        CompanyCode.Value = ""
        InternalRef = 0

        Label.Value = ""

        XPos = 0
        YPos = 0

        XDim = 0 'font width
        YDim = 0 'font height
        Alignment = StringAlignment.Near
        LineAlignment = StringAlignment.Near

        Info.Value = ""
        InfoType = ETextFieldInfoType.ETFITNone
        InfoCode = EInfoCode.EICNone

        FirstChar = 1
        NumberOfChar = 0

        'Format :
        '''''''''''''''''
        '0 : No format
        '1 : Day
        '2: Mon
        '3: dd mon
        '4: Month
        '5: Mon year
        '6: Year
        '7: dd mon yyyy
        '8: dd/mm/yyyy
        '9: dd/mm/yy
        '10: hh:mm:ss
        '11: hh:mm:ssampm
        '12: hh:mm
        '13: mon yy

        '14: yy
        '15: dd mon yyyy (long date)
        '16: All weak days
        '17: All month
        '18 : dd mon yy

        DisplayFormat = EFieldDisplayFormat.EFDFNone

        BackColor = 0
        TextColor = 0

        WritingDirection = GDevice.GDeclaration.EFieldWritingDirection.EFWDLeftToRight

        Style = 0
        Font.Value = ""
        ULCase = EFieldULCase.EFULCLower

        AutoIncr = 0

        PrintingFormat_Code.Value = ""

        Editable.Value = False

        MoreInfo_Code.Value = ""
        MoreInfo_CompanyCode.Value = ""

        Ticket_CompanyCode.Value = ""

        Ticket_Code.Value = ""


        Ticket_MinUnit.Value = 0
        TicketInfoType = ETicketInfoType.ETITNone

    End Sub

    ''' <summary>
    ''' Every new instance starts from the defaults set in Class_Initialize_Renamed.
    ''' </summary>
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

#End Region

#Region "Errors"

    ''' <summary>
    ''' Error codes sent with MyDomain to GDI.Error.Init. Mandatory uses the CompanyCode, Label and
    ''' PrintingFormat_Code codes.
    ''' </summary>
    Private Enum EError As Integer
        EMandatoryCompanyCode = 0
        EMandatoryInternalRef = 1
        EMandatoryLabel = 2
        EMandatoryPrintingFormat_Code = 3
        EPrepareToEdit = 4
    End Enum

#End Region

End Class

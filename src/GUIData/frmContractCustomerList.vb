' Shows the current company configuration's contract customers in a grid and lets the user filter,
' open, create, copy, delete and print them. The filter combos and the sort column feed MakeReq
' and CountReq, which build the SQL that the grid wrapper MyList runs. RefreshList reloads the
' grid and returns to the remembered row, and UpdateContext then enables the buttons from
' permission, selection and ownership. Filters and sort order live in Shared fields, so a later
' instance of the form reopens with the last filters through LoadFilter. Printing goes through a
' print-choice dialog and Edit, which fills the report object CR1 with titles, formulas,
' parameters and a selection formula built by MakeQueryLimitForReport to match the grid's filter.
Option Strict Off
Option Explicit On

Imports GDataPersonalization.GPersonalization
Imports GBasic.GPColumnCode
Imports GBasic.GGBasic
Imports GUI.GUILanguage
Imports GUI.GDeclaration
Imports System.ComponentModel
Imports GData.GDeclaration
Imports GData.GGData
Imports System.IO
Imports GData

''' <summary>
''' Load builds the combos, the grid and the captions. Every button then acts on the selected grid
''' rows in MyList.SelBookmarks, and Open, New and Copy close this list after handing over to
''' another window.
''' </summary>
Friend Class frmContractCustomerList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Message numbers passed with group 143 to GGlobal.MMessage.FindMessage, mostly for report
    ''' labels in Edit. A member without a value is one more than the one before it, so EPGRAdress
    ''' is 6 and ERLBlockContract is 42; after ERLBedContract = 44 the count goes on, making
    ''' EPGRTown 48 and EPGRPhoneFaxMail 51.
    ''' </summary>
    Private Enum EContractCustomer
        ERTitle = 0
        EREdit = 1
        EPGRNationality = 3
        EPGRActCalendar = 4
        EPGRActivity = 5
        EPGRAdress
        EPGRContractType
        EPGRComment
        EPGRContact
        EPGRVoucher
        EPGREMail
        EPGRFaxNumber
        EPGRPayment
        EPGRPhoneNumber
        EPGRDateOfPayment
        EPGRSiret
        EPGRStatus
        EPGRDateOfPaymentType
        EPGRBillingPeriod
        EPGRDefaultPayment
        EPGRType
        EPGRYes
        EPGRNo
        EPGROrder
        EPGRTAdress
        EPGRTStatus
        EPGRTSale
        EPGRTInvoicing
        EPGRTAdressPayment
        EPGRTCustomerActivity
        EPGRTCompulsory
        EPGRTPriceGroup
        EPGRInvoicing
        EPGRPriceGroup
        EPGRPriceGroupList
        EPGRContractCode
        EPGRPostCode
        EPGRTaxID
        ERLTitle2
        ERLNoContract
        ERLStdContract
        ERLBlockContract
        ERLBedContract = 44
        ERLReservedContract
        ERLCommContract
        ERLRideContract
        EPGRTown
        EPGRCountry
        EGPRValid
        EPGRPhoneFaxMail
    End Enum

    ''' <summary>
    ''' ECTStandard is compared as its text, "1", with the bound contract-type code in
    ''' LoadCmbContract.
    ''' </summary>
    Private Enum EContractType
        ECTNoContract = 0
        ECTStandard = 1
        ECTBlock = 2
        ECTSector = 3
        ECTBedDay = 5
        ECTReserved = 6
        ECTCommission = 7
    End Enum

    ''' <summary>
    ''' Message numbers passed with group 195 to FindMessage for the list report's title, edit line
    ''' and column headings in Edit.
    ''' </summary>
    Private Enum EContractCustomerList
        ERLTitle = 0
        ERLEdit = 1
        ERLCode = 3
        ERLLabel = 4
        ERLContractType = 5
        ERLContractCode = 6
    End Enum

#Region "Private members for datagrid"

    ''' <summary>
    ''' Bound to this form in Load so that it can center the window.
    ''' </summary>
    Private MyForm As New GUI.GForm

    ''' <summary>
    ''' MyList holds the grid query in Req, the selected rows in SelBookmarks and the row count in
    ''' RowCount. InitGrid points TL at the same grid control, so TL and MyList always show the same
    ''' rows.
    ''' </summary>
    Private MyList As New GUI.GTDBGrid
    Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    ''' <summary>
    ''' Filled by LoadMessage and shown after the row count in the status bar by RefreshList, so
    ''' LoadMessage has to run before the first RefreshList.
    ''' </summary>
    Private StatusMessage As String

    'COLUMN CONSTANTS 
    Private Const CCODE As Short = 0
    ''' <summary>
    ''' These are the column indexes in TL and also the values that colOrder takes. HeadClick stores
    ''' the clicked e.ColIndex directly, so the constants must match the column order that InitGrid
    ''' binds.
    ''' </summary>
    Private Const CCOMPANY As Short = 1
    Private Const CLABEL As Short = 2
    Private Const CTYPE_Renamed As Short = 3


    'Used for list printing
    Private CR1 As New GUI.GReportDoc

    ''' <summary>
    ''' Stays False until Load has built the grid and TL is set. UpdateContext and the Activated
    ''' handler do nothing before then.
    ''' </summary>
    Private formLoaded As Boolean
    ''' <summary>
    ''' Message numbers for group 68, used for captions, the window title, the status text and the
    ''' invoiced-customer warning. Implicit members count on from the one before, so EStatus is 3,
    ''' ElblContract 5, ELCustomer 11 and ELCType 12.
    ''' </summary>
    Private Enum ELabel
        EColCode = 0
        EColLabel = 1
        ETitle = 2
        EStatus
        ElblCustomerType
        ElblContract
        ELFrame = 10
        ELCustomer
        ELCType
        EColContractType = 14
        EValid = 15
        ErrB2BInvoiced = 16
    End Enum
#End Region


    ''' <summary>
    ''' Filter state shared by every instance of this form. MakeQueryLimit writes it each time a
    ''' query is built, and LoadFilter reads it back on load. Codes are kept together with their
    ''' company suffix, so a combo item is found again even when two companies use the same code.
    ''' </summary>
    Private Shared vCode As String = ""
    Shared vCompanyCode As String = ""
    Shared vCustomerType As String = ""
    Shared vCustomerTypeCompanyCode As String = ""
    Shared vContractType As String = ""
    Shared vContractCode As String = ""
    Shared vContractCompanyCode As String = ""
    ''' <summary>
    ''' The sort column index and direction, also Shared. HeadClick changes them, and both
    ''' MakeQueryOrderBy and MakeQueryOrderByForReport read them.
    ''' </summary>
    Shared colOrder As Short = 0
    Shared descOrder As Boolean = False
    Shared vValid As String = String.Empty

    ''' <summary>
    ''' VB's And and Or do not short-circuit, so OwnContractCustomer and IsOpen run on every call
    ''' and each one loops over the selection. And binds tighter than Or, so Open is enabled for a
    ''' single selected row of any company, or for several rows when all of them belong to the
    ''' current company.
    ''' </summary>
    Private Sub UpdateContext()
        If formLoaded Then
            Dim allowUpdate As Boolean
            allowUpdate = GGlobal.UI.Cashier.Allow("SGDContractCustomerUpd")
            ' Delete needs the update permission, at least one visible row, no selected customer
            ' already open in a window, and every selected customer owned by the current company.
            cmdDelete.Enabled = allowUpdate And TL.VisibleRows > 0 And IsOpen() Is Nothing And OwnContractCustomer()
            cmdOpen.Enabled = TL.VisibleRows > 0 And (MyList.SelBookmarks.Count > 1 And OwnContractCustomer() Or MyList.SelBookmarks.Count = 1)
            cmdPrint.Enabled = TL.VisibleRows > 0
            cmdNew.Enabled = allowUpdate
        End If
    End Sub

    ''' <summary>
    ''' Returns False at the first selected row whose customer cannot be found or whose CompanyCode
    ''' differs from the current company's code. With nothing selected the loop does not run and the
    ''' result is True.
    ''' </summary>
    Private Function OwnContractCustomer() As Boolean
        Dim contract As New GData.GContractCustomer
        Dim sCode, sCompany As New GBasic.GBString

        For Each Bm In MyList.SelBookmarks
            sCode.Value = TL.Columns(CCODE).CellText(Bm)
            sCompany.Value = TL.Columns(CCOMPANY).CellText(Bm)
            If GDataGDGlobal_definst.GD.FindContractCustomer(sCompany, sCode, contract) Then
                If GGlobal.UI.Company.Code.Value <> contract.CompanyCode.Value Then
                    Return False
                End If
            Else
                Return False
            End If

        Next
        Return True
    End Function

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each selected row is looked up with the current company's code and the row's code, not with
    ''' the row's company column.
    ''' </summary>
    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim contract As New GData.GContractCustomer
        Dim Ok As Boolean
        Dim name As New GBasic.GBString
        Dim myErrorMessage As New GUI.GErrorMessage
        Dim mymessagebox As New GUI.GMessageBox

        Ok = True
        ' Nothing is deleted unless the user confirms. LoadCombo at the end runs whether or not
        ' the user confirmed.
        If GUI.GMessageBox.Display(ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then

            Me.Cursor = Cursors.WaitCursor
            For Each itm In MyList.SelBookmarks
                name.Value = TL.Columns(CCODE).CellText(itm)
                Ok = GDataGDGlobal_definst.GD.FindContractCustomer(GGlobal.UI.Company.Code, name, contract)
                ' A customer with invoices is reported by name and left in place, and the loop
                ' moves on to the next row.
                If GInvoicingGIGlobal_definst.GI.ExistInvoicesForInventory(contract) Then

                    Dim txt1 As String
                    Dim txt2 As GBasic.GBString
                    txt1 = GGlobal.MMessage.FindMessage(68, ELabel.ErrB2BInvoiced)
                    txt2 = contract.Name
                    GUI.GMessageBox.Exclamation(txt1, txt2.Value)
                Else
                    ' A row that is not found, or a delete that fails, stops the loop. Rows
                    ' deleted before it stay deleted, and the error in GD.Error is shown once
                    ' after the loop.
                    If Ok Then
                        Ok = contract.Delete(True)
                    End If
                    If Not Ok Then
                        Exit For
                    End If
                End If
            Next
            If Not Ok Then
                GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error)
            End If

            ' Stores the current bookmark under key 68 so that RefreshList tries to come back to
            ' this position. If that row was deleted, RefreshList's error branch moves to the
            ' previous row.
            GGlobal.ChangeCurRows(68, TL.Bookmark)
            RefreshList()
            UpdateContext()
            Me.Cursor = Cursors.Default

        End If
        ' Rebuilds the code filter combo so that deleted codes drop out of it.
        LoadCombo()
    End Sub

    ''' <summary>
    ''' The new form is not shown here. It is passed on through GGlobal.FormToShow with ShowAction
    ''' set to EShowNew, and then this list closes.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        Dim f As New frmNewContractCustomer
        f.Copy = False
        GGlobal.FormToShow = f
        GGlobal.ShowAction = GGlobal.EShowAction.EShowNew
        Me.Close()
    End Sub

    ''' <summary>
    ''' The copy source is the current row, read through Columns(...).Text, not the whole selection.
    ''' Its code and company identify the customer to copy.
    ''' </summary>
    Private Sub cmdNewCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewCopy.Click
        Dim f As New frmNewContractCustomer
        f.Copy = True
        f.ContractCustomerCode.Value = TL.Columns(CCODE).Text
        f.ContractCustomerCompanyCode.Value = TL.Columns(CCOMPANY).Text
        GGlobal.FormToShow = f
        GGlobal.ShowAction = GGlobal.EShowAction.EShowNew
        Me.Close()

    End Sub

    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Me.Cursor = Cursors.WaitCursor
        Dim name, company As New GBasic.GBString
        ' IsOpen returns the window that already shows the first matching selected row. That
        ' window is restored and focused, this list closes, and no other rows are opened.
        Dim f As Form = CType(IsOpen(), Form)
        If Not f Is Nothing Then
            f.WindowState = FormWindowState.Normal
            f.Focus()
            Me.Close()
        Else
            If MyList.SelBookmarks.Count > 0 Then
                Dim newf As New mdiContractCustomer
                ' All selected rows go into one window. Rows whose customer cannot be found are
                ' skipped silently, and newf is shown only when one was found.
                For Each itm In MyList.SelBookmarks
                    Dim contract As New GData.GContractCustomer
                    name.Value = TL.Columns(CCODE).CellText(itm)
                    company.Value = TL.Columns(CCOMPANY).CellText(itm)
                    If GDataGDGlobal_definst.GD.FindContractCustomer(company, name, contract) Then
                        newf.Contracts.Add(contract, name.Value)
                    End If
                Next
                If newf.Contracts.Count > 0 Then
                    newf.Show()
                    Me.Close()
                End If
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The dialog's Text_Renamed chooses the report: 0 is the filtered list, 1 prints one sheet per
    ''' selected customer, 2 prints the price group ticket for the current row. Each choice reads
    ''' its report path from the ContractCustomerList section of the config, with a default. Any
    ''' other value leaves found False, and nothing is printed.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        Dim path As String = Nothing
        Dim itm As Object
        Dim myForm2 As New frmPrintList
        Dim found As Boolean
        Dim nbrItem As Short = 0
        myForm2.BButtons = True

        GDeclaration.PrintList = GDeclaration.EPrintReport.EPRContractCustomerList
        ' The choice and the destination are read from myForm2 after the dialog closes.
        myForm2.ShowDialog()
        myForm2.Dispose()
        Select Case myForm2.Text_Renamed
            Case 0
                found = GGlobal.Config.ReadString("ContractCustomerList", "ReportList", "DesignReport\ContractCustomerList.rpt", path)
            Case 1
                found = GGlobal.Config.ReadString("ContractCustomerList", "Report", "DesignReport\ContractCustomer.rpt", path)
            Case 2
                found = GGlobal.Config.ReadString("ContractCustomerList", "ReportPriceGroupTicket", "DesignReport\CustomerPriceGroupTicket.rpt", path)
        End Select

        If found Then
            Me.Cursor = Cursors.WaitCursor
            CR1.Reset()
            CR1.WindowState = 2
            CR1.Destination = myForm2.destination
            ' The relative path from the config is joined under GBasicGBGlobal_definst.GB.G7Path,
            ' and the connection string reuses the data DSN and the user's credentials.
            CR1.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & path
            CR1.Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";UID=" & GBasicGBGlobal_definst.GB.UserName & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
            ' At most 20 rows are printed. For choice 0 the loop stops after the first row,
            ' because the list report takes its rows from the selection formula. For example, with
            ' 30 rows selected, choice 1 prints the first 20 customers and choice 0 prints one
            ' list.
            If myForm2.Text_Renamed <> 2 Then
                For Each itm In MyList.SelBookmarks
                    If nbrItem >= 20 Then
                        Exit For
                    End If
                    Edit(myForm2.Text_Renamed, itm)
                    nbrItem = nbrItem + 1
                    If myForm2.Text_Renamed = 0 Then
                        Exit For
                    End If
                Next
            Else
                ' Choice 2 ignores the selection. Edit reads the current row instead, so an empty
                ' string stands in for the bookmark.
                Edit(myForm2.Text_Renamed, "")
            End If

            Me.Cursor = Cursors.Default

        End If


    End Sub

    ''' <summary>
    ''' report holds the dialog choice, which Select Case compares with 0, 1 and 2. itm is a grid
    ''' bookmark for choices 0 and 1. Each call writes the same formula and parameter indexes on
    ''' CR1, so when several customers print in a row, each run carries only the current row's
    ''' values.
    ''' </summary>
    Private Sub Edit(ByRef report As String, ByRef itm As Object)
        Dim selFormule As String
        Dim name As New GBasic.GBString
        Dim company As New GBasic.GBString
        Dim contract As GData.GContractCustomer
        Dim titre1 As String

        Select Case report
            Case 0
                titre1 = GGlobal.MMessage.FindMessage(195, EContractCustomerList.ERLTitle)
                ' The list title gets the selection-criteria suffix when any of the five filters
                ' is set.
                If Me.GComboList.SelectedIndex <> -1 _
                    OrElse Me.GcmbCustomerType.SelectedIndex <> -1 _
                    OrElse Me.GEcboCType.BoundText <> "" _
                    OrElse Me.cmbValid.BoundText <> "" _
                    OrElse cmbContract.SelectedIndex <> -1 Then
                    titre1 = titre1 & " " & GBasicGBGlobal_definst.GB.VBtoCR(GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUSelectionCriteria)))
                End If
                CR1.WindowTitle = titre1
                CR1.ReportTitle = titre1
                ' The Boolean is passed as its text, True or False, inside the parameter string.
                CR1.ParameterFields(0) = "PIsOtherConfigSuppliers;" + GGlobal.UI.Company.IsOtherConfigSuppliers.ToString() + ";TRUE"
                ' Uses the same filters as the grid, so the printed list matches what the user
                ' sees.
                CR1.SelectionFormula = MakeQueryLimitForReport()
                ' Sort fields are filled from index 0: first the chosen column, then Code as a
                ' tiebreak when the chosen column is not Code.
                Dim i As Short = 0
                For Each txt As String In MakeQueryOrderByForReport()
                    CR1.SortFields(i) = txt
                    i = i + 1
                Next txt
                CR1.Formulas(0) = "FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(195, EContractCustomerList.ERLEdit)) & " " & Now & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
                CR1.Formulas(1) = "FPFCopyRight='" & GBasicGBGlobal_definst.GB.VBtoCR(GGPLApplication_definst.GetCopyright()) & "'"
                CR1.Formulas(2) = "FRHCode='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(195, EContractCustomerList.ERLCode)) & "'"
                CR1.Formulas(3) = "FRHLabel='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(195, EContractCustomerList.ERLLabel)) & "'"
                CR1.Formulas(4) = "FRHContractType='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(195, EContractCustomerList.ERLContractType)) & "'"
                CR1.Formulas(5) = "FRHContractCode='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(195, EContractCustomerList.ERLContractCode)) & "'"
                CR1.Formulas(6) = "FRHPostCode='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRPostCode)) & "'"
                CR1.Formulas(7) = "FRHAdresse='" & GBasicGBGlobal_definst.GB.VBtoCR(GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRAdress))) & "'"
                CR1.Formulas(8) = "FRHTown='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRTown)) & "'"
                CR1.Formulas(9) = "FRHCountry='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRCountry)) & "'"
                CR1.Formulas(10) = "FRHTel='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRPhoneFaxMail)) & "'"
                CR1.Formulas(11) = "NoContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLNoContract)) & "'"
                CR1.Formulas(12) = "StdContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLStdContract)) & "'"
                CR1.Formulas(13) = "BlockContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLBlockContract)) & "'"
                CR1.Formulas(15) = "BedContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLBedContract)) & "'"
                CR1.Formulas(16) = "ReservedContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLReservedContract)) & "'"
                CR1.Formulas(17) = "CommContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLCommContract)) & "'"
                CR1.Formulas(18) = "RideContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLRideContract)) & "'"
                ' The header shows the company name followed by its code in brackets.
                CR1.Formulas(19) = "FRHCompany='" & GGlobal.UI.Company.Name.VBtoCR & " (" & GGlobal.UI.Company.Code.VBtoCR & ")'"
            Case 1
                Dim ContractCode As String
                If GGlobal.UI.Company.IsOtherConfigSuppliers Then
                    ' The title comes from the row passed in itm. With other-config suppliers it also
                    ' shows the company code, for example "C01 - 002  Label".
                    ContractCode = Trim(TL.Columns(CCODE).CellText(itm)) & " - " & Trim(TL.Columns(CCOMPANY).CellText(itm)) & "  " & Trim(TL.Columns(CLABEL).CellText(itm))
                Else
                    ContractCode = Trim(TL.Columns(CCODE).CellText(itm)) & "  " & Trim(TL.Columns(CLABEL).CellText(itm))

                End If
                ' The window title and the report title are the ERTitle message followed by the
                ' code and label text built above.
                CR1.WindowTitle = GGlobal.MMessage.FindMessage(143, EContractCustomer.ERTitle) & "  " & ContractCode
                CR1.ReportTitle = CR1.WindowTitle
                CR1.Formulas(0) = "FDTStatus='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRTStatus)) & "'"
                CR1.Formulas(1) = "FDStatus='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRStatus)) & "'"
                CR1.Formulas(2) = "FDActivity='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRActivity)) & "'"
                CR1.Formulas(3) = "FDSiret='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRSiret)) & "'"
                CR1.Formulas(4) = "FDType='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRType)) & "'"
                CR1.Formulas(5) = "FDComment='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRComment)) & "'"
                CR1.Formulas(6) = "FDNationality='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRNationality)) & "'"
                CR1.Formulas(7) = "FDLabelContractType='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRContractType)) & "'"
                CR1.Formulas(8) = "FDContractCode='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRContractCode)) & "'"
                CR1.Formulas(9) = "FDTAdress='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRTAdress)) & "'"
                CR1.Formulas(10) = "FDContact='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRContact)) & "'"
                CR1.Formulas(11) = "FDAdress='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRAdress)) & "'"
                CR1.Formulas(12) = "FDPhoneNumber='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRPhoneNumber)) & "'"
                CR1.Formulas(13) = "FDFaxNumber='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRFaxNumber)) & "'"
                CR1.Formulas(14) = "FDEMail='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGREMail)) & "'"
                CR1.Formulas(15) = "FDTSale='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRTSale)) & "'"
                CR1.Formulas(16) = "FDTCompulsory='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRTCompulsory)) & "'"
                CR1.Formulas(17) = "FDVoucher='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRVoucher)) & "'"
                CR1.Formulas(18) = "FDOrderEntry='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGROrder)) & "'"
                CR1.Formulas(19) = "FDPayment='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRPayment)) & "'"
                CR1.Formulas(20) = "FDTCustomerActivity='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRTCustomerActivity)) & "'"
                CR1.Formulas(21) = "FDActCalendar='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRActCalendar)) & "'"
                CR1.Formulas(22) = "FDTInvoicing='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRTInvoicing)) & "'"
                CR1.Formulas(23) = "FDDateOfPayment='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRDateOfPayment)) & "'"
                CR1.Formulas(24) = "FDDateOfPaymentType='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRDateOfPaymentType)) & "'"
                CR1.Formulas(25) = "FDBillingPeriod='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRBillingPeriod)) & "'"
                CR1.Formulas(26) = "FDDefaultPayment='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRDefaultPayment)) & "'"
                CR1.Formulas(27) = "FDTPriceGroup='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRTPriceGroup)) & "'"
                CR1.Formulas(28) = "FDInvoicing='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRInvoicing)) & "'"
                CR1.Formulas(29) = "FDPriceGroup='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRPriceGroup)) & "'"
                CR1.Formulas(30) = "FDPriceGroupList='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRPriceGroupList)) & "'"
                CR1.Formulas(31) = "Yes='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRYes)) & "'"
                CR1.Formulas(32) = "No='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRNo)) & "'"
                CR1.Formulas(33) = "FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EREdit)) & " " & Now & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
                CR1.Formulas(34) = "FPFCopyRight='" & GBasicGBGlobal_definst.GB.VBtoCR(GGPLApplication_definst.GetCopyright()) & "'"
                CR1.Formulas(35) = "FDTAdressPayment='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRTAdressPayment)) & "'"
                CR1.Formulas(36) = "FDTaxID='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EPGRTaxID)) & "'"
                CR1.Formulas(37) = "NoContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLNoContract)) & "'"
                CR1.Formulas(38) = "StdContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLStdContract)) & "'"
                CR1.Formulas(39) = "BlockContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLBlockContract)) & "'"
                CR1.Formulas(41) = "BedContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLBedContract)) & "'"
                CR1.Formulas(42) = "ReservedContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLReservedContract)) & "'"
                CR1.Formulas(43) = "CommContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLCommContract)) & "'"
                CR1.Formulas(44) = "RideContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLRideContract)) & "'"
                CR1.Formulas(45) = "FHRCompany='" & GGlobal.UI.Company.Name.VBtoCR & " (" & GGlobal.UI.Company.Code.VBtoCR & ")'"
                CR1.Formulas(46) = "FDValid='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.EGPRValid)) & "'"
                ' Parameters 0 and 6 fix the company and the customer code of row itm. Parameters
                ' 1 to 5 pass the codes of the system info lists for customer type, nationality,
                ' date of payment, date of payment type and billing period.
                CR1.ParameterFields(0) = "PCompanyCode;" & Trim(TL.Columns(CCOMPANY).CellText(itm)) & ";TRUE"
                CR1.ParameterFields(1) = "PInfoListCC;" & GDataGDGlobal_definst.GD.GetSystemInfoList(EInfoListType.ESysContractCustomerType).Code & ";TRUE"
                CR1.ParameterFields(2) = "PInfoListNat;" & GDataGDGlobal_definst.GD.GetSystemInfoList(EInfoListType.ESysNationality).Code & ";TRUE"
                CR1.ParameterFields(3) = "PInfoListDatePay;" & GDataGDGlobal_definst.GD.GetSystemInfoList(EInfoListType.ESysDateOfPayment).Code & ";TRUE"
                CR1.ParameterFields(4) = "PInfoListDatePayTyp;" & GDataGDGlobal_definst.GD.GetSystemInfoList(EInfoListType.ESysDateOfPaymentType).Code & ";TRUE"
                CR1.ParameterFields(5) = "PInfoListBillPeriod;" & GDataGDGlobal_definst.GD.GetSystemInfoList(EInfoListType.ESysBillingPeriod).Code & ";TRUE"
                CR1.ParameterFields(6) = "PContractCustomerCode;" & Trim(TL.Columns(CCODE).CellText(itm)) & ";TRUE"
                CR1.ParameterFields(7) = "PIsOtherConfigSuppliers;" + GGlobal.UI.Company.IsOtherConfigSuppliers.ToString() + ";TRUE"
                ' Single quotes are doubled inside the formula. For example, company C01 and code
                ' O'K give {ContractCustomer.CompanyCode} = 'C01' AND {ContractCustomer.Code} =
                ' 'O''K'.
                selFormule = " {ContractCustomer.CompanyCode} = '" & Replace(Trim(TL.Columns(CCOMPANY).CellText(itm)), "'", "''")
                selFormule = selFormule & "' AND {ContractCustomer.Code} = '" & Replace(Trim(TL.Columns(CCODE).CellText(itm)), "'", "''") & "'"


                CR1.SelectionFormula = selFormule
            Case 2
                Dim ContractCode As String
                ' Case 2 reads the current row through Columns(...).Value instead of through a
                ' bookmark.
                If GGlobal.UI.Company.IsOtherConfigSuppliers Then
                    ContractCode = Trim(CType(TL.Columns(CCODE).Value, String)) & " - " & Trim(CType(TL.Columns(CCOMPANY).Value, String)) & "  " & Trim(CType(TL.Columns(CLABEL).Value, String))
                Else
                    ContractCode = Trim(CType(TL.Columns(CCODE).Value, String)) & "  " & Trim(CType(TL.Columns(CLABEL).Value, String))

                End If
                CR1.WindowTitle = GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLTitle2) & "  " & ContractCode
                CR1.ReportTitle = CR1.WindowTitle
                CR1.ParameterFields(0) = "PIsOtherConfigSuppliers;" + GGlobal.UI.Company.IsOtherConfigSuppliers.ToString() + ";TRUE"
                ' FindMessage(195, 1) is the same message as EContractCustomerList.ERLEdit, which
                ' case 0 uses for this line.
                CR1.Formulas(0) = "FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(195, 1)) & " " & Now & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
                CR1.Formulas(1) = "FPFCopyRight='" & GBasicGBGlobal_definst.GB.VBtoCR(GGPLApplication_definst.GetCopyright()) & "'"
                CR1.Formulas(2) = "NoContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLNoContract)) & "'"
                CR1.Formulas(3) = "StdContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLStdContract)) & "'"
                CR1.Formulas(4) = "BlockContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLBlockContract)) & "'"
                CR1.Formulas(6) = "BedContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLBedContract)) & "'"
                CR1.Formulas(7) = "ReservedContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLReservedContract)) & "'"
                CR1.Formulas(8) = "CommContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLCommContract)) & "'"
                CR1.Formulas(9) = "RideContract='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(143, EContractCustomer.ERLRideContract)) & "'"
                CR1.Formulas(10) = "FRHCompany='" & GGlobal.UI.Company.Name.VBtoCR & " (" & GGlobal.UI.Company.Code.VBtoCR & ")'"
                contract = New GData.GContractCustomer

                name.Value = TL.Columns(CCODE).Text
                company.Value = TL.Columns(CCOMPANY).Text

                ' The grid's filter formula is narrowed to this one customer by the CompanyCode
                ' and Code of the contract filled in by FindContractCustomer.
                GDataGDGlobal_definst.GD.FindContractCustomer(company, name, contract)
                selFormule = MakeQueryLimitForReport()
                selFormule = selFormule & " AND {ContractCustomer.CompanyCode}" & contract.CompanyCode.VBtoSQLEgal
                selFormule = selFormule & " AND {ContractCustomer.Code}" & contract.Code.VBtoSQLEgal
                CR1.SelectionFormula = selFormule

                Dim i As Short = 0
                For Each txt As String In MakeQueryOrderByForReport()
                    CR1.SortFields(i) = txt
                    i = i + 1
                Next txt
        End Select
        ' Runs for every choice: mail data is set with a PDF path under GB.GPath, and Action is
        ' set last, once every title, formula, parameter and selection is in place.
        GGlobal.UI.InitialiseMailDataForReport(CR1, GBasicGBGlobal_definst.GB.GPath & "\ContractCustomerList.pdf")
        CR1.Action = 1
    End Sub

    ''' <summary>
    ''' Empties all five filters, then runs the list. Because MakeQueryLimit saves the now-empty
    ''' filters into the Shared fields, the next opening of the form also starts unfiltered.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click

        GComboList.Text = ""
        GEcboCType.BoundText = ""
        GcmbCustomerType.Text = ""
        Me.cmbContract.Text = ""
        Me.cmbValid.BoundText = ""

        Me.cmdList_Click(cmdList, New System.EventArgs())

    End Sub

    Private Sub cmdList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdList.Click

        ' Clearing the row stored under key 68 makes RefreshList start at the first row of the new
        ' result.
        GGlobal.ChangeCurRows(68, "")
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' MakeReq has to run before RefreshList, because MyList runs whatever query is in Req.
        MyList.Req = MakeReq()
        RefreshList()
        UpdateContext()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' After a search, Enter opens the selection and focus moves to the grid.
        Me.AcceptButton = Me.cmdOpen
        Me.TDBGrid1.Focus()
    End Sub

    Private Sub frmContractCustomerList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

        ' VB gives a Static local in an instance method one copy per form instance. Focus is
        ' therefore chosen once, at the first activation after Load: New when the grid is empty,
        ' Open otherwise.
        Static FirstTime As Boolean = True
        If formLoaded AndAlso FirstTime Then
            FirstTime = False
            If TL.VisibleRows = 0 Then
                cmdNew.Focus()
            Else
                cmdOpen.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' A RowCount of -1 is filled in by CountReq with the same filter. The status bar then shows
    ''' the count followed by StatusMessage.
    ''' </summary>
    Private Sub RefreshList()
        MyList.Refresh()
        If MyList.RowCount = -1 Then
            MyList.RowCount = CountReq()
        End If
        GGlobal.mdiMainForm.MyStatusBar.State(1, MyList.RowCount & " " & StatusMessage)
        If MyList.RowCount > 0 Then
            ' With no stored row under key 68 the grid starts at the first row. Otherwise it moves
            ' to the stored bookmark.
            If GGlobal.GetCurRows(68) = "" Then
                TL.MoveFirst()
            Else
                ' If the stored bookmark no longer exists, for example after a delete, the error
                ' jumps to the label and MovePrevious lands on a nearby row. Exit Sub keeps the
                ' success path out of the handler.
                On Error GoTo knownRowNotFound
                TL.MoveRelative(0, GGlobal.GetCurRows(68))
                Exit Sub
knownRowNotFound:
                TL.MovePrevious()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the row count and bookmark under key 68 so that RefreshList can restore the position
    ''' later. It also clears status slot 1, which RefreshList had filled.
    ''' </summary>
    Private Sub frmContractCustomerList_Deactivate(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate

        GGlobal.SaveCurRows(68, MyList.RowCount, TL.Bookmark)
        GGlobal.mdiMainForm.MyStatusBar.State(1, "")
    End Sub

    Private Sub frmContractCustomerList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' The order of these calls matters, as the steps below explain.
        MyForm.Frm = Me
        MyForm.CenterScreen()
        Me.Cursor = Cursors.WaitCursor
        ' The combos are filled before LoadFilter tries to select the saved items in them.
        LoadCombo()
        LoadCmbContract()

        ' LoadFilter has to run before InitGrid, because InitGrid calls MakeReq, which reads the
        ' filter controls.
        LoadFilter()
        InitGrid()
        LoadIcon()
        ' LoadMessage needs TL from InitGrid for the column captions, and it must run before
        ' RefreshList, which needs StatusMessage.
        LoadMessage()
        RefreshList()
        ' Set before UpdateContext, which does nothing while formLoaded is False.
        formLoaded = True
        UpdateContext()

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Restores the last filters from the Shared fields. The code, customer type and contract
    ''' combos are matched by code and company suffix; the contract type and validity combos are
    ''' matched by bound code.
    ''' </summary>
    Private Sub LoadFilter()
        Me.GComboList.SelectItemByCodeAndSuffix(vCode, vCompanyCode)
        Me.GcmbCustomerType.SelectItemByCodeAndSuffix(vCustomerType, vCustomerTypeCompanyCode)
        Me.GEcboCType.BoundText = vContractType
        Me.cmbContract.SelectItemByCodeAndSuffix(vContractCode, vContractCompanyCode)
        Me.cmbValid.BoundText = vValid
    End Sub

    Private Sub LoadIcon()
        Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.ObjectPad-B2BCustomer")

    End Sub


    ''' <summary>
    ''' Captions come either from numbered global messages or from group 68 with the ELabel numbers.
    ''' </summary>
    Private Sub LoadMessage()
        TL.Columns(CCODE).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(53)
        TL.Columns(CCOMPANY).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(54)
        TL.Columns(CLABEL).Caption = GGlobal.MMessage.FindMessage(68, ELabel.EColLabel)
        TL.Columns(CTYPE_Renamed).Caption = GGlobal.MMessage.FindMessage(68, ELabel.EColContractType)
        Me.Text = GGlobal.MMessage.FindMessage(68, ELabel.ETitle)
        StatusMessage = GGlobal.MMessage.FindMessage(68, ELabel.EStatus)
        cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(14)
        cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(12)
        cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(11)

        cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(8)
        cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(6)
        cmdNewCopy.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(13)

        fraFilter.Text = GGlobal.MMessage.FindMessage(68, ELabel.ELFrame)

        cmdList.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(18)
        cmdClear.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(19)

        lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCode)
        lblCType.Text = GGlobal.MMessage.FindMessage(68, ELabel.ELCType)
        lblCustomerType.Text = GGlobal.MMessage.FindMessage(68, ELabel.ElblCustomerType)
        lblContract.Text = GGlobal.MMessage.FindMessage(68, ELabel.ElblContract)
        lblValid.Text = GGlobal.MMessage.FindMessage(68, ELabel.EValid)
    End Sub


    ''' <summary>
    ''' The column order matches the DataField bindings in InitGrid. With no filters and the default
    ''' sort, the result ends with ORDER BY ContractCustomer.Code ASC, ContractCustomer.Code ASC.
    ''' </summary>
    Private Function MakeReq() As String
        Dim req As String

        req = "SELECT Code, CompanyCode, Name, ContractType "
        req = req & " FROM ContractCustomer"
        req = req & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        ' MakeQueryLimit also saves the current filters into the Shared fields.
        req = req & MakeQueryLimit()

        req = req & " ORDER BY " & MakeQueryOrderBy()

        Return (req)
    End Function

    ''' <summary>
    ''' Maps colOrder to a column; CCOMPANY, and any index not listed, falls to CompanyCode. Code is
    ''' always added as an ascending tiebreak, so rows with equal values keep a fixed order. For
    ''' example, colOrder 2 with descOrder True gives ContractCustomer.Name DESC,
    ''' ContractCustomer.Code ASC.
    ''' </summary>
    Private Function MakeQueryOrderBy() As String
        Dim result, txt As String


        ' result starts as Nothing, and concatenating Nothing yields an empty string, so the first
        ' term needs no special case.
        result = Nothing
        Select Case colOrder

            Case CCODE
                result = result & "Code"
            Case CLABEL
                result = result & "Name"
            Case CTYPE_Renamed
                result = result & "ContractType"
            Case Else
                result = result & "CompanyCode"
        End Select
        result = result & IIf(descOrder, " DESC", " ASC")

        result = result & ", ContractCustomer.Code ASC"
        ' The table prefix is added only to the first term, because the tiebreak already carries
        ' its own prefix.
        txt = "ContractCustomer." & result
        Return (txt)


    End Function

    ''' <summary>
    ''' Each filter that is not empty adds " AND ..." so that the result can follow the WHERE clause
    ''' directly. With no filters the result is Nothing and adds nothing. Code, customer type and
    ''' contract go through TranslateLikeCriteria as patterns. Every call, including those from
    ''' CountReq, also saves the filters into the Shared fields.
    ''' </summary>
    Private Function MakeQueryLimit() As String

        Dim req As String

        Dim sTmp As New GBasic.GBString
        Dim i As Short
        req = Nothing

        If Trim(Me.GComboList.Text) <> "" Then
            sTmp.Value = Me.GComboList.Text
            req = req & " AND" & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "ContractCustomer.Code", sTmp.TranslateLikeCriteria(True), False)
        End If


        If Trim(Me.GEcboCType.BoundText) <> "" Then
            ' CShort throws on a bound code that is not a number. Contract type is compared as a
            ' plain number.
            i = CShort(Trim(Me.GEcboCType.BoundText))
            req = req & " AND ContractCustomer.ContractType=" & CStr(i)
        End If

        If Trim(Me.GcmbCustomerType.Text) <> "" Then
            sTmp.Value = Me.GcmbCustomerType.Text
            req = req & " AND" & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "ContractCustomer.CustomerType", sTmp.TranslateLikeCriteria(True), False)
        End If

        If Trim(Me.cmbContract.Text) <> "" Then
            sTmp.Value = Me.cmbContract.Text
            req = req & " AND" & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "ContractCustomer.Contract_Code", sTmp.TranslateLikeCriteria(True), False)
        End If

        If Not String.IsNullOrEmpty(Trim(Me.cmbValid.BoundText)) Then
            i = CShort(Trim(Me.cmbValid.BoundText))
            ' A bound value of "1" filters on valid customers. Any other value that is not empty
            ' filters on customers that are not valid.
            If i = 1 Then
                req = req & " AND ContractCustomer.Valid=" & New GBasic.GBBoolean(True).VBtoSQL(GDataGDGlobal_definst.GD.BaseType)
            Else
                req = req & " AND ContractCustomer.Valid=" & New GBasic.GBBoolean(False).VBtoSQL(GDataGDGlobal_definst.GD.BaseType)
            End If
        End If
        ' Saved after the clauses are built, from the selected code and suffix rather than from
        ' the typed text.
        vCode = GComboList.GetSelectedCode()
        vCompanyCode = GComboList.GetSelectedSuffix()
        vCustomerType = GcmbCustomerType.GetSelectedCode()
        vCustomerTypeCompanyCode = GcmbCustomerType.GetSelectedSuffix()
        vContractType = Trim(GEcboCType.BoundText)
        vContractCode = Me.cmbContract.GetSelectedCode()
        vContractCompanyCode = Me.cmbContract.GetSelectedSuffix()
        vValid = Me.cmbValid.BoundText
        Return (req)

    End Function


    ''' <summary>
    ''' "+" marks an ascending sort field and "-" a descending one. For example, colOrder 2
    ''' ascending gives {ContractCustomer.Name}+ and then {ContractCustomer.Code}+. colOrder 0 gives
    ''' a single field, because Code is already first.
    ''' </summary>
    Private Function MakeQueryOrderByForReport() As GBasic.GGenericCollection(Of String)
        Dim result As New GBasic.GGenericCollection(Of String)
        Dim txt As String = String.Empty

        Select Case colOrder

            Case CTYPE_Renamed
                txt = "{ContractCustomer.ContractType}"
            Case CCODE
                txt = "{ContractCustomer.Code}"
            Case CLABEL
                txt = "{ContractCustomer.Name}"
            Case Else
                txt = "{ContractCustomer.CompanyCode}"
        End Select
        txt = txt & IIf(descOrder, "-", "+")

        result.Add(txt)

        If Not colOrder = 0 Then
            result.Add("{ContractCustomer.Code}+")
        End If

        Return (result)

    End Function

    ''' <summary>
    ''' Builds the same filters as MakeQueryLimit, but in report formula syntax with field names in
    ''' braces, and it saves no Shared state. A filter added to one function has to be added to the
    ''' other as well, or the printed list will differ from the grid.
    ''' </summary>
    Private Function MakeQueryLimitForReport() As String

        Dim req As String = String.Empty
        Dim sTmp As New GBasic.GBString

        req = "{ContractCustomer.CompanyCode}" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)


        If Trim(Me.GComboList.Text) <> "" Then
            sTmp.Value = Me.GComboList.Text
            req = req & " AND" & GBasicGBGlobal_definst.GB.CreateCRLimitation(True, "{ContractCustomer.Code}", sTmp.TranslateLikeCRCriteria(True), False)
        End If
        If Trim(Me.GEcboCType.BoundText) <> "" Then
            Dim i As Short = CShort(Trim(Me.GEcboCType.BoundText))
            req = req & " AND {ContractCustomer.ContractType}=" & i.ToString
        End If

        If Trim(Me.GcmbCustomerType.Text) <> "" Then
            sTmp.Value = Me.GcmbCustomerType.Text
            req = req & " AND" & GBasicGBGlobal_definst.GB.CreateCRLimitation(True, "{ContractCustomer.CustomerType}", sTmp.TranslateLikeCRCriteria(True), False)
        End If

        If Trim(Me.cmbContract.Text) <> "" Then
            sTmp.Value = Me.cmbContract.Text
            req = req & " AND" & GBasicGBGlobal_definst.GB.CreateCRLimitation(True, "{ContractCustomer.Contract_Code}", sTmp.TranslateLikeCRCriteria(True), False)
        End If

        If Not String.IsNullOrEmpty(Trim(Me.cmbValid.BoundText)) Then
            If CShort(Trim(Me.cmbValid.BoundText)) = 1 Then
                req = req & " AND {ContractCustomer.Valid}=" & New GBasic.GBBoolean(True).VBtoSQL(GDataGDGlobal_definst.GD.BaseType)
            Else
                req = req & " AND {ContractCustomer.Valid}=" & New GBasic.GBBoolean(False).VBtoSQL(GDataGDGlobal_definst.GD.BaseType)
            End If
        End If

        Return (req)

    End Function

    ''' <summary>
    ''' Uses the same FROM and WHERE as MakeReq, without the select list or the ORDER BY. It returns
    ''' 0 when the query fails, and through MakeQueryLimit it saves the filters again.
    ''' </summary>
    Private Function CountReq() As Integer
        Dim r As GBasic.GMDBResultSet
        Dim Req As New GBasic.GBString

        Dim Nbr As Integer

        r = Nothing

        Req.Value = "SELECT count(*) as Nbr"
        Req.Value = Req.Value & " FROM ContractCustomer"
        Req.Value = Req.Value & " WHERE CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        Req.Value = Req.Value & MakeQueryLimit()
        If GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Req.Value, r, Nbr) Then
            CountReq = r.rdoColumns("Nbr").Value
        Else
            CountReq = 0
        End If

    End Function

    Private Sub frmContractCustomerList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Cancel As Short = eventArgs.Cancel
        ' Errors are ignored so that saving the row position cannot stop the form from closing.
        On Error Resume Next

        GGlobal.SaveCurRows(68, MyList.RowCount, TL.Bookmark)
    End Sub

    Private Sub frmContractCustomerList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

        ' The status bar is cleared before errors are switched off. Closing the contract-type
        ' combo's connection and disposing the customer-type combo then run with errors ignored.
        GGlobal.mdiMainForm.MyStatusBar.State(1, "")
        On Error Resume Next
        GEcboCType.GConnectClose()
        GcmbCustomerType.Dispose()
    End Sub

    ''' <summary>
    ''' While a filter combo has focus, Enter runs the search. Leaving the combo gives Enter back to
    ''' Open.
    ''' </summary>
    Private Sub GcmbCustomerType_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbCustomerType.Enter
        Me.AcceptButton = Me.cmdList
    End Sub

    Private Sub GcmbCustomerType_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbCustomerType.Leave
        Me.AcceptButton = Me.cmdOpen
    End Sub

    Private Sub GComboList_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboList.Enter
        Me.AcceptButton = Me.cmdList
    End Sub

    Private Sub GComboList_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboList.Leave
        Me.AcceptButton = Me.cmdOpen
    End Sub

    Private Sub cmbContract_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbContract.Enter
        Me.AcceptButton = Me.cmdList
    End Sub

    Private Sub cmbContract_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbContract.Leave
        Me.AcceptButton = Me.cmdOpen
    End Sub


    ''' <summary>
    ''' The contract combo's items depend on the chosen contract type, so they are reloaded on each
    ''' change.
    ''' </summary>
    Private Sub GEcboCType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEcboCType.Change
        LoadCmbContract()

    End Sub

    Private Sub GEcboCType_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEcboCType.Enter
        Me.AcceptButton = Me.cmdList
    End Sub

    ''' <summary>
    ''' Opens only when Open is enabled, so a double-click follows the same rules as the button.
    ''' </summary>
    Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
        If cmdOpen.Enabled Then
            cmdOpen_Click(cmdOpen, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Checks each selected row, trimmed, against the first contract, Item(1), of every window in
    ''' GGlobal.mdiMainForm.MDIs whose TypeName is mdiContractCustomer. It returns the first match,
    ''' or Nothing when nothing is selected or no window matches. A window opened with several
    ''' contracts is matched only on its first one.
    ''' </summary>
    Private Function IsOpen() As Object
        For Each aBm In MyList.SelBookmarks
            Dim name As String
            Dim company As String
            Dim bkm As Object
            name = Trim(TL.Columns(CCODE).CellText(aBm))
            company = Trim(TL.Columns(CCOMPANY).CellText(aBm))


            For Each bkm In GGlobal.mdiMainForm.MDIs
                If TypeName(bkm) = "mdiContractCustomer" Then
                    If CType(bkm, mdiContractCustomer).Contracts.Item(1).Code.Value = name And CType(bkm, mdiContractCustomer).Contracts.Item(1).CompanyCode.Value = company Then
                        Return (bkm)
                    End If
                End If
            Next
        Next
        IsOpen = Nothing


    End Function


    Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        ' Adds the current row to the selection, so moving with the keys or a click counts as
        ' selecting that row for the buttons.
        MyList.SelBookmarks.Add((TL.Bookmark))
        UpdateContext()
    End Sub
    Private Sub TDBGrid1_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContext()
    End Sub
    ''' <summary>
    ''' Clicking the current sort column flips the direction; clicking a new column sorts it
    ''' ascending. For example, with the grid sorted by Code, one click on Name gives Name ascending
    ''' and a second click gives Name descending. The stored row is kept, so RefreshList returns to
    ''' the remembered bookmark.
    ''' </summary>
    Private Sub TDBGrid1_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        Me.Cursor = Cursors.WaitCursor
        If e.ColIndex = colOrder Then
            descOrder = Not descOrder
        Else
            descOrder = False
        End If
        colOrder = e.ColIndex

        MyList.Req = MakeReq()

        RefreshList()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Fills the code combo from the customers, each with its company as suffix. It sets the
    ''' contract-type and validity combos by language, database and domain, and fills the
    ''' customer-type combo from the items of one system info list.
    ''' </summary>
    Private Sub LoadCombo()
        Dim req As String

        req = "SELECT Code, CompanyCode, Name"
        req = req & " FROM ContractCustomer"
        req = req & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        req = req & " ORDER BY Code, CompanyCode"
        GComboList.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers(), req, "Code", "CompanyCode", "Name"))

        Me.GEcboCType.Language = GBasicGBGlobal_definst.GB.Language
        Me.GEcboCType.DatabaseName = GDataGDGlobal_definst.GD.MMessage.Source
        Me.GEcboCType.Domain = CShort(GData.GDeclaration.EGDDomain.EGDDContractType)

        req = " SELECT Code, CompanyCode, Label"
        req = req & " FROM InfoListItem"
        req = req & " WHERE CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        ' Limits the items to the info list whose code is the system list for contract customer
        ' types.
        req = req & " AND InfoList_Code" & New GBasic.GBString(GDataGDGlobal_definst.GD.GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysContractCustomerType).Code).VBtoSQLEgal
        req = req & " ORDER BY Code, CompanyCode"

        GcmbCustomerType.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers(), req, "Code", "CompanyCode", "Label"))

        Me.cmbValid.Language = GBasicGBGlobal_definst.GB.Language
        Me.cmbValid.DatabaseName = GGlobal.UI.MDataBaseName
        Me.cmbValid.Domain = CShort(EUIDataDomain.EUIDDValidOrNot)
    End Sub

    Private Sub InitGrid()
        Dim message As New GBasic.GMessage
        Dim found As Boolean
        Dim vi As C1.Win.C1TrueDBGrid.ValueItem

        ' MyList.List is set before TL reads it, and Req is set before Init.
        MyList.List = TDBGrid1
        TL = MyList.List

        MyList.MultipleSelect = True
        MyList.Req = MakeReq()
        MyList.Init(GDataGDGlobal_definst.GD.DSN, 4, 0.3)


        ' These DataField names are the columns selected by MakeReq.
        TL.Columns(CCODE).DataField = "Code"
        TL.Columns(CCOMPANY).DataField = "CompanyCode"
        TL.Columns(CLABEL).DataField = "Name"
        TL.Columns(CTYPE_Renamed).DataField = "ContractType"

        TL.Splits(0).DisplayColumns(CCODE).Width = 80
        TL.Splits(0).DisplayColumns(CCOMPANY).Width = 80
        TL.Splits(0).DisplayColumns(CLABEL).Width = 250
        TL.Splits(0).DisplayColumns(CTYPE_Renamed).Width = 5
        ' The company column is shown only for other-config suppliers, the same condition under
        ' which the report titles add the company code.
        If Not GGlobal.UI.Company.IsOtherConfigSuppliers Then
            TL.Splits(0).DisplayColumns(CCOMPANY).Visible = False
        End If

        found = GDataGDGlobal_definst.GD.MMessage.FindFirstMessage(GData.GDeclaration.EGDDomain.EGDDContractType, message)

        ' Each contract type message becomes a value item. Translate then shows the message text
        ' instead of the stored code.
        While found
            vi = New C1.Win.C1TrueDBGrid.ValueItem()
            vi.Value = message.Code
            vi.DisplayValue = message.Message
            TL.Columns(CTYPE_Renamed).ValueItems.Values.Add(vi)
            found = GDataGDGlobal_definst.GD.MMessage.FindNextMessage(message)
        End While

        ' With Translate on, the ContractType column shows the message text instead of the stored
        ' code.
        TL.Columns(CTYPE_Renamed).ValueItems.Translate = True


    End Sub

    ''' <summary>
    ''' Clears the text and sets an empty list first, so a contract chosen under the previous type
    ''' is dropped. An empty type loads standard contracts plus every component's contracts. Type 1
    ''' loads only standard contracts. Any other type loads the contracts of that type's component.
    ''' </summary>
    Private Sub LoadCmbContract()
        Dim itemList As GBasic.GItemList = New GBasic.GItemList(GGlobal.UI.Company.IsOtherConfigSuppliers(), True)
        Dim component As GData.GAbstractGDCComponent
        Dim components As GData.GCollectionGAbstractGDCComponent

        cmbContract.Text = ""
        cmbContract.SetItemList(itemList)
        If Me.GEcboCType.BoundText = "" Then
            AddStdContracts(itemList)
            components = GDataGDGlobal_definst.GD.GetAllGDCComponents
            For Each component In components
                AddContracts(component, itemList)
            Next
            SortItemList(itemList)
            cmbContract.SetItemList(itemList)
        Else
            If Me.GEcboCType.BoundText = CStr(EContractType.ECTStandard) Then
                AddStdContracts(itemList)
                SortItemList(itemList)
                cmbContract.SetItemList(itemList)
            Else
                ' The bound code is converted through CLng to EContractCUType. If no component is
                ' found, the combo keeps the empty list set above.
                component = GDataGDGlobal_definst.GD.GetGDCComponentFromEnum(CType(CLng(Me.GEcboCType.BoundText), EContractCUType))
                If (Not component Is Nothing) Then
                    AddContracts(component, itemList)
                    SortItemList(itemList)
                    cmbContract.SetItemList(itemList)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Sorts by the text "Code Suffix". The arrays have Count + 1 slots because VB array bounds are
    ''' inclusive, and the last slot stays Nothing. Array.Sort puts that Nothing key first, so the
    ''' sorted items sit in slots 1 to Count and are copied back with i + 1. For example, B/C01,
    ''' A/C02, A/C01 sort to Nothing, A/C01, A/C02, B/C01, giving A/C01, A/C02, B/C01. As text, "10"
    ''' sorts before "9".
    ''' </summary>
    Private Sub SortItemList(ByRef ItemList As GBasic.GItemList)
        Dim vTab(ItemList.Count) As String
        Dim vTab2(ItemList.Count) As GBasic.GItem
        Dim i As Integer
        i = 0
        For Each itm As GBasic.GItem In ItemList
            vTab(i) = itm.Code & " " & itm.Suffix
            vTab2(i) = itm
            i = i + 1

        Next
        ' Sorting with two arrays reorders vTab2 in step with the keys in vTab.
        Array.Sort(vTab, vTab2)


        For i = 0 To (ItemList.Count) - 1
            ItemList.Collection(i) = vTab2(i + 1)
        Next i

    End Sub

    ''' <summary>
    ''' Adds the contracts that the component lists for the current company configuration. A
    ''' component of Nothing adds nothing.
    ''' </summary>
    Private Sub AddContracts(ByRef Component As GData.GAbstractGDCComponent, ByRef itemList As GBasic.GItemList)
        Dim listContract As GBasic.GItemList
        If Not Component Is Nothing Then
            listContract = Component.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, "SELECT Code, CompanyCode, Label FROM Contract WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True), "Code", "CompanyCode", "Label")
            itemList.AddRange(listContract)
        End If
    End Sub

    ''' <summary>
    ''' Runs the same contract query as AddContracts, but through GGData.MakeItemList.
    ''' </summary>
    Private Sub AddStdContracts(ByRef itemList As GBasic.GItemList)
        Dim list As GBasic.GItemList = GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers(), "SELECT Code, CompanyCode, Label FROM Contract WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True), "Code", "CompanyCode", "Label")
        itemList.AddRange(list)

    End Sub

    Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
        Dim KeyCode As Short = CShort(e.KeyCode)
        ' Dividing KeyData by &H10000 keeps only the modifier bits: 1 is Shift, 2 is Ctrl, 4 is
        ' Alt. For example, Ctrl+A is &H20041, which gives 2.
        Dim Shift As Short = CShort(e.KeyData \ &H10000)

        ' Delete with no modifier acts as the Delete button, and only while that button is
        ' enabled. Ctrl+A moves to the first row, selects every row and updates the buttons.
        If cmdDelete.Enabled And Shift = 0 And KeyCode = System.Windows.Forms.Keys.Delete Then
            cmdDelete.PerformClick()
        ElseIf Shift = 2 And KeyCode = System.Windows.Forms.Keys.A And TL.VisibleRows > 0 Then
            TL.MoveFirst()
            MyList.SelectAllRows()
            UpdateContext()
        End If
    End Sub


End Class

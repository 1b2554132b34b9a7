' Declares shared constants and enumerations for the GUI layer, with no executable code. Several
' enumerations serve as message codes: GTranslator converts a label member to a Short and looks it
' up in the message store under an EGUIDomain domain, so each member's number is what selects a
' text. A member without an explicit value takes the previous value plus one, so inserting,
' removing or reordering a member renumbers every member after it.
Option Strict Off
Option Explicit On

Imports System.Reflection

Imports GPLApplication

Public Module GDeclaration
    ' The key written in a database field for "no record" (the fields' empty value).
    Public Const CstDB1EmptyKey As String = ""

    ''' <summary>Status bar panel that shows a list's row count (GStatusBar.State).</summary>
    Public Enum EStatusInfo
        RowCount = 1
    End Enum

    Public Enum EGUIObjectProperty
        EGUIOPValue = 1
        EGUIOPSupportLabel = 6
    End Enum

    Public Enum EGUISubFolder
        None = 0
        Tools = 2
    End Enum

    Public Enum EButtonOutput
        EBONone = 0
        EBOOk
        EBOAllOk
    End Enum

    Public Enum ETypeMessageBox
        ETMBDelete = 0
        ETMBNoImplemented
        ETMBExit
        ETMBCancel
    End Enum

    ''' <summary>
    ''' Codes run from 1 for year to 8 for second; GetDateTimeLabel and GetDateTimeLabelPlural look
    ''' the same code up in two separate domains.
    ''' </summary>
    Public Enum EGUIDateTimeLabel
        EGUIDTLYear = 1
        EGUIDTLTreeMonth
        EGUIDTLMonth
        EGUIDTLWeek
        EGUIDTLDay
        EGUIDTLHour
        EGUIDTLMinute
        EGUIDTLSecond

    End Enum

    ''' <summary>
    ''' Monday is 1 and Sunday 7, so a .NET DayOfWeek value, where Sunday is 0, needs mapping before
    ''' it is used as a code here.
    ''' </summary>
    Public Enum EGUIDaylabel
        EGUIEDLMonday = 1
        EGUIEDLTuesday
        EGUIEDLWednesday
        EGUIEDLThursday
        EGUIEDLFriday
        EGUIEDLSaturday
        EGUIEDLSunday
    End Enum

    ''' <summary>
    ''' January is 1 and December 12, matching the month numbers of a Date.
    ''' </summary>
    Public Enum EGUIMonthLabel
        EGUIMLJanuary = 1
        EGUIMLFebruary
        EGUIMLMarch
        EGUIMLApril
        EGUIMLMay
        EGUIMLJune
        EGUIMLJuly
        EGUIMLAugust
        EGUIMLSeptember
        EGUIMLOctober
        EGUIMLNovember
        EGUIMLDecember
    End Enum


    ''' <summary>
    ''' EGUYes is 1 and the later codes follow in order, so EGUNo is 2 and EGUFiltered 3;
    ''' GetGlobalMessage sends these numbers to the EGUIDglobalMessages domain.
    ''' </summary>
    Public Enum EGGUIDglobalMessages
        EGUYes = 1
        EGUNo
        EGUFiltered
        EGUCancel
        EGUOK
        EGUClose
        EGUQuit
        EGUPrint
        EGUCode
        EGULabel
        EGUDelete
        EGUNew
        EGUCreateFrom
        EGUOpen
        EGUHelp
        EGUAdd
        EGUBrowse
        EGUList
        EGUClear
        EGUStartDate
        EGUEndDate
        EGUSend
        EGUNetwork
        EGUModem
        EGUNetworkModem
        EGUFloppyDisk
        EGULocal
        EGUConfirm
        EGUAbandon
        EGURetry
        EGUApply
        EGUTaskInProgress
        EGUSave
        EGUSaveAs
        EGUDisplay
        EGUPath
        EGUDate
        EGUIdentification
        EGUObjectList
        EGUEditionDate
        EGUApplyFilter
        EGURemoveFilter
        EGUSelectionCriteria
        EGUFeatures
        EGUStart
        EGUEnd
        EGUSearch
        EGUType
        EGUValue
        EGUTitleConfig
        EGUPicMask
        EGUCompanyCode
        EGUColCode
        EGUColCompanyCode
        EGUDates
        EGURefresh
        EGUColon
        EGUModify
        EGUNotOwner
        EGUReadOnly
        EGUColLabel
        EGUSucceeded
        EGUFailed
        EGUEditionMode
        EGUObjectAlreadyExist
        EGUTaskStopped
        EGUTaskSucceeded
        EGUTaskFailed
        EGUTaskUncompleted
        EGUTaskCanceled
        EGUTaskFinished
        EGUNewValue
        EGUOldValue
        EGUPrintingFailed
        EGUDeleteImpossible
    End Enum


    Public Enum EGUIDomain
        EGUIDMessageBox = 0
        EGUIDErrorMessage
        EGUIDDeleteList
        EGUIDCalculate
        EGUIDPassword
        EGUIDError
        EGUIDChangePassword
        EGUIDfrmSplash
        EGUIDfrmAbout
        EGUIDSubFolder
        ''' <summary>
        ''' Value 10 is skipped, so each following member is one higher than its position;
        ''' EGUIDfrmMailMessage ends at 28.
        ''' </summary>
        EGUIDfrmPrintList = 11
        EGUIDfrmInputComment
        EGUIDfrmConfirm
        EGUIDglobalMessages
        EGUIDMonthLabel
        EGUIDDayLabel
        EGUIDDayShortLabel
        EGUIDMonthShortLabel
        EGUIDDateTimeLabel
        EGUIDDateTimeLabelPlural
        EGUIDfrmDay
        EGUIDfrmDate
        EGUIDfrmPeriod
        EGUIDfrmInteger
        EGUIDfrmAmount
        EGUIDfrmReportViewer
        EGUIDLinkEditionMode
        EGUIDfrmMailMessage
    End Enum

    ''' <summary>
    ''' The domain of the mail dialog, as frmMailMessage names it.
    ''' </summary>
    Public Enum MessageType
        EMSG_GUI = EGUIDomain.EGUIDfrmMailMessage
    End Enum

    ''' <summary>
    ''' Each member is a separate bit, so modes combine with Or: ClearOldAndAddNew Or
    ''' AddNewAndPreserveOld gives 5, and a single mode is tested with And.
    ''' </summary>
    <Flags()> _
    Public Enum ELinkEditionMode
        ClearOldAndAddNew = 1
        AddNewAndUpdateOld = 2
        AddNewAndPreserveOld = 4

    End Enum

End Module

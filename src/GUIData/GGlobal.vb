' Holds the state shared by all GUIData forms and the program's entry point. main allows only one
' running copy, calls GGUIData.Init, shows the connection dialog and, on OK, runs the main frmData
' form. ShowFormList moves between a list form and a "new" form through ShowAction and FormToShow.
' CurRows stores one string per trimmed key. The remaining helpers split "code label" strings,
' start or focus GuiSale, and normalise paths.
Option Strict Off
Option Explicit On
Imports Torvozo.Internationalization
Imports System.Runtime.InteropServices

Friend Module GGlobal

    ' Main Form
    Public mdiMainForm As frmData
    Public UI As GGUIData
    Public MHelp As GBasic.GMHelp
    Public MMessage As GBasic.GMMessage
    Public Config As GBasic.GConfig
    ''' <summary>
    ''' Keyed by the trimmed key string; ChangeCurRows keeps at most one value per key.
    ''' </summary>
    Public CurRows As Collection
    Public TicketCode, TicketCompanyCode, TicketMinunit, TicketMaxUnit As String
    Public PTicketCode, PTicketCompanyCode, PTicketMinunit, PTicketMaxUnit As String
    Public PPriceGroupCode, PPriceGroupCompanyCode As String
    Public bUnloadBecauseDongle As Boolean

    Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer

    ''' <summary>
    ''' Message domains by the name of their list: GUIData's (EUIDataDomain) and, for
    ''' LinkTicketType, GData's (read through GD.MMessage).
    ''' </summary>
    Public Enum EMessageList
        ParamTicket = EUIDataDomain.EUIDDParamTicket
        mdiTicketPrintList = EUIDataDomain.EUIDDPrintParamTicketList
        mdiTicketReport = EUIDataDomain.EUIDDReportTicketDetail
        mdiLinkTicketReport = EUIDataDomain.EUIDDReportLinkTicketDetail
        mdiLinkMoreInfoReport = EUIDataDomain.EUIDDReportLinkMoreInfoDetail
        LinkTicketType = GData.GDeclaration.EGDDomain.EGDDLinkTicketType
        DurationUnit = GData.GDeclaration.EGDDomain.EGDDRefUnit
    End Enum

    ''' <summary>
    ''' Keys of the saved current rows (CurRows) and message domains of single forms, as in EUIDataDomain.
    ''' </summary>
    Public Enum EChangeIn
        EComp = EUIDataDomain.EUIDDCompanyList
    End Enum

    Public Enum EDArea
        EDListMoreInfo = EUIDataDomain.EUIDDMoreInfoList
    End Enum

    Public Enum EStatusBar
        EStatusBarMid = 1
    End Enum

    Public Enum MT
        EMPriceGroup = EUIDataDomain.EUIDDNewPriceGroup
    End Enum

    ''' <summary>
    ''' Values 0, 1 and 2. Any value other than ECloseList keeps ShowFormList looping.
    ''' </summary>
    Public Enum EShowAction
        ECloseList = 0
        EShowList
        EShowNew
    End Enum

    Public ShowAction As EShowAction
    Public FormToShow As System.Windows.Forms.Form
    ''' <summary>
    ''' Each pass resets ShowAction to ECloseList before showing a form, so the loop ends unless
    ''' that form sets EShowList or EShowNew. With EShowNew it next shows whatever FormToShow then
    ''' holds; EShowList opens a fresh list form.
    ''' </summary>
    Public Sub ShowFormList(ByVal FormListType As Type)

        ShowAction = GUIData.GGlobal.EShowAction.EShowList

        Do While GUIData.GGlobal.ShowAction <> GUIData.GGlobal.EShowAction.ECloseList
            If GUIData.GGlobal.ShowAction = GUIData.GGlobal.EShowAction.EShowList Then
                ' Start List Form
                GUIData.GGlobal.ShowAction = GUIData.GGlobal.EShowAction.ECloseList
                ' FormListType needs a public parameterless constructor for
                ' Activator.CreateInstance.
                Dim listForm As System.Windows.Forms.Form = Activator.CreateInstance(FormListType)
                ' If a list form asks for EShowNew without replacing FormToShow, this list form
                ' (already disposed) is what gets shown next.
                FormToShow = listForm
                listForm.ShowDialog()
                listForm.Dispose()
            ElseIf GUIData.GGlobal.ShowAction = GUIData.GGlobal.EShowAction.EShowNew Then
                ' Start New Form
                GUIData.GGlobal.ShowAction = GUIData.GGlobal.EShowAction.ECloseList
                FormToShow.ShowDialog()
            End If
        Loop

    End Sub

    <STAThread()> _
    Public Sub main()

        SelraLia.HandleException.ActivateExceptionHandler()


        ' Must run before any form is created.
        System.Windows.Forms.Application.EnableVisualStyles()
        System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(False)

        Try
            ' The list includes the current process, so an upper bound above 0 means another copy
            ' is already running.
            If UBound(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then
                Exit Sub
            End If

            UI = New GGUIData

            If Not UI.Init() Then
                Exit Sub
            End If

            If New frmConnect().ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                mdiMainForm = New frmData
                ' True only when the cashier is a super admin and the company code equals "ADMIN".
                mdiMainForm.Create = UI.Cashier.IsSuperAdmin() And UI.Company.Code.Value = UI.GCompany
                System.Windows.Forms.Application.Run(mdiMainForm)
            End If


        Finally
            ' Runs on every exit, including the early Exit Sub paths.
            Torvozo.Internationalization.ResourceFileManager.MyInstance.Dispose()

        End Try


    End Sub

    ''' <summary>
    ''' Remove throws when the key is absent, and that error is swallowed, so this acts as
    ''' insert-or-replace.
    ''' </summary>
    Public Sub ChangeCurRows(ByVal key As String, ByRef v As String)

        Try
            CurRows.Remove((Trim(key)))
        Catch ex As Exception
        End Try
        CurRows.Add(v, Trim(key))

    End Sub

    ''' <summary>
    ''' Collection.Item throws if the key was never saved.
    ''' </summary>
    Public Function GetCurRows(ByVal key As String) As String

        GetCurRows = CurRows.Item(Trim(key))

    End Function

    ''' <summary>
    ''' A count of zero or less stores "", e.g. Nbr = 0 saves "" whatever v holds.
    ''' </summary>
    Public Sub SaveCurRows(ByVal key As String, ByVal Nbr As Short, ByVal v As String)

        If Nbr > 0 Then
            ChangeCurRows(key, v)
        Else
            ChangeCurRows(key, "")
        End If

    End Sub

    ''' <summary>
    ''' Splits at the first space: "A12  Main desk" gives code "A12" and Label "Main desk". A
    ''' non-empty s must contain a space, since InStr then returns 0 and Left would receive -1.
    ''' </summary>
    Public Sub GetCodeFromItem(ByVal s As String, ByRef code As String, Optional ByRef Label As String = "")
        Dim i As Integer

        code = ""
        Label = ""
        If s = "" Then Exit Sub

        i = InStr(s, " ")
        code = Left(s, i - 1)
        Label = Mid(s, i + 1)
        Label = Trim(Label)

    End Sub

    Public Sub RunGuiSale(ByVal arguments As String)

        Dim guiSaleExe As String = GBasic.GGBasic.GetExePath() & "\GuiSale"
        Dim guiSale As Process
        Dim p() As Process

        ' If a sale is opened then focus on the window
        p = Process.GetProcessesByName("GuiSale")
        ' When one or more GuiSale processes exist, only the first one's window is activated, and
        ' activation errors are ignored.
        If UBound(p) >= 0 Then
            ' A sale is on going
            guiSale = p(0)
            Try
                AppActivate(guiSale.Id)
            Catch ex As Exception

            End Try
        Else
            ' Otherwise open the guisale.exe to display the good sale page (either scanning sale or timing sale)
            guiSale = Process.Start(guiSaleExe, arguments)
            ' Blocks the caller until the started GuiSale exits.
            guiSale.WaitForExit()
        End If


    End Sub

    ''' <summary>
    ''' Trims spaces, then every trailing backslash: " \\srv\share\ " becomes "\\srv\share".
    ''' </summary>
    Public Function CleanPath(ByVal path As String) As String
        Return path.Trim().TrimEnd("\")
    End Function

    Public Function CheckUNCPath(ByVal path As String) As Boolean
        Return CleanPath(path).StartsWith("\\")
    End Function

End Module

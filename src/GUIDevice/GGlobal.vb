' Holds the application entry point and state shared across the GUIDevice forms. Main allows one
' instance only, then initialises GGUIDevice, asks for a connection and runs the MDI main window.
' ShowForm is a small state machine: forms opened from it set ShowAction and FormToShow to choose
' what opens next. The CurRows helpers keep a string for each numeric key in a keyed Collection,
' with the key turned into text.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports GData
Imports GBasic
Imports GPLApplication
Imports SelraLia
Imports GUI.GForm
Imports GUI.GDeclaration
Imports GData.GDeclaration
Imports System.Windows.Forms
Imports GUIDevice.GGUIDevice
Imports Torvozo.Internationalization

Module GGlobal

    Public UI As GGUIDevice
	Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" ( _
          ByVal lpClassName As String, ByVal lpWindowName As String) _
          As Integer

    Public MMessage As GMMessage
    Public Config As GBasic.GConfig
    Public ReadOnlyUser As Boolean = False
    Public IsMDILoad As Boolean
    ''' <summary>
    ''' ChangeCurRows and GetCurRows expect an entry to exist under each key they use; a key of 5 is
    ''' stored as "5".
    ''' </summary>
    Public CurRows As Collection
    Public MHelp As GMHelp
    Public RetVal As Integer
    Public MDIMainWindow As frmDevice

    Public Enum EShowAction
        ECancel
        EShowList
        EShowNew
        EShowMdi
        EFocusMdi
    End Enum

    ''' <summary>
    ''' Forms shown by ShowForm set this, together with FormToShow, to choose the loop's next step.
    ''' </summary>
    Public ShowAction As EShowAction
    Public FormToShow As System.Windows.Forms.Form

    Public Sub Main()
        Dim FC As frmConnect

        HandleException.ActivateExceptionHandler()
        InitUpgradeSupport()

        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        Try
            ' The process list includes this process, so an upper bound above 0 means at least one
            ' other copy is running. A single instance gives one element and an upper bound of 0.
            If UBound(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then
                Exit Sub
            End If

            UI = New GGUIDevice()

            If Not UI.Init() Then
                Exit Sub
            End If

            FC = New frmConnect()
            ' Any result other than OK ends the program, and the Finally block still disposes the
            ' resource manager.
            If FC.ShowDialog <> DialogResult.OK Then
                Exit Sub
            End If
            FC = Nothing

            MDIMainWindow = New frmDevice()
            ' Blocks until the main window closes.
            Application.Run(MDIMainWindow)

        Finally
            ' Runs on every exit path, including the early Exit Sub lines above.
            ResourceFileManager.MyInstance.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Collection items cannot be replaced in place, so the entry is removed and added again;
    ''' Remove raises an error if the key is absent.
    ''' </summary>
    Public Sub ChangeCurRows(ByRef key As Short, ByRef v As String)
        CurRows.Remove(Trim(key.ToString()))
        CurRows.Add(v, Trim(key.ToString()))
    End Sub


    ''' <summary>
    ''' Collection.Item raises an error for a key that was never stored.
    ''' </summary>
    Public Function GetCurRows(ByRef key As Short) As String
        GetCurRows = CStr(CurRows.Item(Trim(key.ToString())))
    End Function

    ''' <summary>
    ''' A zero or negative count stores an empty string, so a key saved with Nbr = 0 later reads
    ''' back as "".
    ''' </summary>
    Public Sub SaveCurRows(ByRef key As Short, ByRef Nbr As Short, ByRef v As String)
        If Nbr > 0 Then
            ChangeCurRows(key, v)
        Else
            ChangeCurRows(key, "")
        End If
    End Sub

    Public Sub LoadSerialCom(ByVal cmbport As ComboBox)
        ' The list is replaced, not appended to.
        cmbport.Items.Clear()
        cmbport.Items.AddRange(Tool.GetSerialPortNames())
    End Sub

    ''' <summary>
    ''' Starts by showing a new instance of FormListType. ShowAction is set to ECancel before each
    ''' list dialog, so closing it without a choice ends the loop. If the list sets EShowNew and
    ''' FormToShow, that form is shown modally and the list opens again. EShowMdi opens FormToShow
    ''' inside the main window without blocking, and EFocusMdi restores and focuses a form that is
    ''' already open.
    ''' </summary>
    Public Sub ShowForm(ByVal FormListType As System.Type)
        ShowAction = EShowAction.EShowList
        Do

            Select Case ShowAction

                Case EShowAction.EShowList
                    ShowAction = EShowAction.ECancel
                    FormToShow = CType(Activator.CreateInstance(FormListType), Form)
                    FormToShow.ShowDialog()

                Case EShowAction.EShowNew
                    ' Set before the modal call so the shown form can still change it while open.
                    ShowAction = EShowAction.EShowList
                    FormToShow.ShowDialog()

                Case EShowAction.ECancel
                    Exit Do

                Case EShowAction.EShowMdi
                    FormToShow.MdiParent = MDIMainWindow
                    FormToShow.Show()
                    Exit Do

                Case EShowAction.EFocusMdi
                    FormToShow.WindowState = FormWindowState.Normal
                    FormToShow.Focus()
                    Exit Do

            End Select
        Loop
    End Sub

End Module

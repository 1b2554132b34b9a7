' Starts the info application: installs an exception handler, sets repair mode from a "-r" switch,
' creates the shared library globals, then runs frmInfo until it closes.
Option Strict Off
Option Explicit On

Module GGlobal

    Public Config As GBasic.GConfig
    Public MMessage As GBasic.GMMessage
    Public MDataBaseName As String
    Public IsModeRepair As Boolean
    Sub Main()
        SelraLia.HandleException.ActivateExceptionHandler()
        ' Command() returns the whole argument string, so repair mode is set only when "-r" is the
        ' sole argument.
        If Command() = "-r" Then
            IsModeRepair = True
        End If
        InitUpgradeSupport()
        System.Windows.Forms.Application.EnableVisualStyles()
        System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(False)

        Try
            Dim MFrm As New frmInfo
            System.Windows.Forms.Application.Run(MFrm)
        Finally
            Torvozo.Internationalization.ResourceFileManager.MyInstance.Dispose()
        End Try
    End Sub
End Module

' Starts the GUIDevice application and loads its settings from GUIDevice.ini. Init runs a chain of
' steps while a splash screen is shown: application, GUI, data and device layers first, then the
' ini file, the message database, the ReturnList and Picture parameters and the help file path.
' Each step runs only if the previous ones succeeded. The Config, MMessage and MHelp objects it
' fills are module-level variables in GGlobal, so the constructor has to create them before Init
' runs.
Option Strict Off
Option Explicit On

Imports GData
Imports GBasic
Imports GPLApplication
Imports GDevice.GDeclaration
Imports GDevice
Imports System.Windows.Forms
Imports GData.GDeclaration

Class GGUIDevice

    Public Company As New GCompany
    Public CompanyCode As New GBString
    Public Cashier As New GCashier
    Public ReturnList As Boolean
    Public MDataBaseName As String
    Public PictureName As String


    ''' <summary>
    ''' The GUI is always initialised for the splash; every other step runs only if the previous ones succeeded, so the first failure decides the result.
    ''' </summary>
    Public Function Init() As Boolean
        Dim EventName As String
        Dim ReturnListValue As Short


        ' GU.Init is combined with a non-short-circuit And, so the GUI is still initialised when
        ' application init fails, but Init stays False.
        Init = GGPLApplication_definst.Init

        'INIT GUI
        Init = GUIGUIGlobal_definst.GU.Init And Init
        GUIGUIGlobal_definst.GU.ShowSplash(ApplicationEnum.BOAdmin)

        If Init Then
            'INIT GBasic
            Init = GDataGDGlobal_definst.GD.Init
        End If

        If Init Then
            'INIT Device
            Init = GDeviceGDevGlobal_definst.GDev.Init()

        End If

        If Init Then
            ' Config.Init's own result is not checked; a missing ini file shows up in the reads
            ' below.
            EventName = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GPath, "Ini\GUIDevice.ini")
            Config.Init(EventName)
        End If

        If Init Then
            Init = Config.ReadString("Database", "Message", "", MDataBaseName)
            ' The name is joined to G7Path even when the read failed, but Init is False then, so
            ' nothing below uses it.
            MDataBaseName = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.G7Path, MDataBaseName)
            If Not Init Then
                GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMInitError) & " GUIDevice.ini", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            End If


            If Init Then
                ' MMessage reads its texts from this database path, so every form caption depends
                ' on the Database/Message key.
                Init = MMessage.Init(MDataBaseName)
                If Not Init Then
                    GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMMessageError) & " GUIDevice", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
                End If
            End If

            If Init Then
                ' The default of 1 applies when the key is absent; only a stored 1 makes
                ' ReturnList True, so for example 0 or 2 give False.
                Init = Config.ReadInteger("Parameters", "ReturnList", CShort(1), ReturnListValue)
            End If

            If Init Then
                ReturnList = (ReturnListValue = 1)
            End If


        End If

        If Init Then
            ' Picture is optional: a failed read leaves PictureName empty and restores Init to
            ' True, so it never fails startup.
            Init = Config.ReadString("Parameters", "Picture", "", PictureName)
            If Not Init Then
                PictureName = ""
                Init = True
            End If
        End If

        Dim HelpFile As String = ""
        If Init Then
            ' The HelpFile read becomes the final result, but MHelp.FileName is set from GHelpPath
            ' whether or not the read succeeded.
            Init = Config.ReadString("Help", "HelpFile", "", HelpFile)
            MHelp.FileName = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GHelpPath, HelpFile)
        End If


        ' There is no early exit above, so the splash is always unloaded, whatever the outcome.
        GUIGUIGlobal_definst.GU.UnloadSplash()
        Return Init
    End Function


    ''' <summary>
    ''' Creates the shared GGlobal objects that Init and the forms use; the constructor runs it so
    ''' they exist before Init.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        Config = New GBasic.GConfig
        MMessage = New GMMessage
        MHelp = New GMHelp
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' After this clears the shared references, anything that uses Config, MMessage or MHelp would
    ''' fail until they are created again.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        Config = Nothing
        MMessage = Nothing
        MHelp = Nothing
    End Sub


End Class

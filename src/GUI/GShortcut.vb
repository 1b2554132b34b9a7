' Builds and removes the product's Windows shortcut folders on the common desktop and in the
' common Start menu. CreateAllShortcuts decides from the registry whether the install is central,
' then for each folder creates the main folder and its tools subfolder and passes every Shortcut
' flagged bCreate to MakeShortcut; the central list is used only on central installs, the cash
' desk list always. MakeShortcut skips executables that are absent and writes each application's
' icon file into the Picture folder once. DeleteAllShortcuts walks both lists whatever their
' flags, removes the folders if empty and then the Gui and GTsk icon files. Both directions
' compute paths through Shortcut.GetShortcutFile, so created and deleted files match.
Imports GBasic
Imports GPLApplication
Imports System.IO

Public Class GShortcut
    ''' <summary>
    ''' Values handed to SHChangeNotify after creation; its body here is empty, so they have no
    ''' effect.
    ''' </summary>
    Private Const SHCNE_ASSOCCHANGED As Integer = &H8000000
    Private Const SHCNF_IDLIST As Integer = &H0

    'Cancella vecchi collegamenti che sono diventati cartelle a nomi applicazione
    Private Shared Function DeleteShortcuts(ByVal mainFolder As String) As Boolean
        ' A folder that does not exist counts as already cleaned.
        If Not Directory.Exists(mainFolder) Then Return True

        Dim subFolder As String
        Dim shortcutToDelete As Shortcut
        Dim shortcuts As List(Of Shortcut)

        ' The subfolder name comes from the message table, so it must be resolved the same way as
        ' in CreateShorcuts for the paths to match.
        subFolder = Path.Combine(mainFolder, GGlobal.GUII.MMessage.FindMessage(EGUIDomain.EGUIDSubFolder, GDeclaration.EGUISubFolder.Tools))

        shortcuts = New List(Of Shortcut)
        ' Both lists are gathered with bCreate ignored, so shortcuts from either cash desk mode
        ' are removed; File.Delete does not throw for a missing file in an existing folder.
        shortcuts.AddRange(GetShortcutsExeCentral(GBasic.GGBasic.IsNewCashDesk))
        shortcuts.AddRange(GetShortcutsExeCashDesk(GBasic.GGBasic.IsNewCashDesk))

        For Each shortcutToDelete In shortcuts
            Try
                File.Delete(shortcutToDelete.GetShortcutFile(mainFolder))
            Catch ex As Exception
                ' The first failure stops the loop, leaving the remaining shortcuts and both
                ' folders in place; a missing tools subfolder makes File.Delete throw and ends
                ' here too.
                Return False
            End Try
        Next shortcutToDelete

        'Delete shortcut folders (i.e. the main folder and the sub folder between
        'main and shortcut file)
        Try
            ' Directory.Delete without recursion only removes empty folders, so the subfolder goes
            ' first to let the main folder become empty; failures, such as foreign files left
            ' inside, are ignored.
            Directory.Delete(subFolder)
            Directory.Delete(mainFolder)
        Catch ex As Exception

        End Try

        Return True
    End Function

    ''' <summary>
    ''' Ten entries in indexes 0 to 9; GuiGAR is created only for the old cash desk and GuiGAL only
    ''' for the new one, the rest use the constructor default or true.
    ''' </summary>
    Private Shared Function GetShortcutsExeCentral(ByVal bNewCashDesk As Boolean) As Shortcut()
        Dim shortcuts(9) As Shortcut

        shortcuts(0) = New Shortcut(application:=ApplicationEnum.GuiDTA, exeName:="GuiData")
        shortcuts(1) = New Shortcut(application:=ApplicationEnum.GuiCAG, exeName:="GuiAccount")
        shortcuts(2) = New Shortcut(application:=ApplicationEnum.GuiAPP, exeName:="GuiControlInterface")
        shortcuts(3) = New Shortcut(application:=ApplicationEnum.GuiGAR, exeName:="GuiGArticle", bCreate:=Not bNewCashDesk)
        shortcuts(4) = New Shortcut(application:=ApplicationEnum.GuiINV, exeName:="GuiInvoicing")
        shortcuts(5) = New Shortcut(application:=ApplicationEnum.GuiEXP, exeName:="GuiGExport")
        shortcuts(6) = New Shortcut(application:=ApplicationEnum.GuiIMP, exeName:="GuiGImport")
        shortcuts(7) = New Shortcut(application:=ApplicationEnum.GuiDTA_Sqlserver, exeName:="GuiDta")
        shortcuts(8) = New Shortcut(application:=ApplicationEnum.GuiGAL, exeName:="GuiInventory", bCreate:=bNewCashDesk)
        ' Unlike the others, this executable lives in its own directory under the local path and
        ' its shortcut goes into the tools subfolder.
        shortcuts(9) = New Shortcut(subFolder:=GDeclaration.EGUISubFolder.Tools, application:=ApplicationEnum.TskKTReader, exeName:="GuiKTReader", exeDirectory:=IO.Path.Combine(GBasicGBGlobal_definst.GB.GLocalPath, "GuiKTReader"), bCreate:=True)

        Return shortcuts
    End Function

    ''' <summary>
    ''' Seventeen entries in indexes 0 to 16; the entries flagged with Not bNewCashDesk exist only
    ''' for the old cash desk, GuiGPP only for the new one.
    ''' </summary>
    Private Shared Function GetShortcutsExeCashDesk(ByVal bNewCashDesk As Boolean) As Shortcut()
        Dim shortcuts(16) As Shortcut

        shortcuts(0) = New Shortcut(application:=ApplicationEnum.GuiGCL, exeName:="GuiGClient")
        shortcuts(1) = New Shortcut(application:=ApplicationEnum.GuiAMM, exeName:="GuiAdmin")
        shortcuts(2) = New Shortcut(application:=ApplicationEnum.GuiCRD, exeName:="GuiCard")
        shortcuts(3) = New Shortcut(application:=ApplicationEnum.GuiDRV, exeName:="GuiDevice")
        shortcuts(4) = New Shortcut(application:=ApplicationEnum.GuiGRE, exeName:="GuiGRental", bCreate:=Not bNewCashDesk)
        shortcuts(5) = New Shortcut(application:=ApplicationEnum.GuiSale, exeName:="GuiSale", bCreate:=Not bNewCashDesk)
        ' Same executable as the previous entry but launched with the argument "adj"; its
        ' different application value gives it its own shortcut name and icon.
        shortcuts(6) = New Shortcut(application:=ApplicationEnum.GuiINVOICE, exeName:="GuiSale", bCreate:=Not bNewCashDesk, opt:="adj")
        shortcuts(7) = New Shortcut(application:=ApplicationEnum.GuiTransmission, exeName:="GuiTransmission", bCreate:=True)
        shortcuts(8) = New Shortcut(application:=ApplicationEnum.GuiSTO, exeName:="GuiStock", bCreate:=True)
        shortcuts(9) = New Shortcut(subFolder:=GDeclaration.EGUISubFolder.Tools, application:=ApplicationEnum.TskPrinting, exeName:="GTskPrinting", bCreate:=True)
        shortcuts(10) = New Shortcut(subFolder:=GDeclaration.EGUISubFolder.Tools, application:=ApplicationEnum.TskRental, exeName:="GTskRental", bCreate:=Not bNewCashDesk)
        shortcuts(11) = New Shortcut(subFolder:=GDeclaration.EGUISubFolder.Tools, application:=ApplicationEnum.GuiInfo, exeName:="GuiInfo", bCreate:=True)
        shortcuts(12) = New Shortcut(subFolder:=GDeclaration.EGUISubFolder.Tools, application:=ApplicationEnum.TskPhotoArchive, exeName:="GTskPhoto", bCreate:=True)
        shortcuts(13) = New Shortcut(subFolder:=GDeclaration.EGUISubFolder.Tools, application:=ApplicationEnum.GuiBD, exeName:="GuiKDReader", bCreate:=True)
        shortcuts(14) = New Shortcut(subFolder:=GDeclaration.EGUISubFolder.Tools, application:=ApplicationEnum.TskTraceViewer, exeName:="GuiTraceViewer", bCreate:=True)
        shortcuts(15) = New Shortcut(application:=ApplicationEnum.GuiGPP, exeName:="GuiCashDesk", bCreate:=bNewCashDesk)
        shortcuts(16) = New Shortcut(subFolder:=GDeclaration.EGUISubFolder.Tools, application:=ApplicationEnum.TskCheckUpdate, exeName:="GuiCheckUpdate", bCreate:=True)

        Return shortcuts
    End Function

    Private Shared Function CreateShorcuts(ByVal mainFolder As String, ByVal bCentral As Boolean) As Boolean
        Dim subFolder As String
        Dim bNewCashDesk As Boolean
        Dim currentFolder As String
        Dim ex As Exception

        subFolder = Path.Combine(mainFolder, GGlobal.GUII.MMessage.FindMessage(EGUIDomain.EGUIDSubFolder, GDeclaration.EGUISubFolder.Tools))

        ' currentFolder tracks which directory was being created, so the error report names the
        ' one that failed; CreateDirectory does nothing when the folder already exists.
        currentFolder = String.Empty
        Try
            currentFolder = mainFolder
            Directory.CreateDirectory(currentFolder)
            currentFolder = subFolder
            Directory.CreateDirectory(subFolder)
        Catch ex
            ' Logged at info level, and returning False makes CreateAllShortcuts stop before the
            ' next folder.
            GBasicGBGlobal_definst.GB.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.EInfo, "GShortcut", Reflection.MethodBase.GetCurrentMethod.ToString, currentFolder, "", 0, "")
            Return False
        End Try

        bNewCashDesk = GBasic.GGBasic.IsNewCashDesk

        ' The results of MakeShortcut are ignored, so one failed shortcut does not stop the
        ' others.
        If bCentral Then
            For Each shortcut As Shortcut In GetShortcutsExeCentral(bNewCashDesk)
                If shortcut.bCreate Then MakeShortcut(mainFolder, shortcut)
            Next
        End If


        For Each shortcut As Shortcut In GetShortcutsExeCashDesk(bNewCashDesk)
            If shortcut.bCreate Then MakeShortcut(mainFolder, shortcut)
        Next
        'shortcuts created, we notify the system of the change
        SHChangeNotify(SHCNE_ASSOCCHANGED, SHCNF_IDLIST, 0, 0)

        Return True
    End Function

    Private Shared Function MakeShortcut(ByVal Folder As String, ByVal shortcut As Shortcut) As Boolean
        Dim iconPath As String
        Dim strIconPathFolder As String

        Using link As New vbAccelerator.Components.Shell.ShellLink
            With link
                ' Target is targetDir plus target plus ".exe", e.g. the exe path with "GuiData"
                ' gives its GuiData.exe.
                If shortcut.isExeTarget Then
                    .Target = IO.Path.Combine(shortcut.targetDir, shortcut.target & ".exe")
                    .WorkingDirectory = shortcut.targetDir
                    ' A missing executable is treated as success and no shortcut is written, so
                    ' installs without a module simply lack its shortcut.
                    If Not File.Exists(.Target) Then
                        Return True
                    End If
                Else
                    .Target = shortcut.target
                End If

                ' The icon file is named after the enum member, e.g. ApplicationEnum.GuiDTA gives
                ' Picture\GuiDTA.ico under G7Path.
                If shortcut.application <> ApplicationEnum.Undefined Then
                    strIconPathFolder = GBasicGBGlobal_definst.GB.G7Path
                    strIconPathFolder = Path.Combine(strIconPathFolder, "Picture")
                    strIconPathFolder = Path.Combine(strIconPathFolder, shortcut.application.ToString)
                    iconPath = strIconPathFolder & ".ico"
                    ' The icon is written only when absent; an existing file is reused as is.
                    If Not File.Exists(iconPath) Then
                        Using stream As FileStream = File.OpenWrite(iconPath)
                            Using icon As System.Drawing.Icon = GGPLApplication_definst.GetApplicationIcon(shortcut.application)
                                icon.Save(stream)
                            End Using
                            stream.Flush()
                            stream.Dispose()
                        End Using
                    End If
                    .IconPath = iconPath
                End If

                ' Only entries built with opt, here the "adj" entry, get command-line arguments.
                If Not shortcut.opt Is Nothing Then
                    .Arguments = shortcut.opt
                End If

                ' A save failure returns False; the Using block disposes the link as well.
                Try
                    .Save(shortcut.GetShortcutFile(Folder))
                Catch
                    .Dispose()
                    Return False
                End Try
                .Dispose()
            End With
        End Using
        Return True
    End Function

    ''' <summary>
    ''' The results of DeleteShortcuts are ignored, so this returns True whenever the icon cleanup
    ''' does not throw.
    ''' </summary>
    Public Shared Function DeleteAllShortcuts() As Boolean
        Dim desktopFolder As String
        Dim startMenuFolder As String
        Dim picturesFolder As String

        desktopFolder = Path.Combine(GBasicGBGlobal_definst.GB.FSystem.SysSpecialFolder.GetDesktopDirectoryCommon(False), GGPLApplication_definst.GetProductName)
        startMenuFolder = Path.Combine(GBasicGBGlobal_definst.GB.FSystem.SysSpecialFolder.GetProgramsCommon(False), GGPLApplication_definst.GetProductName)

        DeleteShortcuts(desktopFolder)
        DeleteShortcuts(startMenuFolder)

        picturesFolder = Path.Combine(GBasicGBGlobal_definst.GB.G7Path, "Picture")
        ' File name patterns match the icon files named after Gui and GTsk application members;
        ' each failed delete is skipped silently.
        For Each fileP As String In Directory.GetFiles(picturesFolder, "Gui*.ico")
            Try
                ' Clears read-only and similar attributes so File.Delete can remove the file.
                File.SetAttributes(fileP, FileAttributes.Normal)
                File.Delete(fileP)
            Catch

            End Try
        Next

        For Each fileP As String In Directory.GetFiles(picturesFolder, "GTsk*.ico")
            Try
                File.SetAttributes(fileP, FileAttributes.Normal)
                File.Delete(fileP)
            Catch

            End Try
        Next

        Return True
    End Function

    ''' <summary>
    ''' Desktop first, then Start menu; a failure in the desktop folder returns False without
    ''' touching the Start menu.
    ''' </summary>
    Public Shared Function CreateAllShortcuts() As Boolean
        Dim bCentral As Boolean
        Dim desktopFolder As String
        Dim startMenuFolder As String

        desktopFolder = Path.Combine(GBasicGBGlobal_definst.GB.FSystem.SysSpecialFolder.GetDesktopDirectoryCommon(False), GGPLApplication_definst.GetProductName)
        startMenuFolder = Path.Combine(GBasicGBGlobal_definst.GB.FSystem.SysSpecialFolder.GetProgramsCommon(False), GGPLApplication_definst.GetProductName)

        bCentral = IsCentral()
        If Not CreateShorcuts(desktopFolder, bCentral) Then Return False
        If Not CreateShorcuts(startMenuFolder, bCentral) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Reads SetupType under the default user's installation key; a missing key, a missing value or
    ''' any value other than exactly "Sale" (case-sensitive) counts as central.
    ''' </summary>
    Private Shared Function IsCentral() As Boolean
        Dim setupTypeKey As Microsoft.Win32.RegistryKey
        Dim setupType As String

        setupTypeKey = Microsoft.Win32.Registry.Users.OpenSubKey(".Default\Software\IXNOREL\Installation")
        If setupTypeKey Is Nothing Then Return True

        Try
            setupType = CType(setupTypeKey.GetValue("SetupType", ""), String)
            Return Not (String.Compare(setupType, "Sale") = 0)
        Finally
            ' Finally closes the key on both the return and an exception path.
            setupTypeKey.Close()
        End Try

    End Function

    Private Shared Sub SHChangeNotify(ByVal wEventId As Int32, ByVal uFlags As Int32, ByVal dwItem1 As Int32, ByVal dwItem2 As Int32)
        ' No Windows shell here (shell32.dll): the desktop watches its folders itself.
    End Sub

    ''' <summary>
    ''' One shortcut entry: where the link goes (subfolder, application-based name), what it starts
    ''' (target, directory, arguments) and whether to create it.
    ''' </summary>
    Private Structure Shortcut

        Public subFolder As GDeclaration.EGUISubFolder
        Public application As ApplicationEnum
        Public target As String
        Public targetDir As String
        Public isExeTarget As Boolean
        Public opt As String
        Public bCreate As Boolean

        ''' <summary>
        ''' Exe in the GetExePath directory, placed directly in the main folder.
        ''' </summary>
        Public Sub New(ByVal application As ApplicationEnum, ByVal exeName As String, Optional ByVal bCreate As Boolean = True, Optional ByVal opt As String = Nothing)
            Me.subFolder = GDeclaration.EGUISubFolder.None
            Me.application = application
            Me.target = exeName
            Me.targetDir = GBasic.GGBasic.GetExePath
            Me.isExeTarget = True
            Me.opt = opt
            Me.bCreate = bCreate
        End Sub

        ''' <summary>
        ''' No opt parameter here, so Me.opt = opt leaves the field Nothing and these shortcuts get
        ''' no arguments.
        ''' </summary>
        Public Sub New(ByVal subFolder As GDeclaration.EGUISubFolder, ByVal application As ApplicationEnum, ByVal exeName As String, Optional ByVal bCreate As Boolean = True)
            Me.subFolder = subFolder
            Me.application = application
            Me.target = exeName
            Me.targetDir = GBasic.GGBasic.GetExePath
            Me.isExeTarget = True
            Me.opt = opt
            Me.bCreate = bCreate
        End Sub

        ''' <summary>
        ''' Like the previous constructor but with an explicit executable directory, and bCreate
        ''' must be given.
        ''' </summary>
        Public Sub New(ByVal subFolder As GDeclaration.EGUISubFolder, ByVal application As ApplicationEnum, ByVal exeName As String, ByVal exeDirectory As String, ByVal bCreate As Boolean)
            Me.subFolder = subFolder
            Me.application = application
            Me.target = exeName
            Me.targetDir = exeDirectory
            Me.isExeTarget = True
            Me.opt = opt
            Me.bCreate = bCreate
        End Sub


        ''' <summary>
        ''' Path is folder, then the subfolder's message text when a subfolder is set, then the
        ''' application's shortcut name, plus ".lnk"; e.g. folder F, subfolder Tools and name N give
        ''' F\Tools\N.lnk, with no subfolder F\N.lnk.
        ''' </summary>
        Public Function GetShortcutFile(ByVal folder As String) As String
            Dim path As String

            path = folder
            If subFolder <> GDeclaration.EGUISubFolder.None Then
                path = IO.Path.Combine(path, GGlobal.GUII.MMessage.FindMessage(EGUIDomain.EGUIDSubFolder, CInt(subFolder)))
            End If

            If Not application = ApplicationEnum.Undefined Then
                path = IO.Path.Combine(path, GGPLApplication_definst.GetApplicationShortcutName(application))
            End If

            path &= ".lnk"

            Return path
        End Function

    End Structure
End Class

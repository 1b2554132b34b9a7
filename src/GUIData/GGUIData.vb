' Holds the application-wide settings object that main stores in GGlobal.UI, and starts the
' program through Init. Its constructor creates the Config, MMessage and MHelp objects shared
' through GGlobal, which Init then fills from the subsystems and the GUIData.ini file. Init runs
' each step only while every earlier step has returned True, so the first failure skips the
' remaining steps and is passed back to main. LoadLanguages and UpdateLanguages read and write the
' same comma-separated Languages key.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Collections.Generic
Imports Torvozo.Internationalization
Imports Torvozo

Friend Class GGUIData

    Public Company As New GData.GCompany
    Public Cashier As New GData.GCashier
    Public CashDesk As New GData.GCashDesk
    Public ReturnList As Boolean
    Public MDataBaseName As String
    Public PictureName As String
    Public GCompany As String
    ''' <summary>
    ''' Copied into GCompany by Init; main compares the logged-in company code with it when deciding
    ''' frmData.Create.
    ''' </summary>
    Const CGCOMPANY As String = "ADMIN"

    ''' <summary>
    ''' Starting list only; LoadLanguages replaces it with the list read from the ini file.
    ''' </summary>
    Public Languages() As GData.GDeclaration.EListLanguage = {GData.GDeclaration.EListLanguage.fr, _
          GData.GDeclaration.EListLanguage.es, _
          GData.GDeclaration.EListLanguage.en, _
          GData.GDeclaration.EListLanguage.de, _
          GData.GDeclaration.EListLanguage.it, _
          GData.GDeclaration.EListLanguage.nl, _
          GData.GDeclaration.EListLanguage.pt, _
          GData.GDeclaration.EListLanguage.da}

    ' Copy in Excel
    Friend CopyBuffer As New GUI.GXArray
    Friend CopyBufferType As GData.GDeclaration.EPriceGroupType

    Public Function Init() As Boolean

        Init = True
        Init = UpgradeSupport.GGPLApplication_definst.Init()

        If Init Then
            Init = UpgradeSupport.GUIGUIGlobal_definst.GU.Init()
            UpgradeSupport.GUIGUIGlobal_definst.GU.ShowSplash(GPLApplication.ApplicationEnum.GUIData)
        End If

        ' Init GSafe
        If Init Then
            Init = UpgradeSupport.GSafeGSGlobal_definst.GSA.Init
        End If

        ' Init GD
        If Init Then
            Init = UpgradeSupport.GDataGDGlobal_definst.GD.Init
        End If


        ' Opens Dongle and Parameters
        If Init Then
            Init = UpgradeSupport.GDeviceGDevGlobal_definst.GDev.Init
        End If

        If Init Then
            Init = UpgradeSupport.GReportGRGlobal_definst.GR.InitRessources()
        End If

        ' -------------
        ' Init Config
        ' -------------
        If Init Then
            Config.Init(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath & "\Ini\GUIData.ini")
        End If

        Dim TmpStr As String
        If Init Then
            ' A missing Picture entry is not fatal: the name falls back to "" and start-up goes
            ' on.
            If Not Config.ReadString("Parameters", "Picture", "", PictureName) Then
                PictureName = ""
                Init = True
            End If
        End If

        If Init Then
            Init = Config.ReadString("Database", "Message", "", MDataBaseName)
            ' Runs even when the read failed, in which case MMessage.Init receives just the G7Path
            ' folder plus a backslash.
            MDataBaseName = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & MDataBaseName
            If Init Then
                Init = MMessage.Init(MDataBaseName)
            End If

            If Init Then
                ' Writes through the global UI, which main has already set to this instance before
                ' calling Init.
                Init = Config.ReadBoolean("Parameters", "ReturnList", True, UI.ReturnList)
            End If

            If Init Then
                LoadLanguages()
            End If
        End If

        TmpStr = ""
        If Init Then
            Init = Config.ReadString("Help", "HelpFile", "", TmpStr)
            MHelp.FileName = UpgradeSupport.GBasicGBGlobal_definst.GB.GHelpPath & "\" & TmpStr
        End If

        ' Set on every path, whether Init succeeded or not.
        GCompany = CGCOMPANY

        ' Reached on every path, including when GU.Init failed and ShowSplash was never called.
        UpgradeSupport.GUIGUIGlobal_definst.GU.UnloadSplash()

    End Function

    ''' <summary>
    ''' Joins the enum names with commas, e.g. {fr, en} gives "fr,en", the format LoadLanguages
    ''' parses back.
    ''' </summary>
    Public Sub UpdateLanguages()
        Dim sb As New StringBuilder
        Dim first As Boolean = True
        For Each l In GGlobal.UI.Languages
            If first Then
                first = False
            Else
                sb.Append(",")
            End If
            sb.Append(l.ToString())
        Next
        GGlobal.Config.WriteString("Parameters", "Languages", sb.ToString())
    End Sub

    Private Sub LoadLanguages()
        Dim pstrTmp As String = ""
        Dim plngLanguages As List(Of GData.GDeclaration.EListLanguage)
        ' The default string lists the same eight languages, in the same order, as the Languages
        ' field.
        Config.ReadString("Parameters", "Languages", "fr,es,en,de,it,nl,pt,da", pstrTmp)
        Dim plngsValues() As String = pstrTmp.Trim().Split(",")
        plngLanguages = New List(Of GData.GDeclaration.EListLanguage)
        For Each plngsValue As String In plngsValues
            ' Parsing ignores case, and entries that fail to parse are dropped, so "fr,xx,EN"
            ' yields {fr, en}. If none parse, the array is empty.
            Try
                plngLanguages.Add([Enum].Parse(GetType(GData.GDeclaration.EListLanguage), plngsValue, True))
            Catch
            End Try
        Next
        UI.Languages = plngLanguages.ToArray()
    End Sub

    ''' <summary>
    ''' Must run before Init, because Init reads Config, MMessage and MHelp.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        Config = New GBasic.GConfig
        MMessage = New GBasic.GMMessage
        MHelp = New GBasic.GMHelp
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        Config = Nothing
        MMessage = Nothing
        MHelp = Nothing
    End Sub

    Friend Sub InitialiseMailDataForReport(ByVal cr As GUI.GReportDoc, ByVal filename As String)
        cr.SetMailParam( _
                               Company.MailServerName.Value, _
                               Company.MailServerPort, _
                               Company.Mail.Value, _
                               filename, _
                               Company.MailServerLogin.Value, _
                               Company.MailServerPwd.Value, _
                               Company.MailSSL.Value)
    End Sub


End Class

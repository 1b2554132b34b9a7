' Keeps the printer settings as module-wide fields and loads and stores them under the "Param"
' section of a GConfig. It also pushes print mode, luminosity and contrast to the sbEvPrinter
' library. ReadConfig has to run before ApplyParamToPrinter, or the printer gets the field
' defaults instead of the configured values. SaveConfig writes back port, model, print mode, the
' three adjustments, rotation and CO370 compatibility.
Option Strict Off

Imports SelraLia
Imports GBasic

Friend Module GGlobal


#Region "GEvoSBDomain"
    Public Enum EGEvoSBDomain
        EConfigTest = 0
        EDomainStack
        GGEvoSb
    End Enum
#End Region


    Public Config As GConfig
    Public MaxRetryEncode As Integer = 10


    Public MMessage As GMMessage
    'True si imprimante avec transfert thermique
    Public bPrintModeThermo As Boolean

    ''' <summary>
    ''' Holds enum value 0 until ReadConfig loads the stored model.
    ''' </summary>
    Public KDModel As GDevice.GDeclaration.EEvoKDModel = CType(0, GDevice.GDeclaration.EEvoKDModel)
    Public AdjContrastThermo As Short
    Public AdjConstrastSublim As Short
    Public AdjLuminosity As Short
    Public bRotatePrint As Boolean
    Public bCompatCO370 As Boolean
    Public bNoControlBarCode As Boolean
    Public NumPortKD As Short
    Public bSBDebug As Boolean
    Public bDeleteExpiredlevels As Boolean
    Public bAutoRecycleRearStack As Boolean

    Public Declare Sub Sleep Lib "kernel32.dll" (ByVal dwMilliseconds As Integer)
    Public Declare Function GetTickCount Lib "kernel32.dll" () As Integer
    Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    Private _trace As New GTrace(TraceSourceEnum.GEvoSB)

    Public Sub SaveConfig(ByRef Config As GConfig)
        Config.WriteInteger("Param", "Port", NumPortKD)
        Config.WriteInteger("Param", "KDModel", CShort(KDModel))
        Config.WriteBoolean("Param", "PrintModeThermo", bPrintModeThermo)
        Config.WriteInteger("Param", "AdjContrastThermo", AdjContrastThermo)
        Config.WriteInteger("Param", "AdjConstrastSublim", AdjConstrastSublim)
        Config.WriteInteger("Param", "AdjLuminosity", AdjLuminosity)
        Config.WriteBoolean("Param", "RotatePrint", bRotatePrint)
        Config.WriteBoolean("Param", "CompatCO370", bCompatCO370)

    End Sub
    Public Sub ReadConfig(ByRef Config As GConfig, ByVal PrinterTypeCode As GDevice.GDeclaration.EPrinterType)
        Config.ReadInteger("Param", "Port", 4, NumPortKD)
        ' The value is read into a Short and then cast back, because the model field is an enum.
        Dim KDM As Short
        Config.ReadInteger("Param", "KDModel", 0, KDM)
        KDModel = CType(KDM, GDevice.GDeclaration.EEvoKDModel)
        Config.ReadBoolean("Param", "PrintModeThermo", True, bPrintModeThermo)
        Config.ReadInteger("Param", "AdjContrastThermo", 0, AdjContrastThermo)
        Config.ReadInteger("Param", "AdjConstrastSublim", 0, AdjConstrastSublim)
        Config.ReadInteger("Param", "AdjLuminosity", 0, AdjLuminosity)
        Config.ReadBoolean("Param", "RotatePrint", False, bRotatePrint)
        Config.ReadBoolean("Param", "CompatCO370", True, bCompatCO370)
        Config.ReadBoolean("Param", "NoControlBarCode", False, bNoControlBarCode)
        Config.ReadBoolean("Param", "SBDebug", False, bSBDebug)
        Config.ReadBoolean("Param", "DeleteExpired", True, bDeleteExpiredlevels)
        Config.ReadBoolean("Param", "AutoRecycleRearStack", True, bAutoRecycleRearStack)

        Dim maxRetirEncode As Short
        Config.ReadInteger("Param", "MaxRetryEncode", 10, maxRetirEncode)
        MaxRetryEncode = maxRetirEncode

        ' This runs after the stored value is read, so a ZXP9 always prints in thermal mode
        ' whatever the config says.
        If PrinterTypeCode = GDevice.GDeclaration.EPrinterType.ZXP9 Then
            bPrintModeThermo = True
        End If
    End Sub
    Public Sub ApplyParamToPrinter()
        ' With Option Strict Off, the Object returned by IIf is converted to the Byte parameter at
        ' run time: 0 for thermal, 3 for sublimation.
        sbEvSetPrintMode(IIf(bPrintModeThermo, SB_PRINTMODE_THERMO, SB_PRINTMODE_SUBLIM))
        ' Sublimation contrast goes in the colour slot, the third slot gets 0, and thermal
        ' contrast goes last.
        sbEvSetLuminositeContrast(AdjLuminosity, AdjConstrastSublim, 0, AdjContrastThermo)
    End Sub

    ''' <summary>
    ''' Gives "OK" for EEvoOK and otherwise the member name, so 14 becomes "EEvoCoverOpen"; a code
    ''' outside the enum yields its number as text.
    ''' </summary>
    Public Function GetErrorTextEvolis(ByVal cr As ErrorEvolis) As String
        If cr = ErrorEvolis.EEvoOK Then
            Return "OK"
        Else
            Return cr.ToString()
        End If
    End Function

#Region "Log del'application"
    ''' <summary>
    ''' Both overloads forward to the one GTrace tagged GEvoSB, so every message from this module
    ''' shares one source.
    ''' </summary>
    Public Sub Trace(ByVal level As TraceLevel, ByVal format As String, ByVal ParamArray params() As Object)
        _trace.Print(level, format, params)
    End Sub
    Public Sub Trace(ByVal level As TraceLevel, ByVal msg As String)
        _trace.Print(level, msg)
    End Sub
#End Region
End Module

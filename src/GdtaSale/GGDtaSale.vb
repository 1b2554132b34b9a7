' Runs one-time startup for the sale module and answers whether an order has been produced. Init
' brings up the dependent library globals in a fixed order and stops at the first one that fails.
' It then loads GdtaSale.ini, initializes messages from the file that ini names, and reads
' optional key card codes. A shared InitOK flag set at the end makes later calls return at once.
' The GGlobal module holds the shared instances and settings that both functions use.
Imports GBasic
Imports GSDControl

Public Class GGDtaSale

  Public Shared Function Init() As Boolean

  Dim appini As String = ""
  Dim keyc As String = ""


    ' A failed run leaves InitOK False, so the next call retries the whole sequence.
    If GGlobal.InitOK Then Return True

    Init = GGlobal.GBasicGBGlobal_definst.GB.Init(True)
    If Init = False Then Exit Function
    GGlobal.Error = GBasicGBGlobal_definst.GB.Error

    Init = GDataGDGlobal_definst.GD.Init()
    If Init = False Then Return False

    Init = GSaleGSLGlobal_definst.GSL.Init()
    If Init = False Then Exit Function

    Init = GGlobal.DallaBexGGCGlobal_definst.GGC.Init(False, "")
    If Init = False Then Exit Function

    Init = GDta.GGDta.Init()
    If Init = False Then Return False

    'GSDControl
    Init = GSDControlGSDGlobal_definst.GGSDC.Init()
    If Init = False Then Return False

    Init = MyGcard.GC.Init()
    If Init = False Then Return False

    ' The ini path depends on GB.GPath, so GB must be initialized before this line.
    config.Init(GGlobal.GBasicGBGlobal_definst.GB.GPath & "\Ini\GdtaSale.ini")
    'Database '''''''''''''''''''''''''''''''''''''

    If Init = True Then

      ' appini receives a file name that is later resolved against G7Path for the message setup.
      Init = config.ReadString("Database", "Message", "", appini,
                                False)

      If Init = False Then
        GGlobal.GBasicGBGlobal_definst.GB.ErrorInitMessage(GGBasic.MessageForInit(GGBasic.EInitMessages.EIMConfigError) & " GdtaSale.ini", "GGdtaSale", System.Reflection.MethodBase.GetCurrentMethod().Name, "")
      End If

    End If


    If Init = True Then

      Init = GGlobal.MMessage.Init(GGlobal.GBasicGBGlobal_definst.GB.G7Path & "\" & appini)
      If Init = False Then
        GGlobal.GBasicGBGlobal_definst.GB.ErrorInitMessage(GGBasic.MessageForInit(GGBasic.EInitMessages.EIMMessageError) & " " & "GdtaSale", "GGdtaSale", System.Reflection.MethodBase.GetCurrentMethod().Name, "")
      End If


    End If

    If Init Then

      ' KeyCards is split on semicolons, so a value like "A;B" gives {"A","B"}; an empty value
      ' leaves KeyCodes unchanged.
      Init = config.ReadString("Parameter", "KeyCards", "", keyc,
                                False)

      If Init Then
        If keyc <> "" Then
          KeyCodes = keyc.Split(";"c)
        End If
      End If
      ' Forcing True means a missing or unreadable KeyCards entry never fails startup.
      Init = True
    End If

    If Init Then InitOK = True

  End Function


  Public Shared Function IsOrderProduced(ByVal companyCode As String, ByVal externalReference As String) As Boolean

  Dim res As List(Of DallaBex.GOrder)

    res = GGlobal.DallaBexGGCGlobal_definst.GGC.GetProducedOrdersFromRef(New GBString(companyCode), New GBString(externalReference))

    ' A Nothing result and an empty list both count as not produced.
    If Not res Is Nothing AndAlso res.Count > 0 Then
      Return True
    Else
      Return False
    End If

  End Function
End Class

Module GGlobal
  Public Enum EGDTASLDomain
    EGSLGSaleGenerator = 1
  End Enum

  Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
  Friend InitOK As Boolean
  Friend MMessage As New GBasic.GMMessage
  Friend [Error] As GError
  Friend GDataGDGlobal_definst As New GData.GDGlobal
  Friend GSaleGSLGlobal_definst As New GSale.GSLGlobal
  Friend DallaBexGGCGlobal_definst As New DallaBex.GGCGlobal
  Friend GSDControlGSDGlobal_definst As New GSDControl.GSDGlobal
  ' The short names the generator files use for the same objects.
  Friend ReadOnly Property GBasicGBGlobal As GBasic.GBGlobal = GBasicGBGlobal_definst
  Friend ReadOnly Property GDataGDGlobal As GData.GDGlobal = GDataGDGlobal_definst
  Friend ReadOnly Property GSaleGSLGlobal As GSale.GSLGlobal = GSaleGSLGlobal_definst
  Friend ReadOnly Property DallaBexGGCGlobal As DallaBex.GGCGlobal = DallaBexGGCGlobal_definst
  Friend ReadOnly Property GSDControlGSDGlobal As GSDControl.GSDGlobal = GSDControlGSDGlobal_definst
  ''' <summary>
  ''' GD, GSL and GGC are read from their globals when the module initializes, which is before Init
  ''' runs.
  ''' </summary>
  Friend ReadOnly Property GD As GData.GGData = GDataGDGlobal_definst.GD
  Friend ReadOnly Property GSL As GSale.GGSale = GSaleGSLGlobal_definst.GSL
  Friend ReadOnly Property GGC As DallaBex.GDallaBex = DallaBexGGCGlobal_definst.GGC

  Friend MyGcard As New GCard.GCGlobal
  Friend config As New GBasic.GConfig
  Friend Pers2B2C As GPersonToClient
  Friend trace As New SelraLia.GTrace(SelraLia.TraceSourceEnum.GDTASale)

  ''' <summary>
  ''' Stays Nothing unless Init reads a non-empty KeyCards value.
  ''' </summary>
  Friend KeyCodes As String()

  Friend HistoryLog As GBasic.GLogFile

End Module

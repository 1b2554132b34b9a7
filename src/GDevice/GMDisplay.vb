' Keeps one display configuration in memory. FindDisplayInConfig fills it from the Display section
' of the device config, AddNewDisplay overwrites it from a caller's object, and FindDisplay copies
' it out and reports whether a display exists. All copies go field by field through CopyDisplay,
' so the held object is never handed out or replaced by the caller's instance. GGlobal.GDevI must
' be set before FindDisplayInConfig runs.
Imports GBasic
Imports UpgradeSupport.GBasicGBGlobal_definst

Friend Class GMDisplay

#Region "Member variables"

    Private mvarDisplay As GDisplay

#End Region

#Region "Methods"
    Sub New()
        mvarDisplay = New GDisplay
    End Sub

    Public Sub FindDisplayInConfig()
        Dim LValue As Short
        Dim LValueString As String
        LValueString = ""
        GGlobal.GDevI.Config.ReadInteger("Display", "ExistDisplay", 0S, LValue)
        ' Only a stored value of exactly 1 enables the display; any other value, including the 0
        ' passed as default, leaves it off.
        mvarDisplay.ExistDisplay = LValue = 1
        GGlobal.GDevI.Config.ReadInteger("Display", "DisplayType_Code", 1S, LValue)
        mvarDisplay.DisplayType.Code = CType(LValue, GDeclaration.EDisplayType)
        GGlobal.GDevI.Config.ReadString("Display", "DisplayType_Label", "", LValueString)
        mvarDisplay.DisplayType.Label.Value = Trim(LValueString)
        GGlobal.GDevI.Config.ReadString("Display", "Param", "COM1", LValueString)
        mvarDisplay.Param = Trim(LValueString)
        GGlobal.GDevI.Config.ReadString("Display", "Message", "", LValueString)
        mvarDisplay.Message = Trim(LValueString)
        ' Only the Citizen, Epson and KC350 types are accepted; any other type code forces
        ' ExistDisplay to False even when the config set it to 1.
        Select Case mvarDisplay.DisplayType.Code
            Case GDeclaration.EDisplayType.EDTCitizen
            Case GDeclaration.EDisplayType.EDTEpson
            Case GDeclaration.EDisplayType.EDTKC350
            Case Else
                mvarDisplay.ExistDisplay = False
        End Select
    End Sub

    Public Sub AddNewDisplay(ByVal Display As GDisplay)
        CopyDisplay(Display, mvarDisplay)
    End Sub

    Public Function FindDisplay(ByVal Display As GDisplay) As Boolean
        CopyDisplay(mvarDisplay, Display)
        Return mvarDisplay.ExistDisplay
    End Function

    Private Sub CopyDisplay(ByVal DisplaySource As GDisplay, ByVal DisplayDest As GDisplay)
        DisplayDest.Message = DisplaySource.Message
        DisplayDest.Param = DisplaySource.Param
        DisplayDest.DisplayType.Code = DisplaySource.DisplayType.Code
        DisplayDest.DisplayType.Label.Value = DisplaySource.DisplayType.Label.Value
        DisplayDest.ExistDisplay = DisplaySource.ExistDisplay
    End Sub
#End Region

End Class

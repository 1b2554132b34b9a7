' Holds at most one camera setting. It is built from the Camera config section or by AddNewCamera,
' and cleared by DeleteCamera. FindCamera clones it into the caller's object and returns whether
' one is held, leaving the caller's object untouched when none is.
Imports GBasic
Imports UpgradeSupport.GBasicGBGlobal_definst

Public Class GMPhoto

#Region "Member variables"
    Private mvarCamera As GCamera

#End Region

#Region "Methods"
    Public Sub LoadCameraConfig()
        Dim rep As String = ""
        ' The camera is built only when ReadString returns True for existCamera; the string read
        ' is not inspected, and otherwise mvarCamera keeps its previous value.
        If GGlobal.GDevI.Config.ReadString("Camera", "existCamera", "", rep) Then
            Dim numDriver As Integer
            Call GGlobal.GDevI.Config.ReadLong("Camera", "NumDriver", 0, numDriver)
            Dim directShow As Boolean
            Call GGlobal.GDevI.Config.ReadBoolean("Camera", "DirectShow", False, directShow)

            mvarCamera = New GCamera(numDriver, directShow)
        End If
    End Sub

    Public Function FindCamera(ByRef Camera As GCamera) As Boolean

        If mvarCamera Is Nothing Then
        Else
            mvarCamera.CloneTo(Camera)
        End If

        Return Not (mvarCamera Is Nothing)
    End Function

    Public Sub AddNewCamera(numDriver As Integer, directShow As Boolean)
        mvarCamera = New GCamera(numDriver, directShow)
    End Sub

    Public Sub DeleteCamera()
        mvarCamera = Nothing
    End Sub
#End Region

End Class

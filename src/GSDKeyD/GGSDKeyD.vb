''' <summary>
''' Initializes the GSDKeyD component once: the base, device, data and control layers in that order,
''' then its ini file and message database. InitOK short-circuits later calls.
''' </summary>
Public Class GGSDKeyD
    Public Function Init() As Boolean
        Dim sDataBase As String = ""

        ' InitOK is set only after every step succeeds, so a failed call leaves it False and the
        ' next call retries from the first layer.
        If InitOK Then
            Return True
        End If

        'GBasic, GData, GDevice initialisieren
        If Not GB.Init Then
            ' Exit Function returns the Boolean default, False.
            Exit Function
        End If

        If Not GDev.Init Then
            Exit Function
        End If

        If Not GD.Init Then
            Exit Function
        End If

        'Nun das Device-Objekt einrichten
        If Not GGSDC.Init Then
            Exit Function
        End If

        Config.Init(GB.GPath & "\Ini\GSDKeyD.ini")
        ' A missing database name and a failed MMessage.Init both go to GB.ErrorInitMessage and
        ' reach End Function, returning False.
        If Not Config.ReadString("Database", "Message", "", sDataBase) Then
            GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMConfigError) & " GSDKeyD.ini",
                Me.GetType.Name, Reflection.MethodBase.GetCurrentMethod.Name)
        ElseIf Not MMessage.Init(GB.G7Path & "\" & sDataBase) Then
            GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMDataBase) & " GSDKeyD",
                Me.GetType.Name, Reflection.MethodBase.GetCurrentMethod.Name)
        Else
            InitOK = True
            Return True
        End If
    End Function
End Class

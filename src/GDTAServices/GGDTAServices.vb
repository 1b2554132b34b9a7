Imports GBasic

Public Class GGDTAServices
    '***********************************************************************************************
    Private _isInitOK As Boolean = False    'Var, um festzustellen, ob die statische Initialisierung
    'erfolgreich war
    Private Shared _myInstance As GGDTAServices   'Var für den Zugriff auf Dbase := Instancevar
    ''' <summary>
    ''' Built once when the class is first used, so MyGBasic.G7Path must already be valid by then.
    ''' </summary>
    Private Shared _cMessagePath As String = IO.Path.Combine(IO.Path.Combine(GGlobal.MyGBasic.G7Path, "Message"), "GMGDTAServices.mdb")
    '***********************************************************************************************
    'Interface zur Instance der Dbase
    Public Shared ReadOnly Property MyInstance() As GGDTAServices
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GGDTAServices()
            End If
            Return _myInstance
        End Get
    End Property
    '***********************************************************************************************
    Private Sub New()
        'Im Konstruktor nur die instanzbezogenen Vars initialisieren
        'NIE die statischen neu initialisieren
    End Sub
    '***********************************************************************************************
    Public Function Init() As Boolean
        Dim myResult As Boolean = True

        ' After one successful run, later calls skip every Init and return True.
        If Not _isInitOK Then
            ' Every Init runs; the returned value is False if any of them fails.
            myResult = GGlobal.MyGSale.Init()
            myResult = GGlobal.MyGData.Init() And myResult
            myResult = GGlobal.MyGClient.Init(False, "GDTAServices") And myResult
            myResult = GGlobal.MyGSDControl.Init() And myResult

            ' Returning here leaves _isInitOK False, so the next call repeats all Inits.
            If GGlobal.MyGMessage.Init(_cMessagePath) = False Then
                Return False
            End If
            'Flag setzen, daß die statischen Initialisierungen erfolgreich waren
            _isInitOK = myResult
        End If
        Return myResult
    End Function
End Class

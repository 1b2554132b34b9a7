''' <summary>
''' Module fields are process-wide and shared by every class in the namespace. There is one copy per
''' process, not per object.
''' </summary>
Module GGlobal
    ''' <summary>
    ''' Set False when GIGlobal first creates GII.
    ''' </summary>
    Public InitOK As Boolean
    Public MMessage As GBasic.GMMessage
    Public MDB As GBasic.GMDB
    Public MInvoice As GMInvoice
    Public MPayment As GMPayment
    Public MFollowUp As GMFollowUp
    Public MLetter As GMLetter
    Public GII As GGInvoicing
    Public DATEFORM As String

    ''' <summary>
    ''' These are fRequest values for SQLConfigDataSource, from the ODBC installer API. Its string
    ''' arguments are marshalled as ANSI by Declare, and a nonzero return means success.
    ''' </summary>
    Public Const ODBC_ADD_DSN As Short = 1 ' // ADD DATA SOURCE
    Public Const ODBC_CONFIG_DSN As Short = 2 ' // CONFIGURE (EDIT) DATA SOURCE
    Public Const ODBC_REMOVE_DSN As Short = 3 ' // REMOVE DATA SOURCE
    Public Const ODBC_ADD_SYS_DSN As Short = 4 ' // ADD SYSTEM DATA SOURCE
    Public Const ODBC_CONFIG_SYS_DSN As Short = 5 ' // EDIT SYSTEM DATA SOURCE

    ' Parametre ok
    Public Const vbAPINull As Integer = 0 ' NULL Pointer

    '
    ' Les déclarations pour réaliser l'ODBC
    '
    ' BOOL SQLConfigDataSource(HWND hwndParent, WORD fRequest,
    ' LPCSTR lpszDriver, LPCSTR lpszAttributes);

    Declare Function SQLConfigDataSource Lib "ODBCCP32.DLL" (ByVal hwndParent As Integer, ByVal fRequest As Integer, ByVal lpszDriver As String, ByVal lpszAttributes As String) As Integer

End Module

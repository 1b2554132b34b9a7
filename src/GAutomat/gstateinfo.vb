' Persists the vending automat's supervision state for one cash desk in a text configuration file,
' named after the cash desk code, under the base path's SupervisionAutomat folder. Init must
' succeed before any read or write, because it points the shared GConfig at that file. Values sit
' in a State section, a Feeder section with two feeder states, and a Command section holding the
' pause mode and message. Each reader passes a default for the key, and enums are stored as their
' integer values.
Option Strict Off
Option Explicit On
Public Class GStateInfo
	
	Private StateSuper As New GBasic.GConfig
	
    Private Const SECTSTATE As String = "State"
    Private Const SECTCOMMAND As String = "Command"
    ''' <summary>
    ''' Returns False when the base support fails to initialise, leaving the config without a file.
    ''' </summary>
    Public Function Init(ByVal cashDeskCode As String) As Boolean

        If Not UpgradeSupport.GB.Init(True, "", "") Then Return False
		
		StateSuper.bUseOpenFile = True
		
		StateSuper.Init(UpgradeSupport.GB.GPath & "\SupervisionAutomat\" & cashDeskCode & ".txt")
		Init = True
		
	End Function

	
	Public Sub Write_AutomatState(ByVal vData As GDeclaration.EStateSuper)
		StateSuper.WriteInteger(SECTSTATE, "Automat", CShort(vData))
		
	End Sub
	
	
	Public Function Read_AutomatState() As GDeclaration.EStateSuper
        Dim state As Int32

        ' The default passed here is 0, so an unwritten state comes back as the enum member with
        ' value 0.
        StateSuper.ReadLong(SECTSTATE, "Automat", 0, state)

        Read_AutomatState = CType(state, GDeclaration.EStateSuper)
		
	End Function

	
	Public Sub Write_ReceiptState(ByVal vData As GDeclaration.EReceiptState)
        StateSuper.WriteLong(SECTSTATE, "Receipt", CShort(vData))
	End Sub

    Public Function Read_ReceiptState() As GDeclaration.EReceiptState
        Dim receiptState As Int32

        StateSuper.ReadLong(SECTSTATE, "Receipt", 0, receiptState)

        Read_ReceiptState = CType(receiptState, GDeclaration.EReceiptState)
	End Function
	
	
	Public Sub Write_SendTransactionState(ByVal vData As Boolean)
		
		StateSuper.WriteBoolean(SECTSTATE, "SendTransaction", vData)
		
	End Sub
	
	
	Public Function Read_SendTransactionState() As Boolean
        Dim sendState As Boolean
        StateSuper.ReadBoolean(SECTSTATE, "SendTransaction", False, sendState)
        Read_SendTransactionState = sendState
	End Function
	
	
	Public Sub Write_SendTransactionDate(ByVal vData As Date)
		
		StateSuper.WriteDate(SECTSTATE, "SendTransactionDate", vData)
		
	End Sub
	
	
	Public Function Read_SendTransactionDate() As Date
        Dim sendDate As Date
        ' A missing date falls back to the fixed literal instead of an empty Date.
        StateSuper.ReadDate(SECTSTATE, "SendTransactionDate", #1/1/2000#, sendDate)
        Read_SendTransactionDate = sendDate
	End Function
	
	
	Public Sub Write_NumberOfTransactions(ByVal vData As Short)
		
		StateSuper.WriteInteger(SECTSTATE, "Transactions", vData)
		
	End Sub
	
	
	Public Function Read_NumberOfTransactions() As Short
		Dim tmp As Short
		StateSuper.ReadInteger(SECTSTATE, "Transactions", 0, tmp)
		Read_NumberOfTransactions = tmp
	End Function
	
	
	Public Sub Write_FeederState1(ByVal vData As GDeclaration.EFeederState)
		StateSuper.WriteInteger("Feeder", "State1", CShort(vData))
	End Sub
	
	
	Public Sub Write_FeederState2(ByVal vData As GDeclaration.EFeederState)
		StateSuper.WriteInteger("Feeder", "State2", CShort(vData))
	End Sub
	
	
	''' <summary>
	''' Combines the two feeders into one state. An unknown second feeder defers to the first, and
	''' an unknown first feeder makes the result unknown. Empty needs both feeders empty, and near
	''' empty needs one near empty while the other is not OK. Every other mix reports OK, so one
	''' working feeder hides the other's emptiness: State1 EMPTY with State2 OK gives OK, while
	''' NEAR_EMPTY with EMPTY gives NEAR_EMPTY.
	''' </summary>
	Public Function Read_FeederState() As GDeclaration.EFeederState
		Dim FS1, FS2 As GDeclaration.EFeederState
		FS1 = Read_FeederState1
		FS2 = Read_FeederState2
		
		If FS2 = GDeclaration.EFeederState.EFS_UNKNOWN Then
            Read_FeederState = FS1
        ElseIf FS1 = GDeclaration.EFeederState.EFS_UNKNOWN Then
            Read_FeederState = GDeclaration.EFeederState.EFS_UNKNOWN
        ElseIf FS1 = GDeclaration.EFeederState.EFS_EMPTY And FS2 = GDeclaration.EFeederState.EFS_EMPTY Then
            Read_FeederState = GDeclaration.EFeederState.EFS_EMPTY
        ElseIf (FS1 = GDeclaration.EFeederState.EFS_NEAR_EMPTY And (Not FS2 = GDeclaration.EFeederState.EFS_OK)) Or (FS2 = GDeclaration.EFeederState.EFS_NEAR_EMPTY And (Not FS1 = GDeclaration.EFeederState.EFS_OK)) Then
            Read_FeederState = GDeclaration.EFeederState.EFS_NEAR_EMPTY
        Else
            Read_FeederState = GDeclaration.EFeederState.EFS_OK
		End If
	End Function
	
	
	Public Function Read_FeederState1() As GDeclaration.EFeederState
		Dim val1 As Short
		val1 = 0
		StateSuper.ReadInteger("Feeder", "State1", 0, val1)
        Read_FeederState1 = CType(val1, GDeclaration.EFeederState)
	End Function
	
	
	Public Function Read_FeederState2() As GDeclaration.EFeederState
		Dim val2 As Short
		val2 = 0
		StateSuper.ReadInteger("Feeder", "State2", 0, val2)
        Read_FeederState2 = CType(val2, GDeclaration.EFeederState)
	End Function
	
	
	Public Sub GetPause(ByRef bPause As Boolean, ByRef msg As String)
		bPause = False
		msg = ""
		Dim newMsg As GBasic.GBString
		Dim Mode As Short
		StateSuper.ReadInteger(SECTCOMMAND, "Mode", 0, Mode)
		' Mode 0 means no pause, and the message stays empty without the Msg key being read.
		If Mode = 0 Then Exit Sub
		bPause = True
		StateSuper.ReadString(SECTCOMMAND, "Msg", "", msg, False)
		newMsg = New GBasic.GBString
        newMsg.Value = msg
        ' The file keeps line breaks as "|" so the message fits on one line, and SetPause applies
        ' the reverse replacement before writing.
        newMsg.Replace("|", vbCrLf)
        msg = newMsg.Value
	End Sub
	
	Public Sub SetPause(ByVal bPause As Boolean, ByVal msg As String)
        Dim newMsg As GBasic.GBString
        newMsg = New GBasic.GBString
        newMsg.Value = msg
        newMsg.Replace(vbCrLf, "|")
        msg = newMsg.Value
        ' Pause is stored as 1 or 0, matching the zero test in GetPause.
        StateSuper.WriteInteger(SECTCOMMAND, "Mode", CShort(IIf(bPause, 1, 0)))
        StateSuper.WriteString(SECTCOMMAND, "Msg", msg)
    End Sub
End Class

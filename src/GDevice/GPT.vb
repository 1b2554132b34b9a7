' Loads payment terminal settings from the "PaymentTerminal" configuration section and maps
' payment types to terminal modes. LoadPT fills the shared GPT instance that FindPT returns and
' SavePT replaces. LoadPT writes into whichever instance is current, so a SavePT made before it
' changes where the settings land. Payment links are kept as copies: adding, listing and looking
' one up each clone a GPTLink, so callers never hold the stored objects. A GPTDriver subclass gets
' a GPT, and Debit finds the link for a payment type, then passes the terminal's Wait and Question
' flags and the link's mode to the subclass's DebitPT.
Option Strict On
Option Explicit On
Imports GBasic
Imports System.Exception
Imports System.IO
Imports System.Windows.Forms
Imports System.ComponentModel
Imports GDeclaration
Imports GKDLibCS
Imports SelraLia

''' <summary>
''' Information about payent.
''' </summary>
Public Class GPT
    Private mvarPTCode As String
    Private mvarParam As String
    Private mvarAutomatic As Boolean
    ''' <summary>
    ''' Starts True, matching LoadPT's default of 1 when the Wait key is absent.
    ''' </summary>
    Private mvarWait As Boolean = True
    Private mvarQuestion As Boolean
    Private mvarPaymentLinks As New List(Of GPTLink)

    ''' <summary>
    ''' PT type code.
    ''' </summary>
    Public Property PTCode() As String
        Get
            Return mvarPTCode
        End Get
        Set(ByVal Value As String)
            mvarPTCode = Value
        End Set
    End Property

    Public ReadOnly Property PaymentTerminal() As GPaymentTerminal
        Get
            ' The plugin is looked up from the current PTCode on every read, so changing PTCode
            ' changes the terminal returned.
            Return GPaymentTerminal.GetPlugin(PTCode)
        End Get
    End Property

    ''' <summary>
    ''' PT connection parameters
    ''' </summary>
    Public Property Param() As String
        Get
            Param = mvarParam
        End Get
        Set(ByVal Value As String)

            mvarParam = Value

        End Set
    End Property

    ''' <summary>
    ''' Payment supported for Payment today
    ''' </summary>
    Public Property Question() As Boolean
        Get
            Question = mvarQuestion
        End Get
        Set(ByVal Value As Boolean)
            mvarQuestion = Value
        End Set
    End Property

    ''' <summary>
    ''' True if PT must be started when GDevice kernel initialize driver
    ''' </summary>
    Public Property Automatic() As Boolean
        Get
            Automatic = mvarAutomatic
        End Get
        Set(ByVal value As Boolean)

            mvarAutomatic = value

        End Set
    End Property
    ''' <summary>
    '''  True if debit function should be synchronized
    ''' </summary>
    Public Property wait() As Boolean
        Get
            wait = mvarWait
        End Get
        Set(ByVal Value As Boolean)
            mvarWait = Value
        End Set
    End Property
    ''' <summary>
    ''' Each call builds a new array of copies, so editing the returned links leaves this GPT
    ''' unchanged; use AddPaymentLink to store one.
    ''' </summary>
    Public ReadOnly Property PaymentLinks() As GPTLink()
        Get
            Dim list As New List(Of GPTLink)
            For Each item In mvarPaymentLinks
                list.Add(item.CloneTo)
            Next
            Return list.ToArray
        End Get
    End Property
    Public Sub AddPaymentLink(ByVal link As GPTLink)
        mvarPaymentLinks.Add(link.CloneTo)
    End Sub

    ''' <summary>
    ''' The comparison ignores case and the first match wins, so a later link with the same type is
    ''' never returned. The result is a copy, or Nothing when no link matches.
    ''' </summary>
    Public Function FindG7PaymentType(ByVal g7PaymentType As String) As GPTLink
        For Each item In mvarPaymentLinks
            If item.G7Type.Equals(g7PaymentType, StringComparison.OrdinalIgnoreCase) Then
                Return item.CloneTo
            End If
        Next
        Return Nothing
    End Function


#Region "Static Methods"
    ''' <summary>
    ''' Created when the type is first used, so FindPT returns an instance even before any SavePT.
    ''' </summary>
    Private Shared mvarPT As New GPT
    Public Shared Sub SavePT(ByVal PT As GPT)
        mvarPT = PT
    End Sub
    Public Shared Function FindPT() As GPT
        Return mvarPT
    End Function
#End Region

    ''' <summary>
    ''' Links are appended to the current instance's list without clearing it, so loading twice into
    ''' the same instance keeps the earlier links ahead of the new ones.
    ''' </summary>
    Friend Shared Sub LoadPT()
        Dim Newtype As Boolean
        Dim auto As Short
        Dim nbopay As Short
        Dim nWait As Short

        'Loading PT definition from config file
        GDevI.Config.ReadInteger("PaymentTerminal", "Automatic", 0, auto)
        ' Only the exact value 1 enables automatic start; 2, for example, gives False.
        mvarPT.Automatic = auto = 1

        Dim oldCode As String = Nothing
        GDevI.Config.ReadString("PaymentTerminal", "PTType_Code", "", oldCode, False)

        ' Codes 1 and 3 to 6 select the Concert terminal and turn on mode conversion. Codes 0 and
        ' 2 clear the terminal and force Automatic off. Any other value is used as the plugin code
        ' as it stands.
        Select Case oldCode
            Case "1", "3", "4", "5", "6"
                mvarPT.PTCode = GPaymentTerminal.ConcertPaymentTerminal.Id
                Newtype = True
            Case "0", "2"
                mvarPT.PTCode = ""
                mvarPT.Automatic = False
            Case Else
                mvarPT.PTCode = oldCode
        End Select

        Dim paramValue As String = Nothing
        ' Defaults to COM1 when the key is absent; surrounding spaces are trimmed.
        GDevI.Config.ReadString("PaymentTerminal", "Param", "COM1", paramValue, False)
        mvarPT.Param = Trim(paramValue)

        GDevI.Config.ReadInteger("PaymentTerminal", "Wait", 1, nWait)
        mvarPT.wait = nWait = 1

        GDevI.Config.ReadBoolean("PaymentTerminal", "Question", False, mvarPT.Question)

        GDevI.Config.ReadInteger("PaymentTerminal", "NbPayments", 0, nbopay)

        ' A count of zero or less runs no iterations and adds no links.
        For i As Integer = 1 To nbopay
            Dim entry As String = Nothing
            GDevI.Config.ReadString("PaymentTerminal", "Payment" & i, "", entry, False)
            ' Each entry must hold a comma. An entry without one, including a missing entry, is
            ' skipped.
            Dim comma As Integer = InStr(entry, ",")
            If comma = 0 Then Continue For
            ' The split is at the first comma, so "CB, 1" gives type "CB" and mode "1", and any
            ' later commas stay in the mode.
            Dim paymentType As String = Trim(Left(entry, comma - 1))
            Dim mode As String = Trim(Mid(entry, comma + 1))
            ' Only for the numeric codes above: modes 0 and 1 are kept, 2 becomes "C" and anything
            ' else becomes "0", so "VISA,5" stores mode "0". For other codes the mode is stored as
            ' read.
            If Newtype Then
                If mode <> "0" And mode <> "1" Then
                    If mode = "2" Then
                        'changed 2->C for charge
                        mode = "C"
                    Else
                        mode = "0"
                    End If
                End If
            End If
            mvarPT.AddPaymentLink(New GPTLink(paymentType, mode))
        Next

    End Sub


End Class

Public Class GPTLink
    Implements ICloneable
    Public Sub New(ByVal g7Type As String, ByVal ptmode As String)
        _G7Type = g7Type
        _PTMode = ptmode
    End Sub

    Private _G7Type As String
    Public Property G7Type() As String
        Get
            Return _G7Type
        End Get
        Set(ByVal value As String)
            _G7Type = value
        End Set
    End Property
    Private _PTMode As String
    Public Property PTMode() As String
        Get
            Return _PTMode
        End Get
        Set(ByVal value As String)
            _PTMode = value
        End Set
    End Property

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return CloneTo()
    End Function
    ''' <summary>
    ''' The copy shares the two strings, which are immutable, so changing its properties never
    ''' affects the source.
    ''' </summary>
    Public Function CloneTo() As GPTLink
        Return New GPTLink(_G7Type, _PTMode)
    End Function
End Class


Public MustInherit Class GPTDriver
    Implements IDisposable
    Public m_PT As GPT

    Public MustOverride Function Init() As Boolean
    Public MustOverride Sub Dispose() Implements System.IDisposable.Dispose
    Protected MustOverride Function DebitPT(ByVal Amount As Double, _
                   ByVal CodeDevise As String, ByVal CashDeskNR As String, ByVal WaitFctMode As Boolean, ByVal Question As Boolean, ByVal PaymentMode As String) As Boolean

    Public Sub New(ByVal PT As GPT)
        MyBase.New()
        m_PT = PT
    End Sub
    Public Function Debit(ByVal Amount As Double, ByVal CodeDevise As String, _
   ByVal CashDeskNR As String, ByVal g7PaymentType As String) As Boolean
        Dim gLink As GPTLink
        gLink = m_PT.FindG7PaymentType(g7PaymentType)
        ' A payment type with no link is reported as a success without reaching the terminal.
        If gLink Is Nothing Then
            Return True
        Else
            ' The subclass's result is returned unchanged.
            Return Me.DebitPT(Amount, CodeDevise, CashDeskNR, m_PT.wait, m_PT.Question, gLink.PTMode)
        End If

    End Function

End Class

Public Class GRBackground
    Public BackgroundCode As String
End Class

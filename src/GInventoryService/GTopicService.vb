' Builds the topic tree for the ticketing area and supplies its task pads and object pads. Topic
' ids are path strings made by joining the n-constants, for example Ticketing/CashDesk/ActionPad/.
' GetTaskPad and GetObjectPad match these same ids again. Sub-topics are filtered by the logged-in
' cashier's rights, only one task pad is alive at a time, and object pads are cached per topic and
' user.
Option Explicit On
Option Strict On

Imports System.Drawing
Imports TorvoZo.Windows.Forms
Imports TorvoZo.Resources
Imports Torvozo.ConfiguratorServices
Imports Torvozo.Services
Imports Torvozo.PresentationLayer

Public Class GTopicService
	Inherits TopicService

	''' <summary>
	''' Message domain for topic labels; the public constants below are the message numbers within
	''' it.
	''' </summary>
	Public Const _cDomain As Integer = 2

	Public Const _cTicketing As Integer = 0
	Public Const _cDataPresentation As Integer = 1
	Public Const _cCashDesk As Integer = 2
	Public Const _cActionPad As Integer = 3
	Public Const _cPreferences As Integer = 4

	''' <summary>
	''' Path segments; each ends in a slash, so concatenation yields ids such as
	''' Ticketing/CashDesk/.
	''' </summary>
	Private Const nTicketing As String = "Ticketing/"
	Private Const nDataPresentation As String = "DataPresentation/"
	Private Const nCashDesk As String = "CashDesk/"
	Private Const nActionPad As String = "ActionPad/"
	Private Const nPreference As String = "Preference/"

	Private Shared _myInstance As GTopicService
	Public Shared ReadOnly Property MyInstance() As GTopicService
		Get
			If _myInstance Is Nothing Then
				_myInstance = New GTopicService()
			End If
			Return _myInstance
		End Get
	End Property

	Private Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Object pads are cached by topic id and login user and reused on later requests.
	''' </summary>
	Private _objectPadList As New Hashtable()
	''' <summary>
	''' The task pad handed out last; it is disposed when the next one is requested.
	''' </summary>
	Private _currentTaskPad As TaskPadControl = Nothing

	Public Overrides Function GetRootTopics(login As LoginView) As TopicView()
		Return New TopicView() {
			New TopicView(nTicketing, GGlobal.MyGMessage.FindMessage(_cDomain, _cTicketing), TopicTypeEnum.TaskPad,
                             TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Objects.Topic", 32, 32))
           }
       End Function

	Public Overrides Function GetSubTopics(login As LoginView, topic As TopicView) As TopicView()
		' The cashier may be Nothing, and then every right-guarded entry is left out.
		Dim act As GData.GCashier = HelperModule.GetGCashier(login.UserId)
		If topic.Id = nTicketing Then
			Dim subTopics As New List(Of TopicView)(2)
			If act IsNot Nothing AndAlso act.Allow("SCDIDataPresentation") Then
				subTopics.Add(New ObjectPadTopicView(nTicketing & nDataPresentation, GGlobal.MyGMessage.FindMessage(_cDomain, _cDataPresentation), ObjectPadTypeEnum.DataPresentation, TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Objects.DataPresentation", 16, 16)))
			End If
			' The cash-desk sub-topic needs no right and is always listed under Ticketing.
			subTopics.Add(New TopicView(nTicketing & nCashDesk, GGlobal.MyGMessage.FindMessage(_cDomain, _cCashDesk), TopicTypeEnum.TaskPad, TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Objects.Topic", 32, 32)))
               Return subTopics.ToArray()
           ElseIf topic.Id = nTicketing & nCashDesk Then
               Dim subTopics As New List(Of TopicView)(2)
               If act IsNot Nothing AndAlso act.Allow("SCDIActionPad") Then
                   subTopics.Add(New ObjectPadTopicView(nTicketing & nCashDesk & nActionPad, GGlobal.MyGMessage.FindMessage(_cDomain, _cActionPad), ObjectPadTypeEnum.ActionPad, ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.ActionPad", 16, 16)))
               End If
               If act IsNot Nothing AndAlso act.Allow("SCDIPreference") Then
                   subTopics.Add(New ObjectPadTopicView(nTicketing & nCashDesk & nPreference, GGlobal.MyGMessage.FindMessage(_cDomain, _cPreferences), ObjectPadTypeEnum.Preference, TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.CashDeskPreferences", 16, 16)))
               End If
               Return subTopics.ToArray()
           Else
               ' Any other topic falls back to the base class.
               Return MyBase.GetSubTopics(login, topic)
           End If
       End Function

       Public Overrides Function GetTaskPad(login As LoginView, topic As TopicView) As TaskPadView
           ' Disposing first keeps a single live task pad. A topic with no pad still disposes the
           ' previous one and returns Nothing.
           If _currentTaskPad IsNot Nothing Then
               _currentTaskPad.Dispose()
               _currentTaskPad = Nothing
           End If

           Select Case topic.Id
               Case nTicketing
                   _currentTaskPad = New TicketingTaskPad(login)
               Case nTicketing & nCashDesk
                   _currentTaskPad = New CashDeskTaskPad(login)
           End Select

           If _currentTaskPad IsNot Nothing Then
               _currentTaskPad.TopicName = topic.StringRepresentation
               Return New TaskPadView(_currentTaskPad)
           Else
               Return Nothing
           End If
       End Function

       Public Overrides Function GetObjectPad(login As LoginView, topic As TopicView) As ObjectPadManager
           ' A cached pad is kept per login user, and is refreshed and returned as is, so it keeps
           ' the login it was created with.
           Dim padKey As String = topic.Id & If(login Is Nothing, String.Empty, Convert.ToString(login.UserId))
           ' Example: topic Ticketing/DataPresentation/ for user U1 gives the key
           ' Ticketing/DataPresentation/U1; without a login the key is the topic id alone.
           If _objectPadList.ContainsKey(padKey) Then
               Dim objectPad As ObjectPadManager = CType(_objectPadList(padKey), ObjectPadManager)
               objectPad.RefreshData()
               Return objectPad
           Else
               Select Case topic.Id
                   ' Only the action-pad and data-presentation ids create pads; the preference
                   ' topic and any other id yield Nothing and nothing is cached.
                   Case nTicketing & nCashDesk & nActionPad
                       Dim act As GData.GCashier = Nothing
                       If login IsNot Nothing Then
                           act = HelperModule.GetGCashier(login.UserId)
                       End If
                       Dim isSuperAdmin As Boolean = If(act Is Nothing, False, act.IsAdmin() OrElse act.IsSuperAdmin())
                       Dim objectPad = New GObjectPadActionPad(login, False)
                       ' Pads are stored only on creation, and the ContainsKey check above means
                       ' Hashtable.Add never meets a duplicate key here.
                       _objectPadList.Add(padKey, objectPad)
                       Return objectPad

                   Case nTicketing & nDataPresentation
                       Dim objectPad As New GObjectPadDataPresentation(login, False)
                       _objectPadList.Add(padKey, objectPad)
                       Return objectPad

                   Case Else
                       Return Nothing
               End Select
           End If
       End Function

       ''' <summary>
       ''' No topic of this service has a property sheet.
       ''' </summary>
       Public Overrides Function GetPropertySheet(login As LoginView, topic As TopicView) As PropertySheetView
           Return Nothing
       End Function
End Class

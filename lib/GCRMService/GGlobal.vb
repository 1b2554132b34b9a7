Option Explicit On
Option Strict On

''' <summary>
''' Holds one object per shared library, as GCashDeskService's GGlobal does. Each is created on
''' its first read.
''' </summary>
Friend Module GGlobal
    Private _myGMessage As GBasic.GMMessage
    Public ReadOnly Property MyGMessage() As GBasic.GMMessage
        Get
            If _myGMessage Is Nothing Then
                _myGMessage = New GBasic.GMMessage()
            End If
            Return _myGMessage
        End Get
    End Property

    Private _myGBasic As GBasic.GBGlobal
    Public ReadOnly Property MyGBasic() As GBasic.GGBasic
        Get
            If _myGBasic Is Nothing Then
                _myGBasic = New GBasic.GBGlobal()
            End If
            Return _myGBasic.GB
        End Get
    End Property

    Private _myGData As GData.GDGlobal
    Public ReadOnly Property MyGData() As GData.GGData
        Get
            If _myGData Is Nothing Then
                _myGData = New GData.GDGlobal()
            End If
            Return _myGData.GD
        End Get
    End Property

    Private _myGGC As DallaBex.GGCGlobal
    Public ReadOnly Property MyGGC() As DallaBex.GDallaBex
        Get
            If _myGGC Is Nothing Then
                _myGGC = New DallaBex.GGCGlobal()
            End If
            Return _myGGC.GGC
        End Get
    End Property

    ''' <summary>
    ''' The text of DallaBex's last error, else GBasic's (GData reports through it).
    ''' </summary>
    Friend Function GetExceptionString() As String
        If MyGGC.Error IsNot Nothing AndAlso Not String.IsNullOrEmpty(MyGGC.Error.message.Message) Then
            Return MyGGC.Error.message.Message
        End If
        Return MyGBasic.Error.message.Message
    End Function

    ''' <summary>
    ''' The date stored, and shown, for a date not known: DallaBex's views read every date up to
    ''' 1900-01-01 as none (GReplaceDateNullByNull), its readers of clients and orders take no NULL
    ''' date, and the windows' date pickers take none before 1753.
    ''' </summary>
    Friend ReadOnly UnknownDate As New Date(1900, 1, 1)

    ''' <summary>
    ''' A new code of this cash desk: its two-character code and the next counter on seven digits
    ''' (desk AB after 41 gives AB0000042), as DallaBex numbers clients, families and orders.
    ''' </summary>
    Friend Function NewCode(ByVal lastCode As Double) As String
        Return MyGGC.CashDeskCode.Value & (lastCode + 1).ToString("0000000")
    End Function

    ''' <summary>
    ''' The items of a GData info list as choice list entries: the item code is the id.
    ''' </summary>
    Friend Function GetInfoListItems(ByVal companyCode As GBasic.GBString, ByVal infoListCode As GBasic.GBString) As ShortView()
        Dim items As New List(Of GData.GInfoListItem)
        Dim result As New List(Of ShortView)
        If infoListCode.Value <> "" AndAlso MyGData.FindInfoListItems(companyCode, infoListCode, items) Then
            For Each item As GData.GInfoListItem In items
                result.Add(New ShortView(item.Code.Value.Trim(), item.Code.Value.Trim(), item.Label.Value.Trim()))
            Next
        End If
        Return result.ToArray()
    End Function

    ''' <summary>
    ''' The contract customers (B2B customers) of the company, id FormatId(company, code).
    ''' </summary>
    Friend Function GetB2BCustomers(ByVal companyCode As GBasic.GBString) As ShortView()
        Dim customers As New List(Of GData.GContractCustomer)
        Dim result As New List(Of ShortView)
        If MyGData.FindAllContractCustomer(companyCode, customers) Then
            For Each customer As GData.GContractCustomer In customers
                result.Add(New ShortView(GBasic.GGBasic.FormatId(customer.CompanyCode, customer.Code), customer.Code.Value.Trim(), customer.Name.Value.Trim()))
            Next
        End If
        Return result.ToArray()
    End Function

    ''' <summary>
    ''' A right of the cashier's profile (a service of GData's GServiceDef): refused with GData's
    ''' message when the cashier is unknown or the profile lacks it.
    ''' </summary>
    Friend Function Allow(ByVal login As LoginView, ByVal service As String) As ValidationView
        Dim cashier As GData.GCashier = GData.GDataProxy.GetCashier(If(login Is Nothing, Nothing, login.UserId))
        If cashier Is Nothing OrElse Not cashier.Allow(service) Then
            Return New ValidationView(False, MyGBasic.Error.message.Message)
        End If
        Return New ValidationView(True)
    End Function

    ''' <summary>
    ''' The text filters of a pad, by column: a text is what the column begins with, as in the
    ''' grid's filter row, unless it places DallaBex's joker * itself; an empty text lifts the filter
    ''' of its column.
    ''' </summary>
    Friend Function TextFilters(ByVal filters As Torvozo.Services.FilterView()) As Dictionary(Of String, GBasic.GBString)
        Dim result As New Dictionary(Of String, GBasic.GBString)
        If filters IsNot Nothing Then
            For Each filter As Torvozo.Services.FilterView In filters
                Dim text As String = If(filter.Value Is Nothing, Nothing, filter.Value.ToString())
                If Not String.IsNullOrEmpty(text) Then result(filter.Id) = New GBasic.GBString(If(text.Contains("*"), text, text & "*"))
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' DallaBex's pad table with its columns named as the pad's columns to display (the database
    ''' gives them in lower case, the pad finds its columns by their exact name).
    ''' </summary>
    Friend Function AsDisplayed(ByVal table As System.Data.DataTable, ByVal columns As Torvozo.Services.ColumnToDisplayView()) As System.Data.DataTable
        If table Is Nothing Then Return Nothing
        For Each column As Torvozo.Services.ColumnToDisplayView In columns
            If table.Columns.Contains(column.Id) Then table.Columns(column.Id).ColumnName = column.Id
        Next
        Return table
    End Function

    ''' <summary>
    ''' The pad's columns with the worded captions of DallaBex's pad table (as 009's services pass a
    ''' column's caption on); by their names until a table has been read.
    ''' </summary>
    Friend Function Captioned(ByVal columns As Torvozo.Services.ColumnToDisplayView(), ByVal table As System.Data.DataTable) As Torvozo.Services.ColumnToDisplayView()
        If table Is Nothing Then Return columns
        For Each column As Torvozo.Services.ColumnToDisplayView In columns
            If table.Columns.Contains(column.Id) Then column.StringRepresentation = table.Columns(column.Id).Caption
        Next
        Return columns
    End Function

    ''' <summary>
    ''' The id of an object not stored yet, unique so that several can be held at once: UpdateObject
    ''' finds no stored object of that id and adds it under a code of its own.
    ''' </summary>
    Friend Function NewId(ByVal ParamArray prefix As Object()) As String
        Dim parts As New List(Of Object)(prefix)
        parts.Add(Guid.NewGuid().ToString("N"))
        Return GBasic.GGBasic.FormatId(parts.ToArray())
    End Function

    ''' <summary>
    ''' Pages of 50, as DallaBex's pads read them; at least one.
    ''' </summary>
    Friend Function PagesOf(ByVal quantity As Integer) As Integer
        Return Math.Max(1, (quantity + 49) \ 50)
    End Function

    ''' <summary>
    ''' A right on a pad: adding, duplicating or changing its objects needs the update service,
    ''' deleting them the deletion service, anything else (opening, reading) the management service.
    ''' </summary>
    Friend Function ObjectPadRight(ByVal login As LoginView, ByVal [function] As Torvozo.Services.ObjectPadFunctionEnum, ByVal managementService As String, ByVal updateService As String, ByVal deleteService As String) As ValidationView
        Select Case [function]
            Case Torvozo.Services.ObjectPadFunctionEnum.Add, Torvozo.Services.ObjectPadFunctionEnum.AddNew, Torvozo.Services.ObjectPadFunctionEnum.New, _
                    Torvozo.Services.ObjectPadFunctionEnum.Create, Torvozo.Services.ObjectPadFunctionEnum.CreateNewObject, Torvozo.Services.ObjectPadFunctionEnum.ObjectCreation, _
                    Torvozo.Services.ObjectPadFunctionEnum.ObjectDuplication, Torvozo.Services.ObjectPadFunctionEnum.ObjectUpdate
                Return Allow(login, updateService)
            Case Torvozo.Services.ObjectPadFunctionEnum.ObjectDeletion
                Return Allow(login, deleteService)
            Case Else
                Return Allow(login, managementService)
        End Select
    End Function

    ''' <summary>
    ''' A right on one object of a pad: changing it needs the update service, deleting it the
    ''' deletion service, anything else the management service.
    ''' </summary>
    Friend Function ObjectRight(ByVal login As LoginView, ByVal [function] As Torvozo.Services.ObjectFunctionEnum, ByVal managementService As String, ByVal updateService As String, ByVal deleteService As String) As ValidationView
        Select Case [function]
            Case Torvozo.Services.ObjectFunctionEnum.Create, Torvozo.Services.ObjectFunctionEnum.Update, Torvozo.Services.ObjectFunctionEnum.Duplicate, _
                    Torvozo.Services.ObjectFunctionEnum.Write, Torvozo.Services.ObjectFunctionEnum.Add, Torvozo.Services.ObjectFunctionEnum.BeginChanges, Torvozo.Services.ObjectFunctionEnum.EndChanges
                Return Allow(login, updateService)
            Case Torvozo.Services.ObjectFunctionEnum.Delete, Torvozo.Services.ObjectFunctionEnum.Remove
                Return Allow(login, deleteService)
            Case Else
                Return Allow(login, managementService)
        End Select
    End Function

    ''' <summary>
    ''' The table of a report, its columns of text.
    ''' </summary>
    Friend Function ReportTable(ByVal name As String, ByVal ParamArray columns As String()) As System.Data.DataTable
        Dim table As New System.Data.DataTable(name)
        For Each column As String In columns
            table.Columns.Add(column, GetType(Object))
        Next
        Return table
    End Function

    ''' <summary>
    ''' A report of the rows of a customer (or family), titled with its name.
    ''' </summary>
    Friend Function Report(ByVal owner As ShortView, ByVal table As System.Data.DataTable) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim document As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        document.SummaryInfo.ReportTitle = If(owner Is Nothing, table.TableName, owner.StringRepresentation)
        document.SetDataSource(table)
        Return document
    End Function

    ''' <summary>
    ''' The item of a list a row names: DallaBex stores * for none.
    ''' </summary>
    Friend Function ListCode(ByVal code As GBasic.GBString) As String
        Dim value As String = code.Value.Trim()
        Return If(value = "*", "", value)
    End Function
End Module

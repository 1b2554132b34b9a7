Option Strict Off
Option Explicit On

''' <summary>
''' A contract module (GDCBlock, GDCRide, GDCBedDay, GDCReservation, GDCComm), loaded by GGData by
''' its name. Each module keeps its contracts in its own database, reached through the DSN that
''' Ini\GData.ini names under [Database] with the module's name. A module with no DSN there is not
''' installed: IsAllowed is False and GGData leaves it out.
''' </summary>
Public MustInherit Class GAbstractGDCComponent

    Protected MDB As GBasic.GMDB
    ' Read by 044's contract list, which binds its grid to the module's database.
    Public DSN As String = ""

    ''' <summary>
    ''' The module's name: the name of its assembly.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return Me.GetType().Assembly.GetName().Name
        End Get
    End Property

    Public Overridable Function IsAllowed() As Boolean
        Dim Config As New GBasic.GConfig
        Config.Init(GGlobal.GB.ConcatDirectoryFile(GGlobal.GB.GPath, "Ini\GData.ini"))
        Return Config.ReadString("Database", Name, "", DSN, False) AndAlso DSN <> ""
    End Function

    Public Overridable Function Init() As Boolean
        Return ConnectDB()
    End Function

    Public Function ConnectDB() As Boolean
        MDB = New GBasic.GMDB
        Return MDB.Init(DSN)
    End Function

    Public Sub DisconnectDB()
        If MDB IsNot Nothing Then
            MDB.Dispose()
            MDB = Nothing
        End If
    End Sub

    Public Function BeginTransaction() As Boolean
        Return MDB.BeginTransaction()
    End Function

    Public Function EndTransaction(ByVal result As Boolean) As Boolean
        Return MDB.EndTransaction(result)
    End Function

    Public Function ExecuteQuery(ByVal query As String) As Boolean
        Return MDB.ExecuteQuery(query)
    End Function

    Public Function ExecuteQueryWithResult(ByVal query As String, ByRef result As GBasic.GMDBResultSet, ByRef Nbr As Integer) As Boolean
        Return MDB.ExecuteQueryWithResult(query, result, Nbr)
    End Function

    Public Function ExecuteQueryWithResultNoNbr(ByVal query As String, ByRef result As GBasic.GMDBResultSet) As Boolean
        Return MDB.ExecuteQueryWithResultNoNbr(query, result)
    End Function

    ''' <summary>
    ''' Same as GGData.MakeItemList, on the module's database.
    ''' </summary>
    Public Function MakeItemList(ByVal IsSortedByCodeAndCompanyCode As Boolean, ByVal bDisplayCompanyCode As Boolean, ByVal query As String, ByVal CodeField As String, ByVal CompanyCodeField As String, ByVal LabelField As String) As GBasic.GItemList
        Return GBasic.GItemList.MakeListCodeAndCompany(MDB, IsSortedByCodeAndCompanyCode, bDisplayCompanyCode, query, CodeField, CompanyCodeField, LabelField, True)
    End Function

    ''' <summary>
    ''' Reads the contract of the module's Contract table. Contract is created by the module; it is
    ''' filled only when exactly one row matches.
    ''' </summary>
    Public Function FindContract(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Contract As GAbstractGContract) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim Query As String = "SELECT CompanyCode,Code,Label,PriceGroup_CompanyCode,PriceGroup_Code,InsertDate,UpdateDate FROM Contract"
        Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Query = Query & " AND Code" & Code.VBtoSQLEgal
        Dim OK As Boolean = MDB.ExecuteQueryWithResult(Query, rs, Nbr)
        If OK And Nbr <> 1 Then
            GGlobal.GDI.Error.InitWithString("Contract not found", GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, "FindContract", CompanyCode.Value & " " & Code.Value)
            OK = False
        End If
        If OK Then
            Contract = NewContract()
            Contract.CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
            Contract.Code.SQLToVB(rs.rdoColumns("Code").Value)
            Contract.Label.SQLToVB(rs.rdoColumns("Label").Value)
            Contract.PriceGroup_CompanyCode.SQLToVB(rs.rdoColumns("PriceGroup_CompanyCode").Value)
            Contract.PriceGroup_Code.SQLToVB(rs.rdoColumns("PriceGroup_Code").Value)
            Contract.InsertDate.SQLToVB(rs.rdoColumns("InsertDate").Value)
            Contract.UpdateDate.SQLToVB(rs.rdoColumns("UpdateDate").Value)
        End If
        If rs IsNot Nothing Then rs.Close()
        If OK Then OK = FindContractDetail(Contract)
        Return OK
    End Function

    ''' <summary>
    ''' The contract that FindContract fills: a module with its own kind of contract gives it here.
    ''' </summary>
    ''' <summary>
    ''' An empty contract of the module, for a new one or for FindContract to fill.
    ''' </summary>
    Public Function CreateContract() As GAbstractGContract
        Return NewContract()
    End Function

    ''' <summary>
    ''' The contract type under which GGData.GetGDCComponentFromEnum gives this module; None when
    ''' it gives it under none.
    ''' </summary>
    Public Function GetContractType() As GDeclaration.EContractCUType
        For Each ContractType As GDeclaration.EContractCUType In [Enum].GetValues(GetType(GDeclaration.EContractCUType))
            If GGlobal.GDI.GetGDCComponentFromEnum(ContractType) Is Me Then Return ContractType
        Next
        Return GDeclaration.EContractCUType.ECCUTNone
    End Function

    Public Function GetContractTypeName() As String
        Return Name
    End Function

    ''' <summary>
    ''' The icon of the module's windows; Nothing leaves a window its default icon.
    ''' </summary>
    Public Overridable Function GetIcon() As System.Drawing.Icon
        Return Nothing
    End Function

    ''' <summary>
    ''' Contracts are edited under the right that contract customers are edited under.
    ''' </summary>
    Public Overridable Function IsUpdateAllowed(ByVal Cashier As GCashier) As Boolean
        Return Cashier.Allow("SGDContractCustomerUpd")
    End Function

    ''' <summary>
    ''' Prints the listed contracts (code like CodeLike, in Sort order). A module with a contract
    ''' report overrides this; the base module has none and prints nothing.
    ''' </summary>
    Public Overridable Sub PrintReport(ByVal Company As GCompany, ByVal Contracts As GBasic.GCollectionGCodeAndCompany, ByVal CodeLike As String, ByVal Sort As String)
    End Sub

    Protected Overridable Function NewContract() As GAbstractGContract
        Return New GDCContract(Me)
    End Function

    ''' <summary>
    ''' Reads what the module's kind of contract holds beyond the common columns.
    ''' </summary>
    Protected Overridable Function FindContractDetail(ByVal Contract As GAbstractGContract) As Boolean
        Return True
    End Function

End Class

''' <summary>
''' A contract of a contract module, written through the module's connection.
''' </summary>
Public Class GDCContract
    Inherits GAbstractGContract

    Protected ReadOnly Component As GAbstractGDCComponent

    Public Sub New(ByVal Component As GAbstractGDCComponent)
        Me.Component = Component
    End Sub

    Public Overrides Function AddNew(ByRef GCommit As Boolean) As Boolean
        InsertDate.Value = Now
        UpdateDate.Value = InsertDate.Value
        Dim Query As String = "INSERT INTO Contract (CompanyCode,Code,Label,PriceGroup_CompanyCode,PriceGroup_Code,InsertDate,UpdateDate) VALUES ("
        Query &= CompanyCode.VBtoSQL & "," & Code.VBtoSQL & "," & Label.VBtoSQL & "," & PriceGroup_CompanyCode.VBtoSQL & "," & PriceGroup_Code.VBtoSQL
        Query &= "," & InsertDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType) & "," & UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType) & ")"
        Return Execute(Query, GCommit)
    End Function

    Public Overrides Function Update(ByRef GCommit As Boolean) As Boolean
        UpdateDate.Value = Now
        Dim Query As String = "UPDATE Contract SET Label=" & Label.VBtoSQL & ",PriceGroup_CompanyCode=" & PriceGroup_CompanyCode.VBtoSQL & ",PriceGroup_Code=" & PriceGroup_Code.VBtoSQL
        Query &= ",UpdateDate=" & UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType) & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal & " AND Code" & Code.VBtoSQLEgal
        Return Execute(Query, GCommit)
    End Function

    Public Overrides Function Delete(ByRef GCommit As Boolean) As Boolean
        Return Execute("DELETE FROM Contract WHERE CompanyCode" & CompanyCode.VBtoSQLEgal & " AND Code" & Code.VBtoSQLEgal, GCommit)
    End Function

    Private Function Execute(ByVal Query As String, ByVal GCommit As Boolean) As Boolean
        Dim OK As Boolean = True
        If GCommit Then OK = Component.BeginTransaction()
        If OK Then OK = Component.ExecuteQuery(Query)
        If GCommit Then Component.EndTransaction(OK)
        Return OK
    End Function

    ' A contract module has no back-office window of its own, as GContract.
    Public Overrides Function IsOpen(ByVal MDIs As Microsoft.VisualBasic.Collection) As System.Windows.Forms.Form
        Return Nothing
    End Function

    Public Overrides Function Show(ByRef frmMain As System.Windows.Forms.Form, ByVal frmList As System.Windows.Forms.Form, ByRef Cashier As GCashier, ByRef CreateFrom As Boolean, ByVal Company As GCompany) As System.Windows.Forms.Form
        Return Nothing
    End Function

End Class

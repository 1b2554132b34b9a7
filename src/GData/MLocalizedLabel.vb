''' <summary>
''' Reads, inserts and deletes rows of the LocalizedLabel table by building SQL text and running it
''' through GGlobal.MDB. Each row is keyed by company code, code, unit, language and object type.
''' Lookups return GLabelView values, either one for a given language or every language for a key.
''' Writes can open and close their own transaction when GCommit is True, and on failure they fill
''' the Class, Method and Info fields of GGlobal.GDI.Error. UpdateMainLabelsFromLocalized copies
''' every label of one language back onto the owning business objects, and GetLanguagesInUse lists
''' which languages have rows.
''' </summary>
Module MLocalizedLabel

  ' This functions must be called within a MBController

  Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Unit As Integer, ByVal Language As GDeclaration.EListLanguage, ByVal Type As GDeclaration.ELocalizationObjectType, ByRef Label As GLabelView) As Boolean

    Dim SQL As String
    Dim RS As GBasic.GMDBResultSet = Nothing
    Dim RecordCount As Integer
    Dim Success As Boolean = True

    ' Only Label is selected, so the language written into the result comes from the argument, not
    ' from the row.
    SQL = "SELECT Label"

    SQL &= " FROM LocalizedLabel"

    ' No "=" is written here, so the text from VBtoSQLEgal must supply the comparison operator as
    ' well as the SQL literal.
    SQL &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()

    SQL &= " AND Code" & Code.VBtoSQLEgal()

    ' Unit and the enum values are concatenated as plain integers: for example, Unit 3 and a
    ' language value of 2 give " AND Unit=3 AND Language=2".
    SQL &= " AND Unit=" & Unit

    SQL &= " AND Language=" & CInt(Language)

    SQL &= " AND Type=" & CInt(Type)

    ' If the query itself fails, Success becomes False, RS is neither read nor closed, and no "not
    ' found" error is raised here.
    Success = GGlobal.MDB.ExecuteQueryWithResult(SQL, RS, RecordCount)

    If Success Then

      ' Exactly one row is required, so both zero rows and duplicate rows are reported as "not
      ' found". Str puts a leading space before a positive number, so the info reads like "C1-X-3
      ' [ 2]".
      If RecordCount <> 1 Then

        Call GGlobal.GDI.Error.InitWithString("LocalizedLabel not found", GBasic.GDeclaration.EErrorLevel.ELError, "GMLocalizedLabel", "FindLocalizedLabel", CompanyCode.Value & "-" & Code.Value & "-" & Unit & " [" & Str(Language) & "]")
        Success = False

      Else

        ' Label is ByRef and is written only on success. On failure its fields keep whatever the
        ' caller passed in.
        Label.Language = Language

        Label.Label = GBasic.GBString.ConvertFromSQL(RS.rdoColumns("Label").Value)

      End If

      ' RS is closed on both the found and the not-found paths.
      RS.Close()

    End If

    Return Success

  End Function

  ' This functions must be called within a MBController

  Public Function FindAll(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Unit As Integer, ByVal Type As GDeclaration.ELocalizationObjectType) As GLabelView()

    Dim SQL As String
    Dim RS As GBasic.GMDBResultSet = Nothing
    Dim RecordCount As Integer

    ' Every language row for the key is returned, ordered by the numeric language value.
    SQL = "SELECT Label, Language"

    SQL &= " FROM LocalizedLabel"

    SQL &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()

    SQL &= " AND Code" & Code.VBtoSQLEgal()

    SQL &= " AND Unit=" & Unit

    SQL &= " AND Type=" & CInt(Type)

    SQL &= " ORDER BY Language"

    ' A failed query returns Nothing, while a query with no rows returns an empty array, so
    ' callers can tell the two cases apart.
    If Not GGlobal.MDB.ExecuteQueryWithResult(SQL, RS, RecordCount) Then
      Return Nothing
    End If

    Dim LabelViewList As New System.Collections.Generic.List(Of GLabelView)

    While Not RS.EOF

      Dim Label As String = GBasic.GBString.ConvertFromSQL(RS.rdoColumns("Label").Value)
      ' The stored integer is converted back to the enum with CInt.
      Dim Language As GDeclaration.EListLanguage = CInt(RS.rdoColumns("Language").Value)
      LabelViewList.Add(New GLabelView(Label, Language))

      RS.MoveNext()

    End While

    RS.Close()

    Return LabelViewList.ToArray

  End Function

  ''' <summary>
  ''' Inserts one row. The key values use VBtoSQL rather than VBtoSQLEgal because they go into a
  ''' VALUES list, where no operator is wanted.
  ''' </summary>
  Public Function AddNew(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Unit As Integer, ByVal LabelView As GLabelView, ByVal Type As GDeclaration.ELocalizationObjectType, ByVal GCommit As Boolean) As Boolean

    Dim SQL As String
    Dim Success As Boolean = True

    SQL = "INSERT INTO LocalizedLabel (CompanyCode, Code, Unit, Language, Type, Label)"
    SQL &= " VALUES (" & CompanyCode.VBtoSQL()
    SQL &= "," & Code.VBtoSQL()
    SQL &= "," & Unit
    SQL &= "," & CInt(LabelView.Language)
    SQL &= "," & CInt(Type)
    SQL &= "," & GBasic.GBString.VBtoSQL(LabelView.Label)
    SQL &= ")"

    ' When GCommit is True, the statement runs in its own transaction. When it is False, no
    ' transaction is begun or ended here, so the caller must own one.
    If GCommit Then
      Success = GGlobal.MDB.BeginTransaction()
    End If

    ' If BeginTransaction fails, the insert is skipped, but EndTransaction is still called below
    ' with False.
    If Success Then
      Success = GGlobal.MDB.ExecuteQuery(SQL)
    End If

    If GCommit Then
      ' Success is passed on so that EndTransaction can decide the outcome from whether the
      ' statement worked.
      GGlobal.MDB.EndTransaction(Success)
    End If

    If Not Success Then

      ' Only Class, Method and Info are filled here; the error message and level are not set by
      ' this function.
      GGlobal.GDI.Error.Class = "GMLocalizedLabel"
      GGlobal.GDI.Error.Method = "AddNewLocalizedLabel"
      GGlobal.GDI.Error.Info = String.Format("{0}-{1}-{2} [{3}]", CompanyCode.Value, Code.Value, Unit, LabelView.Language)

    End If

    Return Success

  End Function

  ''' <summary>
  ''' Removes the rows of every language for one code, unit and type. The transaction and error
  ''' handling match AddNew.
  ''' </summary>
  Public Function DeleteAll(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Unit As Integer, ByVal Type As GDeclaration.ELocalizationObjectType, ByVal GCommit As Boolean) As Boolean

    Dim SQL As String
    Dim Success As Boolean = True

    SQL = "DELETE FROM LocalizedLabel"
    SQL &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
    SQL &= " AND Code" & Code.VBtoSQLEgal()
    SQL &= " AND Unit=" & Unit
    SQL &= " AND Type=" & CInt(Type)

    If GCommit Then
      Success = GGlobal.MDB.BeginTransaction()
    End If

    If Success Then
      Success = GGlobal.MDB.ExecuteQuery(SQL)
    End If

    If GCommit Then
      GGlobal.MDB.EndTransaction(Success)
    End If

    If Not Success Then

      GGlobal.GDI.Error.Class = "GMLocalizedLabel"
      GGlobal.GDI.Error.Method = "DeleteAllLocalizedLabels"
      GGlobal.GDI.Error.Info = String.Format("{0}-{1}-{2}", CompanyCode.Value, Code.Value, Unit)

    End If

    Return Success

  End Function

  ''' <summary>
  ''' Narrows the delete to a single language. The error info leaves the language out, so it reads
  ''' the same as the overload above.
  ''' </summary>
  Public Function DeleteAll(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Unit As Integer, ByVal Type As GDeclaration.ELocalizationObjectType, ByVal Language As GDeclaration.EListLanguage, ByVal GCommit As Boolean) As Boolean

    Dim SQL As String
    Dim Success As Boolean = True

    SQL = "DELETE FROM LocalizedLabel"
    SQL &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
    SQL &= " AND Code" & Code.VBtoSQLEgal()
    SQL &= " AND Unit=" & Unit
    SQL &= " AND Type=" & CInt(Type)
    SQL &= " AND Language=" & CInt(Language)

    If GCommit Then
      Success = GGlobal.MDB.BeginTransaction()
    End If

    If Success Then
      Success = GGlobal.MDB.ExecuteQuery(SQL)
    End If

    If GCommit Then
      GGlobal.MDB.EndTransaction(Success)
    End If

    If Not Success Then

      GGlobal.GDI.Error.Class = "GMLocalizedLabel"
      GGlobal.GDI.Error.Method = "DeleteAllLocalizedLabels"
      GGlobal.GDI.Error.Info = String.Format("{0}-{1}-{2}", CompanyCode.Value, Code.Value, Unit)

    End If

    Return Success

  End Function

  ''' <summary>
  ''' Unit is not part of this filter, so rows for every unit of the code and type are removed. The
  ''' error info reports the unit as 0.
  ''' </summary>
  Public Function DeleteAll(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Type As GDeclaration.ELocalizationObjectType, ByVal GCommit As Boolean) As Boolean

    Dim SQL As String
    Dim Success As Boolean = True

    SQL = "DELETE FROM LocalizedLabel"
    SQL &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
    SQL &= " AND Code" & Code.VBtoSQLEgal()
    SQL &= " AND Type=" & CInt(Type)

    If GCommit Then
      Success = GGlobal.MDB.BeginTransaction()
    End If

    If Success Then
      Success = GGlobal.MDB.ExecuteQuery(SQL)
    End If

    If GCommit Then
      GGlobal.MDB.EndTransaction(Success)
    End If

    If Not Success Then

      GGlobal.GDI.Error.Class = "GMLocalizedLabel"
      GGlobal.GDI.Error.Method = "DeleteAllLocalizedLabels"
      GGlobal.GDI.Error.Info = String.Format("{0}-{1}-{2}", CompanyCode.Value, Code.Value, 0)

    End If

    Return Success

  End Function

  ''' <summary>
  ''' For each row in the given language, finds the owning object by type and overwrites its main
  ''' label with the localized text. For a company, the Name field is overwritten instead.
  ''' </summary>
  Public Function UpdateMainLabelsFromLocalized(ByVal language As GDeclaration.EListLanguage) As Boolean

    Dim SQL As String
    Dim RS As GBasic.GMDBResultSet = Nothing
    Dim RecordCount As Integer

    ' All columns are read because the key fields are needed to locate each owner.
    SQL = "SELECT * FROM LocalizedLabel WHERE Language=" & CInt(language)

    If Not GGlobal.MDB.ExecuteQueryWithResult(SQL, RS, RecordCount) Then
      Return False
    End If

    While Not RS.EOF

      Dim CompanyCode As New GBasic.GBString(GBasic.GBString.ConvertFromSQL(RS.rdoColumns("CompanyCode").Value))
      Dim Code As New GBasic.GBString(GBasic.GBString.ConvertFromSQL(RS.rdoColumns("Code").Value))
      Dim Unit As Integer = CInt(RS.rdoColumns("Unit").Value)
      Dim Type As GDeclaration.ELocalizationObjectType = CInt(RS.rdoColumns("Type").Value)
      Dim Label As String = GBasic.GBString.ConvertFromSQL(RS.rdoColumns("Label").Value)

      ' Row types not handled here are skipped. Owners that cannot be found are also skipped, and
      ' the loop moves on to the next row.
      Select Case Type

        Case GDeclaration.ELocalizationObjectType.ECompany

          Dim Company As New GCompany()
          ' A company is looked up by CompanyCode alone, so the row's Code and Unit are not used.
          If GGlobal.GDI.FindCompany(CompanyCode, Company) Then
            Company.Name.Value = Label
            ' The first failed Update closes RS and returns False. Updates already made for
            ' earlier rows are not undone here.
            If Not Company.Update(True) Then
              RS.Close()
              Return False
            End If
          End If

        Case GDeclaration.ELocalizationObjectType.ECustomerType

          Dim CustomerType As New GCustomerType()
          If GGlobal.GDI.FindCustomerType(CompanyCode, Code, CustomerType) Then
            CustomerType.Label.Value = Label
            If Not CustomerType.Update(True) Then
              RS.Close()
              Return False
            End If
          End If

        Case GDeclaration.ELocalizationObjectType.EInfoListItem

          Dim Owner As New GBasic.GBString()
          Dim ItemCode As New GBasic.GBString()
          ' For info list items, the stored Code is split by LocalizedCodeToInfoListCode into an
          ' owner code and an item code, which together locate the item.
          GInfoListItem.LocalizedCodeToInfoListCode(Code.Value, Owner.Value, ItemCode.Value)
          Dim InfoListItem As New GInfoListItem()
          If GGlobal.GDI.FindInfoListItem(CompanyCode, Owner, ItemCode, InfoListItem) Then
            InfoListItem.Label.Value = Label
            If Not InfoListItem.Update(True) Then
              RS.Close()
              Return False
            End If
          End If

        Case GDeclaration.ELocalizationObjectType.EMoreInfo

          Dim MoreInfo As New GMoreInfo()
          If GGlobal.GDI.FindMoreInfo(CompanyCode, Code, MoreInfo) Then
            MoreInfo.Label.Value = Label
            If Not MoreInfo.Update(True) Then
              RS.Close()
              Return False
            End If
          End If

        Case GDeclaration.ELocalizationObjectType.EPriceGroup

          Dim PriceGroup As New GPriceGroup()
          If GGlobal.GDI.FindPriceGroup(CompanyCode, Code, PriceGroup) Then
            PriceGroup.Label.Value = Label
            If Not PriceGroup.Update(True) Then
              RS.Close()
              Return False
            End If
          End If

        Case GDeclaration.ELocalizationObjectType.EProductType

          Dim ProductType As New GProductType()
          If GGlobal.GDI.FindProductType(CompanyCode, Code, ProductType) Then
            ProductType.Label.Value = Label
            If Not ProductType.Update(True) Then
              RS.Close()
              Return False
            End If
          End If

        Case GDeclaration.ELocalizationObjectType.ETicket

          Dim Ticket As New GTicket()
          ' Tickets, and validities below, are also found by the row's Unit; the other types
          ' ignore it.
          If GGlobal.GDI.FindTicket(CompanyCode, Code, Unit, Ticket) Then
            Ticket.Label.Value = Label
            If Not Ticket.Update(True) Then
              RS.Close()
              Return False
            End If
          End If

        Case GDeclaration.ELocalizationObjectType.EUnit

          Dim U As New GUnit()
          If GGlobal.GDI.FindUnit(CompanyCode, Code, U) Then
            U.Label.Value = Label
            If Not U.Update(True) Then
              RS.Close()
              Return False
            End If
          End If

        Case GDeclaration.ELocalizationObjectType.EValidity

          Dim Validity As New GValidity()
          If GGlobal.GDI.FindValidity(CompanyCode, Code, Unit, Validity) Then
            Validity.Label.Value = Label
            If Not Validity.Update(True) Then
              RS.Close()
              Return False
            End If
          End If

      End Select

      RS.MoveNext()

    End While

    RS.Close()

    Return True

  End Function

  Public Function GetLanguagesInUse() As GDeclaration.EListLanguage()

    ' DISTINCT yields each language once, and no ORDER BY is given.
    Dim SQL As String = "SELECT DISTINCT Language FROM LocalizedLabel"
    Dim RS As GBasic.GMDBResultSet = Nothing
    Dim RecordCount As Integer
    ' A failed query returns Nothing; an empty table gives an empty array.
    If Not GGlobal.MDB.ExecuteQueryWithResult(SQL, RS, RecordCount) Then
      Return Nothing
    End If

    Dim LanguageList As New System.Collections.Generic.List(Of GDeclaration.EListLanguage)()

    While Not RS.EOF

      Dim Language As GDeclaration.EListLanguage = CInt(RS.rdoColumns("Language").Value)
      LanguageList.Add(Language)

      RS.MoveNext()

    End While

    RS.Close()

    Return LanguageList.ToArray

  End Function

End Module

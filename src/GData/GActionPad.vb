' Holds an action pad record and hands storage to GGlobal.MActionPad only after Validate passes.
' The XML description is kept in two forms that stay in step. The public form carries the current
' company code inside ##...## markers, and the internal form carries the $CompanyId$ macro; each
' setter rebuilds the other. AddNew, Update and Delete all run Validate first, which also trims
' the XML to its outermost tags. Shared helpers join and split id lists on a semicolon.
Imports System.Xml
Imports System.Text

Public Class GActionPad
  '***********************************************
  '  Separator for ids in the Action Pad Xml expression
  '***********************************************
  Const _cIdSeparator As Char = ";"c

  '***********************************************
  '  Macro used for the company Id. It's used as a template in
  '  the description for languaje configuration errors
  '  ex: ##$CompanyId$##:C_CliConfig_Text. Replace ##$CompanyId$## for the
  '  company
  '***********************************************
  Const _cCompanyIdMacro As String = "$CompanyId$"

  Private Const MyDomain As EGDDomain = EGDDomain.EGDDGActionPad
  Private _companyCode As GBasic.GBString
  Private _code As GBasic.GBString
  Private _label As GBasic.GBString
  Private _xmlDescription As String
  Private _xmlDescriptionInternal As String
  '***********************************************
  '  If it's true it will be a user of the system otherwise belongs
  '  to the company
  '***********************************************
  Private _isSystem As GBasic.GBBoolean

  Private _ExternalRef As GBasic.GBString

  ''' <summary>
  ''' Creates every wrapper up front so Validate and the storage calls can read .Value without
  ''' Nothing checks; both XML strings stay Nothing until a setter runs.
  ''' </summary>
  Sub New()
    _companyCode = New GBasic.GBString
    _code = New GBasic.GBString
    _label = New GBasic.GBString
    _isSystem = New GBasic.GBBoolean
    _ExternalRef = New GBasic.GBString
  End Sub


  Public Property CompanyCode() As GBasic.GBString
    Get
      Return _companyCode
    End Get
    Set(ByVal Value As GBasic.GBString)
      _companyCode = Value
    End Set
  End Property

  Public Property Code() As GBasic.GBString
    Get
      Return _code
    End Get
    Set(ByVal Value As GBasic.GBString)
      _code = Value
    End Set
  End Property

  Public Property Label() As GBasic.GBString
    Get
      Return _label
    End Get
    Set(ByVal Value As GBasic.GBString)
      _label = Value
    End Set
  End Property

  Public Property XMLDescription() As String
    Get
      Return _xmlDescription
    End Get
    Set(ByVal Value As String)
      _xmlDescription = Value
      ' Rewrites the internal copy by turning "##" + current company code + "##" into
      ' "##$CompanyId$##", so for company C1 "##C1##:C_CliConfig_Text" is stored as
      ' "##$CompanyId$##:C_CliConfig_Text". Replace is called on the new value, so it must not be
      ' Nothing.
      _xmlDescriptionInternal = XMLDescription.Replace("##" & GGlobal.GDI.CompanyCode.Value & "##", _
                                                       "##" & _cCompanyIdMacro & "##")
    End Set
  End Property

  Friend Property XMLDescriptionInternal() As String
    Get
      Return _xmlDescriptionInternal
    End Get
    Set(ByVal Value As String)
      _xmlDescriptionInternal = Value
      ' This is the reverse of the XMLDescription setter: the public text takes the code of
      ' whichever company is current in GGlobal.GDI when this is assigned.
      _xmlDescription = XMLDescriptionInternal.Replace("##" & _cCompanyIdMacro & "##", _
                                                       "##" & GGlobal.GDI.CompanyCode.Value & "##")
    End Set
  End Property

  Public Property IsSystem() As GBasic.GBBoolean
    Get
      Return _isSystem
    End Get
    Set(ByVal Value As GBasic.GBBoolean)
      _isSystem = Value
    End Set
  End Property

  Public Property ExternalRef As GBasic.GBString
    Get
      Return _ExternalRef
    End Get
    Set(ByVal value As GBasic.GBString)
      _ExternalRef = value
    End Set
  End Property


  ''' <summary>
  ''' Skips Nothing and empty entries, so {"a", "", "b"} gives "a;b". A Nothing array returns
  ''' Nothing, and an array with no usable ids returns an empty string. An id that itself contains
  ''' ';' will not come back whole from SplitIds.
  ''' </summary>
  Public Shared Function AppendIds(ByVal ids As String()) As String

    If ids Is Nothing Then

      Return Nothing

    End If

    Dim s As New StringBuilder

    For Each id As String In ids

      If Not String.IsNullOrEmpty(id) Then

        If s.Length > 0 Then

          s.Append(_cIdSeparator)

        End If

        s.Append(id)

      End If
    Next

    Return s.ToString()

  End Function

  ''' <summary>
  ''' Empty pieces are dropped, so "a;;b" yields {"a", "b"}. Nothing or an empty string returns
  ''' Nothing rather than an empty array, so callers must check before iterating.
  ''' </summary>
  Public Shared Function SplitIds(ByVal ids As String) As String()

    If String.IsNullOrEmpty(ids) Then

      Return Nothing

    End If

    Return ids.Split(New Char() {_cIdSeparator}, StringSplitOptions.RemoveEmptyEntries)

  End Function

  Public Function AddNew(ByVal commit As Boolean) As Boolean

    Dim valid As Boolean = True

    valid = Validate()
    If valid Then
      valid = GGlobal.MActionPad.AddNew(Me, commit)
    End If
    Return valid

  End Function

  Public Function Delete(ByVal commit As Boolean) As Boolean

    Dim valid As Boolean = True

    ' Deleting requires the same mandatory fields as an insert, and Validate may trim this
    ' instance's XMLDescription first.
    valid = Validate()
    If valid Then
      valid = GGlobal.MActionPad.Delete(Me, commit)
    End If
    Return valid

  End Function

  Public Function Update(ByVal commit As Boolean) As Boolean

    Dim valid As Boolean = True

    valid = Validate()
    If valid Then
      valid = GGlobal.MActionPad.Update(Me, commit)
    End If
    Return valid

  End Function

  Public Function Find(ByVal companyCode As String, _
                   ByVal code As String) As Boolean

    Dim found As Boolean

    ' Fills this instance with the match; on a miss it records a fatal ENotFound error carrying
    ' "companyCode, code" and returns False.
    found = GGlobal.MActionPad.Find(New GBasic.GBString(companyCode), _
        New GBasic.GBString(code), Me)
    If Not found Then

      GGlobal.GDI.Error.Init(MMessage, EGDDomain.EGDDGActionPad, EError.ENotFound, _
                    EErrorLevel.Fatal, "GActionPad", "Find", companyCode & ", " & code)

    End If
    Return found

  End Function

  Public Shared Function FindByExternalRef(ExternalRef As String) As GBasic.GGenericCollection(Of GActionPad)

    Return GGlobal.MActionPad.FindByExternalRef(New GBasic.GBString(ExternalRef))

  End Function

  ''' <summary>
  ''' Members are numbered from 0 in declaration order and passed as error numbers, so reordering
  ''' them changes the reported codes.
  ''' </summary>
  Private Enum EError
    EMandatoryCompanyCode
    EMandatoryCode
    EMandatoryLabel
    EMandatoryDescriptionXML
    EIsSystem
    ENotFound
  End Enum

  Private Function Validate() As Boolean
    Dim valid As Boolean

    ' Keeps the text from the first "<" to the last ">". For "xx<a/>yy", IndexOf gives 2 and
    ' LastIndexOf gives 5, so Substring(2, 4) yields "<a/>". With no "<", with ">" missing or
    ' coming first, or with a Nothing value, the exception is swallowed and the text is unchanged.
    ' The assignment goes through the setter, so the macro form is rebuilt too.
    Try
      ' Remove first un-known symbols
      XMLDescription = XMLDescription.Substring(XMLDescription.IndexOf("<"), XMLDescription.LastIndexOf(">") + 1 - XMLDescription.IndexOf("<"))
    Catch ex As Exception

    End Try

    ' Checks stop at the first missing field, in the order company code, code, label, XML. Only
    ' one error is recorded per call, with "company, code, label" as its detail.
    If String.IsNullOrEmpty(CompanyCode.Value) Then

      GGlobal.GDI.Error.Init(MMessage, _
                    EGDDomain.EGDDGActionPad, _
                    EError.EMandatoryCompanyCode, _
                    EErrorLevel.Fatal, _
                    "GActionPad", _
                    "Validate", _
                    CompanyCode.Value & ", " & Code.Value & ", " & Label.Value)

      valid = False
    ElseIf String.IsNullOrEmpty(Code.Value) Then

      GGlobal.GDI.Error.Init(MMessage, _
                    EGDDomain.EGDDGActionPad, _
                    EError.EMandatoryCode, _
                    EErrorLevel.Fatal, _
                    "GActionPad", _
                    "Validate", _
                    CompanyCode.Value & ", " & Code.Value & ", " & Label.Value)

      valid = False
    ElseIf String.IsNullOrEmpty(Label.Value) Then

      GGlobal.GDI.Error.Init(MMessage, _
                    EGDDomain.EGDDGActionPad, _
                    EError.EMandatoryLabel, _
                    EErrorLevel.Fatal, _
                    "GActionPad", _
                    "Validate", _
                    CompanyCode.Value & ", " & Code.Value & ", " & Label.Value)

      valid = False

    ElseIf String.IsNullOrEmpty(XMLDescription) Then

      GGlobal.GDI.Error.Init(MMessage, _
                    EGDDomain.EGDDGActionPad, _
                    EError.EMandatoryDescriptionXML, _
                    EErrorLevel.Fatal, _
                    "GActionPad", _
                    "Validate", _
                    CompanyCode.Value & ", " & Code.Value & ", " & Label.Value)

      valid = False
    Else
      valid = True
    End If

    Return valid

  End Function


End Class

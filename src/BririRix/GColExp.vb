' Holds the definition of one export column (codes, current value, behaviour settings) and turns
' the raw value into its exported text. Formatting, the no-database value and the Expand* steps
' are handed to GGlobal.MColExp with the instance itself passed in. Translate and
' GetNumCounterValue rewrite Val in place: the first through a GTranslation object created on
' first use, the second through GNumCounter objects cached for the whole batch in
' GGlobal.MBatch.NumCounterList. The remaining classes wrap a Microsoft.VisualBasic.Collection,
' giving typed keyed and 1-based indexed access plus lookups that return Nothing or False instead
' of throwing.
Option Strict Off
Option Explicit On

Imports GBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' One export column: its settings come in through the properties, and its current value Val is
''' rewritten by Translate and GetNumCounterValue before it is written out.
''' </summary>
Friend Class GColExp

    '******************************************************************************
    ' GCoreExp::TColExp object
    '------------------------------------------------------------------------------
    ' Attributes:
    ' Methods:
    ' Trace
    ' Events:
    '******************************************************************************

    ' Column definition fields (default column export)
    Private mvarCompanyCode As New GBasic.GBString
    Private mvarLine_Code As New GBasic.GBString
    ''' <summary>
    ''' Holds an ERefInfoCode value as a Short; with Option Strict Off the property converts both
    ''' ways implicitly, so a value outside the Short range throws OverflowException when it is set.
    ''' </summary>
    Private mvarRefInfo_Code As Short
    Private mvarTranslation_Code As New GBasic.GBString

    ' Export values
    Private mvarVal As New GBasic.GBString

    ' Column behaviours fields (default column export)
    Private mvarLateFunction As Byte
    ''' <summary>
    ''' These Byte fields hold enum values from the Operation, LateFunction, EarlyFunction and Sort
    ''' properties; any value set must fit 0 to 255, or the implicit conversion throws
    ''' OverflowException.
    ''' </summary>
    Private mvarEarlyFunction As Byte
    Private mvarOperation As Byte
    Private mvarSort As Byte
    ''' <summary>
    ''' The GBBoolean fields and mvarVal are created once and never replaced: their setters copy
    ''' only the incoming Value, so a reference taken earlier from the getter keeps pointing at the
    ''' live field.
    ''' </summary>
    Private mvarVisible As New GBasic.GBBoolean
    Private mvarSizeMin As Byte
    Private mvarSizeMax As Byte
    Private mvarFormatCol As New GBasic.GBString

    ' Column comment (default column export)
    Private mvarComment As New GBasic.GBString

    ' Column number (only if number groups) (default column export)
    Private mvarNumOrder As Short

    ' Flag indicates if col must not be empty (Only if not Visibke) (default column export)
    Private mvarAllowEmpty As New GBasic.GBBoolean

    ' Flag indicates if col must not be zero (Only if Number type and not Visibke) (default column export)
    Private mvarAllowZero As New GBasic.GBBoolean

    ' Column number counter (default column export)
    Private mvarNumCounter_Code As New GBasic.GBString

    ' Flag indicates if balancing has to be done according to the value of this column instead of VAL (default column export)
    Private mvarBalancingGroup As New GBasic.GBBoolean

    ' Flags used while defining standard header export
    Public NeedExpandSDValidity As Boolean
    Public NeedExpandSDCustomerType As Boolean
    Public NeedExpandCC As Boolean
    Public NeedExpandTs As Boolean
    Public NeedExpandAccs As Boolean
    Public NeedExpandTTypes As Boolean
    Public NeedExpandNbRefUnit As Boolean
    Public NeedExpandCurrency As Boolean
    Public NeedExpandPaymentType As Boolean
    Public NeedExpandLuhnKey As Boolean
    Public NeedExpandCategory As Boolean

    ' Object variable points to referenced GRefInfo
    Public RefInfo As GRefInfo

    ' Default value defined on column expansion
    Public DefaultValue As String

    ' Flaf indicates if some fileds have been modified
    Public Modified As Boolean

    ' Translation object attached to the current line
    Private Translation As GTranslation


    ''' <summary>
    ''' Unlike Val and the Boolean-style properties, this setter and the other GBString setters
    ''' (Line_Code, Translation_Code, FormatCol, NumCounter_Code, Comment) replace the field with
    ''' the caller's object.
    ''' </summary>
    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property Line_Code() As GBasic.GBString
        Get
            Line_Code = mvarLine_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLine_Code = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter widens the stored Short back to the enum; Translate compares the Short field
    ''' directly with ERISeparator.
    ''' </summary>
    Public Property RefInfo_Code() As GDeclaration.ERefInfoCode
        Get
            RefInfo_Code = mvarRefInfo_Code
        End Get
        Set(ByVal Value As GDeclaration.ERefInfoCode)
            mvarRefInfo_Code = Value
        End Set
    End Property

    Public Property Translation_Code() As GBasic.GBString
        Get
            Translation_Code = mvarTranslation_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTranslation_Code = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter reads Value.Value, so passing Nothing throws NullReferenceException instead of
    ''' clearing the value.
    ''' </summary>
    Public Property Val() As GBasic.GBString
        Get
            Val = mvarVal
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarVal.Value = Value.Value
        End Set
    End Property

    ''' <summary>
    ''' Stored in a Byte, so only enum members from 0 to 255 can be assigned.
    ''' </summary>
    Public Property Operation() As GDeclaration.EOperation
        Get
            Operation = mvarOperation
        End Get
        Set(ByVal Value As GDeclaration.EOperation)
            mvarOperation = Value
        End Set
    End Property

    Public Property LateFunction() As GDeclaration.ELateFunction
        Get
            LateFunction = mvarLateFunction
        End Get
        Set(ByVal Value As GDeclaration.ELateFunction)
            mvarLateFunction = Value
        End Set
    End Property

    Public Property EarlyFunction() As GDeclaration.EEarlyFunction
        Get
            EarlyFunction = mvarEarlyFunction
        End Get
        Set(ByVal Value As GDeclaration.EEarlyFunction)
            mvarEarlyFunction = Value
        End Set
    End Property

    Public Property Sort() As GDeclaration.ESort
        Get
            Sort = mvarSort
        End Get
        Set(ByVal Value As GDeclaration.ESort)
            mvarSort = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies only the flag into the existing object; Nothing as the argument throws the same way
    ''' as for Val.
    ''' </summary>
    Public Property Visible() As GBasic.GBBoolean
        Get
            Visible = mvarVisible
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarVisible.Value = Value.Value
        End Set
    End Property

    Public Property AllowEmpty() As GBasic.GBBoolean
        Get
            AllowEmpty = mvarAllowEmpty
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarAllowEmpty.Value = Value.Value
        End Set
    End Property

    Public Property BalancingGroup() As GBasic.GBBoolean
        Get
            BalancingGroup = mvarBalancingGroup
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarBalancingGroup.Value = Value.Value
        End Set
    End Property

    Public Property AllowZero() As GBasic.GBBoolean
        Get
            AllowZero = mvarAllowZero
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarAllowZero.Value = Value.Value
        End Set
    End Property


    ''' <summary>
    ''' Neither SizeMin nor SizeMax is compared with the other here; both are plain Byte values from
    ''' 0 to 255.
    ''' </summary>
    Public Property SizeMin() As Byte
        Get
            SizeMin = mvarSizeMin
        End Get
        Set(ByVal Value As Byte)
            mvarSizeMin = Value
        End Set
    End Property

    Public Property SizeMax() As Byte
        Get
            SizeMax = mvarSizeMax
        End Get
        Set(ByVal Value As Byte)
            mvarSizeMax = Value
        End Set
    End Property

    Public Property FormatCol() As GBasic.GBString
        Get
            FormatCol = mvarFormatCol
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFormatCol = Value
        End Set
    End Property

    Public Property NumCounter_Code() As GBasic.GBString
        Get
            NumCounter_Code = mvarNumCounter_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarNumCounter_Code = Value
        End Set
    End Property

    Public Property Comment() As GBasic.GBString
        Get
            Comment = mvarComment
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarComment = Value
        End Set
    End Property

    ''' <summary>
    ''' Trace prints this number as the column label, padded to two digits.
    ''' </summary>
    Public Property NumOrder() As Short
        Get
            NumOrder = mvarNumOrder
        End Get
        Set(ByVal Value As Short)
            mvarNumOrder = Value
        End Set
    End Property


    ''' <summary>
    ''' Writes one trace line at ETLLine level: five spaces of indent, a message from the message
    ''' table, the two-digit column number, then the caller's text.
    ''' </summary>
    Public Sub Trace(ByRef s As String)

        ' VB6.Format with "00" pads to at least two digits: NumOrder 7 gives "07", 123 stays
        ' "123".
        GGlobal.TraceFile.TraceLine( _
            "     " & GGlobal.MMessage.FindMessage(32, 4) _
            & " " & VB6.Format(mvarNumOrder, "00") _
            & " - " & s, _
            GDeclaration.ETraceLevel.ETLLine)

    End Sub

    ''' <summary>
    ''' Returns whatever the shared GGlobal.MColExp.FormatVal reports for this column.
    ''' </summary>
    Public Function FormatVal() As Boolean
        FormatVal = GGlobal.MColExp.FormatVal(Me)
    End Function

    ''' <summary>
    ''' Turns Val into its translated form when a translation code is set. Separator, sign and
    ''' Boolean columns are first reduced to a token ("SEP", "+"/"-", "1"/"0"), and that token is
    ''' what gets looked up. Reads RefInfo.DataType, so RefInfo must be set before calling whenever
    ''' Translation_Code is not empty.
    ''' </summary>
    Public Function Translate() As Boolean
        '##ModelId=3B99700002E5
        Dim TranslatStringed_val As String

        ' Output buffer that Translation.Translate fills; it is copied into Val only after a
        ' successful translation.
        TranslatStringed_val = ""

        ' Starts as True so that a column with no translation code reports success and keeps Val
        ' unchanged.
        Translate = True

        ' Do not translate if no translation tqble
        If mvarTranslation_Code.Value <> "" Then

            ' Modify val as for Translation
            If mvarRefInfo_Code = GDeclaration.ERefInfoCode.ERISeparator Then
                ' Separator columns are looked up by the fixed token "SEP" whatever their current
                ' value.
                mvarVal.Value = "SEP"
            End If

            ' Derive sign if needed
            If (LateFunction = GDeclaration.ELateFunction.ELFSign) Then
                ' Must translate +/- sign to ...

                ' Sign detection has been modified, to be based on CultureName, used for inpuit and ouput files generation.
                ' Before this change, compare the string representation to zero, not numeric representation, so CCY symbols
                ' could raise the compare comedy as true and producing an unexpected result.

                ' Add condition
                If (GGlobal.MBatch.RunningBatch.CultureName.Value <> "") Then
                    ' Keeps only the sign: with a culture name, StringToDouble parses the value in
                    ' that culture; without one, CDbl parses it in the current culture and throws
                    ' on text that is not numeric. Zero is not below 0, so "0" gives "+" and
                    ' "-12.5" gives "-".
                    mvarVal.Value = IIf(GBasic.GBDouble.StringToDouble(mvarVal.Value, GGlobal.MBatch.RunningBatch.CultureName.Value) < 0, "-", "+")
                Else
                    ' Add previous line of code
                    mvarVal.Value = IIf(CDbl(mvarVal.Value) < 0, "-", "+")
                End If

            End If

            ' Modify val if type is Boolean
            If RefInfo.DataType = GDeclaration.EDataType.EDTBoolean Then
                ' Under Option Strict Off the string is converted to Boolean: "True" or any
                ' non-zero number gives "1", "False" or "0" gives "0", and other text throws
                ' InvalidCastException.
                mvarVal.Value = IIf(mvarVal.Value, "1", "0")
            End If

            ' Create translatiom object
            If Translation Is Nothing Then
                ' The GTranslation is built and loaded only on the first call; later calls reuse
                ' it with the company and translation codes of that first load, so changing
                ' Translation_Code afterwards does not reload it.
                Translation = New GTranslation
                ' Loads the translation table for this company and code; a False result skips the
                ' lookup below.
                Translate = Translation.Find(mvarCompanyCode, mvarTranslation_Code)
            End If

            ' The parentheses pass a copy of the string, so the translator cannot write back into
            ' mvarVal through a ByRef parameter.
            If Translate Then
                ' Translate
                Translate = Translation.Translate((mvarVal.Value), TranslatStringed_val, True)
            End If

            ' On failure Val is not restored: it keeps any token set above, such as "SEP", "+" or
            ' "1".
            If Translate Then
                ' Everything OK, valorize val
                mvarVal.Value = TranslatStringed_val
            End If

        End If

    End Function

    ''' <summary>
    ''' Opens the column editor modally for the given export type, handing it this same instance
    ''' rather than a copy.
    ''' </summary>
    Public Sub Show(ByVal TypeExp As GDeclaration.EExportType)
        Dim f As New frmColExp
        f.TypeExp = TypeExp
        f.ColExp = Me
        f.ShowDialog()
        ' ShowDialog returns only when the form closes, so disposing here releases the form once
        ' editing is over.
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the shared GGlobal.MColExp.SetNoDBVal on this column; the result is not reported.
    ''' </summary>
    Public Sub SetNoDBVal()
        GGlobal.MColExp.SetNoDBVal(Me)
    End Sub

    ''' <summary>
    ''' Each Expand* function below passes this column to the matching GGlobal.MColExp routine and
    ''' returns its Boolean result unchanged.
    ''' </summary>
    Public Function ExpandSDValidity() As Boolean
        ExpandSDValidity = GGlobal.MColExp.ExpandSDValidity(Me)
    End Function

    Public Function ExpandSDCustomerType() As Boolean
        ExpandSDCustomerType = GGlobal.MColExp.ExpandSDCustomerType(Me)
    End Function

    Public Function ExpandNbRefUnit() As Boolean
        ExpandNbRefUnit = GGlobal.MColExp.ExpandNbRefUnit(Me)
    End Function

    Public Function ExpandCC() As Boolean
        ExpandCC = GGlobal.MColExp.ExpandCC(Me)
    End Function

    ''' <summary>
    ''' Ts is passed ByRef, so the shared routine can replace the caller's collection, not only
    ''' change its contents; ExpandAccs and ExpandTTypes pass their lists the same way.
    ''' </summary>
    Public Function ExpandTs(ByRef Ts As GBasic.GCollectionGBString) As Boolean
        ExpandTs = GGlobal.MColExp.ExpandTs(Me, Ts)
    End Function

    Public Function ExpandLuhnKey() As Boolean
        ExpandLuhnKey = GGlobal.MColExp.ExpandLuhnKey(Me)
    End Function

    Public Function ExpandAccs(ByRef Accs As GBasic.GCollectionGBString) As Boolean
        ExpandAccs = GGlobal.MColExp.ExpandAccs(Me, Accs)
    End Function

    Public Function ExpandTTypes(ByRef TTypes As GBasic.GCollectionGBString) As Boolean
        ExpandTTypes = GGlobal.MColExp.ExpandTTypes(Me, TTypes)
    End Function

    Public Function ExpandCurrency() As Boolean
        ExpandCurrency = GGlobal.MColExp.ExpandCurrency(Me)
    End Function

    Public Function ExpandPaymentType() As Boolean
        ExpandPaymentType = GGlobal.MColExp.ExpandPaymentType(Me)
    End Function

    Public Function ExpandCategory() As Boolean
        ExpandCategory = GGlobal.MColExp.ExpandCategory(Me)
    End Function

    ''' <summary>
    ''' Sets the flag defaults: empty and zero values allowed, balancing group off. DefaultValue
    ''' captures whatever Value a new GBString starts with; later changes to Val do not update it.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        ' Set flags default values
        mvarAllowEmpty.Value = True
        mvarAllowZero.Value = True

        ' Default balancing group is inactivate
        mvarBalancingGroup.Value = False

        ' Save the default value
        DefaultValue = mvarVal.Value

    End Sub

    ''' <summary>
    ''' Field initializers run after MyBase.New and before the rest of this body, so every As New
    ''' field already exists when Class_Initialize_Renamed sets their values.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        Modified = False

        Call Class_Initialize_Renamed()

    End Sub

    ''' <summary>
    ''' Fills Val from the numbering counter named by NumCounter_Code and advances that counter.
    ''' Returns True when there is no counter code (Val untouched) or when every step succeeds, and
    ''' False as soon as a step fails.
    ''' </summary>
    Public Function GetNumCounterValue() As Boolean
        Dim nc As GNumCounter
        Dim Value As String
        Dim ok As Boolean

        Value = ""

        ' To know if found
        ok = True

        ' An empty counter code means the column is not numbered; ok stays True.
        If mvarNumCounter_Code.Value <> "" Then
            ' Has to find the value
            nc = GGlobal.MBatch.NumCounterList.FindItem(mvarNumCounter_Code.Value)

            ' The batch list caches counters by code, so every column sharing a code uses one
            ' counter object and its values follow on from column to column within the batch.
            If nc Is Nothing Then
                ' Not yet taken, find it
                nc = New GNumCounter
                ' The counter is loaded under the export company's code, not this column's
                ' CompanyCode.
                ok = nc.Find(GGlobal.GGEXPI.Company.Code, mvarNumCounter_Code)

                ' Only counters that were found go into the cache, so a failed lookup is tried
                ' again on the next call.
                If ok Then
                    ' Add it to the list
                    GGlobal.MBatch.NumCounterList.Add(nc, mvarNumCounter_Code.Value)
                End If

            End If

            ' Reads the value before advancing: the current value goes into Val and SetNextValue
            ' then moves the counter on, so the next caller gets the following value.
            If ok Then
                ' Now get the value
                ok = GGlobal.MNumCounter.GetCurrentValue(nc, Value)

                ' If SetNextValue fails, Val has already received the value, yet the function
                ' returns False.
                If ok Then
                    ' Assign value to VAL
                    mvarVal.Value = Value
                    ' Increment
                    ok = nc.SetNextValue
                End If
            End If

        End If

        ' Reports the last step's outcome: the Find, GetCurrentValue or SetNextValue result, or
        ' True when no code was set.
        GetNumCounterValue = ok

    End Function


End Class

''' <summary>
''' Typed wrapper around a Microsoft.VisualBasic.Collection of GColExp: 1-based indexes, optional
''' case-insensitive string keys, and ICollection support for enumeration and copying.
''' </summary>
Public Class GCollectionGColExp
    Implements System.Collections.IEnumerable

    Implements System.Collections.ICollection

    ''' <summary>
    ''' Microsoft.VisualBasic.Collection indexes from 1 and also implements IList, which the casts
    ''' below use for Contains and IndexOf.
    ''' </summary>
    Dim coll As New Collection

    '##ModelId=3B99700002EE
    Friend Sub Add(ByVal Value As GColExp, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        ' A Nothing key adds the item without a key; a key already present throws
        ' ArgumentException, and Before and After cannot both be given.
        coll.Add(Value, Key, Before, After)
    End Sub

    '##ModelId=3B99700002EF
    Public Sub Remove(ByVal Key As String)
        ' Removing an unknown key or an index outside 1 to Count throws; nothing here catches it.
        coll.Remove(Key)
    End Sub

    '##ModelId=3B99700002E7
    Public Sub Remove(ByVal Index As Integer)
        coll.Remove(Index)
    End Sub

    ''' <summary>
    ''' Index runs from 1 to Count; out-of-range values throw.
    ''' </summary>
    Friend Default ReadOnly Property Item(ByVal Index As Integer) As GColExp
        '##ModelId=3B99700002E9
        Get
            Item = coll.Item(Index)
        End Get
    End Property

    ''' <summary>
    ''' A missing key throws; use FindItem or ExistItem for a non-throwing check.
    ''' </summary>
    Friend Default ReadOnly Property Item(ByVal Key As String) As GColExp
        '##ModelId=3B99700002EB
        Get
            Item = coll.Item(Key)
        End Get
    End Property

    ''' <summary>
    ''' Items come back in collection order, the same order as the 1-based indexes.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        '##ModelId=3B99700002E4
        GetEnumerator = coll.GetEnumerator
    End Function

    ''' <summary>
    ''' Copies through the collection's ICollection implementation; index is the starting position
    ''' in the target array.
    ''' </summary>
    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        Dim MyList As System.Collections.ICollection
        MyList = coll
        MyList.CopyTo(array, index)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        '##ModelId=3B99700002E2
        Get
            Count = coll.Count
        End Get
    End Property

    ''' <summary>
    ''' Forwards to the inner collection; the wrapper adds no locking of its own.
    ''' </summary>
    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Dim myList As System.Collections.ICollection
            myList = coll
            IsSynchronized = myList.IsSynchronized
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Dim myList As System.Collections.ICollection
            myList = coll
            SyncRoot = myList.SyncRoot
        End Get
    End Property

    '##ModelId=3B99700002EE
    Friend Function Contains(ByVal value As GColExp) As Boolean
        ' Matches through IList.Contains on the inner collection's items.
        Dim myList As System.Collections.IList
        myList = coll
        Contains = myList.Contains(value)
    End Function

    '##ModelId=3B99700002E7
    Friend Function IndexOf(ByVal value As GColExp) As Integer
        Dim myList As System.Collections.IList
        myList = coll
        ' IList.IndexOf is 0-based, so 1 is added to match Item and Remove: the first item gives
        ' 1, and a missing item (-1) gives 0.
        IndexOf = myList.IndexOf(value) + 1
    End Function

    ''' <summary>
    ''' Turns the exception from a missing key into Nothing, so callers test for Nothing instead of
    ''' catching.
    ''' </summary>
    Friend Function FindItem(ByVal key As String) As GColExp
        '##ModelId=3B99700002FA
        Try
            FindItem = coll.Item(key)
        Catch
            FindItem = Nothing
        End Try
    End Function

    Public Function ExistItem(ByVal key As String) As Boolean
        '##ModelId=3B99700002FA
        Try

            ' The local only receives the lookup so that a missing key throws; its name hides the
            ' VB6 import alias inside this block.
            Dim VB6 As Object
            VB6 = coll.Item(key)

            ExistItem = True
        Catch
            ExistItem = False
        End Try
    End Function

End Class


''' <summary>
''' Same wrapper shape as GCollectionGColExp, holding GLimitCriteria entries.
''' </summary>
Public Class GCollectionGLimitCriteria
    Implements System.Collections.IEnumerable

    Implements System.Collections.ICollection

    ''' <summary>
    ''' Inner 1-based collection; keys are case-insensitive, as in the other wrappers.
    ''' </summary>
    Dim coll As New Collection

    '##ModelId=3BA65198022B
    Friend Sub Add(ByVal Value As GLimitCriteria, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        ' Duplicate keys throw ArgumentException here as well.
        coll.Add(Value, Key, Before, After)
    End Sub

    '##ModelId=3BA651980244
    Public Sub Remove(ByVal Key As String)
        coll.Remove(Key)
    End Sub

    '##ModelId=3BA65198024E
    Public Sub Remove(ByVal Index As Integer)
        coll.Remove(Index)
    End Sub

    '##ModelId=3BA65198005C
    Friend Default ReadOnly Property Item(ByVal Index As Integer) As GLimitCriteria
        '##ModelId=3BA65198025F
        Get
            Item = coll.Item(Index)
        End Get
    End Property

    Friend Default ReadOnly Property Item(ByVal Key As String) As GLimitCriteria
        '##ModelId=3BA659DD00BC
        Get
            Item = coll.Item(Key)
        End Get
    End Property

    '##ModelId=3BA65198023A
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = coll.GetEnumerator
    End Function

    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        Dim MyList As System.Collections.ICollection
        MyList = coll
        MyList.CopyTo(array, index)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        '##ModelId=3BA65198022C
        Get
            Count = coll.Count
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Dim myList As System.Collections.ICollection
            myList = coll
            IsSynchronized = myList.IsSynchronized
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Dim myList As System.Collections.ICollection
            myList = coll
            SyncRoot = myList.SyncRoot
        End Get
    End Property

    '##ModelId=3BA65198022D
    Friend Function Contains(ByVal value As GLimitCriteria) As Boolean
        Dim myList As System.Collections.IList
        myList = coll
        Contains = myList.Contains(value)
    End Function

    '##ModelId=3BA651980239
    Friend Function IndexOf(ByVal value As GLimitCriteria) As Integer
        Dim myList As System.Collections.IList
        myList = coll
        ' Returns 1-based positions; 0 means the criteria object is not in the list.
        IndexOf = myList.IndexOf(value) + 1
    End Function

    Friend Function FindItem(ByVal key As String) As GLimitCriteria
        '##ModelId=3BA659DD00BC
        Try
            ' Any exception from the keyed lookup gives Nothing.
            FindItem = coll.Item(key)
        Catch
            FindItem = Nothing
        End Try
    End Function

    Public Function ExistItem(ByVal key As String) As Boolean
        '##ModelId=3BA659DD00BC
        Try

            Dim VB6 As Object
            ' Only whether the lookup throws matters; the item itself is discarded.
            VB6 = coll.Item(key)

            ExistItem = True
        Catch
            ExistItem = False
        End Try
    End Function

End Class

''' <summary>
''' Same wrapper shape, holding GNumCounter entries.
''' </summary>
Public Class GCollectionGNumCounter
    Implements System.Collections.IEnumerable

    Implements System.Collections.ICollection

    Dim coll As New Collection

    Friend Sub Add(ByVal Value As GNumCounter, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        ' Adding a second counter under an existing key throws ArgumentException, so a keyed Add
        ' should follow a failed FindItem, as GetNumCounterValue does.
        coll.Add(Value, Key, Before, After)
    End Sub

    Public Sub Remove(ByVal Key As String)
        coll.Remove(Key)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        coll.Remove(Index)
    End Sub

    Friend Default ReadOnly Property Item(ByVal Index As Integer) As GNumCounter
        Get
            Item = coll.Item(Index)
        End Get
    End Property

    Friend Default ReadOnly Property Item(ByVal Key As String) As GNumCounter
        Get
            Item = coll.Item(Key)
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Enumerates in insertion order unless Before or After placed items elsewhere.
        GetEnumerator = coll.GetEnumerator
    End Function

    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        Dim MyList As System.Collections.ICollection
        MyList = coll
        MyList.CopyTo(array, index)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Count = coll.Count
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Dim myList As System.Collections.ICollection
            myList = coll
            IsSynchronized = myList.IsSynchronized
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Dim myList As System.Collections.ICollection
            myList = coll
            SyncRoot = myList.SyncRoot
        End Get
    End Property

    Friend Function Contains(ByVal value As GNumCounter) As Boolean
        Dim myList As System.Collections.IList
        myList = coll
        Contains = myList.Contains(value)
    End Function

    Friend Function IndexOf(ByVal value As GNumCounter) As Integer
        Dim myList As System.Collections.IList
        myList = coll
        ' Converted to 1-based; 0 when the counter is absent.
        IndexOf = myList.IndexOf(value) + 1
    End Function

    Friend Function FindItem(ByVal key As String) As GNumCounter
        Try
            ' A missing key yields Nothing rather than an exception.
            FindItem = coll.Item(key)
        Catch
            FindItem = Nothing
        End Try
    End Function

    Public Function ExistItem(ByVal key As String) As Boolean
        Try

            Dim VB6 As Object
            ' The lookup result is discarded; True means the key exists.
            VB6 = coll.Item(key)

            ExistItem = True
        Catch
            ExistItem = False
        End Try
    End Function
End Class


''' <summary>
''' Same wrapper shape, holding GRefInfo entries.
''' </summary>
Public Class GCollectionGRefInfo
    Implements System.Collections.IEnumerable

    Implements System.Collections.ICollection

    Dim coll As New Collection

    Friend Sub Add(ByVal Value As GRefInfo, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        ' Duplicate keys throw; a Nothing key stores the item unkeyed.
        coll.Add(Value, Key, Before, After)
    End Sub

    Public Sub Remove(ByVal Key As String)
        coll.Remove(Key)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        coll.Remove(Index)
    End Sub

    Friend Default ReadOnly Property Item(ByVal Index As Integer) As GRefInfo
        Get
            Item = coll.Item(Index)
        End Get
    End Property

    Friend Default ReadOnly Property Item(ByVal Key As String) As GRefInfo
        Get
            ' Throws on a missing key; FindItem is the non-throwing form.
            Item = coll.Item(Key)
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = coll.GetEnumerator
    End Function

    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        Dim MyList As System.Collections.ICollection
        MyList = coll
        MyList.CopyTo(array, index)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Count = coll.Count
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Dim myList As System.Collections.ICollection
            myList = coll
            IsSynchronized = myList.IsSynchronized
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Dim myList As System.Collections.ICollection
            myList = coll
            SyncRoot = myList.SyncRoot
        End Get
    End Property

    Friend Function Contains(ByVal value As GRefInfo) As Boolean
        Dim myList As System.Collections.IList
        myList = coll
        Contains = myList.Contains(value)
    End Function

    Friend Function IndexOf(ByVal value As GRefInfo) As Integer
        Dim myList As System.Collections.IList
        myList = coll
        ' 1-based result; -1 from IList becomes 0 for a missing item.
        IndexOf = myList.IndexOf(value) + 1
    End Function

    Friend Function FindItem(ByVal key As String) As GRefInfo
        Try
            FindItem = coll.Item(key)
        Catch
            ' Returns Nothing for any failed keyed lookup.
            FindItem = Nothing
        End Try
    End Function

    Public Function ExistItem(ByVal key As String) As Boolean
        Try

            Dim VB6 As Object
            ' Used only to trigger the exception for a missing key.
            VB6 = coll.Item(key)

            ExistItem = True
        Catch
            ExistItem = False
        End Try
    End Function
End Class

''' <summary>
''' Same wrapper shape, holding GTranslationItem entries.
''' </summary>
Public Class GCollectionGTranslationItem
    Implements System.Collections.IEnumerable

    Implements System.Collections.ICollection

    Dim coll As New Collection

    Friend Sub Add(ByVal Value As GTranslationItem, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        ' Before and After are passed through unchanged; giving both makes Collection.Add throw.
        coll.Add(Value, Key, Before, After)
    End Sub

    Public Sub Remove(ByVal Key As String)
        coll.Remove(Key)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        coll.Remove(Index)
    End Sub

    Friend Default ReadOnly Property Item(ByVal Index As Integer) As GTranslationItem
        Get
            ' Index is 1-based, like every wrapper here.
            Item = coll.Item(Index)
        End Get
    End Property

    Friend Default ReadOnly Property Item(ByVal Key As String) As GTranslationItem
        Get
            Item = coll.Item(Key)
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = coll.GetEnumerator
    End Function

    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        Dim MyList As System.Collections.ICollection
        MyList = coll
        MyList.CopyTo(array, index)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Count = coll.Count
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Dim myList As System.Collections.ICollection
            myList = coll
            IsSynchronized = myList.IsSynchronized
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Dim myList As System.Collections.ICollection
            myList = coll
            SyncRoot = myList.SyncRoot
        End Get
    End Property

    Friend Function Contains(ByVal value As GTranslationItem) As Boolean
        Dim myList As System.Collections.IList
        myList = coll
        Contains = myList.Contains(value)
    End Function

    Friend Function IndexOf(ByVal value As GTranslationItem) As Integer
        Dim myList As System.Collections.IList
        myList = coll
        ' Adds 1 so the position can be used with Item and Remove; 0 signals absence.
        IndexOf = myList.IndexOf(value) + 1
    End Function

    Friend Function FindItem(ByVal key As String) As GTranslationItem
        Try
            FindItem = coll.Item(key)
        Catch
            ' Swallows the lookup exception and returns Nothing.
            FindItem = Nothing
        End Try
    End Function

    Public Function ExistItem(ByVal key As String) As Boolean
        Try
            Dim VB6 As Object
            ' The fetched item is not used; reaching the next line means the key exists.
            VB6 = coll.Item(key)
            ExistItem = True
        Catch
            ExistItem = False
        End Try
    End Function
End Class

''' <summary>
''' A keyed collection as the VB6 Collection was: items from 1 (FirstIndex), found by position or
''' by key (keys compared without case).
''' </summary>
Public Class GGenericCollection(Of T)
    Implements IEnumerable(Of T), IList

    Private ReadOnly mItems As New List(Of T)
    Private ReadOnly mKeys As New List(Of String)

    ''' <summary>
    ''' Adds Item under Key (none when Nothing or ""), at the end or before/after the item that
    ''' Before/After names (a position from FirstIndex or a key).
    ''' </summary>
    Public Overridable Sub Add(ByVal Item As T, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        SyncKeys()
        If Not String.IsNullOrEmpty(Key) AndAlso IndexOfKey(Key) >= 0 Then Throw New ArgumentException("Key already exists: " & Key)
        Dim at As Integer = mItems.Count
        If Before IsNot Nothing Then
            at = PositionOf(Before)
        ElseIf After IsNot Nothing Then
            at = PositionOf(After) + 1
        End If
        mItems.Insert(at, Item)
        mKeys.Insert(at, If(String.IsNullOrEmpty(Key), Nothing, Key))
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Object) As T
        Get
            Return mItems(PositionOf(Index))
        End Get
    End Property

    Public ReadOnly Property Count() As Integer Implements ICollection.Count
        Get
            Return mItems.Count
        End Get
    End Property

    ''' <summary>
    ''' The items as a list; what is added to it is added without a key.
    ''' </summary>
    Public ReadOnly Property Collection() As IList
        Get
            Return mItems
        End Get
    End Property

    Private Sub SyncKeys()
        While mKeys.Count < mItems.Count
            mKeys.Add(Nothing)
        End While
    End Sub

    ''' <summary>
    ''' Removes the item at Index: a position (from FirstIndex), a key, or the item itself (an object
    ''' of the collection, as the group editor hands its list's item).
    ''' </summary>
    Public Sub Remove(ByVal Index As Object)
        SyncKeys()
        Dim i As Integer = If(TypeOf Index Is T AndAlso Not TypeOf Index Is IConvertible, mItems.IndexOf(DirectCast(Index, T)), PositionOf(Index))
        mItems.RemoveAt(i)
        mKeys.RemoveAt(i)
    End Sub

    Public Sub Clear() Implements IList.Clear
        mItems.Clear()
        mKeys.Clear()
    End Sub

    Public Function ExistItem(ByVal Key As String) As Boolean
        Return IndexOfKey(Key) >= 0
    End Function

    ''' <summary>
    ''' The item of Key, or Nothing.
    ''' </summary>
    Public Function FindItem(ByVal Key As String) As T
        Dim i As Integer = IndexOfKey(Key)
        If i < 0 Then Return Nothing
        Return mItems(i)
    End Function

    ''' <summary>
    ''' Adds the items of Other after those of this collection, under their keys (an item whose
    ''' key is already here is not added).
    ''' </summary>
    Public Sub AddRange(ByVal Other As GGenericCollection(Of T))
        Other.SyncKeys()
        For i As Integer = 0 To Other.mItems.Count - 1
            If Other.mKeys(i) Is Nothing OrElse Not ExistItem(Other.mKeys(i)) Then Add(Other.mItems(i), Other.mKeys(i))
        Next
    End Sub

    ''' <summary>
    ''' Puts Item at Index (from 0), without a key.
    ''' </summary>
    Public Sub Insert(ByVal Index As Integer, ByVal Item As T)
        SyncKeys()
        mItems.Insert(Index, Item)
        mKeys.Insert(Index, Nothing)
    End Sub

    ''' <summary>
    ''' Orders the items (their keys with them) by Comparison.
    ''' </summary>
    Protected Sub SortItems(ByVal Comparison As Comparison(Of T))
        SyncKeys()
        Dim order As New List(Of Integer)
        For i As Integer = 0 To mItems.Count - 1
            order.Add(i)
        Next
        Dim items As List(Of T) = New List(Of T)(mItems)
        ' A stable sort: equal items keep their order.
        order.Sort(Function(a, b) If(Comparison(items(a), items(b)) <> 0, Comparison(items(a), items(b)), a.CompareTo(b)))
        Dim keys As List(Of String) = New List(Of String)(mKeys)
        For i As Integer = 0 To order.Count - 1
            mItems(i) = items(order(i))
            mKeys(i) = keys(order(i))
        Next
    End Sub

    ''' <summary>
    ''' The position (from FirstIndex) of Item; FirstIndex - 1 when it is not in the collection.
    ''' </summary>
    Public Function IndexOf(ByVal Item As T) As Integer
        Return mItems.IndexOf(Item) + FirstIndex
    End Function

    Public Function ToArray() As T()
        Return mItems.ToArray()
    End Function

    ''' <summary>
    ''' The number of the first item: 1, as a VB6 Collection counts (a pick list counts from 0).
    ''' </summary>
    Protected Overridable ReadOnly Property FirstIndex() As Integer
        Get
            Return 1
        End Get
    End Property

    Private Function PositionOf(ByVal Index As Object) As Integer
        If TypeOf Index Is String Then
            Dim i As Integer = IndexOfKey(CStr(Index))
            If i < 0 Then Throw New ArgumentException("Key not found: " & CStr(Index))
            Return i
        End If
        Return CInt(Index) - FirstIndex
    End Function

    Private Function IndexOfKey(ByVal Key As String) As Integer
        SyncKeys()
        If Key Is Nothing Then Return -1
        For i As Integer = 0 To mKeys.Count - 1
            If mKeys(i) IsNot Nothing AndAlso String.Equals(mKeys(i), Key, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    ' A copy is walked, so that a For Each may remove items as it goes, as a VB Collection allows.
    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Return New List(Of T)(mItems).GetEnumerator()
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    Private Sub CopyTo(ByVal Target As Array, ByVal Index As Integer) Implements ICollection.CopyTo
        CType(mItems, ICollection).CopyTo(Target, Index)
    End Sub

    Private ReadOnly Property SyncRoot() As Object Implements ICollection.SyncRoot
        Get
            Return CType(mItems, ICollection).SyncRoot
        End Get
    End Property

    Private ReadOnly Property IsSynchronized() As Boolean Implements ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    ' IList, counted from 0, as a list box or a pick list (GUI's AskItems) reads the items.
    Private Property IListItem(ByVal Index As Integer) As Object Implements IList.Item
        Get
            Return mItems(Index)
        End Get
        Set(ByVal Value As Object)
            mItems(Index) = DirectCast(Value, T)
        End Set
    End Property

    Private ReadOnly Property IsReadOnly() As Boolean Implements IList.IsReadOnly
        Get
            Return False
        End Get
    End Property

    Private ReadOnly Property IsFixedSize() As Boolean Implements IList.IsFixedSize
        Get
            Return False
        End Get
    End Property

    Private Function IListAdd(ByVal Value As Object) As Integer Implements IList.Add
        Add(DirectCast(Value, T))
        Return mItems.Count - 1
    End Function

    Private Function IListContains(ByVal Value As Object) As Boolean Implements IList.Contains
        Return CType(mItems, IList).Contains(Value)
    End Function

    Private Function IListIndexOf(ByVal Value As Object) As Integer Implements IList.IndexOf
        Return CType(mItems, IList).IndexOf(Value)
    End Function

    Private Sub IListInsert(ByVal Index As Integer, ByVal Value As Object) Implements IList.Insert
        Insert(Index, DirectCast(Value, T))
    End Sub

    Private Sub IListRemove(ByVal Value As Object) Implements IList.Remove
        If IListIndexOf(Value) >= 0 Then IListRemoveAt(IListIndexOf(Value))
    End Sub

    Private Sub IListRemoveAt(ByVal Index As Integer) Implements IList.RemoveAt
        SyncKeys()
        mItems.RemoveAt(Index)
        mKeys.RemoveAt(Index)
    End Sub

End Class

Public Class GCollectionString
    Inherits GGenericCollection(Of String)
End Class

Public Class GCollectionGBString
    Inherits GGenericCollection(Of GBString)
End Class

Public Class GCollectionInteger
    Inherits GGenericCollection(Of Integer)
End Class

Public Class GCollectionGCodeAndCompany
    Inherits GGenericCollection(Of GCodeAndCompany)

    ''' <summary>
    ''' " AND ((CodeField='c' AND CompanyCodeField='cc') OR ...)" over the pairs of the list, to
    ''' follow a WHERE ("" when the list is empty); IgnoreCase compares in upper case.
    ''' </summary>
    Public Function MakeSQLLimitEgal(ByVal CodeField As String, ByVal CompanyCodeField As String, ByVal IgnoreCase As Boolean) As String
        If Count = 0 Then Return ""
        Return " AND " & PairsCondition(CodeField, CompanyCodeField, IgnoreCase)
    End Function

    ''' <summary>
    ''' The rows of none of the pairs: " AND NOT ((...) OR ...)".
    ''' </summary>
    Public Function MakeSQLLimitDiff(ByVal CodeField As String, ByVal CompanyCodeField As String, ByVal IgnoreCase As Boolean) As String
        If Count = 0 Then Return ""
        Return " AND NOT " & PairsCondition(CodeField, CompanyCodeField, IgnoreCase)
    End Function

    Private Function PairsCondition(ByVal CodeField As String, ByVal CompanyCodeField As String, ByVal IgnoreCase As Boolean) As String
        Dim pairs As New List(Of String)
        For Each cc As GCodeAndCompany In Me
            pairs.Add("(" & Equal(CodeField, cc.Code, IgnoreCase) & " AND " & Equal(CompanyCodeField, cc.CompanyCode, IgnoreCase) & ")")
        Next
        Return "(" & String.Join(" OR ", pairs.ToArray()) & ")"
    End Function

    Private Shared Function Equal(ByVal Field As String, ByVal Value As String, ByVal IgnoreCase As Boolean) As String
        If IgnoreCase Then Return "UPPER(" & Field & ")=UPPER(" & GBString.VBtoSQL(Value) & ")"
        Return Field & GBString.VBtoSQLEgal(Value)
    End Function

End Class

Public Class GCollectionBoolean
    Inherits GGenericCollection(Of Boolean)
End Class

Public Class GCollectionGMessage
    Inherits GGenericCollection(Of GMessage)
End Class

Public Class GCollectionLong
    Inherits GGenericCollection(Of Long)
End Class

Public Class GCollectionGBDouble
    Inherits GGenericCollection(Of GBDouble)
End Class

Public Class GCollectionDouble
    Inherits GGenericCollection(Of Double)
End Class

Public Class GCollectionGRideDetail
    Implements System.Collections.IEnumerable
    Implements System.Collections.ICollection

    Private coll As New Collection

    ''' <summary>
    ''' Key must be unique among the keys already added, or Add throws. Before and After cannot both
    ''' be given.
    ''' </summary>
    Public Sub Add(ByVal Value As GRideDetail, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        coll.Add(Value, Key, Before, After)
    End Sub


    Public Sub Remove(ByVal Key As String)
        coll.Remove(Key)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        coll.Remove(Index)
    End Sub

    ''' <summary>
    ''' Index is 1-based, from 1 to Count.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As GRideDetail
        Get
            Item = coll.Item(Index)
        End Get
    End Property

    ''' <summary>
    ''' A missing key throws here. Use FindItem or ExistItem to avoid the error.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As String) As GRideDetail
        Get
            Item = coll.Item(Key)
        End Get
    End Property


    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = coll.GetEnumerator()
    End Function


    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        CType(coll, ICollection).CopyTo(array, index)
    End Sub


    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Count = coll.Count
        End Get
    End Property


    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            IsSynchronized = (CType(coll, ICollection).IsSynchronized)
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            SyncRoot = CType(coll, ICollection).SyncRoot
        End Get
    End Property

    Public Function Contains(ByVal value As GRideDetail) As Boolean
        Contains = CType(coll, IList).Contains(value)
    End Function

    Public Function IndexOf(ByVal value As GRideDetail) As Integer
        ' IList.IndexOf on the collection is zero-based and gives -1 when absent, so adding 1
        ' matches the 1-based Item and Remove, e.g. the third record gives 3, and a missing one
        ' gives 0.
        IndexOf = CType(coll, IList).IndexOf(value) + 1
    End Function
    Public Function FindItem(ByVal key As String) As GRideDetail
        Try
            FindItem = coll.Item(key)
            Exit Function
        Catch
            FindItem = Nothing
            Exit Function
        End Try
    End Function

    Public Function ExistItem(ByVal key As String) As Boolean

        Try
            'deja existe
            Dim obj As Object = coll.Item(key)
            ExistItem = True
            Exit Function
        Catch
            ExistItem = False
            Exit Function
        End Try
    End Function
End Class

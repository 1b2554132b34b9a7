' Provides typed storage for GSalePaymentDetail objects on top of a Visual Basic Collection.
' Callers add with an optional unique key, read by key or by position from 1, remove, enumerate or
' copy out. Each member delegates to the private collection, and the two key helpers swallow the
' lookup exception.
Option Strict Off
Option Explicit On 

Imports GData.GConstante
Public Class GCollectionGSalePaymentDetail
	
	Implements System.Collections.IEnumerable
	Implements System.Collections.ICollection
	Private coll As Collection
	
	Public Sub New()
		coll = New Collection
	End Sub
	
	Public Sub Add(ByVal Value As GSalePaymentDetail, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
		' A duplicate Key throws; Nothing as Key adds an item without a key.
		coll.Add(Value, Key, Before, After)
	End Sub
	
	Public Sub Remove(ByVal Key As String)
		coll.Remove(Key)
	End Sub
	
	Public Sub Remove(ByVal Index As Integer)
		coll.Remove(Index)
	End Sub
	
	Default Public ReadOnly Property Item(ByVal Index As Integer) As GSalePaymentDetail
		Get
			' The first item is 1; an index outside 1 to Count throws.
			Return CType(coll.Item(Index), GSalePaymentDetail)
		End Get
	End Property
	
	Default Public ReadOnly Property Item(ByVal Key As String) As GSalePaymentDetail
		Get
			Return CType(coll.Item(Key), GSalePaymentDetail)
		End Get
	End Property
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Return coll.GetEnumerator()
	End Function
	
	Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
		' Delegates to the collection's ICollection implementation, filling array from index
		' onward.
		CType(coll, System.Collections.ICollection).CopyTo(array, index)
	End Sub
	
	Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
		Get
			Return coll.Count
		End Get
	End Property
	
	Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
		Get
			Return CType(coll, System.Collections.ICollection).IsSynchronized
		End Get
	End Property
	
	Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
		Get
			Return CType(coll, System.Collections.ICollection).SyncRoot
		End Get
	End Property
	
    Public Function Contains(ByVal value As GSalePaymentDetail) As Boolean
        Return CType(coll, System.Collections.IList).Contains(value)
    End Function

    Public Function IndexOf(ByVal value As GSalePaymentDetail) As Integer
        ' Adding 1 converts from IList's 0-based numbering: not found (-1) becomes 0, and the
        ' second item (1) becomes 2.
        Return CType(coll, System.Collections.IList).IndexOf(value) + 1
    End Function
	
	Public Function FindItem(ByVal key As String) As GSalePaymentDetail
		Try 
			' If the key is missing, the exception is caught below and Nothing is returned.
			FindItem = CType(coll.Item(key), GSalePaymentDetail)
		Catch
			FindItem = Nothing
		End Try 
	End Function
	
	Public Function ExistItem(ByVal key As String) As Boolean
		Try 
            ' The value is unused; only whether this line throws decides the result.
            Dim obj As Object = coll.Item(key)
			ExistItem = True
		Catch
			ExistItem = False
		End Try 
	End Function
	
End Class

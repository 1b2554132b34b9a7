' Collects GInvoiceDetail objects in a Visual Basic Collection and hands them back typed, by
' string key or by position starting at 1. The private collection is the only state, and every
' member forwards to it. FindItem and ExistItem convert a missing-key exception into Nothing or
' False.
Option Strict Off
Option Explicit On 

Imports GData.GConstante
Public Class GCollectionGInvoiceDetail
	
	Implements System.Collections.IEnumerable
	Implements System.Collections.ICollection
	Private coll As Collection
	
	Public Sub New()
		coll = New Collection
	End Sub
	
	Public Sub Add(ByVal Value As GInvoiceDetail, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
		' Duplicate keys throw. Before or After may name an existing key or position to insert
		' relative to it.
		coll.Add(Value, Key, Before, After)
	End Sub
	
	Public Sub Remove(ByVal Key As String)
		coll.Remove(Key)
	End Sub
	
	Public Sub Remove(ByVal Index As Integer)
		coll.Remove(Index)
	End Sub
	
	Default Public ReadOnly Property Item(ByVal Index As Integer) As GInvoiceDetail
		Get
			' Position 1 is the first item, and out-of-range positions throw.
			Return CType(coll.Item(Index), GInvoiceDetail)
		End Get
	End Property
	
	Default Public ReadOnly Property Item(ByVal Key As String) As GInvoiceDetail
		Get
			Return CType(coll.Item(Key), GInvoiceDetail)
		End Get
	End Property
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Return coll.GetEnumerator()
	End Function
	
	Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
		' Copies through the ICollection view into array, starting at index.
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
	
    Public Function Contains(ByVal value As GInvoiceDetail) As Boolean
        Return CType(coll, System.Collections.IList).Contains(value)
    End Function

    Public Function IndexOf(ByVal value As GInvoiceDetail) As Integer
        ' The result is 1-based, with 0 meaning the item is absent (IList gives -1).
        Return CType(coll, System.Collections.IList).IndexOf(value) + 1
    End Function
	
	Public Function FindItem(ByVal key As String) As GInvoiceDetail
		Try 
			' For an unknown key, the thrown exception is caught and Nothing is returned.
			FindItem = CType(coll.Item(key), GInvoiceDetail)
		Catch
			FindItem = Nothing
		End Try 
	End Function
	
	Public Function ExistItem(ByVal key As String) As Boolean
		Try 
            ' Succeeds only when the key exists; the value itself is not used.
            Dim obj As Object = coll.Item(key)
			ExistItem = True
		Catch
			ExistItem = False
		End Try 
	End Function
	
End Class

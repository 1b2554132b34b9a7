' Keeps GPaymentDetail objects in one private Visual Basic Collection and exposes them typed, by
' string key or 1-based index, and as an IEnumerable and ICollection. Members only forward to that
' collection. FindItem and ExistItem are the non-throwing way to probe a key.
Option Strict Off
Option Explicit On 

Imports GData.GConstante
Public Class GCollectionGPaymentDetail
	
	Implements System.Collections.IEnumerable
	Implements System.Collections.ICollection
	''' <summary>
	''' Holds items in insertion order together with their optional unique keys.
	''' </summary>
	Private coll As Collection
	
	Public Sub New()
		coll = New Collection
	End Sub
	
	Public Sub Add(ByVal Value As GPaymentDetail, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
		' Reusing a key throws.
		coll.Add(Value, Key, Before, After)
	End Sub
	
	Public Sub Remove(ByVal Key As String)
		coll.Remove(Key)
	End Sub
	
	Public Sub Remove(ByVal Index As Integer)
		' Index runs from 1 to Count, and removing an item shifts later items down by one.
		coll.Remove(Index)
	End Sub
	
	Default Public ReadOnly Property Item(ByVal Index As Integer) As GPaymentDetail
		Get
			Return CType(coll.Item(Index), GPaymentDetail)
		End Get
	End Property
	
	Default Public ReadOnly Property Item(ByVal Key As String) As GPaymentDetail
		Get
			' An unknown key throws rather than returning Nothing.
			Return CType(coll.Item(Key), GPaymentDetail)
		End Get
	End Property
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Return coll.GetEnumerator()
	End Function
	
	Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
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
	
    Public Function Contains(ByVal value As GPaymentDetail) As Boolean
        Return CType(coll, System.Collections.IList).Contains(value)
    End Function

    Public Function IndexOf(ByVal value As GPaymentDetail) As Integer
        ' Maps the 0-based IList index to 1-based, so 0 means not present and any other value fits
        ' Item(Index).
        Return CType(coll, System.Collections.IList).IndexOf(value) + 1
    End Function
	
	Public Function FindItem(ByVal key As String) As GPaymentDetail
		Try 
			' On a failed lookup, the Catch returns Nothing.
			FindItem = CType(coll.Item(key), GPaymentDetail)
		Catch
			FindItem = Nothing
		End Try 
	End Function
	
	Public Function ExistItem(ByVal key As String) As Boolean
		Try 
            ' Fetched only to test for the exception and discarded afterwards.
            Dim obj As Object = coll.Item(key)
			ExistItem = True
		Catch
			ExistItem = False
		End Try 
	End Function
	
End Class

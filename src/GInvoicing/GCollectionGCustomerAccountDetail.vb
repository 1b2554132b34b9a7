' Keyed, ordered store for GCustomerAccountDetail objects, built on a Visual Basic Collection.
' Items enter through Add with an optional unique key and come out by key, by 1-based position or
' by enumeration, cast back to GCustomerAccountDetail. The lookup helpers report a missing key as
' Nothing or False instead of throwing.
Option Strict Off
Option Explicit On 

Imports GData.GConstante
Public Class GCollectionGCustomerAccountDetail
	
	Implements System.Collections.IEnumerable
	Implements System.Collections.ICollection
	Private coll As Collection
	
	Public Sub New()
		coll = New Collection
	End Sub
	
	Public Sub Add(ByVal Value As GCustomerAccountDetail, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
		' Throws when Key is taken; a Nothing Key adds the item with no key.
		coll.Add(Value, Key, Before, After)
	End Sub
	
	Public Sub Remove(ByVal Key As String)
		coll.Remove(Key)
	End Sub
	
	Public Sub Remove(ByVal Index As Integer)
		' The valid range is 1 to Count, and items after the removed one move up a place.
		coll.Remove(Index)
	End Sub
	
	Default Public ReadOnly Property Item(ByVal Index As Integer) As GCustomerAccountDetail
		Get
			Return CType(coll.Item(Index), GCustomerAccountDetail)
		End Get
	End Property
	
	Default Public ReadOnly Property Item(ByVal Key As String) As GCustomerAccountDetail
		Get
			' Throws for an unknown key; use FindItem or ExistItem to test first.
			Return CType(coll.Item(Key), GCustomerAccountDetail)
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
	
    Public Function Contains(ByVal value As GCustomerAccountDetail) As Boolean
        Return CType(coll, System.Collections.IList).Contains(value)
    End Function

    Public Function IndexOf(ByVal value As GCustomerAccountDetail) As Integer
        ' Adding 1 turns the 0-based IList answer into this collection's numbering: not found (-1)
        ' becomes 0, and the first item (0) becomes 1.
        Return CType(coll, System.Collections.IList).IndexOf(value) + 1
    End Function
	
	Public Function FindItem(ByVal key As String) As GCustomerAccountDetail
		Try 
			' Any lookup failure is caught and returned as Nothing.
			FindItem = CType(coll.Item(key), GCustomerAccountDetail)
		Catch
			FindItem = Nothing
		End Try 
	End Function
	
	Public Function ExistItem(ByVal key As String) As Boolean
		Try 
            Dim obj As Object = coll.Item(key)
			ExistItem = True
		Catch
			ExistItem = False
		End Try 
	End Function
	
End Class

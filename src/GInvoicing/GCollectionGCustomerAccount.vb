' Stores GCustomerAccount objects in a Visual Basic Collection and offers typed reads by string
' key or by position from 1 upward. Every call is forwarded to the single private collection,
' which keeps insertion order and key uniqueness. The two key helpers absorb the exception that a
' missing key would raise.
Option Strict Off
Option Explicit On 

Imports GData.GConstante
Public Class GCollectionGCustomerAccount
	
	Implements System.Collections.IEnumerable
	Implements System.Collections.ICollection
	Private coll As Collection
	
	Public Sub New()
		coll = New Collection
	End Sub
	
	Public Sub Add(ByVal Value As GCustomerAccount, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
		' A key that is already used makes this throw.
		coll.Add(Value, Key, Before, After)
	End Sub
	
	Public Sub Remove(ByVal Key As String)
		coll.Remove(Key)
	End Sub
	
	Public Sub Remove(ByVal Index As Integer)
		coll.Remove(Index)
	End Sub
	
	Default Public ReadOnly Property Item(ByVal Index As Integer) As GCustomerAccount
		Get
			' 1-based: Item(1) is the first account and Item(Count) the last.
			Return CType(coll.Item(Index), GCustomerAccount)
		End Get
	End Property
	
	Default Public ReadOnly Property Item(ByVal Key As String) As GCustomerAccount
		Get
			Return CType(coll.Item(Key), GCustomerAccount)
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
	
    Public Function Contains(ByVal value As GCustomerAccount) As Boolean
        ' Goes through the collection's IList view, which needs no key.
        Return CType(coll, System.Collections.IList).Contains(value)
    End Function

    Public Function IndexOf(ByVal value As GCustomerAccount) As Integer
        ' IList.IndexOf is 0-based and returns -1 when the item is absent, so the +1 yields
        ' 1-based positions and 0 for not found.
        Return CType(coll, System.Collections.IList).IndexOf(value) + 1
    End Function
	
	Public Function FindItem(ByVal key As String) As GCustomerAccount
		Try 
			' A missing key raises here, and the Catch returns Nothing.
			FindItem = CType(coll.Item(key), GCustomerAccount)
		Catch
			FindItem = Nothing
		End Try 
	End Function
	
	Public Function ExistItem(ByVal key As String) As Boolean
		Try 
            ' Only the success or failure of this read matters.
            Dim obj As Object = coll.Item(key)
			ExistItem = True
		Catch
			ExistItem = False
		End Try 
	End Function
	
End Class

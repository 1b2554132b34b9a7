' Wraps a Visual Basic Collection holding GMoreCommission objects, giving typed access by key and
' by position from 1, plus enumeration and ICollection support. All state sits in the private
' collection, and all members forward to it. The Find and Exist helpers catch the exception that a
' missing key throws.
Option Strict Off
Option Explicit On 

Imports GData.GConstante
Public Class GCollectionGMoreCommission
	
	Implements System.Collections.IEnumerable
	Implements System.Collections.ICollection
	Private coll As Collection
	
	Public Sub New()
		coll = New Collection
	End Sub
	
	Public Sub Add(ByVal Value As GMoreCommission, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
		' A key that is already present causes an exception. Without a key, the item can be
		' reached only by position or enumeration.
		coll.Add(Value, Key, Before, After)
	End Sub
	
	Public Sub Remove(ByVal Key As String)
		coll.Remove(Key)
	End Sub
	
	Public Sub Remove(ByVal Index As Integer)
		coll.Remove(Index)
	End Sub
	
	Default Public ReadOnly Property Item(ByVal Index As Integer) As GMoreCommission
		Get
			' Counts from 1, not 0.
			Return CType(coll.Item(Index), GMoreCommission)
		End Get
	End Property
	
	Default Public ReadOnly Property Item(ByVal Key As String) As GMoreCommission
		Get
			Return CType(coll.Item(Key), GMoreCommission)
		End Get
	End Property
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		' Items come back in collection order as Object, not as GMoreCommission.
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
	
    Public Function Contains(ByVal value As GMoreCommission) As Boolean
        Return CType(coll, System.Collections.IList).Contains(value)
    End Function

    Public Function IndexOf(ByVal value As GMoreCommission) As Integer
        ' For example, the third item gives IList index 2, returned as 3; an absent item gives -1,
        ' returned as 0.
        Return CType(coll, System.Collections.IList).IndexOf(value) + 1
    End Function
	
	Public Function FindItem(ByVal key As String) As GMoreCommission
		Try 
			' The Catch turns an unknown key into Nothing.
			FindItem = CType(coll.Item(key), GMoreCommission)
		Catch
			FindItem = Nothing
		End Try 
	End Function
	
	Public Function ExistItem(ByVal key As String) As Boolean
		Try 
            ' A throw here means the key is absent, giving False.
            Dim obj As Object = coll.Item(key)
			ExistItem = True
		Catch
			ExistItem = False
		End Try 
	End Function
	
End Class

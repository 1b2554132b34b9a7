' Stores GTurnOverDetail objects in a private Visual Basic Collection with optional unique string
' keys and 1-based positions, returning them already cast. All members forward to that collection.
' FindItem and ExistItem are the forms that do not throw on a missing key.
Option Strict Off
Option Explicit On 

Imports GData.GConstante
Public Class GCollectionGTurnOverDetail
	
	Implements System.Collections.IEnumerable
	Implements System.Collections.ICollection
	''' <summary>
	''' The one shared store behind every member.
	''' </summary>
	Private coll As Collection
	
	Public Sub New()
		coll = New Collection
	End Sub
	
	Public Sub Add(ByVal Value As GTurnOverDetail, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
		' Throws if Key is already in use.
		coll.Add(Value, Key, Before, After)
	End Sub
	
	Public Sub Remove(ByVal Key As String)
		coll.Remove(Key)
	End Sub
	
	Public Sub Remove(ByVal Index As Integer)
		coll.Remove(Index)
	End Sub
	
	Default Public ReadOnly Property Item(ByVal Index As Integer) As GTurnOverDetail
		Get
			Return CType(coll.Item(Index), GTurnOverDetail)
		End Get
	End Property
	
	Default Public ReadOnly Property Item(ByVal Key As String) As GTurnOverDetail
		Get
			' Direct key access throws for an absent key.
			Return CType(coll.Item(Key), GTurnOverDetail)
		End Get
	End Property
	
	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		' Enumeration yields the stored items as Object, in collection order.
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
	
    Public Function Contains(ByVal value As GTurnOverDetail) As Boolean
        Return CType(coll, System.Collections.IList).Contains(value)
    End Function

    Public Function IndexOf(ByVal value As GTurnOverDetail) As Integer
        ' IList counts from 0 and reports absence as -1. Adding 1 gives 1-based positions and 0
        ' for an absent item.
        Return CType(coll, System.Collections.IList).IndexOf(value) + 1
    End Function
	
	Public Function FindItem(ByVal key As String) As GTurnOverDetail
		Try 
			' A missing key ends up in the Catch, which returns Nothing.
			FindItem = CType(coll.Item(key), GTurnOverDetail)
		Catch
			FindItem = Nothing
		End Try 
	End Function
	
	Public Function ExistItem(ByVal key As String) As Boolean
		Try 
            ' Existence is inferred from whether this read throws.
            Dim obj As Object = coll.Item(key)
			ExistItem = True
		Catch
			ExistItem = False
		End Try 
	End Function
	
End Class

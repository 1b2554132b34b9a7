' Keeps GAbstractContractFollowup objects in a Visual Basic Collection, addressable by string key
' or by position counting from 1, and returns them already cast. Each member forwards to the one
' private collection. FindItem and ExistItem turn a failed key lookup into Nothing or False
' instead of an exception.
Option Strict Off
Option Explicit On 

Imports GData.GConstante
Public Class GCollectionGAbstractContractFollowup
	
	Implements System.Collections.IEnumerable
	Implements System.Collections.ICollection
	''' <summary>
	''' Sole state: holds both the items and their keys, which must be unique.
	''' </summary>
	Private coll As Collection
	
	Public Sub New()
		coll = New Collection
	End Sub
	
	Public Sub Add(ByVal Value As GAbstractContractFollowup, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
		' Adding an existing key throws. Passing Nothing as Key stores the item without a key, so
		' it can be reached only by position.
		coll.Add(Value, Key, Before, After)
	End Sub
	
	Public Sub Remove(ByVal Key As String)
		coll.Remove(Key)
	End Sub
	
	Public Sub Remove(ByVal Index As Integer)
		coll.Remove(Index)
	End Sub
	
	Default Public ReadOnly Property Item(ByVal Index As Integer) As GAbstractContractFollowup
		Get
			Return CType(coll.Item(Index), GAbstractContractFollowup)
		End Get
	End Property
	
	Default Public ReadOnly Property Item(ByVal Key As String) As GAbstractContractFollowup
		Get
			Return CType(coll.Item(Key), GAbstractContractFollowup)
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
	
    Public Function Contains(ByVal value As GAbstractContractFollowup) As Boolean
        Return CType(coll, System.Collections.IList).Contains(value)
    End Function

    Public Function IndexOf(ByVal value As GAbstractContractFollowup) As Integer
        ' The IList view counts from 0 and gives -1 when the item is absent. Adding 1 matches
        ' Item(Index), so the first item yields 1 and a missing one yields 0.
        Return CType(coll, System.Collections.IList).IndexOf(value) + 1
    End Function
	
	Public Function FindItem(ByVal key As String) As GAbstractContractFollowup
		Try 
			' An unknown key throws here, and the Catch below returns Nothing for it.
			FindItem = CType(coll.Item(key), GAbstractContractFollowup)
		Catch
			FindItem = Nothing
		End Try 
	End Function
	
	Public Function ExistItem(ByVal key As String) As Boolean
		Try 
            ' Read only to see whether it throws; the object itself is discarded.
            Dim obj As Object = coll.Item(key)
			ExistItem = True
		Catch
			ExistItem = False
		End Try 
	End Function
	
End Class

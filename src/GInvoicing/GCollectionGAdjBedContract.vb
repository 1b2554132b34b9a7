' Holds GAdjBedContract objects in an ordered Visual Basic Collection and exposes them by key, by
' position counting from 1, and through IEnumerable and ICollection. Nothing is stored outside the
' private collection. Every member forwards to it and casts items back to GAdjBedContract.
Option Strict Off
Option Explicit On 

Imports GData.GConstante
Public Class GCollectionGAdjBedContract
	
	Implements System.Collections.IEnumerable
	Implements System.Collections.ICollection
	''' <summary>
	''' Created in the constructor, so no member needs a null check.
	''' </summary>
	Private coll As Collection
	
	Public Sub New()
		coll = New Collection
	End Sub
	
	Public Sub Add(ByVal Value As GAdjBedContract, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
		' Fails when Key is already present; a Nothing Key leaves the item without one.
		coll.Add(Value, Key, Before, After)
	End Sub
	
	Public Sub Remove(ByVal Key As String)
		coll.Remove(Key)
	End Sub
	
	Public Sub Remove(ByVal Index As Integer)
		' Later items move up one position after a removal, so positions saved earlier go stale.
		coll.Remove(Index)
	End Sub
	
	Default Public ReadOnly Property Item(ByVal Index As Integer) As GAdjBedContract
		Get
			Return CType(coll.Item(Index), GAdjBedContract)
		End Get
	End Property
	
	Default Public ReadOnly Property Item(ByVal Key As String) As GAdjBedContract
		Get
			Return CType(coll.Item(Key), GAdjBedContract)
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
	
    Public Function Contains(ByVal value As GAdjBedContract) As Boolean
        Return CType(coll, System.Collections.IList).Contains(value)
    End Function

    Public Function IndexOf(ByVal value As GAdjBedContract) As Integer
        ' A result of 0 means not found, because IList.IndexOf returns -1 and 1 is added. Any
        ' other result can be passed to Item or Remove by index.
        Return CType(coll, System.Collections.IList).IndexOf(value) + 1
    End Function
	
	Public Function FindItem(ByVal key As String) As GAdjBedContract
		Try 
			' Returns Nothing rather than raising when the key is unknown.
			FindItem = CType(coll.Item(key), GAdjBedContract)
		Catch
			FindItem = Nothing
		End Try 
	End Function
	
	Public Function ExistItem(ByVal key As String) As Boolean
		Try 
            ' Throws for an absent key, which is what sets the False result.
            Dim obj As Object = coll.Item(key)
			ExistItem = True
		Catch
			ExistItem = False
		End Try 
	End Function
	
End Class

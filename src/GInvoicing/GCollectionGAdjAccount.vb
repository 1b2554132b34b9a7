' Typed wrapper over a Visual Basic Collection of GAdjAccount items: callers add with an optional
' unique key, read by key or by position starting at 1, and enumerate. The private collection is
' the only state, and all members delegate to it. The lookup helpers catch the exception that a
' missing key raises.
Option Strict Off
Option Explicit On 

Imports GData.GConstante
Public Class GCollectionGAdjAccount
	
	Implements System.Collections.IEnumerable
	Implements System.Collections.ICollection
	Private coll As Collection
	
	Public Sub New()
		coll = New Collection
	End Sub
	
	Public Sub Add(ByVal Value As GAdjAccount, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
		' Before and After are passed straight through, so an item can be placed relative to an
		' existing key or position. A duplicate Key makes this call throw.
		coll.Add(Value, Key, Before, After)
	End Sub
	
	Public Sub Remove(ByVal Key As String)
		coll.Remove(Key)
	End Sub
	
	Public Sub Remove(ByVal Index As Integer)
		coll.Remove(Index)
	End Sub
	
	''' <summary>
	''' Index 1 is the first item; 0 or a value above Count raises an exception.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal Index As Integer) As GAdjAccount
		Get
			Return CType(coll.Item(Index), GAdjAccount)
		End Get
	End Property
	
	Default Public ReadOnly Property Item(ByVal Key As String) As GAdjAccount
		Get
			Return CType(coll.Item(Key), GAdjAccount)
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
	
    Public Function Contains(ByVal value As GAdjAccount) As Boolean
        Return CType(coll, System.Collections.IList).Contains(value)
    End Function

    Public Function IndexOf(ByVal value As GAdjAccount) As Integer
        ' Converts the 0-based IList result to the collection's 1-based numbering. For example,
        ' the third item's 2 becomes 3, and absence (-1) becomes 0.
        Return CType(coll, System.Collections.IList).IndexOf(value) + 1
    End Function
	
	Public Function FindItem(ByVal key As String) As GAdjAccount
		Try 
			' For a missing key, the exception lands in the Catch and Nothing comes back.
			FindItem = CType(coll.Item(key), GAdjAccount)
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

' Groups GControlDetail records in one Visual Basic Collection so callers get typed access by
' string key or 1-based index and can enumerate with For Each. All members delegate to the private
' collection. FindItem and ExistItem return a quiet Nothing or False where direct key access would
' throw.
Option Strict Off
Option Explicit On 

Imports GData.GConstante
Public Class GCollectionGControlDetail
	
	Implements System.Collections.IEnumerable
	Implements System.Collections.ICollection
	Private coll As Collection
	
	Public Sub New()
		coll = New Collection
	End Sub
	
	Public Sub Add(ByVal Value As GControlDetail, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
		' Key must not already be in use, or the call throws.
		coll.Add(Value, Key, Before, After)
	End Sub
	
	Public Sub Remove(ByVal Key As String)
		coll.Remove(Key)
	End Sub
	
	Public Sub Remove(ByVal Index As Integer)
		coll.Remove(Index)
	End Sub
	
	''' <summary>
	''' Counts from 1; an out-of-range index throws rather than returning Nothing.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal Index As Integer) As GControlDetail
		Get
			Return CType(coll.Item(Index), GControlDetail)
		End Get
	End Property
	
	Default Public ReadOnly Property Item(ByVal Key As String) As GControlDetail
		Get
			Return CType(coll.Item(Key), GControlDetail)
		End Get
	End Property
	
	''' <summary>
	''' Enumerates in collection order, which Before and After may have changed from insertion
	''' order; items come back as Object.
	''' </summary>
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
	
    Public Function Contains(ByVal value As GControlDetail) As Boolean
        Return CType(coll, System.Collections.IList).Contains(value)
    End Function

    Public Function IndexOf(ByVal value As GControlDetail) As Integer
        ' Shifts the 0-based IList position up by one: a missing item gives 0, and the second item
        ' gives 2.
        Return CType(coll, System.Collections.IList).IndexOf(value) + 1
    End Function
	
	Public Function FindItem(ByVal key As String) As GControlDetail
		Try 
			' Unknown keys throw here and are mapped to Nothing in the Catch.
			FindItem = CType(coll.Item(key), GControlDetail)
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

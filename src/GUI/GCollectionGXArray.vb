'#######################################################################################
'#Include GUI.GCollectionXXXXX
'#######################################################################################
Option Explicit
''' <summary>
''' Wraps a Microsoft.VisualBasic.Collection. Indexes are 1-based, and keys are optional, unique and
''' compared without case.
''' </summary>
Public Class GCollectionGXArray
'Create the "Enumerable" collection class
Implements System.Collections.IEnumerable, System.Collections.ICollection

''' <summary>
''' Adding a key that is already present throws, and a Nothing key adds the item without a key.
''' </summary>
Private coll As Collection

'-------------------------------------------------------------------------------
' GCollection Construction
'-------------------------------------------------------------------------------
Public Sub New()
  '{P|M}
  '----------------------------------------------------------------------------------------
  'Créer un objet de type GCollectionGXArray
  '{/P|M}
  coll = New Collection
  
End Sub
'-------------------------------------------------------------------------------
' Collection standard implementation
'-------------------------------------------------------------------------------
Public Sub Add(ByVal Value As GXArray, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
 
  '{P|M}
  '----------------------------------------------------------------------------------------
  'Ajoute un nouvel élément GXArray dans la collection
  '{/P|M}
	coll.Add(Value, Key, Before, After)
  
End Sub

''' <summary>
''' Throws when the key is absent.
''' </summary>
Public Sub Remove(ByVal Key As String)
  '{P|M}
  '----------------------------------------------------------------------------------------
  'Supprime un élément de la collection à partir de la clé
  '{/P|M}
	coll.Remove(Key)
  
End Sub

''' <summary>
''' Index is 1-based, so 0 or a value past Count throws.
''' </summary>
Public Sub Remove(ByVal Index As Integer)
  '{P|M}
  '----------------------------------------------------------------------------------------
  'Supprime un élément de la collection à partir de l'index
  '{/P|M}
	coll.Remove(Index)
  
End Sub

''' <summary>
''' Index is 1-based: Item(1) is the first element added. String arguments go to the key overload.
''' </summary>
Default Public ReadOnly Property Item(ByVal Index As Integer) As GXArray
  Get
  '{P|M}
  '----------------------------------------------------------------------------------------
  'Retourne un élément de la collection à partir de son index
  '{/P|M}
  Item = CType(coll.Item(Index), GXArray)
  End Get
End Property

''' <summary>
''' Throws when the key is absent. FindItem and ExistItem test for it without throwing.
''' </summary>
Default Public ReadOnly Property Item(ByVal Key As String) As GXArray
  Get
  '{P|M}
  '----------------------------------------------------------------------------------------
  'Retourne un élément de la collection à partir de sa clé
  '{/P|M}
  Item = CType(coll.Item(Key), GXArray)
  End Get
End Property


''' <summary>
''' Items come back in collection order, typed as Object.
''' </summary>
Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
  '{P|M}
  '----------------------------------------------------------------------------------------
  'Permet de parcourir la collection via for each
  '{/P|M}

  GetEnumerator = coll.GetEnumerator()

End Function
'-------------------------------------------------------------------------------
' Collection synchronized, indexed, string keyed standard implementation
'-------------------------------------------------------------------------------
Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
  '{P|M}
  '----------------------------------------------------------------------------------------
  'CopyTo
  '{/P|M}
  Dim lcoll As System.Collections.ICollection

  ' The target array index is 0-based, unlike Item and Remove.
  lcoll = coll
  lcoll.CopyTo(array, index)

End Sub

Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
  Get
  '{P|M}
  '----------------------------------------------------------------------------------------
  'Retourne le nombre d'items dans la collection
  '{/P|M}
  Count = coll.Count
  End Get
End Property

Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
  Get
  '{P|M}
  '----------------------------------------------------------------------------------------
  'Synchronised ou pas
  '{/P|M}
  Dim lcoll As System.Collections.ICollection

  lcoll = coll
  IsSynchronized = lcoll.IsSynchronized
  End Get
End Property

Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
  Get
  '{P|M}
  '----------------------------------------------------------------------------------------
  'Récupérer la sync root
  '{/P|M}
  Dim lcoll As System.Collections.ICollection

  lcoll = coll
  SyncRoot = lcoll.SyncRoot
  End Get
End Property

'-------------------------------------------------------------------------------
' Collection keyed standard implementation
'-------------------------------------------------------------------------------
Public Function Contains(ByVal value As GXArray) As Boolean
  '{P|M}
  '----------------------------------------------------------------------------------------
  'Recherche si un élément de la collection à partir de son index
  '{/P|M}
  Dim lcoll As System.Collections.IList

  lcoll = coll
  
  ' Matches by value through IList, not by key.
  Contains = lcoll.Contains(value)

End Function

Public Function IndexOf(ByVal value As GXArray) As Integer
  '{P|M}
  '----------------------------------------------------------------------------------------
  'Récupère l'index d'un élément de la collection
  '{/P|M}
  Dim lcoll As System.Collections.IList

  lcoll = coll
  
  ' IList gives a 0-based position or -1, so adding 1 makes the result usable with Item and
  ' Remove. The first element gives 1, and 0 means not found.
  IndexOf = lcoll.IndexOf(value) + 1

End Function
'-------------------------------------------------------------------------------
' Collection custom implementation
'-------------------------------------------------------------------------------
Public Function FindItem(ByVal key As String) As GXArray
  '{P|M}
  '----------------------------------------------------------------------------------------
  'Récupère un élément de la collection par sa clé
  '{/P|M}

  Try
    ' A missing key returns Nothing instead of throwing.
    FindItem = CType(coll.Item(key), GXArray)
  Catch
    FindItem = Nothing
  End Try

End Function

Public Function ExistItem(ByVal key As String) As Boolean
  '{P|M}
  '----------------------------------------------------------------------------------------
  'Vérifie si un item existe dans la collection
  '{/P|M}

  Try
    Dim T As Object
    ' Any exception from the lookup counts as absent.
    T = coll.Item(key)
    
    ExistItem = True
  Catch
    ExistItem = False
  End Try
End Function
End Class

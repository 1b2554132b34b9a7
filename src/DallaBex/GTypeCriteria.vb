Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports GData
Imports GSale
Imports GDeclaration

''' <summary>
''' COM clients that create this class by name use this ProgId. Changing it stops them from finding
''' the class.
''' </summary>
<ProgId("GTypeCriteria_NET.GTypeCriteria")> _
Public Class GTypeCriteria

    '*
    '* Class: DallaBex.GTypeCriteria
    '*
    '* The TypeCriteria class in the GCard library represents a type criteria.
    '*
  Private mvarCode As Short  '* local copy
  Private mvarRefCriteriaCode As Short  '* local copy

  ''' <summary>
  ''' The value is stored as a Short but exposed as ERefCriteriaType. Option Strict Off converts it
  ''' silently, and a value outside the Short range raises an overflow error.
  ''' </summary>
  Public Property Code() As ERefCriteriaType
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As ERefCriteriaType)
            mvarCode = Value
        End Set
    End Property


  Public Property RefCriteriaCode() As Short
        Get
            RefCriteriaCode = mvarRefCriteriaCode
        End Get
        Set(ByVal Value As Short)
            mvarRefCriteriaCode = Value
        End Set
    End Property

End Class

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
<ProgId("GRefCriteria_NET.GRefCriteria")> _
    Public Class GRefCriteria

    '*
    '* Class: DallaBex.GRefCriteria
    '*
    '* The RefCriteria class in the GCard library represents a reference criteria.
    '*
    Private mvarCode As Short  '* local copy
    Private mvarDataType As Byte  '* local copy
    Private mvarComparisonFlag As Short  '* local copy
    Private mvarCriteriaType As ERefCriteriaType '* local copy


    ''' <summary>
    ''' The code is stored as a Short but exposed as ERefCriteriaAdvanced. Option Strict Off
    ''' converts it silently, and a value outside -32768 to 32767 raises an overflow error.
    ''' </summary>
    Public Property Code() As ERefCriteriaAdvanced
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As ERefCriteriaAdvanced)
            mvarCode = Value
        End Set
    End Property


    ''' <summary>
    ''' The backing field is a Byte, so only data type values from 0 to 255 can be stored.
    ''' </summary>
    Public Property DataType() As EDataType
        Get
            DataType = mvarDataType
        End Get
        Set(ByVal Value As EDataType)
            mvarDataType = Value
        End Set
    End Property


    Public Property ComparisonFlag() As Short
        Get
            ComparisonFlag = mvarComparisonFlag
        End Get
        Set(ByVal Value As Short)
            mvarComparisonFlag = Value
        End Set
    End Property

    Public Property CriteriaType() As ERefCriteriaType
        Get
            CriteriaType = mvarCriteriaType
        End Get
        Set(ByVal Value As ERefCriteriaType)
            mvarCriteriaType = Value
        End Set
    End Property

    ''' <summary>
    ''' Code is only the search key. The properties of this object are filled by the manager, and
    ''' only when a record is found.
    ''' </summary>
    Public Function Find(ByRef Code As ERefCriteriaAdvanced) As Boolean
        '*
        '* The calling parameter is an ERefCriteriaAdvanced value.
        '* If the record is found, all the stored object property
        '* are returned else the returned function is False.
        '*
        Find = GGlobal.MRefCriteria.Find(Code, Me)
    End Function

End Class

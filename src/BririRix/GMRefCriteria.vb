' Keeps an in-memory table of reference criteria, each holding a code, a data type, a flag and a
' comparison flag, stored under the code's string form. InitRefCriteria must run before Find, or
' Find returns False for every code. Find copies the four fields into an object the caller
' provides, so the caller never holds the stored instance and changes to its copy leave the table
' as it was.
Option Strict Off
Option Explicit On
Imports GBasic.GMsgTranslator

Friend Class GMRefCriteria
    Private RefCriterias As New GBasic.GGenericCollection(Of GRefCriteria)
    ''' <summary>
    ''' Codes 0 to 29 are each added once.
    ''' </summary>
    Public Sub InitRefCriteria()
        Call AddNewRefCriteria(0, 0, 4630, 3)
        Call AddNewRefCriteria(1, 0, 8259, 3)
        Call AddNewRefCriteria(2, 0, 8259, 3)
        Call AddNewRefCriteria(3, 0, 8259, 3)
        Call AddNewRefCriteria(4, 0, 12639, 3)
        Call AddNewRefCriteria(5, 0, 8287, 3)
        Call AddNewRefCriteria(6, 0, 8513, 3)
        Call AddNewRefCriteria(7, 0, 8517, 3)
        Call AddNewRefCriteria(8, 1, 8, 3)
        Call AddNewRefCriteria(9, 1, 8257, 3)
        Call AddNewRefCriteria(10, 5, 8287, 3)
        Call AddNewRefCriteria(11, 0, 8517, 3)
        Call AddNewRefCriteria(12, 0, 4, 3)
        Call AddNewRefCriteria(13, 0, 17792, 3)
        Call AddNewRefCriteria(14, 0, 8513, 3)
        Call AddNewRefCriteria(15, 1, 16, 3)
        Call AddNewRefCriteria(16, 4, 8257, 127)
        Call AddNewRefCriteria(17, 2, 8257, 127)
        Call AddNewRefCriteria(18, 0, 16, 3)
        Call AddNewRefCriteria(19, 0, 257, 3)
        Call AddNewRefCriteria(20, 0, 257, 3)
        Call AddNewRefCriteria(21, 1, 17408, 3)
        Call AddNewRefCriteria(22, 5, 17408, 3)
        Call AddNewRefCriteria(23, 0, 4, 3)
        Call AddNewRefCriteria(24, 5, 8193, 3)
        Call AddNewRefCriteria(25, 0, 18304, 3)
        Call AddNewRefCriteria(26, 0, 17408, 3)
        Call AddNewRefCriteria(27, 0, 17792, 3)
        Call AddNewRefCriteria(28, 2, 8257, 127)
        Call AddNewRefCriteria(29, 0, 16384, 3)
    End Sub
    ''' <summary>
    ''' The key is CStr(Code), so code 16 is stored under "16"; Find builds its key from the enum
    ''' value the same way, so both sides must stay numeric strings.
    ''' </summary>
    Private Sub AddNewRefCriteria(ByVal Code As Short, ByVal DataType As Byte, ByVal Flag As Short, ByVal ComparisonFlag As Short)
        RefCriterias.Add(New GRefCriteria(Code, DataType, Flag, ComparisonFlag), CStr(Code))
    End Sub
    ''' <summary>
    ''' RefCriteria must already exist because its fields are assigned, not replaced; on a missing
    ''' code it is left untouched and False is returned.
    ''' </summary>
    Public Function Find(ByVal Code As GDeclaration.ERefCriteria, ByRef RefCriteria As GRefCriteria) As Boolean
        If (RefCriterias.ExistItem(CStr(Code)) = True) Then
            Dim Source As GRefCriteria = RefCriterias.Item(CStr(Code))
            With RefCriteria
                .Code = Source.Code
                .DataType = Source.DataType
                .Flag = Source.Flag
                .ComparisonFlag = Source.ComparisonFlag
            End With
            Find = True
        Else
            Find = False
        End If
    End Function
End Class

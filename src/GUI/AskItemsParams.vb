' Groups plain public fields describing a list selection window (the items, preselected items,
' titles, selection mode and display flags), with no logic of its own.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class AskItemsParams

    Public List As System.Collections.IList
    Public DefaultSelectedItems As System.Collections.IList
    Public FormTitle As String
    Public ListTitle As String
    ''' <summary>
    ''' Only field given an explicit default, which is single selection.
    ''' </summary>
    Public SelectionMode As System.Windows.Forms.SelectionMode = Windows.Forms.SelectionMode.One

    Public ShowFilter As Boolean
    Public SortList As Boolean

    ' Don't publish following attributes

    Public Icon As System.Drawing.Icon
    Public Size As System.Drawing.Size
    Public Location As System.Drawing.Point


    Public AllowEmptyLine As Boolean
    Public SelectFirstItem As Boolean


End Class

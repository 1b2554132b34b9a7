Option Strict Off
Option Explicit On
Imports System.Collections.ObjectModel
Imports GData
Imports GUI
Imports GUI.GXArray
Imports GData.GLanguage
Imports GBasic.GConvert
Imports GData.GData
Imports GData.GReference

Partial Friend Class mdiCompany
#Region "Fields"
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip


    Private MDIKey As String
    ''' <summary>
    ''' Starts at 0, as every Integer field here does until assigned.
    ''' </summary>
    Private NbrAcc As Integer

    'Ajout pour gestion Multisociété
    Private Const CCODE As Short = 0 'Company.Code
    ''' <summary>
    ''' The values, not the order of declaration, fix the positions: code is 0, num is 1 and label
    ''' is 2, so label comes last of the three even though it is declared before num.
    ''' </summary>
    Private Const CLABEL As Short = 2 'Company.Complement.Label
    Private Const CNUM As Short = 1 '.Complement.Num

    Dim LogoDialogTitle As String

    'SECURITY 29102010 begin
    'array utilisé pour la colonne formatée ID avec liste déroulante
    Dim UseTaxQuestion As String 'l'obet en cours avc son ID
    Dim UseTaxQuestionTitle As String 'l'objet en cours avc son ID
    'SECURITY 29102010 END

#End Region


End Class

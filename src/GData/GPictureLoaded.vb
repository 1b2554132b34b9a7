' Holds one loaded-picture record in public fields and saves it through MPrinting, which receives
' the whole object. AddNew, Update and Delete each run their own validation first and call
' MPrinting only when it passes. Add and update share the Mandatory check, while delete has no
' preconditions.
Imports VB = Microsoft.VisualBasic
Imports GBasic.GDeclaration
Imports GDevice.GDeclaration
<System.Runtime.InteropServices.ProgId("GPictureLoaded_NET.GPictureLoaded")> Public Class GPictureLoaded
	Private Enum EError
		EMandatoryCompanyCode
		EMandatoryPrinterType_Code
		EMandatoryCode
		EMandatoryLabel
	End Enum
	''' <summary>
	''' Passed as the domain, with an EError value, in each GDI.Error.Init call below.
	''' </summary>
	Private Const MyDomain As EGDDomain = EGDDomain.EGDDGPictureLoaded
	
	Public CompanyCode As New GBasic.GBString
	Public PrinterType_Code As EPrinterType
	Public Code As New GBasic.GBString
	Public Label As New GBasic.GBString
	Public InsertDate As New GBasic.GBDate
	Public UpdateDate As New GBasic.GBDate

    ''' <summary>
    ''' GCommit goes to MPrinting untouched by this class; on failed validation MPrinting is skipped
    ''' and False is returned.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim Result As Boolean

        Result = ValidateAddNew
        If Result Then Result = MPrinting.AddNewPictureLoaded(Me, GCommit)
        AddNew = Result
	End Function
	Public Function Update(ByRef GCommit As Boolean) As Boolean
		Dim Result As Boolean
		
		Result = ValidateUpdate
		If Result Then Result = MPrinting.UpdatePictureLoaded(Me, GCommit)
		Update = Result
		
	End Function
	
	Private Function ValidateUpdate() As Boolean
		Dim Result As Boolean
		
		Result = Mandatory
		
		ValidateUpdate = Result
	End Function
	Private Function ValidateDelete() As Boolean
		Dim Result As Boolean
		
		Result = True
		
		ValidateDelete = Result
	End Function
	
	Private Function ValidateAddNew() As Boolean
		Dim Result As Boolean
		
		Result = Mandatory
		ValidateAddNew = Result
		
	End Function
	
	
	Public Function Delete(ByRef GCommit As Boolean) As Boolean
		Dim Result As Boolean
		
		Result = ValidateDelete
		
		If Result Then
            Result = MPrinting.DeletePictureLoaded(Me, GCommit)
		End If
		
        Delete = Result
	End Function
	''' <summary>
	''' Checks CompanyCode, Code, then Label; each later test is guarded by Result, so only the
	''' first empty field is reported.
	''' </summary>
	Private Function Mandatory() As Boolean
		Dim Result As Boolean
		
		Result = True
		
		If CompanyCode.Value = "" Then
			GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryCompanyCode, EErrorLevel.ELError, "GPictureLoaded", "Mandatory", "", "", 0, "")
			Result = False
		End If
		
		If Result And Code.Value = "" Then
			GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryCode, EErrorLevel.ELError, "GPictureLoaded", "Mandatory", "", "", 0, "")
			Result = False
		End If
		
		If Result And Label.Value = "" Then
			GDI.Error.Init(MMessage, MyDomain, EError.EMandatoryLabel, EErrorLevel.ELError, "GPictureLoaded", "Mandatory", "", "", 0, "")
			Result = False
		End If
		
		
		Mandatory = Result
	End Function
	
	''' <summary>
	''' Defaults for a new record: empty text, no printer type, both dates set to the time of
	''' construction.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		CompanyCode.Value = ""
		PrinterType_Code = EPrinterType.EPTNone
		Code.Value = ""
		Label.Value = ""
        InsertDate.Value = VB.Now
        UpdateDate.Value = VB.Now
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
End Class

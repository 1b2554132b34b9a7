' Describes a picture placed on a printing format, with its position, zoom, rotation and image
' source, and saves it through MPrinting after validation. PrepareToEdit turns it into a GRField
' appended to a GRequest, choosing at that moment where the image comes from.
Option Strict Off
Option Explicit On

Imports GBasic.GDeclaration
Imports GDevice.GDeclaration
Imports GDevice

Public Class GPictureField
	Private Enum EError
		EMandatoryCompanyCode
		EMandatoryLabel
		EMandatoryPrintingFormat_Code
	End Enum
	
	' Class Module : GPictureField
	
	
	Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGPictureField
	
	
	Public CompanyCode As GBasic.GBString
	Public InternalRef As Double
	Public Label As GBasic.GBString
	
	Public XPos, YPos As Short
	
	Public ZoomX, ZoomY As Short
	Public Path As GBasic.GBString
	
	Public InfoCode As GBasic.GBString
	Public Style As Short
	Public Rotation As Short
	
    Public Format_Renamed As GDeclaration.EPictureFormat
	
	Public PrintingFormat_Code As GBasic.GBString
	Public MoreInfo_CompanyCode As GBasic.GBString
	Public MoreInfo_Code As GBasic.GBString
	
	Public PictureLoaded_CompanyCode As GBasic.GBString
	Public PictureLoaded_Code As GBasic.GBString
	Public PictureLoaded_PrinterTypeCode As GBasic.GBEnum
	
	
	
	''' <summary>
	''' Checks company code, label and printing format code in that order, and reports only the
	''' first empty one.
	''' </summary>
	Private Function Mandatory() As Boolean
		Dim OK As Boolean
		
		OK = True
		If CompanyCode.Value = "" Then 
			GDI.Error.Init(MMessage, GDeclaration.EGDDomain.EGDDGPictureField, GData.GPictureField.EError.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GPictureField", "Mandatory", "", "", 0, "")
			OK = False
		End If
		
		If OK And Label.Value = "" Then 
			GDI.Error.Init(MMessage, GDeclaration.EGDDomain.EGDDGPictureField, GData.GPictureField.EError.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GPictureField", "Mandatory", "", "", 0, "")
			OK = False
		End If
		
		If OK And PrintingFormat_Code.Value = "" Then 
			GDI.Error.Init(MMessage, GDeclaration.EGDDomain.EGDDGPictureField, GData.GPictureField.EError.EMandatoryPrintingFormat_Code, GBasic.GDeclaration.EErrorLevel.ELError, "GPictureField", "Mandatory", "", "", 0, "")
			OK = False
		End If
		Mandatory = OK
	End Function
	
	Public Function AddNew(ByRef GCommit As Boolean) As Boolean
		AddNew = ValidateAddNew()
		If AddNew Then
			AddNew = MPrinting.AddNewPictureField(Me, GCommit)
		End If
	End Function
	
	Public Function Update(ByRef GCommit As Boolean) As Boolean
		Update = ValidateUpdate()
		If Update Then
			Update = MPrinting.UpdatePictureField(Me, GCommit)
		End If
	End Function
	
	Public Function Delete(ByRef GCommit As Boolean) As Boolean
		Delete = ValidateDelete()
		If Delete Then
			Delete = MPrinting.DeletePictureField(Me, GCommit)
		End If
	End Function
	
	Private Function ValidateUpdate() As Boolean
		ValidateUpdate = Mandatory
	End Function
	
	Private Function ValidateDelete() As Boolean
		ValidateDelete = True
	End Function
	
	Private Function ValidateAddNew() As Boolean
		' A new InternalRef is taken from GB.InternalRef before the mandatory check, even when
		' that check then fails.
		InternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef()
		ValidateAddNew = Mandatory
	End Function
	
	''' <summary>
	''' Image sources are tried in order. A loaded picture gives an image field holding its code.
	''' Otherwise, outside test mode, a more-info link gives that info's value in the request. The
	''' client-photo info code gives the cash desk and client codes joined by an underscore, such as
	''' "C1_42", and anything else gives Path. In test mode every picture that is not loaded uses
	''' Path. Always returns True.
	''' </summary>
	Public Function PrepareToEdit(ByRef r As GRequest, Optional ByRef test As Boolean = False) As Boolean
		Dim F As GRField = New GRField
		Dim M As GRMoreInfo
		
		If PictureLoaded_Code.Value <> "" Then
			FType = EFieldType.EFDIMG
			F.Info = PictureLoaded_Code.Value
        ElseIf (Not test) Then
			If MoreInfo_Code.Value <> "" Then 
				FType = EFieldType.LINK
                F.Info = ""
				M = r.FindMoreInfo(MoreInfo_CompanyCode.Value, MoreInfo_Code.Value)
				' F.Info stays empty when no matching more-info is returned.
				If Not M Is Nothing Then F.Info = M.Value
			ElseIf InfoCode.Value = CStr(GDeclaration.EInfoCode.EICPhotoClient) Then 
				FType = EFieldType.LINK
                F.Info = r.CashDeskCode.Value & "_" & r.ClientCode.Value
            Else
                FType = EFieldType.LINK
                F.Info = Path.Value
			End If
		Else
			FType = EFieldType.LINK
			F.Info = Path.Value
		End If
		
		' The zoom values go into the field's dimensions and Rotation into its writing direction;
		' Style and the picture format are not copied.
		F.FieldType = FType
		F.XPos = XPos
		F.XDim = ZoomX
		F.YPos = YPos
		F.YDim = ZoomY
		F.WritingDirection = Rotation
		r.RFields.Add(F, Nothing, Nothing, Nothing)
		
		PrepareToEdit = True
	End Function
	
	Private Sub Class_Initialize_Renamed()
		' --------------------------------------------------------------------------
		' Sets the default values for the properties
		' --------------------------------------------------------------------------
		
		CompanyCode.Value = ""
		InternalRef = 0
		Label.Value = ""
		XPos = 0
		YPos = 0
		ZoomX = 0
		ZoomY = 0
		Path.Value = ""
		InfoCode.Value = ""
		Style = 0
		Rotation = 0
        Format_Renamed = GDeclaration.EPictureFormat.EPFNone
		PrintingFormat_Code.Value = ""
		MoreInfo_CompanyCode.Value = ""
		MoreInfo_Code.Value = ""
		PictureLoaded_CompanyCode.Value = ""
		PictureLoaded_Code.Value = ""
		PictureLoaded_PrinterTypeCode.Value = 0
	End Sub
    ''' <summary>
    ''' The wrappers must exist before Class_Initialize_Renamed writes their Value members.
    ''' </summary>
    Public Sub New()
        CompanyCode = New GBasic.GBString
        Label = New GBasic.GBString
        Path = New GBasic.GBString
        InfoCode = New GBasic.GBString
        PrintingFormat_Code = New GBasic.GBString
        MoreInfo_CompanyCode = New GBasic.GBString
        MoreInfo_Code = New GBasic.GBString
        PictureLoaded_CompanyCode = New GBasic.GBString
        PictureLoaded_Code = New GBasic.GBString
        PictureLoaded_PrinterTypeCode = New GBasic.GBEnum

        Class_Initialize_Renamed()
    End Sub
End Class
